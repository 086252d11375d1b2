Imports System.Runtime.InteropServices
Imports System.Security.AccessControl
Imports System.IO
Imports System.Environment
Imports Microsoft.Win32

''' <summary>
''' Stores named settings. GetReg, SetReg and DeleteReg use an INI-format file rather than the
''' registry: the key becomes a path ending in .sreg under the common application data folder, and
''' every value sits in section REG. GetRegX, SetRegX and DeleteRegX use the same key and name under
''' HKEY_CURRENT_USER instead.
''' </summary>
Module RegAccess7
    '----------------------------------------------------------------------------------------
    '   Win32API定義
    '----------------------------------------------------------------------------------------
    '  レジストリー操作　Win32API宣言
    Public Declare Function WritePrivateProfileString Lib "KERNEL32.DLL" _
        Alias "WritePrivateProfileStringA" ( _
            ByVal lpAppName As String, _
            ByVal lpKeyName As String, _
            ByVal lpstring As String, _
            ByVal lpFileName As String) As Integer

    ''' <summary>
    ''' Copies the value for lpKeyName, or lpDefault when the entry is absent, into
    ''' lpReturnedString, followed by Chr(0). A ByVal String in a Declare is marshaled back to the
    ''' caller, so GetIni can pass in a preallocated buffer and read the result from it.
    ''' </summary>
    Public Declare Function GetPrivateProfileString Lib "KERNEL32.DLL" _
        Alias "GetPrivateProfileStringA" ( _
             ByVal lpAppName As String, _
            ByVal lpKeyName As String, _
            ByVal lpDefault As String, _
            ByVal lpReturnedString As String, _
            ByVal nSize As Integer, _
            ByVal lpFileName As String) As Integer

    '************************************************************************
    '  機能：レジストリーファイルの読み込み
    '  引数：ApName  = （in)セクション
    '      ：KeyName = （in)項目名
    '      ：Default = （in)省略値
    '      ：Filename= （in)ファイル名
    '  戻値：読み込んだ情報('項目ナシ，及び，エラー時は，"")
    '************************************************************************
    Private Function GetIni(ByVal ApName As String, _
                                 ByVal KeyName As String, _
                                 ByVal Defaults As String, _
                                 ByVal Filename As String) As String
        Dim SBuf As String                          'ｶﾞｯﾁｬ部
        Dim Rslt As String                          '結果部
        '-------------------------------------------------------------------------
        Rslt = ""
        Try
            SBuf = Space(255)                            'ｶﾞｯﾁｬ部の初期化
            GetPrivateProfileString(ApName, KeyName, Defaults, SBuf, Len(SBuf), Filename)
            ' Cuts the buffer at the first Chr(0). Example: a stored 49600 leaves "49600" & Chr(0)
            ' & spaces, InStr gives 6 and Left keeps 5 characters. A missing key with default ""
            ' puts Chr(0) first, so Left(SBuf, 0) gives "". If no Chr(0) is found, Left gets -1
            ' and throws, and the Catch leaves the result as "".
            Rslt = Left(SBuf, InStr(SBuf, Chr(0)) - 1)   '結果部セット
        Catch ex As Exception
        End Try
        GetIni = Rslt
    End Function

    '************************************************************************
    '  機能：レジストリーファイルへの書き込み
    '  引数：ApName  = （in)セクション
    '      ：KeyName = （in)項目名
    '      ：Param   = （in)値
    '      ：Filename= （in)ファイル名
    '      ：Rslt    = （out)書き込み結果(Boolean)
    '  戻値：Rslt参照
    '************************************************************************
    Private Sub PutIni(ByVal ApName As String, _
                       ByVal KeyName As String, _
                       ByVal Param As String, _
                       ByVal Filename As String, _
                       ByRef Rslt As Boolean)
        ' Starts as success and becomes False when WritePrivateProfileString returns 0, which is
        ' how that API reports failure, or when the call throws.
        Rslt = True
        Try
            If WritePrivateProfileString(ApName, KeyName, Param, Filename) = 0 Then Rslt = False
        Catch ex As Exception
            Rslt = False
        End Try
    End Sub
    '****************************************************************************
    '   機能：キーに対応する値を読み込む処理 
    '   引数：  key     = セクション
    '           nm      = キー
    '   戻値：　該当キーに対応する値を返す
    '****************************************************************************
    Public Function GetReg(ByRef key As String, _
                           ByRef nm As String) As String
        Dim Rslt As String              '処理結果
        Dim wk As String

        Rslt = ""
        ' With RegKey this path is <common application
        ' data>\Software\SuspiciousUSBShutout\Server.sreg. A missing file returns "" without
        ' calling the API, so a missing file, a missing entry and an empty entry all read the
        ' same.
        wk = System.Environment.GetFolderPath(System.Environment.SpecialFolder.CommonApplicationData) & "\" & key & ".sreg"
        If Not File.Exists(wk) Then
        Else
            Rslt = GetIni("REG", nm, "", wk)
        End If
        GetReg = Rslt
    End Function
    Public Function GetRegX(ByRef key As String, _
                           ByRef nm As String) As String
        '　レジストリに指定されたキーに対応する値を読み込む処理 
        Dim objRegKey As Microsoft.Win32.RegistryKey
        Dim wk As String
        objRegKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(key, False)

        GetRegX = ""
        If objRegKey Is Nothing Then
        Else
            wk = objRegKey.GetValue(nm)
            ' In Visual Basic, comparing a String with Nothing treats Nothing as "", so a missing
            ' value and an empty value both leave the result as "".
            If wk <> Nothing Then
                GetRegX = wk
            End If
            objRegKey.Close()
        End If
    End Function
    '****************************************************************************
    '   機能：キーへの値を書き込む処理 
    '   引数：  key     = セクション
    '           nm      = キー
    '           data    = 設定値
    '   戻値：
    '****************************************************************************
    Public Function SetReg(ByRef key As String, _
                           ByRef nm As String, _
                           ByRef data As String) As Boolean
        '　レジストリのキーに値を書き込む処理 
        Dim strKey As String            'INIファイル名
        Dim ioDirInfo As DirectoryInfo
        Dim Rslt As Boolean             '書き込み結果

        strKey = System.Environment.GetFolderPath(System.Environment.SpecialFolder.CommonApplicationData) & "\" & key & ".sreg"
        ' Before the first write, the file and any missing folders are created, because the key
        ' holds backslashes: for RegKey the folders Software and SuspiciousUSBShutout are made
        ' first. The Using block closes the new empty file before the profile API opens it.
        If Not File.Exists(strKey) Then
            '無なら空ファイル作成
            ioDirInfo = Directory.GetParent(strKey)             'フォルダー存在確認
            If Not Directory.Exists(ioDirInfo.ToString) Then    '無なら作成
                Directory.CreateDirectory(ioDirInfo.ToString)
            End If

            Using fs As FileStream = File.Create(strKey)        'ファイル作成
                ' Access rights are widened only here, when the file is created, so a file that
                ' already exists keeps its current ACL.
                AccessRightChange(strKey)
            End Using
            System.Windows.Forms.Application.DoEvents()         'ファイル出力待ち
        End If
        PutIni("REG", nm, data, strKey, Rslt)
        SetReg = Rslt
    End Function
    ''' <summary>
    ''' Adds an Allow rule that gives Modify to Everyone on the item at Path, on top of its existing
    ''' rules. Any exception, such as a path that does not exist, is shown in a message box and
    ''' swallowed, so callers such as SetReg and frmInit_Load go on regardless.
    ''' </summary>
    Public Sub AccessRightChange(ByVal Path As String)
        'エクスプローラでレジストリファイルが削除できるように属性を変更する
        Dim finfo As System.IO.FileInfo = New System.IO.FileInfo(Path)
        Dim rule As System.Security.AccessControl.FileSystemAccessRule
        Dim fsecurity As System.Security.AccessControl.FileSecurity
        Try
            fsecurity = finfo.GetAccessControl()
            rule = New System.Security.AccessControl.FileSystemAccessRule( _
                "Everyone", _
                System.Security.AccessControl.FileSystemRights.Modify, _
                System.Security.AccessControl.AccessControlType.Allow)
            fsecurity.AddAccessRule(rule)
            finfo.SetAccessControl(fsecurity)
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
        finfo = Nothing
    End Sub
    Public Function SetRegX(ByRef key As String, _
                            ByRef nm As String, _
                            ByRef data As String) As Boolean
        '　レジストリのキーに値を書き込む処理 
        Dim objRegKey As Microsoft.Win32.RegistryKey
        ' CreateSubKey opens the key for writing and creates it if needed. The value is stored as
        ' a string. Exceptions are not caught, and the result is True whenever the call returns.
        objRegKey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey(key)
        objRegKey.SetValue(nm, data)
        SetRegX = True
        objRegKey.Close()
    End Function
    Public Function DeleteReg(ByRef key As String, _
                                ByRef nm As String) As Boolean
        '　レジストリのキーを削除する処理
        Dim DeleteReg_Rtn As Boolean
        Dim StrWk As String = ""

        DeleteReg_Rtn = True
        ' The entry is never removed from the file. A non-empty entry is overwritten with ""
        ' through SetReg, and GetReg then reads it the same as an absent one. An entry that
        ' already reads "" returns True without writing.
        If GetReg(key, nm) = "" Then
        Else
            DeleteReg_Rtn = SetReg(key, nm, StrWk)
        End If

        DeleteReg = DeleteReg_Rtn
    End Function
    Public Function DeleteRegX(ByRef key As String, _
                                ByRef nm As String) As Boolean
        '　レジストリのキーを削除する処理 
        ' srcFileName　：レジストリキー
        Dim objRegKey As Microsoft.Win32.RegistryKey
        Try
            ' Opens the subkey writable and removes both a value and a subkey named nm. False
            ' means neither call throws when the item is absent. If the key itself is missing,
            ' objRegKey is Nothing, the exception is caught and the function returns its default,
            ' False. True is set only after both deletions succeed.
            objRegKey = Registry.CurrentUser.OpenSubKey(key, True)
            objRegKey.DeleteValue(nm, False)
            objRegKey.DeleteSubKey(nm, False)
            DeleteRegX = True
            objRegKey.Close()
        Catch ex As Exception
        End Try
    End Function
