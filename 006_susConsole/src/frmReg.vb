''' <summary>
''' Registers the program against a user name and a numeric password. The password must equal the
''' value that Crypt2 derives from the name. On a match, the Crypt2 output and the name are stored
''' in ConsoleData.ControlTbl and written to the Control table, and then ConsoleData.Touroku is set.
''' Cancel ends the whole application, while ButtonaTry only closes the form and registers nothing.
''' </summary>
Public Class frmReg

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click

        ' ソフト終了｡
        End

    End Sub

    Private Sub cmdReg_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdReg.Click

        Dim sWork As String = ""    'ワーク
        Dim WNum As Long            '数値
        Dim PWDWork As String = ""  '暗号化済みパスワード

        '登録チェック
        If txtName.Text = "" Then
            MsgBox("登録名を入力してください。", MsgBoxStyle.OkOnly, "susConsole")
            Exit Sub
        End If

        If txtPwd.Text = "" Then
            MsgBox("パスワードを入力してください。", MsgBoxStyle.OkOnly, "susConsole")
            Exit Sub
        End If

        ' A non-numeric entry is rejected before Crypt2 runs, and the box is cleared for a retry.
        If Not IsNumeric(txtPwd.Text) Then
            MsgBox("パスワードが正しくありません。", MsgBoxStyle.OkOnly, "susConsole")
            txtPwd.Text = ""
            Exit Sub
        End If

        ' PassWord Crypt check
        Call Crypt2(txtName.Text, sWork, PWDWork, 0, 0, 0, 0, WNum, 0)

        ' This is a plain string comparison, so "0123" does not match "123" even though both are
        ' numeric.
        If txtPwd.Text <> PWDWork Then
            MsgBox("パスワードが正しくありません。", MsgBoxStyle.OkOnly, "susConsole")
            txtPwd.Text = ""
            Exit Sub
        End If

        'パスワードを格納
        ConsoleData.ControlTbl.PWD = sWork
        '登録名を格納
        ConsoleData.ControlTbl.UName = txtName.Text
        ' ControlTbl changes in memory first. If the database open below fails, End terminates
        ' before anything is persisted.
        ConsoleData.ControlTbl.RegFlag = True

        ' データベースオープン
        If Not DBFunctionSUSR.DBOpen(DBFunctionSUSR.cn1, ServerData.DBName, ServerData.DBPath, "996") Then End

        Dim Fields As String        'フィールド名
        Dim Values As String        '値
        Fields = "FirstAccessDate, RegFlag, UName, PWD, ExpireFlag"
        ' The stored PWD is sWork from Crypt2, not the typed password. The update has no
        ' condition, so it writes every row of Control, and ExpireFlag is reset to FALSE.
        Values = "'" & Format(ConsoleData.ControlTbl.FirstAccessDate, "") & "', TRUE, "
        Values = Values & "'" & ConsoleData.ControlTbl.UName.Replace("'", "''") & "', "
        Values = Values & "'" & ConsoleData.ControlTbl.PWD & "', FALSE"
        ' レコードを更新
        If Not DBFunctionSUSR.RecordUpdate(DBFunctionSUSR.cn1, DBFunctionSUSR.cmd1, DBFunctionSUSR.dr1, ServerData.DBName, _
                                           "Control", "", "", Values, "997") Then End
        ' データベースクローズ
        If Not DBFunctionSUSR.DBClose(DBFunctionSUSR.cn1, "998") Then End

        ' Set only after the Control update and the close both succeeded.
        ConsoleData.Touroku = True

        MsgBox("ユーザー登録をして頂き有難うございました。", MsgBoxStyle.OkOnly, "susConsole")
        Me.Close()
    End Sub


    ''' <summary>
    ''' Unlike Cancel, this keeps the application running without registering.
    ''' </summary>
    Private Sub ButtonaTry_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonaTry.Click
        Me.Close()
    End Sub
End Class
