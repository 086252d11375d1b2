''' <summary>
''' Dialog for the client's connection settings: Load shows the shared IP, Port and Mode, and
''' Button2 validates them, writes them and the exception-drive lists through SetReg, then closes.
''' FormClosed writes defaults unless SetFlag was set first.
''' </summary>
Public Class frmInit

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Dim i As Integer
        Dim wkval As Integer

        If txtIP.Text = "" Then
            MsgBox("IPアドレス又はホスト名の指定が正しくありません。", , "susClientInit")
            Exit Sub
        Else
            IP = txtIP.Text
        End If
        ' Or does not short-circuit, so all three tests run; TryParse rejects text IsNumeric
        ' accepts, such as "1.5", while "70000" passes here and fails the range check.
        If txtPort.Text = "" Or IsNumeric(txtPort.Text) = False Or Integer.TryParse(txtPort.Text, wkval) = False Then
            MsgBox("ポート番号の指定が正しくありません。", , "susClientInit")
            Exit Sub
        Else
            Port = txtPort.Text
            wkval = Integer.Parse(Port)
        End If
        If (wkval >= 1 And wkval <= 65535) Then
        Else
            MsgBox("ポート番号の範囲が正しくありません。", , "susClientInit")
            Exit Sub
        End If
        If cmbMode.Text <> "Online" And cmbMode.Text <> "Offline" Then
            MsgBox("モードの指定が正しくありません。", , "susClientInit")
            Exit Sub
        Else
            Mode = cmbMode.Text
        End If

        SetReg(RegKey, RegIP, IP)
        SetReg(RegKey, RegMode, Mode)
        SetReg(RegKey, RegPort, Port)
        SetReg(RegKey, RegReqIntvl, ReqIntvl.ToString)

        'フォルダの追加(ExceptionLetter)
        SetReg(RegKey, RegAddCnt, AddCnt.ToString)
        If AddCnt > 0 Then
            ' Indices start at 1, so AddLetter needs AddCnt + 1 elements.
            For i = 1 To AddCnt
                SetReg(RegKey, RegAddLetter & i.ToString, AddLetter(i))
            Next
        End If

        'フォルダの削除(ExceptionLetter)
        SetReg(RegKey, RegDelCnt, DelCnt.ToString)
        If DelCnt > 0 Then
            For i = 1 To DelCnt
                SetReg(RegKey, RegDelLetter & i.ToString, DelLetter(i))
            Next
        End If

        ' Must precede Me.Close, since closing runs FormClosed, which would otherwise overwrite
        ' the saved values with defaults.
        SetFlag = True
        Me.Close()
    End Sub

    Private Sub frmInit_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        If SetFlag Then     'Setting Success
            Exit Sub
        End If
        ' Reached on any close without a successful save.
        SetReg(RegKey, RegMode, "Online")
        SetReg(RegKey, RegIP, "127.0.0.1")
        SetReg(RegKey, RegPort, "49600")
        SetReg(RegKey, RegReqIntvl, ReqIntvl.ToString)
    End Sub

    Private Sub frmInit_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        txtIP.Text = IP
        txtPort.Text = Port
        If Mode = "Online" Or Mode = "Offline" Then
            cmbMode.Text = Mode
        Else
            ' Any other stored mode, empty included, becomes Online in the shared variable only.
            Mode = "Online"
            cmbMode.Text = Mode
        End If
    End Sub
End Class
