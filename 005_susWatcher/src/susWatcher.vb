' Runs the per-user client side of a USB watch program: startup reads the config file and
' registry, builds a list table from a cached file or from a server reply, starts the helper
' process susSub1.exe and then runs the watch form until it closes. Records go to the server
' through a worker thread running susAgentThread.AgentThread, and module fields carry each
' exchange: ClientParam holds the outgoing line, while SendResult and ReceiveData hold the
' outcome. Records that fail to send wait in a per-user work file and are retried on later sends.
' The send methods check ProceedFlag, EndFlag and the EndRequest registry value, and UninstallFlag
' bypasses the end checks.
Imports System.Threading


Module susWatcher

    ''' <summary>
    ''' When True, the three send methods skip the EndFlag and EndRequest checks, so traffic still
    ''' flows while the program is shutting down.
    ''' </summary>
    Public UninstallFlag As Boolean
    ''' <summary>
    ''' Decides what an "EX" server reply does in TBLRequest: False stops susSub1.exe and ends this
    ''' program, and True only sets ReqExResult.
    ''' </summary>
    Public ReqEx As Boolean
    Public ReqExResult As Boolean

    <STAThread()>
    Public Sub main()
        ' Reads the application config file. The check after it ends at once unless the lookup by
        ' this process's own name returns exactly one entry (UBound 0), so a second copy exits
        ' before touching any state.
        Dim sr As New System.Configuration.AppSettingsReader()
        '起動チェック
        If 0 <> UBound(MonoProcess.GetProcessesByName _
            (System.Diagnostics.Process.GetCurrentProcess.ProcessName)) Then
            End
        End If

        ' Every shared flag and counter is reset before any work starts, so later code can rely on
        ' known starting values.
        ReqEx = False
        ReqExResult = False
        UninstallFlag = False
        WatchFlag = False
        Sub1EndFlag = False
        DSSLoopCnt = 0
        EndFlag = False
        ProceedFlag = False
        WkFlag = False
        SendErrFlag = False

        ApPath = System.Windows.Forms.Application.StartupPath
        UserName = System.Environment.UserName
        MachineName = System.Environment.MachineName
        ' The list cache file and the work queue file both carry the user name, so each user on a
        ' machine keeps separate files under the shared data folder.
        TargetDirectory = System.Environment.GetFolderPath(System.Environment.SpecialFolder.CommonApplicationData) & "\SuspiciousUSBShutout\Client"
        ListInfoFilePath = System.Environment.GetFolderPath(System.Environment.SpecialFolder.CommonApplicationData) & "\SuspiciousUSBShutout\Client\ListInfoFile_" & UserName
        WorkFilePath = System.Environment.GetFolderPath(System.Environment.SpecialFolder.CommonApplicationData) & "\SuspiciousUSBShutout\Client\WorkFile_" & UserName
        If System.IO.Directory.Exists(TargetDirectory) = False Then
            System.IO.Directory.CreateDirectory(TargetDirectory)
        End If

        ' Default values apply when the config keys are missing or fail to parse; a failure on the
        ' second key keeps the first key's parsed value.
        EndIntvl = 3
        KickLoop = 10

        Try
            Configwk = sr.GetValue("EndIntvl", GetType(String)).ToString()
            EndIntvl = Integer.Parse(Configwk)
            Configwk = sr.GetValue("KickLoop", GetType(String)).ToString()
            KickLoop = Integer.Parse(Configwk)

        Catch ex As Exception

        End Try
        Dim ckwk As Integer
        ' EndIntvl and KickLoop are accepted only as a pair whose product lies in 15..60. For
        ' example, 5 and 20 give 100, so both fall back to 3 and 10, whose product is 30.
        ckwk = EndIntvl * KickLoop
        If ckwk < 15 Or ckwk > 60 Then
            EndIntvl = 3
            KickLoop = 10
        End If

        ReqIntvl = 60
        ' The registry value overrides the default of 60. Text that fails to parse, or any value
        ' below 1, leaves or restores 60.
        RegWk = GetReg(RegKey, RegReqIntvl)
        If RegWk <> "" Then
            Try
                ReqIntvl = Integer.Parse(RegWk)
            Catch ex As Exception

            End Try
        End If
        If ReqIntvl < 1 Then
            ReqIntvl = 60
        End If

        ' IP is replaced by any non-empty registry value. PortNo is replaced only by a numeric
        ' value in 1..65535, and the Port string is never changed from "49600".
        IP = "127.0.0.1"
        Port = "49600"
        PortNo = 49600
        Try
            RegWk = GetReg(RegKey, RegIP)
            If RegWk <> "" Then IP = RegWk
            RegWk = GetReg(RegKey, RegPort)
            If RegWk <> "" Then
                If IsNumeric(RegWk) = True Then
                    PortNo = Integer.Parse(RegWk)
                    If PortNo >= 1 And PortNo <= 65535 Then

                    Else
                        PortNo = 49600
                    End If
                End If
            End If

        Catch ex As Exception

        End Try

        'AddLetter
        Dim AddCntwk As Integer
        ' AddCnt from the registry is only an upper bound. Empty entries are skipped and the rest
        ' are packed from index 1. For example, AddCnt 3 with only entries 1 and 3 set gives
        ' AddLetter(1) and AddLetter(2), and AddCnt becomes 2.
        AddCntwk = 0
        AddCnt = 0
        Try
            RegWk = GetReg(RegKey, RegAddCnt)
            If RegWk <> "" Then
                If IsNumeric(RegWk) = True Then

                    AddCnt = Integer.Parse(RegWk)
                    If AddCnt > 0 Then
                        ReDim AddLetter(AddCnt)
                        AddCntwk = 0

                        Dim ii As Integer

                        For ii = 1 To AddCnt

                            RegWk = GetReg(RegKey, RegAddLetter & ii.ToString())

                            If RegWk <> "" Then
                                AddCntwk = AddCntwk + 1
                                AddLetter(AddCntwk) = RegWk
                            End If
                        Next
                    End If
                End If
            End If

        Catch ex As Exception

        End Try
        ' Assigned after the Try, so an exception partway through still leaves AddCnt equal to the
        ' number of letters actually stored.
        AddCnt = AddCntwk

        'DelLetter
        Dim DelCntwk As Integer
        ' Works the same way as the AddLetter block: DelLetter is packed from index 1 and DelCnt
        ' ends as the count of non-empty entries read.
        DelCntwk = 0
        DelCnt = 0
        Try
            RegWk = GetReg(RegKey, RegDelCnt)
            If RegWk <> "" Then
                If IsNumeric(RegWk) = True Then

                    DelCnt = Integer.Parse(RegWk)
                    If DelCnt > 0 Then
                        ReDim DelLetter(DelCnt)
                        DelCntwk = 0

                        Dim ii As Integer

                        For ii = 1 To DelCnt

                            RegWk = GetReg(RegKey, RegDelLetter & ii.ToString())

                            If RegWk <> "" Then
                                DelCntwk = DelCntwk + 1
                                DelLetter(DelCntwk) = RegWk
                            End If
                        Next
                    End If
                End If
            End If

        Catch ex As Exception

        End Try
        DelCnt = DelCntwk


        ListCnt = 0

        'リストの読み込み
        ListLoadFlag = False


        'リスト情報の復元
        ServerMtx.WaitOne()
        ' With no cached file the list is requested from the server, and TBLRequest also writes
        ' the cache. Otherwise the cached text is used without contacting the server.
        If System.IO.File.Exists(ListInfoFilePath) = False Then

            TBLRequest()

        Else
            SaveData = My.Computer.FileSystem.ReadAllText(ListInfoFilePath)

            ListLoadFlag = True
        End If
        ServerMtx.ReleaseMutex()

        ' ListLoadFlag stays False only when there was no cache and the server reply began with
        ' neither "OK" nor "EX"; in that case no table is built.
        If ListLoadFlag = True Then
            TBLMtx.WaitOne()
            MakeListTbl()
            TBLMtx.ReleaseMutex()

        End If

        Sub1Path = IO.Path.Combine(ApPath, "susSub1.exe")
        ' Starts susSub1.exe only if it is not already running.
        ProcessFork(True, Sub1Path, "susSub1.exe")
        MsgCnt = 0
        WatchFlag = True
        ' Application.Run blocks until the form closes, and End then terminates the whole process.
        Dim fw As New frmWatcher()

        ' Formを実行する 
        Application.Run(fw)
        End

    End Sub

    ''' <summary>
    ''' Asks the server for the list with JobId "0". It then acts on the reply prefix in
    ''' ReceiveData, which SendServerReq fills through the agent thread.
    ''' </summary>
    Public Sub TBLRequest()

        LogFmt.JobId = "0"
        LogFmt.wDate = Now
        LogFmt.UserName = UserName
        LogFmt.MachineName = MachineName

        '送信処理
        SendServerReq(LogFmt)

        If Mid$(ReceiveData, 1, 2) = "OK" Then
            If Len(ReceiveData) >= 4 Then
                ListLoadFlag = True
                ' Text from position 4 onward is kept, skipping the two-letter "OK" and the one
                ' separator character after it. A reply of exactly "OK" or "OK" plus one character
                ' counts as an empty list.
                SaveData = Mid$(ReceiveData, 4)
                If System.IO.File.Exists(ListInfoFilePath) = True Then
                    System.IO.File.Delete(ListInfoFilePath)
                End If
                ' The old file is deleted first, so this append always produces a file holding
                ' only the new reply.
                My.Computer.FileSystem.WriteAllText(ListInfoFilePath, SaveData, True)
            Else
                If System.IO.File.Exists(ListInfoFilePath) = True Then
                    System.IO.File.Delete(ListInfoFilePath)
                End If
                ListLoadFlag = True
                SaveData = ""
            End If
        ElseIf Mid$(ReceiveData, 1, 2) = "EX" Then

            ' On "EX" the cache is removed, so the next start must ask the server again.
            If System.IO.File.Exists(ListInfoFilePath) = True Then
                System.IO.File.Delete(ListInfoFilePath)
            End If

            If ReqEx = False Then

                ' Stops the helper process before ending, so no susSub1.exe is left running after
                ' this program exits.
                ProcessFork(False, Sub1Path, "susSub1.exe")
                End
            Else
                ReqExResult = True
            End If

        End If

    End Sub

    ''' <summary>
    ''' Turns SaveData into the 1-based ListTbl. Each CRLF-separated line becomes one entry, so text
    ''' ending in CRLF adds a final entry with all fields empty.
    ''' </summary>
    Public Sub MakeListTbl()
        Dim lc As Integer

        If SaveData <> "" Then
            SaveDatawk = Split(SaveData, vbCrLf)
            ListCnt = SaveDatawk.Length
            If ListCnt > 0 Then
                ReDim ListTbl(ListCnt)
                For lc = 1 To ListCnt
                    Listwk = Split(SaveDatawk(lc - 1), Constants.vbTab)
                    ' A line with fewer than four tab fields is padded with empty strings, so the
                    ' four field reads below never go out of range.
                    If Listwk.Length < 4 Then
                        Dim n As Integer = Listwk.Length
                        ReDim Preserve Listwk(3)
                        Dim i As Integer
                        For i = n To 3
                            Listwk(i) = ""
                        Next i

                    End If
                    ' Fields 0, 2 and 3 pass through Encode with Sw False, while the owner field
                    ' is stored as read.
                    Encode(Listwk(0), ListTbl(lc).Sno, False)
                    ListTbl(lc).Owner = Listwk(1)
                    Encode(Listwk(2), ListTbl(lc).Uname, False)
                    Encode(Listwk(3), ListTbl(lc).Mname, False)

                Next
            End If
        Else
            ListCnt = 0

        End If


    End Sub
    'Encode Sw-> True ange  false:hen 
    Private Sub Encode(ByRef InNo As String,
                                  ByRef OutNo As String,
                                  ByVal Sw As Boolean)
        ' Code1 and Code2 are parallel tables. A character found at index j in one table is
        ' replaced by the character at the same index in the other.
        Dim Code1(62 - 1) As String
        Dim Code2(62 - 1) As String

        Dim i As Integer
        Dim TknLen As Integer
        Dim Tkn As String
        Dim j As Integer
        Dim fg As Boolean

        Code1(0) = "A"
        Code1(1) = "B"
        Code1(2) = "C"
        Code1(3) = "D"
        Code1(4) = "E"
        Code1(5) = "F"
        Code1(6) = "G"
        Code1(7) = "H"
        Code1(8) = "I"
        Code1(9) = "J"
        Code1(10) = "K"
        Code1(11) = "L"
        Code1(12) = "M"
        Code1(13) = "N"
        Code1(14) = "O"
        Code1(15) = "P"
        Code1(16) = "Q"
        Code1(17) = "R"
        Code1(18) = "S"
        Code1(19) = "T"
        Code1(20) = "U"
        Code1(21) = "V"
        Code1(22) = "W"
        Code1(23) = "X"
        Code1(24) = "Y"
        Code1(25) = "Z"
        Code1(26) = "a"
        Code1(27) = "b"
        Code1(28) = "c"
        Code1(29) = "d"
        Code1(30) = "e"
        Code1(31) = "f"
        Code1(32) = "g"
        Code1(33) = "h"
        Code1(34) = "i"
        Code1(35) = "j"
        Code1(36) = "k"
        Code1(37) = "l"
        Code1(38) = "m"
        Code1(39) = "n"
        Code1(40) = "o"
        Code1(41) = "p"
        Code1(42) = "q"
        Code1(43) = "r"
        Code1(44) = "s"
        Code1(45) = "t"
        Code1(46) = "u"
        Code1(47) = "v"
        Code1(48) = "w"
        Code1(49) = "x"
        Code1(50) = "y"
        Code1(51) = "z"
        Code1(52) = "1"
        Code1(53) = "2"
        Code1(54) = "3"
        Code1(55) = "4"
        Code1(56) = "5"
        Code1(57) = "6"
        Code1(58) = "7"
        Code1(59) = "8"
        Code1(60) = "9"
        Code1(61) = "0"


        Code2(0) = "y"
        Code2(1) = "D"
        Code2(2) = "n"
        Code2(3) = "o"
        Code2(4) = "6"
        Code2(5) = "7"
        Code2(6) = "A"
        Code2(7) = "s"
        Code2(8) = "t"
        Code2(9) = "B"
        Code2(10) = "C"
        Code2(11) = "x"
        Code2(12) = "I"
        Code2(13) = "j"
        Code2(14) = "k"
        Code2(15) = "N"
        Code2(16) = "O"
        Code2(17) = "V"
        Code2(18) = "2"
        Code2(19) = "3"
        Code2(20) = "W"
        Code2(21) = "X"
        Code2(22) = "Y"
        Code2(23) = "Z"
        Code2(24) = "P"
        Code2(25) = "S"
        Code2(26) = "f"
        Code2(27) = "E"
        Code2(28) = "F"
        Code2(29) = "c"
        Code2(30) = "d"
        Code2(31) = "e"
        Code2(32) = "G"
        Code2(33) = "H"
        Code2(34) = "g"
        Code2(35) = "h"
        Code2(36) = "i"
        Code2(37) = "l"
        Code2(38) = "m"
        Code2(39) = "0"
        Code2(40) = "9"
        Code2(41) = "p"
        Code2(42) = "J"
        Code2(43) = "K"
        Code2(44) = "q"
        Code2(45) = "r"
        Code2(46) = "u"
        Code2(47) = "v"
        Code2(48) = "w"
        Code2(49) = "z"
        Code2(50) = "L"
        Code2(51) = "M"
        Code2(52) = "U"
        Code2(53) = "a"
        Code2(54) = "b"
        Code2(55) = "T"
        Code2(56) = "1"
        Code2(57) = "4"
        Code2(58) = "Q"
        Code2(59) = "R"
        Code2(60) = "5"
        Code2(61) = "8"

        ' Each input character is searched in Code1 when Sw is True and in Code2 when False. The
        ' output gets the partner character, or the original character when it is in neither table
        ' (a tab or hyphen, for example). Empty input gives empty output.
        OutNo = ""

        TknLen = Len(InNo)
        If TknLen > 0 Then
            For i = 1 To TknLen
                fg = False
                Tkn = Mid$(InNo, i, 1)
                For j = 0 To 62 - 1
                    If Sw = True Then
                        If Tkn = Code1(j) Then
                            OutNo = OutNo & Code2(j)
                            fg = True
                            Exit For
                        End If

                    Else
                        If Tkn = Code2(j) Then
                            OutNo = OutNo & Code1(j)
                            fg = True
                            Exit For
                        End If
                    End If
                Next
                If fg = False Then
                    OutNo = OutNo & Tkn
                End If
            Next
        End If
    End Sub


    ''' <summary>
    ''' Appends the new record to the work file, reads back every queued record and sends them in
    ''' order. It stops at the first failure and rewrites the work file with the unsent records.
    ''' </summary>
    Public Sub SendServer(ByVal LogFmtWk As LogFmt_STR)
        Dim wkstr As String
        Dim ii As Integer
        Dim ilm As Integer
        Dim j As Integer
        Dim kk As String
        Dim ParseString As Microsoft.VisualBasic.FileIO.TextFieldParser
        Dim ParseArray() As String


        ProceedFlag = True

        ' The EndRequest registry value is read on every call, so setting it to "1" stops sends
        ' without a restart.
        If UninstallFlag = False Then
            If EndFlag = True Then
                ProceedFlag = False
            ElseIf GetReg(RegKey, EndRequest) = "1" Then
                ProceedFlag = False
            End If

        End If

        If ProceedFlag = True Then
            Try

                ' Fileの追記
                ' Valueの代入 
                wkstr = LogFmtWk.JobId & vbTab & LogFmtWk.wDate.ToString & vbTab & LogFmtWk.UserName & vbTab & LogFmtWk.MachineName

                'ファイルの書き込み 
                My.Computer.FileSystem.WriteAllText(WorkFilePath, wkstr & vbCrLf, True)

                'File Read
                ilm = 0
                ' The whole work file is parsed with tabs as separators, including records left
                ' over from earlier failed sends.
                ParseString = New Microsoft.VisualBasic.FileIO.TextFieldParser _
                                     (WorkFilePath)
                Using ParseString
                    With ParseString
                        .TextFieldType = FileIO.FieldType.Delimited
                        .SetDelimiters(vbTab)
                        Do While (Not ParseString.EndOfData)
                            Try

                                ParseArray = ParseString.ReadFields()
                                ii = 0

                                ' LogWk is 1-based: fields 1 to 4 are JobId, date, user and
                                ' machine. It grows when a line has more than four fields, and
                                ' only the first four are used.
                                ReDim LogWk(4)
                                For Each kk In ParseArray
                                    ii = ii + 1
                                    If ii > 4 Then
                                        ReDim Preserve LogWk(ii)
                                    End If
                                    LogWk(ii) = kk
                                Next
                            Catch

                            End Try

                            ' A line whose date can't be read is left out, and the lines after it
                            ' are still read and sent.
                            If Date.TryParse(LogWk(2), Nothing) = False Then Continue Do
                            ilm = ilm + 1
                            ReDim Preserve LogFmtTbl(ilm)
                            With LogFmtTbl(ilm)
                                .JobId = LogWk(1)
                                .wDate = Date.Parse(LogWk(2))
                                .UserName = LogWk(3)
                                .MachineName = LogWk(4)
                            End With
                            ' UserName and MachineName are cut to 32 Shift_JIS bytes through MidB,
                            ' so two-byte characters count twice against the limit.
                            If LenB(LogFmtTbl(ilm).UserName) > 32 Then
                                LogFmtTbl(ilm).UserName = MidB(LogFmtTbl(ilm).UserName, 1, 32)
                            End If
                            If LenB(LogFmtTbl(ilm).MachineName) > 32 Then
                                LogFmtTbl(ilm).MachineName = MidB(LogFmtTbl(ilm).MachineName, 1, 32)
                            End If

                        Loop

                    End With
                End Using
            Catch ex As Exception

            End Try



            For j = 1 To ilm
                ii = j
                ClientParam = LogFmtTbl(j).JobId & vbTab &
                    LogFmtTbl(j).wDate & vbTab &
                    LogFmtTbl(j).UserName & vbTab &
                    LogFmtTbl(j).MachineName

                ' Each record goes through its own agent thread and Join blocks until that thread
                ' ends. SendResult, which the agent sets, is therefore final when it is read
                ' below.
                SendResult = False
                Dim AgentThd As Threading.Thread
                AgentThd = New Threading.Thread( _
                    New ThreadStart(AddressOf susAgentThread.AgentThread))
                AgentThd.IsBackground = True
                AgentThd.Start()
                AgentThd.Join()
                AgentThd = Nothing
                ' ii keeps the index of the record that failed, and every record from ii onward is
                ' rewritten to the queue.
                If SendResult = False Then
                    Exit For
                End If
            Next
            If SendResult = True Then
                ' ファイルの削除 
                System.IO.File.Delete(WorkFilePath)

            Else
                ' On failure the file is rebuilt from LogFmtTbl. For example, with five queued
                ' records and a failure on the third, the new file holds records 3, 4 and 5.
                Try
                    System.IO.File.Delete(WorkFilePath)
                Catch ex As Exception

                End Try
                For j = ii To ilm
                    ClientParam = LogFmtTbl(j).JobId & vbTab &
                        LogFmtTbl(j).wDate.ToString & vbTab &
                        LogFmtTbl(j).UserName & vbTab &
                        LogFmtTbl(j).MachineName

                    '書き込み
                    My.Computer.FileSystem.WriteAllText(WorkFilePath, ClientParam & vbCrLf, True)

                Next
            End If

        End If

        ' ProceedFlag is cleared on both paths, so it is True only while a send is in progress.
        ProceedFlag = False

    End Sub

    ''' <summary>
    ''' Sends one record without queuing. The agent thread leaves the reply in shared fields such as
    ''' ReceiveData, and SendResult is not checked here.
    ''' </summary>
    Public Sub SendServerReq(ByVal LogFmtWk As LogFmt_STR)

        ProceedFlag = True

        If UninstallFlag = False Then
            If EndFlag = True Then
                ProceedFlag = False
            ElseIf GetReg(RegKey, EndRequest) = "1" Then
                ProceedFlag = False
            End If

        End If

        ' When the gate is closed nothing is sent, so ReceiveData keeps whatever value it had
        ' before the call.
        If ProceedFlag = True Then

            ClientParam = LogFmtWk.JobId & vbTab &
                LogFmtWk.wDate & vbTab &
                LogFmtWk.UserName & vbTab &
                LogFmtWk.MachineName

            SendResult = False
            Dim AgentThd As Threading.Thread
            AgentThd = New Threading.Thread( _
                New ThreadStart(AddressOf susAgentThread.AgentThread))
            AgentThd.IsBackground = True
            AgentThd.Start()
            AgentThd.Join()
            AgentThd = Nothing
        End If

        ProceedFlag = False

    End Sub

    ''' <summary>
    ''' Finds a running process whose name equals myName without its last four characters. For
    ''' "susSub1.exe" with length 11, this compares against "susSub1". It stops at the first match
    ''' and sets ProcessID to that process's Id.
    ''' </summary>
    Public Function ProcessAliveCheck(ByRef myName As String,
                            ByVal ExeLength As Integer,
                            ByRef ProcessID As Integer) As Boolean

        Dim ps As System.Diagnostics.Process()
        Dim p As Process

        ps = Process.GetProcesses
        ProcessAliveCheck = False
        For Each p In ps
            If MonoProcess.ProcessName(p) = Mid$(myName, 1, ExeLength - 4) Then
                ProcessID = p.Id
                ProcessAliveCheck = True
                Exit For
            End If

        Next

    End Function


    ''' <summary>
    ''' Does the same as SendServer but adds no new record, so it only retries records already in
    ''' the work file.
    ''' </summary>
    Public Sub SendServerY()
        Dim ii As Integer
        Dim ilm As Integer
        Dim j As Integer
        Dim kk As String
        Dim ParseString As Microsoft.VisualBasic.FileIO.TextFieldParser
        Dim ParseArray() As String


        ProceedFlag = True

        If UninstallFlag = False Then
            If EndFlag = True Then
                ProceedFlag = False
            ElseIf GetReg(RegKey, EndRequest) = "1" Then
                ProceedFlag = False
            End If

        End If

        ' A missing work file makes the parser constructor throw, which the Catch absorbs. No
        ' records are then loaded and the send loop does not run.
        If ProceedFlag = True Then

            Try

                'File Read
                ilm = 0
                ParseString = New Microsoft.VisualBasic.FileIO.TextFieldParser _
                                     (WorkFilePath)
                Using ParseString
                    With ParseString
                        .TextFieldType = FileIO.FieldType.Delimited
                        .SetDelimiters(vbTab)
                        Do While (Not ParseString.EndOfData)
                            Try

                                ParseArray = ParseString.ReadFields()
                                ii = 0

                                ReDim LogWk(4)
                                For Each kk In ParseArray
                                    ii = ii + 1
                                    If ii > 4 Then
                                        ReDim Preserve LogWk(ii)
                                    End If
                                    LogWk(ii) = kk
                                Next
                            Catch

                            End Try

                            If Date.TryParse(LogWk(2), Nothing) = False Then Continue Do
                            ilm = ilm + 1
                            ReDim Preserve LogFmtTbl(ilm)
                            With LogFmtTbl(ilm)
                                .JobId = LogWk(1)
                                .wDate = Date.Parse(LogWk(2))
                                .UserName = LogWk(3)
                                .MachineName = LogWk(4)
                            End With
                            If LenB(LogFmtTbl(ilm).UserName) > 32 Then
                                LogFmtTbl(ilm).UserName = MidB(LogFmtTbl(ilm).UserName, 1, 32)
                            End If
                            If LenB(LogFmtTbl(ilm).MachineName) > 32 Then
                                LogFmtTbl(ilm).MachineName = MidB(LogFmtTbl(ilm).MachineName, 1, 32)
                            End If

                        Loop

                    End With
                End Using
            Catch ex As Exception

            End Try



            For j = 1 To ilm
                ii = j
                ClientParam = LogFmtTbl(j).JobId & vbTab &
                    LogFmtTbl(j).wDate & vbTab &
                    LogFmtTbl(j).UserName & vbTab &
                    LogFmtTbl(j).MachineName

                SendResult = False
                Dim AgentThd As Threading.Thread
                AgentThd = New Threading.Thread( _
                    New ThreadStart(AddressOf susAgentThread.AgentThread))
                AgentThd.IsBackground = True
                AgentThd.Start()
                AgentThd.Join()
                AgentThd = Nothing
                If SendResult = False Then
                    Exit For
                End If
            Next
            ' Matches SendServer: the queue is deleted when all sends succeed, and otherwise it is
            ' rebuilt from the failed record onward.
            If SendResult = True Then
                ' ファイルの削除 
                System.IO.File.Delete(WorkFilePath)

            Else
                Try
                    System.IO.File.Delete(WorkFilePath)
                Catch ex As Exception

                End Try
                For j = ii To ilm
                    ClientParam = LogFmtTbl(j).JobId & vbTab &
                        LogFmtTbl(j).wDate.ToString & vbTab &
                        LogFmtTbl(j).UserName & vbTab &
                        LogFmtTbl(j).MachineName

                    '書き込み
                    My.Computer.FileSystem.WriteAllText(WorkFilePath, ClientParam & vbCrLf, True)

                Next
            End If

        End If

        ProceedFlag = False

    End Sub
    
    ''' <summary>
    ''' Fork True makes sure ExeName is running by starting Dvn, and Fork False makes sure it is
    ''' stopped by killing the process that was found. Nothing happens when the process is already
    ''' in the wanted state.
    ''' </summary>
    Public Sub ProcessFork(ByVal Fork As Boolean, ByVal Dvn As String, ByVal ExeName As String)
        Dim ProcessID As Integer
        Dim i As Integer

        If ProcessAliveCheck(ExeName, ExeName.Length, ProcessID) <> Fork Then
            If Fork = True Then
                Process.Start(Dvn)
            Else
                'kill
                On Error GoTo L0
                ' A failed lookup or kill jumps to L0, so the method still waits below instead of
                ' raising an error.
                Dim myProcess As Process
                myProcess = System.Diagnostics.Process.GetProcessById(ProcessID)
                myProcess.Kill()
            End If