End Module

''' <summary>
''' Shared state. Endrequest names the entry that frmInit_Load blanks at startup. Inside frmInit,
''' that form's own String field Port takes precedence over the Integer Port declared here.
''' </summary>
Module RetrieverData
    Public Const Endrequest As String = "EndRequest"

    Public Port As Integer                                          'コマンドで設定されたポート番号
    Public EndFlag As Boolean                                       '終了フラグ
    Public ProceedFlag As Boolean
    Public LogWk() As String
    Public ProceedCounter As Integer
    Public Structure LogFmt_STR
        Dim JobId As String
        Dim wDate As Date
        Dim UserName As String
        Dim MachineName As String
    End Structure

End Module

''' <summary>
''' Shared constants and working data. frmInit uses RegKey and RegPort as the key and name for
''' GetReg and SetReg. Each table array is paired with a count field and a working record of the
''' same structure type.
''' </summary>
Module ServerData
    Public Const Ext As String = "sus"                                          'データベースファイル拡張子

    Public Title1 As String
    'ファイルパス
    Public Const RegKey As String = "Software\SuspiciousUSBShutout\Server"
    Public Const RegIP As String = "IPAddress"
    Public Const RegPort As String = "PortNo"
    Public Const regMode As String = "Mode"                                     'モード（WF/NonWF)用レジストリキー
    ''' <summary>
    ''' Holds the value frmInit_Load last read through GetReg. An empty string here sets off
    ''' first-run setup.
    ''' </summary>
    Public RegWk As String

    Public ApPath As String
    Public DBPath As String
    ''' <summary>
    ''' On first run, frmInit_Load sets this to DBPath followed by \susDatabase.sus.
    ''' </summary>
    Public DBFullPath As String
    Public DBName As String                                                     'DBファイルの名称
    Public PortNo As String
    Public Mode As String

    Public AccessInfoTbl() As AccessInfo_Str                                    'アクセス情報テーブル
    Public AccessInfoTblCount As Integer                                        'アクセス情報テーブル件数
    Public AccessInfoWk As AccessInfo_Str

    Public SectionInfoTbl() As SectionInfo_STR                                  'セクション情報テーブル
    Public SectionInfoCnt As Integer                                            '　〃件数
    Public SectionInfoWk As SectionInfo_STR                                        'セクション情報テーブル作業用

    Public UserInfoTbl() As UserInfo_STR                                        'ユーザ情報テーブル
    Public UserInfoCnt As Integer                                               '　〃件数
    Public UserInfowk As UserInfo_STR                                           '　〃作業用

    Public MachineInfoTbl() As MachineInfo_STR                                  'マシン情報テーブル
    Public MachineInfoCnt As Integer                                            '　〃件数
    Public MachineInfowk As MachineInfo_STR                                     '　〃作業用

    Public ListInfoTbl() As ListFmt_STR                                         'リスト出力用テーブル
    Public ListInfoCnt As Integer                                               'リスト出力用テーブルの件数
    Public ListInfoWk As ListFmt_STR

    Public TimerTime As Integer                                                 'タイマー時刻(hh:mm形式)
    Public TimerDay As Integer                                                  '　〃　曜日指定
    Public TimerMonth As Integer                                                'タイマー月指定
    Public Const RegTimerTime As String = "RegTimerTime"
    Public Const RegTimerDay As String = "RegTimerDay"
    Public Const RegTimerMonth As String = "RegTimerMonth"

     
    Public Structure AccessInfo_Str
        Dim JobId As String                                                     'ジョブID
        Dim wDate As Date
        Dim UserName As String
        Dim MachineName As String
        Dim IR1 As Integer                                                      'とりあえず、各フラグ項目は共通項目
        Dim IR2 As Integer
        Dim BR As Boolean
        Dim DR As Date
        Dim SR1 As String
        Dim SR2 As String
        Dim TargetSection As String
    End Structure
    Public Structure SectionInfo_STR
        Dim SectionID As Integer
        Dim SectionName As String
        Dim ParentSectionID As Integer
        Dim IR As Integer
        Dim BR As Boolean
        Dim SR As String
    End Structure
    Public Structure UserInfo_STR
        Dim UserID As Integer
        Dim UserName As String
        Dim SectionCode As Integer
        Dim UserRealName As String
        Dim IR As Integer
        Dim BR As Boolean
        Dim SR As String
    End Structure
    Public Structure MachineInfo_STR
        Dim MachineID As Integer
        Dim MachineName As String
        Dim SectionCode As Integer
        Dim MachineRealName As String
        Dim IR As Integer
        Dim BR As Boolean
        Dim SR As String
    End Structure
    Public Structure ListFmt_STR
        Dim Tno As Integer
        Dim Sno As String               '10 send
        Dim Owner As String             '20
        Dim Uname As String             '20
        Dim Mname As String             '18
        Dim IR As Integer
        Dim BR As Boolean
        Dim SR As String


    End Structure
End Module
