''' <summary>
''' Lets the user set the server's port number, which SetReg stores under RegKey and RegPort. On
''' load, an empty stored value counts as first run: 49600 goes into the text box and the store, and
''' AccessRightChange runs on the database folder and file paths. Otherwise the stored value fills
''' the text box. Load also blanks the EndRequest entry. Button2 checks the text, and for a port
''' from 1 to 65535 saves it and ends the whole process with End.
''' </summary>
Public Class frmInit
    Dim SetFlag As Boolean                   '実行時に設定必要かどうかを設定
    Dim Port As String                                               'ポート番号

    '---------------------------------------------------------------------------
    'Formロード時処理
    '---------------------------------------------------------------------------
    Private Sub frmInit_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        RegWk = GetReg(RegKey, RegPort)

        If RegWk = "" Then             '初期設定が必要
            txtPort.Text = "49600"
            'レジストリに格納されたポート番号をセット
            SetReg(RegKey, RegPort, "49600")
            'DBファイルパス設定
            DBPath = System.Environment.GetFolderPath(System.Environment.SpecialFolder.CommonApplicationData) & "\SuspiciousUSBShutout"
            AccessRightChange(DBPath)
            DBFullPath = DBPath & "\susDatabase.sus"
            AccessRightChange(DBFullPath)

        Else
            Port = RegWk
            txtPort.Text = RegWk
        End If

        '初期化サーバー用レジストリの削除
        DeleteReg(RegKey, Endrequest)

    End Sub

    '---------------------------------------------------------------------------
    '接続情報設定ボタン　Click時処理
    '---------------------------------------------------------------------------
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        '入力チェック
        '17.06.13 数字以外入れられないようにする
        If txtPort.Text = "" Or IsNumeric(txtPort.Text) = False Then            '空白チェック
            MsgBox("ポート番号の指定が正しくありません。", vbOKOnly, "susServerInit")
            Exit Sub
        End If

        Port = txtPort.Text
        Dim PortNum As Integer
        ' IsNumeric also accepts text such as "1.5" or "1e3", which TryParse rejects, leaving 0 so
        ' the range check fails. "70000" parses but also fails the range check.
        If Not Int32.TryParse(Port, PortNum) Then PortNum = 0
        If PortNum >= 1 And PortNum <= 65535 Then
            'レジストリに格納されたポート番号をセット
            SetReg(RegKey, RegPort, Port)
            End
        Else
            MsgBox("ポート番号の範囲が正しくありません。", vbOKOnly, "susServerInit")
            Exit Sub
        End If
    End Sub
End Class
