Option Strict Off
Option Explicit On 
Imports VB = Microsoft.VisualBasic
Imports System.IO
Imports System.Runtime.InteropServices

Module susClientInit
    Public FileName As String
    Public DirName As String
    Public EXEName As String

    ''' <summary>
    ''' Stays True only when every setting comes from the .sreg store; any missing or unparsable
    ''' entry clears it and sends main to the ini file instead.
    ''' </summary>
    Public SetFlag As Boolean

    Public Const Titlex As String = "susClientInit"

    ''' <summary>
    ''' The StringBuilder overload lets main reuse one buffer for every ini read; the API fills it
    ''' up to nSize characters.
    ''' </summary>
    <DllImport("KERNEL32.DLL", EntryPoint:="GetPrivateProfileString", CharSet:=CharSet.Auto)> _
    Public Function GetPrivateProfileString(ByVal lpAppName As String, ByVal lpKeyName As String, ByVal lpDefault As String, ByVal lpReturnedString As System.Text.StringBuilder, ByVal nSize As Integer, ByVal lpFileName As String) As Integer
    End Function

    Sub main()
        ' Continues only when the returned array holds exactly one process, that is, UBound is 0.
        ' Any other count, including an empty array (UBound -1), ends the program at once.
        If UBound(MonoProcess.GetProcessesByName(Diagnostics.Process.GetCurrentProcess.ProcessName)) <> 0 Then
            End
        End If

        Dim t As Integer
        Dim wk As String
        Dim i As Integer
        Dim sb As System.Text.StringBuilder
        Dim IniFileName As String
        Dim e As Exception

        ApPath = Application.StartupPath

        SetFlag = True

        ' A wkDir value in HKEY_CURRENT_USER names a folder whose susClientInit.ini is copied over
        ' the shared copy, overwriting it. The value is then deleted so the copy happens once.
        RegWk = GetRegX(RegKey, "wkDir")

        If Not RegWk = "" Then
            If System.IO.File.Exists(RegWk & "\" & "susClientInit.ini") Then
                System.IO.File.Copy(RegWk & "\" & "susClientInit.ini", Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\SuspiciousUSBShutout\Client\susClientInit.ini", True)
            End If
            Call DeleteRegX(RegKey, "wkDir")
            ' Forcing the ini path makes the newly copied file take effect on this run even if the
            ' .sreg store is complete.
            SetFlag = False
        End If

        ' Mode, IP and port must each be non-empty, and the interval must also parse as an
        ' Integer, or SetFlag is cleared.
        RegWk = GetReg(RegKey, RegMode)
        If RegWk = "" Then
            SetFlag = False
        Else
            Mode = RegWk
        End If

        RegWk = GetReg(RegKey, RegIP)
        If RegWk = "" Then
            SetFlag = False
        Else
            IP = RegWk
        End If
        RegWk = GetReg(RegKey, RegPort)
        If RegWk = "" Then
            SetFlag = False
        Else
            Port = RegWk
        End If
        RegWk = GetReg(RegKey, RegReqIntvl)
        If RegWk = "" Then
            SetFlag = False
        Else
            Try
                ReqIntvl = Integer.Parse(RegWk)
            Catch e
                SetFlag = False
            End Try
        End If

        Dim i2 As Integer
        i2 = 0

        ' Entries 1 to AddCnt are read, and blanks are skipped while filling AddLetter from index
        ' 1, so the array stays compact.
        AddCnt = 0
        Try
            RegWk = GetReg(RegKey, RegAddCnt)
            If Not RegWk = "" Then
                If IsNumeric(RegWk) Then
                    AddCnt = Integer.Parse(RegWk)
                    ' A count of zero or less jumps to SKIPAREA, leaving SetFlag unchanged; i2 is
                    ' still 0, so AddCnt ends at 0.
                    If AddCnt <= 0 Then GoTo SKIPAREA
                    ReDim AddLetter(AddCnt)
                    i2 = 0
                    For i = 1 To AddCnt
                        RegWk = GetReg(RegKey, RegAddLetter & i.ToString)
                        If Not RegWk = "" Then
                            i2 = i2 + 1
                            AddLetter(i2) = RegWk
                        End If
                    Next
                Else
                    SetFlag = False
SKIPAREA:
                End If
            Else
                SetFlag = False
            End If
        Catch e
            SetFlag = False
        End Try
        ' The final count is the number of non-empty entries. For example, with AddCnt 3 and ADD2
        ' empty, AddLetter(1) and AddLetter(2) hold entries 1 and 3, and AddCnt becomes 2.
        AddCnt = i2

        ' i2 must restart at 0 so the delete list is counted on its own.
        i2 = 0

        DelCnt = 0
        Try
            RegWk = GetReg(RegKey, RegDelCnt)
            If Not RegWk = "" Then
                If IsNumeric(RegWk) Then
                    DelCnt = Integer.Parse(RegWk)
                    If DelCnt <= 0 Then GoTo SKIPAREA2
                    ReDim DelLetter(DelCnt)
                    i2 = 0
                    For i = 1 To DelCnt
                        RegWk = GetReg(RegKey, RegDelLetter & i.ToString)
                        If Not RegWk = "" Then
                            i2 = i2 + 1
                            DelLetter(i2) = RegWk
                        End If
                    Next
                Else
                    SetFlag = False
SKIPAREA2:
                End If
            Else
                SetFlag = False
            End If
        Catch e
            SetFlag = False
        End Try
        DelCnt = i2
        sb = New System.Text.StringBuilder
        ' The capacity of 256 is also passed as nSize. Each read overwrites the buffer with either
        ' the stored value or the default.
        sb.Capacity = 256

        IniFileName = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\SuspiciousUSBShutout\Client" & "\susClientInit.ini"
        ' The fallback replaces every setting, including any that were read successfully from the
        ' .sreg store.
        If Not SetFlag Then
            Mode = "Online"
            Try
                t = GetPrivateProfileString("NETSECTION", "susMode", Mode, sb, sb.Capacity, IniFileName)
                Mode = sb.ToString
            Catch e
            End Try
            IP = "127.0.0.1"
            Try
                t = GetPrivateProfileString("NETSECTION", "susIPAddress", IP, sb, sb.Capacity, IniFileName)
                IP = sb.ToString
            Catch e
            End Try
            Port = "49600"
            Try
                t = GetPrivateProfileString("NETSECTION", "susPortNo", Port, sb, sb.Capacity, IniFileName)
                Port = sb.ToString
            Catch e
            End Try
            ' RequestInterval uses "" as its default, so a missing key makes Integer.Parse throw
            ' and the interval keeps 60.
            ReqIntvl = 60
            Try
                t = GetPrivateProfileString("NETSECTION", "RequestInterval", "", sb, sb.Capacity, IniFileName)
                ReqIntvl = Integer.Parse(sb.ToString)
            Catch e
            End Try
            AddCnt = 0
            Try
                t = GetPrivateProfileString("ADDSECTION", "ADDCount", "", sb, sb.Capacity, IniFileName)
                wk = sb.ToString
                ' An empty ADDCount means no add list; a non-numeric one throws and is also
                ' treated as 0.
                If wk = "" Then
                    AddCnt = 0
                    GoTo SKIPADDAREA
                Else
                    AddCnt = Integer.Parse(wk)
                End If
            Catch e
                AddCnt = 0
            End Try
SKIPADDAREA:
            If AddCnt > 0 Then
                ReDim AddLetter(AddCnt)

                i2 = 0
                For i = 1 To AddCnt
                    Try
                        t = GetPrivateProfileString("ADDSECTION", "ADD" & i.ToString, "", sb, sb.Capacity, IniFileName)
                        If Not sb.ToString = "" Then
                            i2 = i2 + 1
                            ' Unlike the .sreg path, ini entries are stored uppercased.
                            AddLetter(i2) = StrConv(sb.ToString, VbStrConv.Uppercase)
                        End If
                    Catch e
                    End Try
                Next
                ' The count of non-empty entries replaces the declared count, exactly as in the
                ' .sreg branch.
                AddCnt = i2
            End If
            
            DelCnt = 0
            Try
                t = GetPrivateProfileString("DELSECTION", "DELCount", "", sb, sb.Capacity, IniFileName)
                wk = sb.ToString
                If wk = "" Then
                    DelCnt = 0
                    GoTo SKIPDELAREA
                Else
                    DelCnt = Integer.Parse(wk)
                End If
            Catch e
                DelCnt = 0
            End Try
SKIPDELAREA:
            ' The delete list follows the same rules: blanks are skipped, entries are uppercased,
            ' and the count is rebuilt from i2.
            If DelCnt > 0 Then
                ReDim DelLetter(DelCnt)

                i2 = 0
                For i = 1 To DelCnt
                    Try
                        t = GetPrivateProfileString("DELSECTION", "DEL" & i.ToString, "", sb, sb.Capacity, IniFileName)
                        If Not sb.ToString = "" Then
                            i2 = i2 + 1
                            DelLetter(i2) = StrConv(sb.ToString, VbStrConv.Uppercase)
                        End If
                    Catch e
                    End Try
                Next
                DelCnt = i2
            End If
      
        End If


        ' Application.Run blocks until the form closes, and the End that follows terminates the
        ' process.
        Dim frm As frmInit
        frm = New frmInit
        Application.Run(frm)
        End
    End Sub

End Module
