''' <summary>
''' Adds or edits one row of the USBList table. On load, ConsoleData.EAFlag picks the mode: True
''' shows blank fields for a new entry, and False fills them from ServerData.ListInfoWk. The OK
''' handler turns each text box into a SQL literal, requires a serial number, and then updates or
''' inserts the row inside one open/close of the database. If any database helper fails, End stops
''' the whole application. ConsoleData.EditFlag is set only after a successful write, so Cancel
''' leaves it unchanged.
''' </summary>
Public Class frmEdit

    '***　キャンセルボタンクリック　***
    Private Sub btnCansel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCansel.Click

        ' フォームを閉じる
        Me.Close()

    End Sub

    '***　OKボタンクリック　***
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click

        Dim Fields As String        'フィールド名
        Dim Values As String        '値
        Dim Owner As String         'オーナー（エディット用）
        Dim Uname As String         'ユーザー名（エディット用）
        Dim Mname As String         'マシン名（エディット用）

        'オーナーの取得
        If Me.txtOwner.Text <> "" Then
            ' Wrap the text in single quotes and double any quote inside it, so O'Neil becomes
            ' 'O''Neil'. An empty box gives an unquoted NULL, which clears the column.
            Owner = "'" & Me.txtOwner.Text.Replace("'", "''") & "'"
        Else
            Owner = "NULL"
        End If

        'ユーザー名の取得
        If Me.txtUname.Text <> "" Then
            Uname = "'" & Me.txtUname.Text.Replace("'", "''") & "'"
        Else
            Uname = "NULL"
        End If

        'マシン名の取得
        If Me.txtMname.Text <> "" Then
            Mname = "'" & Me.txtMname.Text.Replace("'", "''") & "'"
        Else
            Mname = "NULL"
        End If

        '入力チェック（シリアル番号は必須）
        If Me.txtSno.Text <> "" Then
            ' データベースオープン
            If Not DBFunctionSUSR.DBOpen(DBFunctionSUSR.cn1, ServerData.DBName, ServerData.DBPath, "510") Then End

            ' EAFlag False is edit mode: only the row whose Tno equals ListInfoWk.Tno is updated,
            ' and Sno itself can be changed. True falls through to an insert.
            If Not ConsoleData.EAFlag Then
                '編集の場合、オーナー情報更新
                Values = "Sno = '" & Me.txtSno.Text.Replace("'", "''") _
                            & "', Owner = " & Owner _
                            & ", Uname = " & Uname _
                            & ", Mname = " & Mname

                ' レコードを更新
                If Not DBFunctionSUSR.RecordUpdate(DBFunctionSUSR.cn1, DBFunctionSUSR.cmd1, DBFunctionSUSR.dr1, ServerData.DBName, _
                                                   "USBList", "Tno = " & ServerData.ListInfoWk.Tno.ToString, _
                                                   Values, "", "511") Then End
            Else
                ' The column order here must match the order of the literals in Values below.
                Fields = "SNo, Owner, Uname, Mname"
                Values = "'" & Me.txtSno.Text.Replace("'", "''") & "', " _
                       & Owner & ", " & Uname & ", " & Mname
                'テーブルに指定のレコード作成
                If Not DBFunctionSUSR.RecordInsert(DBFunctionSUSR.cn1, DBFunctionSUSR.cmd1, DBFunctionSUSR.dr1, ServerData.DBName, _
                                                   "USBList", Fields, Values, "512") Then End
            End If
            ' データベースクローズ
            If Not DBFunctionSUSR.DBClose(DBFunctionSUSR.cn1, "513") Then End

            ' Reached only when the open, the write and the close all succeeded.
            ConsoleData.EditFlag = True '編集実行

            ' フォームを閉じる
            Me.Close()
        Else
            ' With no serial number, nothing is written and the form stays open so the user can
            ' fix the input.
            MsgBox("シリアル番号を指定して下さい。", vbOKOnly, "susConsole")
        End If
    End Sub

    ' フォームが表示されるとき
    Private Sub frmEdit_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Clearing the boxes in register mode keeps them from showing values typed during an
        ' earlier use of the form.
        If ConsoleData.EAFlag Then
            Me.Text = "USBリスト登録"
            Me.txtSno.Text = ""
            Me.txtOwner.Text = ""
            Me.txtUname.Text = ""
            Me.txtMname.Text = ""
        Else
            Me.Text = "USBリスト編集"
            Me.txtSno.Text = ServerData.ListInfoWk.Sno
            Me.txtOwner.Text = ServerData.ListInfoWk.Owner
            Me.txtUname.Text = ServerData.ListInfoWk.Uname
            Me.txtMname.Text = ServerData.ListInfoWk.Mname
        End If
    End Sub
End Class
