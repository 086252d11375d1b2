' Limits removable drives to a permitted list. A hidden tray form scans the drives on each tmWatch
' tick, looks up each candidate's volume serial number through WMI and ejects any drive that no
' ListTbl entry admits. Load starts two background threads: one refreshes that list and uploads a
' pending work file, and the other shows queued eject messages. tmAlive relaunches susSub1.exe
' when it stays absent, and tmEndReq and tmEnd carry out a registry end request. ServerMtx
' serializes server calls, TBLMtx guards the list and MsgMtx guards the message queue.
Imports System.Runtime.InteropServices
Imports System.IO
Imports System.Management

Public Class frmWatcher

    ''' <summary>
    ''' Only LockVolume uses these two values, to derive its pause between lock attempts.
    ''' </summary>
    Private Const LOCK_TIMEOUT As Integer = 10000       '  タイムアウト（ミリ秒）
    Private Const LOCK_RETRIES As Integer = 20          '  許容再試行回数

    ''' <summary>
    ''' These are the values GetDriveType returns. tmWatch_Tick compares only against
    ''' DRIVE_REMOVABLE, so fixed, network and CD drives are never checked or ejected.
    ''' </summary>
    Private Enum DRIVETYPE As Integer
        DRIVE_UNKNOWN = 0 '  このドライブの種類はわかりません。 
        DRIVE_NO_ROOT_DIR = 1 '  このパスは正しくありません。(ディレクトリがない) 
        DRIVE_REMOVABLE = 2 '  リムーバブルドライブです。 
        DRIVE_FIXED = 3 '  固定されたドライブです。 
        DRIVE_REMOTE = 4 '  リモート(ネットワークのような)ドライブです。 
        DRIVE_CDROM = 5 '  CDROM ドライブです。 
        DRIVE_RAMDISK = 6 '  RAMディスクです。 
    End Enum

    '  Win32定数
    Private Const GENERIC_READ As Integer = &H80000000
    Private Const GENERIC_WRITE As Integer = &H40000000
    Private Const OPEN_EXISTING As Integer = 3
    Private Const FILE_SHARE_READ As Integer = &H1
    Private Const FILE_SHARE_WRITE As Integer = &H2
    Private Const INVALID_HANDLE_VALUE As Integer = -1

    '  DeviceIoControl()に対するコマンド
    Private Const FSCTL_LOCK_VOLUME As Integer = &H90018
    Private Const FSCTL_DISMOUNT_VOLUME As Integer = &H90020
    Private Const IOCTL_STORAGE_MEDIA_REMOVAL As Integer = &H2D4804
    Private Const IOCTL_STORAGE_EJECT_MEDIA As Integer = &H2D4808
    Private Const IOCTL_STORAGE_LOAD_MEDIA As Integer = &H2D480C

    '  DeviceIoControl()に渡す構造体
    Private Structure PREVENT_MEDIA_REMOVAL
        ''' <summary>
        ''' PreventRemovalOfVolume copies this into an unmanaged buffer sized by Marshal.SizeOf.
        ''' False asks the device to drop its removal lock before the eject.
        ''' </summary>
        Public PreventMediaRemoval As Boolean
    End Structure

    '  Win32 API
    Private Declare Auto Function DeviceIoControl Lib "kernel32" (ByVal hDevice As IntPtr, ByVal dwIoControlCode As Integer, ByVal lpInBuffer As IntPtr, ByVal nInBufferSize As Integer, ByVal lpOutBuffer As IntPtr, ByVal nOutBufferSize As Integer, ByRef lpBytesReturned As Integer, ByVal lpOverlapped As IntPtr) As Boolean
    Private Declare Unicode Function CreateFile Lib "kernel32" Alias "CreateFileW" (ByVal lpFileName As String, ByVal dwDesiredAccess As Integer, ByVal dwShareMode As Integer, ByVal lpSecurityAttributes As IntPtr, ByVal dwCreationDisposition As Integer, ByVal dwFlagsAndAttributes As Integer, ByVal hTemplateFile As IntPtr) As IntPtr
    Declare Function CloseHandle Lib "kernel32" (ByVal hObject As IntPtr) As Boolean
    '  「GetDriveType」という関数を外部呼び出し
    <DllImport("KERNEL32.DLL", CharSet:=CharSet.Auto)>
    Private Shared Function GetDriveType(<MarshalAs(UnmanagedType.LPTStr)> ByVal nDrive As String) As Int32
    End Function

    Dim TaskIcon As New NotifyIcon
    Dim watcher() As System.IO.FileSystemWatcher = Nothing

    '   フォームがロードされた時
    Private Sub frmWatcher_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Visible = False      '   フォームを非表示にする
        TaskIcon.Icon = Icon    '   プロパティIconに格納してあるアイコンを使う
        TaskIcon.ContextMenuStrip = CMS '  コンテキストメニューを使用
        TaskIcon.Visible = True '   タスクトレイに表示
        ' Under Mono the icon's finalizer, run at End, waits for an X event that no message loop
        ' delivers any more, or fails on the closed X connection: the process hangs or crashes.
        ' The icon goes with the process.
        GC.SuppressFinalize(TaskIcon)

        ' EndIntvl is in seconds: EndIntvl = 5 gives both timers 5000 ms, and tmAlive's relaunch
        ' delay is counted in these ticks.
        tmAlive.Interval = EndIntvl * 1000  '   susSub1.exe監視処理 
        tmEndReq.Interval = EndIntvl * 1000 '   終了要求を監視する
        Sub1EndFlag = False         '   susSub1.exe終了フラグ

        ' Both threads are background threads, so their endless loops do not keep the process
        ' alive. The first list request runs at once rather than after one ReqIntvl.
        Dim SendTh As New System.Threading.Thread(AddressOf tmSendThread)
        SendTh.IsBackground = True
        SendTh.Start()

        ' Message boxes are shown on this thread, so a modal dialog never stalls the drive scan on
        ' the UI thread.
        Dim MsgTh As New System.Threading.Thread(AddressOf MsgThread)
        MsgTh.IsBackground = True
        MsgTh.Start()

        tmEndReq.Enabled = True     '   タイマー起動
        tmAlive.Enabled = True      '   タイマー起動
        tmWatch.Enabled = True      '   タイマー起動

    End Sub

    ''' <summary>
    ''' A registry value of "1" runs the shutdown sequence once: the timer stops, LogDSFmt with
    ''' JobId "3" goes to SendServer, EndFlag blocks further list requests and relaunches, and the
    ''' value is reset to "0" so the request is consumed. tmEnd performs the exit.
    ''' </summary>
    Private Sub tmEndReq_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmEndReq.Tick
        If GetReg(RegKey, EndRequest) = "1" Then
            tmEndReq.Enabled = False
            WkNow = Now
            LogDSFmt.JobId = "3"
            LogDSFmt.wDate = Now
            LogDSFmt.UserName = UserName
            LogDSFmt.MachineName = MachineName
            UninstallFlag = True
            ' ServerMtx keeps this send from overlapping the send thread's requests and uploads or
            ' the menu request.
            ServerMtx.WaitOne()
            SendServer(LogDSFmt)
            ServerMtx.ReleaseMutex()
            UninstallFlag = False
            EndFlag = True      '  終了フラグセット
            SetReg(RegKey, EndRequest, "0")
            tmEnd.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' End terminates the process at once. Once EndFlag is set, the exit waits tick by tick for as
    ''' long as ProceedFlag stays True.
    ''' </summary>
    Private Sub tmEnd_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmEnd.Tick
        If EndFlag And Not ProceedFlag Then
            End
        End If
    End Sub

    ''' <summary>
    ''' Watches susSub1.exe in two phases. A tick that finds it absent sets Sub1EndFlag and stamps
    ''' LogDSSFmt with the detection time. Later ticks count up to KickLoop and then check again,
    ''' and the log is sent and the process relaunched only if it is still absent. For example,
    ''' EndIntvl = 5 and KickLoop = 3 recheck 15 s later. Both the flag and the counter are then
    ''' reset.
    ''' </summary>
    Private Sub tmAlive_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmAlive.Tick
        Dim p As Integer
        Dim ProcessName As String
        '  終了要求(シャットダウンは除く)
        If EndFlag Then Exit Sub '  終了要求
        '  起動要求
        If Sub1EndFlag Then         '  終了から生きているへの確認
            Sub1LoopCnt += 1
            If Sub1LoopCnt >= KickLoop Then
                ProcessName = "susSub1.exe"
                If Not ProcessAliveCheck(ProcessName, ProcessName.Length, p) Then   '  終了から生きているへの確認
                    Sub1LoopCnt = 0
                    tmAlive.Enabled = False
                    ServerMtx.WaitOne()
                    SendServer(LogDSSFmt)
                    ServerMtx.ReleaseMutex()
                    tmAlive.Enabled = True
                    If Not EndFlag Then
                        ProcessFork(True, Sub1Path, "susSub1.exe")
                    End If
                End If
                Sub1EndFlag = False
                Sub1LoopCnt = 0
            End If
        Else        '   生きているから終了フラグセット
            ProcessName = "susSub1.exe"
            If Not ProcessAliveCheck(ProcessName, ProcessName.Length, p) Then
                Sub1EndFlag = True
                Sub1LoopCnt = 0
                LogDSSFmt.JobId = "1"
                LogDSSFmt.wDate = Now
                LogDSSFmt.UserName = UserName
                LogDSSFmt.MachineName = MachineName
            End If
        End If

    End Sub


    '   サーバー送信スレッド
    Private Sub tmSendThread()
        ' ListLoadFlag is cleared before TBLRequest, so only a load during this pass triggers
        ' MakeListTbl. MakeListTbl runs under TBLMtx, so tmWatch never copies a half-built table.
        ' A pending WorkFilePath file is uploaded even after EndFlag is set.
        While True
            '  要求コマンド処理
            If Not EndFlag Then
                ServerMtx.WaitOne()
                ListLoadFlag = False
                TBLRequest()
                ServerMtx.ReleaseMutex()
                If ListLoadFlag Then
                    TBLMtx.WaitOne()
                    MakeListTbl()
                    TBLMtx.ReleaseMutex()
                End If
            End If

            '   クライアント送信ファイルがあれば送信
            ServerMtx.WaitOne()
            If System.IO.File.Exists(WorkFilePath) Then
                SendServerY()
            End If
            ServerMtx.ReleaseMutex()

            ' ReqIntvl is in minutes: ReqIntvl = 10 sleeps 600000 ms.
            System.Threading.Thread.Sleep(ReqIntvl * 60 * 1000)              '  要求間隔（分）スリープ
        End While
    End Sub

    '   USBリストをサーバーに要求
    Private Sub mnuReq_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuReq.Click
        If EndFlag Then Exit Sub
        ServerMtx.WaitOne()
        ListLoadFlag = False
        ReqEx = True
        TBLRequest()
        ReqEx = False
        If ReqExResult Then
            MsgBox("試用期間が切れていますので終了します。", , "susWatcher")
            ProcessFork(False, Sub1Path, "susSub1.exe")
            End
        End If
        ServerMtx.ReleaseMutex()
        If ListLoadFlag Then
            TBLMtx.WaitOne()
            MakeListTbl()
            TBLMtx.ReleaseMutex()
            MsgBox("USBリストを読み込みました。", , "susWatcher")
        Else
            MsgBox("USBリストを読み込みませんでした。", , "susWatcher")
        End If
    End Sub

    ''' <summary>
    ''' tmWatch is disabled only around each eject. The outer Catch swallows every error, so a bad
    ''' drive ends the current scan but never stops the timer.
    ''' </summary>
    Private Sub tmWatch_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmWatch.Tick
        Dim d As Integer    '  ドライブ番号
        Dim ai As Integer
        Dim di As Integer
        Dim Adds As Boolean
        Dim Dels As Boolean
        Dim Drvs As String
        Dim i As Integer
        Dim lc As Integer
        Dim L() As DataArea.ListFmt_STR
        Dim Fnd As Boolean

        Try
            ' Copying ListTbl into L lets the long scan run without holding TBLMtx. The tables are
            ' 1-based, and ReDim L(lc) leaves index 0 unused. With ListCnt 0, lc stays 0, the
            ' lookup is skipped, and every checked drive is ejected.
            TBLMtx.WaitOne()
            lc = ListCnt
            If ListCnt > 0 Then
                ReDim L(lc)                 '  配列要素は0に初期化
                For i = 1 To lc
                    L(i) = ListTbl(i)
                Next
            End If
            TBLMtx.ReleaseMutex()

            ' The drive tables are rebuilt each tick, one slot per drive and also 1-based. Names
            ' have the form "E:\", which the letter comparisons below expect.
            DriveCnt = 0
            '  ドライブの種類、シリアル番号の取得
            For Each Drvs In System.IO.Directory.GetLogicalDrives()
                DriveCnt += 1
                '  要素数を変更
                ReDim Preserve DriveLetter(DriveCnt)
                ReDim Preserve DriveKind(DriveCnt)
                ReDim Preserve SerNo(DriveCnt)
                '  ドライブレターの取得
                DriveLetter(DriveCnt) = Drvs
                '  ドライブの種類の取得
                DriveKind(DriveCnt) = GetDriveType(Drvs)
            Next

            For d = 1 To DriveCnt               '   リムーバブルドライブの検索
                If DriveKind(d) = DRIVETYPE.DRIVE_REMOVABLE Then
                    Adds = False                            '  追加フラグ

                    ' Removable A:\ and B:\ are checked only when listed in AddLetter, and every
                    ' other removable drive always is; DelLetter then exempts letters. For
                    ' example, E:\ is checked while DelLetter is empty.
                    If UCase(DriveLetter(d)) = UCase("A:\") _
                        Or UCase(DriveLetter(d)) = UCase("B:\") Then
                        '  AとBは追加ドライブを参照
                        If AddCnt > 0 Then
                            For ai = 1 To AddCnt
                                If UCase(DriveLetter(d)) = UCase(AddLetter(ai)) Then
                                    Adds = True
                                    Exit For
                                End If
                            Next
                        End If
                    Else
                        Adds = True
                    End If

                    If Adds Then                            '  追加リストと一致
                        Dels = False                        '  削除フラグ
                        If DelCnt > 0 Then                  '  削除リストがあれば
                            For di = 1 To DelCnt
                                If UCase(DriveLetter(d)) = UCase(DelLetter(di)) Then
                                    Dels = True
                                    Exit For
                                End If
                            Next
                        End If

                        If Not Dels Then                    '  削除一致でなければ
                            '  シリアル番号の取得
                            SerNo(d) = VolumeSerialNumber(DriveLetter(d))
                            If SerNo(d) <> "" Then
                                Fnd = False
                                ' An entry with a matching serial admits the drive in three cases,
                                ' all compared ignoring case: its user is blank and its machine is
                                ' blank or this one; its machine is blank and its user is blank or
                                ' this one; or both match. For example, Uname "" with Mname "PC1"
                                ' admits any user on PC1 only.
                                If lc > 0 Then
                                    For di = 1 To lc
                                        With L(di)
                                            If .Sno = SerNo(d) Then
                                                If .Uname = "" AndAlso (.Mname = "" Or _
                                                    UCase(.Mname) = UCase(MachineName)) Then
                                                    '  ユーザ名空白かつPC名一致
                                                    Fnd = True
                                                    Exit For
                                                End If
                                                If .Mname = "" AndAlso (.Uname = "" Or _
                                                    UCase(.Uname) = UCase(UserName)) Then
                                                    Fnd = True
                                                    Exit For
                                                End If
                                                If UCase(.Uname) = UCase(UserName) And _
                                                    UCase(.Mname) = UCase(MachineName) Then
                                                    Fnd = True
                                                    Exit For
                                                End If
                                            End If
                                        End With
                                    Next
                                End If

                                ' The letter is queued only after Ejectx returns. A drive whose
                                ' open throws gets no message and is retried on a later tick.
                                If Not Fnd Then
                                    tmWatch.Enabled = False
                                    Try
                                        Ejectx(DriveLetter(d))
                                        MsgMtx.WaitOne()
                                        MsgCnt += 1
                                        ReDim Preserve MsgTbl(MsgCnt)
                                        MsgTbl(MsgCnt) = DriveLetter(d)
                                        MsgMtx.ReleaseMutex()
                                    Catch ex As Exception
                                    End Try
                                    tmWatch.Enabled = True
                                End If
                            Else    ' シリアル取得エラーは無条件排除
                                tmWatch.Enabled = False
                                Try
                                    Ejectx(DriveLetter(d))
                                Catch ex As Exception
                                End Try
                                tmWatch.Enabled = True
                            End If
                        End If
                    End If
                End If
            Next
        Catch ex As Exception
        End Try

    End Sub

    '   ドライブレターからドライブのシリアル番号を取得する
    Private Function VolumeSerialNumber(ByVal DrN As String) As String
        Dim SerializedNumber As String
        Dim m As Management.ManagementObject = Nothing
        Dim ct As String
        Dim qs As String
        Dim p As System.Management.PropertyData
        Dim pdc As System.Management.PropertyDataCollection

        Try
            ' Normalizes to the "E:" form WMI uses for DeviceID: "E:\" loses the backslash and "E"
            ' gains a colon. An empty name makes Mid throw. That error, a WMI error, or a null
            ' value failing in ToString all return Nothing through the Catch.
            ct = DrN
            If Mid(ct, Len(ct)) = "\" Then
                ct = Mid(ct, 1, Len(ct) - 1)            '   ¥は削除
            End If
            If Mid(ct, Len(ct)) <> ":" Then             '   ":"は必須なので追加
                ct = ct & ":"
            End If
            ' Builds an object path such as Win32_LogicalDisk.DeviceID="E:" and returns the
            ' VolumeSerialNumber property as text.
            qs = "Win32_LogicalDisk.DeviceID=""" & ct & """"
            m = New System.Management.ManagementObject(qs)

            pdc = m.Properties
            For Each p In pdc
                If p.Name = "VolumeSerialNumber" Then
                    SerializedNumber = p.Value.ToString()
                    Return SerializedNumber
                End If
            Next
            Return Nothing
        Catch ex As Exception
            Return Nothing
        Finally
            If Not m Is Nothing Then m.Dispose()
        End Try

    End Function

    '   ボリュームを開く
    Private Function OpenVolume(ByVal drive As IO.DriveInfo) As IntPtr
        ' Assigning a name such as "E:\" to a Char keeps only "E", which gives the volume path
        ' \\.\E:.
        Dim driveLetter As Char = drive.Name
        Dim nDriveAccess As Integer
        '  必要なアクセス権を求める。

        '  デバイスの種類からアクセス方法を決定
        Select Case drive.DriveType
            Case IO.DriveType.Removable
                nDriveAccess = GENERIC_READ Or GENERIC_WRITE
            Case IO.DriveType.CDRom
                nDriveAccess = GENERIC_READ
            Case Else
                Throw New ArgumentException(String.Format("Cannot eject--'{0}' is not a removable drive.", drive.Name))
        End Select

        Dim filename As String = String.Format("\\.\{0}:", driveLetter)
        Dim securityAttributes As IntPtr
        OpenVolume = CreateFile(filename, nDriveAccess, FILE_SHARE_READ Or FILE_SHARE_WRITE, securityAttributes, OPEN_EXISTING, 0, IntPtr.Zero)
        If OpenVolume = INVALID_HANDLE_VALUE Then
            Throw New IO.IOException("Unable to open volume")
        End If
    End Function

    '   ボリュームをロックする
    Private Function LockVolume(ByVal hVolume As IntPtr) As Boolean
        Dim bytesReturned As UInteger
        ' 10000 / 20 gives 500 ms. After the second failed attempt the function returns False,
        ' having slept about one second in all.
        Dim nMs As UInteger = LOCK_TIMEOUT / LOCK_RETRIES
        For i As Integer = 1 To 2
            If DeviceIoControl(hVolume, FSCTL_LOCK_VOLUME,
                IntPtr.Zero, 0, IntPtr.Zero, 0, bytesReturned, IntPtr.Zero) Then
                Return True
            End If
            Threading.Thread.Sleep(nMs)
        Next i
        Return False
    End Function

    '   ボリュームをダイレクトとアンマウントする
    Private Function DismountVolume(ByVal hVolume As IntPtr) As Boolean
        Dim bytesReturned As UInteger
        Return DeviceIoControl(hVolume, FSCTL_DISMOUNT_VOLUME,
            IntPtr.Zero, 0, IntPtr.Zero, 0, bytesReturned, IntPtr.Zero)
    End Function

    ''' <summary>
    ''' The Finally frees the buffer even when marshalling or the call throws. The result stays
    ''' False unless DeviceIoControl succeeds.
    ''' </summary>
    Private Function PreventRemovalOfVolume(ByVal hVolume As IntPtr, ByVal fPreventRemoval As Boolean) As Boolean
        '  ハンドルに関連付けられたディスクの MEDIA_REMOVAL 設定を切り替えます
        Dim bytesReturned As UInteger
        Dim nInBufferSize As Integer = Marshal.SizeOf(GetType(PREVENT_MEDIA_REMOVAL))
        Dim lpInBuffer As IntPtr
        Dim pmr As PREVENT_MEDIA_REMOVAL
        Dim fResult As Boolean = False

        lpInBuffer = IntPtr.Zero
        Try
            lpInBuffer = Marshal.AllocCoTaskMem(nInBufferSize)        '   必要なメモリにバッファ領域を割り当てます 
            pmr.PreventMediaRemoval = fPreventRemoval
            Marshal.StructureToPtr(pmr, lpInBuffer, False)            '   IntPtr (lpInBuffer Structure) にデータを移動します 
            fResult = DeviceIoControl(hVolume, IOCTL_STORAGE_MEDIA_REMOVAL, _
                lpInBuffer, nInBufferSize, IntPtr.Zero, 0, bytesReturned, IntPtr.Zero)
        Finally
            If lpInBuffer <> IntPtr.Zero Then
                Marshal.FreeCoTaskMem(lpInBuffer)                   '   バッファ領域を解放します 
            End If
        End Try
        Return fResult
    End Function

    '   ボリュームをイジェクトする
    Private Function EjectMedia(ByVal hVolume As IntPtr) As Boolean
        Dim bytesReturned As UInteger
        Return DeviceIoControl(hVolume, IOCTL_STORAGE_EJECT_MEDIA,
            IntPtr.Zero, 0, IntPtr.Zero, 0, bytesReturned, IntPtr.Zero)
    End Function

    '   ボリュームをロードする
    Private Function LoadMedia(ByVal hVolume As IntPtr) As Boolean
        Dim bytesReturned As UInteger
        Return DeviceIoControl(hVolume, IOCTL_STORAGE_LOAD_MEDIA,
            IntPtr.Zero, 0, IntPtr.Zero, 0, bytesReturned, IntPtr.Zero)
    End Function

    ''' <summary>
    ''' Stops at the first failing step, so a failed lock means no dismount or eject. The handle is
    ''' still closed, and a failed close also yields False. Exceptions from DriveInfo or OpenVolume
    ''' propagate.
    ''' </summary>
    Function Eject(ByVal driveName As String) As Boolean

        Dim drive As IO.DriveInfo = New IO.DriveInfo(driveName)
        Eject = False
        Dim success As Boolean = False
        Dim hVolume As IntPtr = OpenVolume(drive) ' 操作するディスクのハンドルを開く
        If LockVolume(hVolume) Then '  ボリュームをロックする
            If DismountVolume(hVolume) Then    '  ボリュームをダイレクトとアンマウントする
                If PreventRemovalOfVolume(hVolume, False) Then
                    If EjectMedia(hVolume) Then
                        success = True     '  ボリュームをイジェクトする
                    End If
                End If
            End If
        End If
        If Not CloseHandle(hVolume) Then
            success = False    ' ハンドルを閉じる
        End If
        Return success
    End Function


    ''' <summary>
    ''' Runs every step and ignores each result, so the eject request is sent even when the lock
    ''' failed. Only exceptions from DriveInfo or OpenVolume reach the caller, and they occur before
    ''' any handle exists.
    ''' </summary>
    Private Sub Ejectx(ByVal driveName As String)
        Dim drive As IO.DriveInfo = New IO.DriveInfo(driveName)
        Dim hVolume As IntPtr = OpenVolume(drive) ' 操作するディスクのハンドルを開く
        LockVolume(hVolume) '  ボリュームをロックする
        DismountVolume(hVolume)    '  ボリュームをダイレクトとアンマウントする
        PreventRemovalOfVolume(hVolume, False)
        EjectMedia(hVolume)     '  ボリュームをイジェクトする
        CloseHandle(hVolume)    ' ハンドルを閉じる
    End Sub

    ''' <summary>
    ''' Takes the oldest letter from MsgTbl(1), shifts the rest down and shrinks the array, all
    ''' under MsgMtx. For example, with E:\ and F:\ queued, E:\ is shown and F:\ moves to index 1.
    ''' The mutex is released before MsgBox, so queueing continues while a dialog is open.
    ''' </summary>
    Private Sub MsgThread()
        Dim m As Integer
        Dim t As String
        Dim z As Boolean

        While True
            z = False
            t = ""
            MsgMtx.WaitOne()
            If MsgCnt > 0 Then
                t = MsgW2 & MsgTbl(1) & MsgW3
                z = True
                MsgCnt -= 1
                If MsgCnt > 0 Then
                    For m = 1 To MsgCnt
                        MsgTbl(m) = MsgTbl(m + 1)
                    Next
                    ReDim Preserve MsgTbl(MsgCnt)
                End If
            End If
            MsgMtx.ReleaseMutex()
            If z Then MsgBox(t, , "susWatcher")
            System.Threading.Thread.Sleep(1000)
        End While
    End Sub

End Class