L0:
            ' Polls up to 10 times at 100 ms intervals, about one second in total, until the
            ' process state matches Fork. After that it returns whether or not the state matches.
            For i = 1 To 10
                If ProcessAliveCheck(ExeName, ExeName.Length, ProcessID) = Fork Then
                    Exit For
                End If
                System.Threading.Thread.Sleep(100)
            Next
        End If


    End Sub

    ''' <summary>
    ''' Returns a substring measured in Shift_JIS bytes, with Start 1-based. A Length of 0, or one
    ''' beyond the remaining bytes, takes everything from Start to the end.
    ''' </summary>
    Function MidB(ByVal str As String,
           ByVal Start As Integer,
           Optional ByVal Length As Integer = 0) As String

        Dim Bytes As Byte()
        Dim SubStr As String
        If str = "" Then
            Return ""
        End If
        ' Counts the bytes from Start to the end, so that Length can be clamped before the copy.
        Dim LenB As Integer = System.Text.Encoding.GetEncoding("Shift_JIS") _
                                .GetByteCount(str) - Start + 1
        If Length = 0 OrElse Length > LenB Then
            Length = LenB
        End If

        Dim enc As System.Text.Encoding = _
                    System.Text.Encoding.GetEncoding("Shift-JIS")
        Bytes = New Byte(Length - 1) {}
        ' Copies the raw bytes and decodes them. When the cut splits a two-byte character, the
        ' decoded text can end in an extra character.
        Array.Copy(enc.GetBytes(str), Start - 1, Bytes, 0, Length)
        SubStr = enc.GetString(Bytes)
        '---文字が途中で終わった場合、-1 する

        LenB = System.Text.Encoding.GetEncoding("Shift_JIS") _
                                .GetByteCount(SubStr) - Start + 1

        If Asc(Right(SubStr, 1)) = 0 Then
            Return SubStr.Substring(0, SubStr.Length - 1)
        Else


            ' Re-encoding shows whether the decoded text grew by one byte. For example, with Start
            ' 1 and Length 32, a result that counts 33 bytes gives LenB 33, which equals Length
            ' plus 1, so the last character is dropped.
            If Length = LenB - 1 Then
                Return SubStr.Substring(0, SubStr.Length - 1)
            Else
                Return SubStr
            End If
        End If
    End Function
    ''' <summary>
    ''' Counts bytes in Shift_JIS, where ASCII characters take one byte and full-width characters
    ''' take two. For example, "ABC" gives 3.
    ''' </summary>
    Function LenB(ByVal strValue As String) As Integer

        Return System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(strValue)

    End Function
End Module
