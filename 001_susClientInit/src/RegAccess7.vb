Option Strict Off
Option Explicit On

Imports System
Imports System.IO

Module RegAccess7
    ''' <summary>
    ''' These ANSI profile-file entry points back the .sreg store; GetIni and PutIni wrap them so
    ''' callers never handle the raw buffer or return code.
    ''' </summary>
    Public Declare Function WritePrivateProfileString Lib "KERNEL32.DLL" Alias "WritePrivateProfileStringA" (ByVal lpAppName As String, ByVal lpKeyName As String, ByVal lpString As String, ByVal lpFileName As String) As Integer
    Public Declare Function GetPrivateProfileString Lib "KERNEL32.DLL" Alias "GetPrivateProfileStringA" (ByVal lpAppName As String, ByVal lpKeyName As String, ByVal lpDefault As String, ByVal lpReturnedString As String, ByVal nSize As Integer, ByVal lpFileName As String) As Integer


    ''' <summary>
    ''' Reads one key into a 255-character space-filled buffer and cuts the text at the first null
    ''' character the API writes. When the key or file is absent, the API copies Defaults into the
    ''' buffer instead. Any exception leaves the empty string as the result.
    ''' </summary>
    Private Function GetIni(ByVal ApName As String, ByVal KeyName As String, ByVal Defaults As String, ByVal Filename As String) As String
        Dim rtSize As Integer
        Dim p As Integer
        Dim ReturnString As String
        Dim Ret As String
        Dim e As Exception

        ReturnString = ""
        Try
            Ret = Space(255)
            rtSize = GetPrivateProfileString(ApName, KeyName, Defaults, Ret, Len(Ret), Filename)
            p = InStr(Ret, Chr(0))
            ReturnString = Left(Ret, p - 1)
        Catch e
        End Try
        Return ReturnString
    End Function

    ''' <summary>
    ''' Rslt is set to True first and becomes False when WritePrivateProfileString returns zero or
    ''' throws. Callers read success only through this ByRef flag.
    ''' </summary>
    Private Sub PutIni(ByVal ApName As String, ByVal KeyName As String, ByVal Param As String, ByVal Filename As String, ByRef Rslt As Boolean)
        Dim rtSize As Integer
        Dim e As Exception

        Rslt = True
        Try
            rtSize = WritePrivateProfileString(ApName, KeyName, Param, Filename)
            If rtSize = 0 Then Rslt = False
        Catch e
            Rslt = False
        End Try
    End Sub

    ''' <summary>
    ''' Each key maps to its own file, common application data folder plus key plus ".sreg", and
    ''' every value sits in section REG. For example, key "X" reads ...\X.sreg. A missing file
    ''' returns "" without calling the API, so a missing file, a missing value and an empty value
    ''' all look alike.
    ''' </summary>
    Public Function GetReg(ByRef key As String, ByRef nm As String) As String
        Dim fn As String

        fn = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\" & key & ".sreg"
        If Not IO.File.Exists(fn) Then
            GetReg = ""
            Exit Function
        End If
        GetReg = GetIni("REG", nm, "", fn)
    End Function

    ''' <summary>
    ''' Reads a string value from HKEY_CURRENT_USER and opens the key read-only. The result is ""
    ''' when the subkey is missing. Under Option Strict Off, comparing with Nothing treats Nothing
    ''' as an empty string, so a missing value and an empty value both give "".
    ''' </summary>
    Public Function GetRegX(ByRef key As String, ByRef nm As String) As String
        Dim data As String
        Dim rt As Microsoft.Win32.RegistryKey

        rt = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(key, False)
        GetRegX = ""
        If rt Is Nothing Then Exit Function
        data = rt.GetValue(nm)
        If data <> Nothing Then GetRegX = data
        rt.Close()
    End Function

    ''' <summary>
    ''' On the first write for a key, creates the parent folder and an empty .sreg file, then widens
    ''' its access rights before PutIni writes through the profile API. The return value is PutIni's
    ''' result.
    ''' </summary>
    Public Function SetReg(ByRef key As String, ByRef nm As String, ByRef data As String) As Boolean
        Dim Rslt As Boolean
        Dim pth As String
        Dim w As FileStream

        pth = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\" & key & ".sreg"
        If Not IO.File.Exists(pth) Then
            If Not IO.Directory.Exists(IO.Directory.GetParent(pth).ToString) Then
                IO.Directory.CreateDirectory(IO.Directory.GetParent(pth).ToString)
            End If
            w = Nothing
            Try
                Try
                    ' File.Create hands back an open stream; closing it in the Finally releases
                    ' the file before WritePrivateProfileString opens it by name.
                    w = IO.File.Create(pth)
                    AccessRightChange(pth)
                Finally
                    If Not w Is Nothing Then
                        w.Close()
                    End If
                End Try
            Finally
                If Not w Is Nothing Then
                    w.Dispose()
                End If
            End Try

            System.Windows.Forms.Application.DoEvents()
        End If

        Call PutIni("REG", nm, data, pth, Rslt)
        SetReg = Rslt
    End Function

    '------------------------------------------------------------------------------------------------------------------------------------------
    '　機能    : フォルダ及びファイルのアクセス許可を変更する
    '　注意事項: アクセスされるフォルダ及びファイルに対して十分なアクセス権が必要です。
    '------------------------------------------------------------------------------------------------------------------------------------------
    Public Sub AccessRightChange(ByVal Path As String)
        Dim FI As System.IO.FileInfo
        FI = New IO.FileInfo(Path)
        Try
            Dim Security As System.Security.AccessControl.FileSecurity
            Security = FI.GetAccessControl()

            Dim Rule As System.Security.AccessControl.FileSystemAccessRule
            Rule = New System.Security.AccessControl.FileSystemAccessRule("Everyone", System.Security.AccessControl.FileSystemRights.Modify, System.Security.AccessControl.AccessControlType.Allow)

            Security.AddAccessRule(Rule)
            FI.SetAccessControl(Security)

        Catch ex As Exception
            Windows.Forms.MessageBox.Show(ex.Message)
        End Try
        FI = Nothing
    End Sub

    ''' <summary>
    ''' CreateSubKey opens the subkey when it exists and creates it otherwise. The function always
    ''' returns True on completion, and because there is no Try, exceptions reach the caller.
    ''' </summary>
    Public Function SetRegX(ByRef key As String, ByRef nm As String, ByRef data As String) As Boolean
        Dim rt As Microsoft.Win32.RegistryKey
        rt = Microsoft.Win32.Registry.CurrentUser.CreateSubKey(key)
        rt.SetValue(nm, data)
        SetRegX = True
        rt.Close()
    End Function


    ''' <summary>
    ''' Nothing is removed: the value is overwritten with "", which GetReg later reads back the same
    ''' as absent. The result is True without touching the file when the value is already empty or
    ''' missing.
    ''' </summary>
    Public Function DeleteReg(ByRef key As String, ByRef nm As String) As Boolean
        DeleteReg = True
        If GetReg(key, nm) = "" Then Exit Function
        DeleteReg = SetReg(key, nm, "")
    End Function

    ''' <summary>
    ''' Removes both a value and a subkey named nm under key; the False arguments make either one's
    ''' absence not an error. If key itself is missing, OpenSubKey returns Nothing, the next call
    ''' throws, and the function keeps its default False.
    ''' </summary>
    Public Function DeleteRegX(ByRef key As String, ByRef nm As String) As Boolean
        Dim rt As Microsoft.Win32.RegistryKey
        Dim e As Exception
        Try
            rt = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(key, True)
            rt.DeleteValue(nm, False)
            rt.DeleteSubKey(nm, False)
            DeleteRegX = True
            rt.Close()
        Catch e
        End Try
    End Function

End Module
