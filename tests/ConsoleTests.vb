Imports Xunit
Imports Console = susConsole

''' <summary>susConsole: registration (refused by the Crypt2 stand-in), the trial, and the USB list.</summary>
Public Class ConsoleTests
    ''' <summary>
    ''' S2's NULL owner and user are shown as empty cells, as ListLoad takes each value's ToString.
    ''' </summary>
    Const Rows As String = "INSERT INTO USBList (SNo, Owner, Uname, Mname) VALUES ('S1', 'o1', 'u1', 'm1'), ('S2', NULL, NULL, 'm2')"

    <Fact>
    Sub TheTrialOpensTheListOfTheDatabase()
        FreshDatabase(Rows)
        ' The trial button lets the program go on to frmMain, whose list shows both rows.
        Assert.Equal("S1|o1|u1|m1" & vbLf & "S2|||m2",
                     Drive("susConsole.exe", "form:frmReg", "click:ButtonaTry", "form:frmMain", "list:lvList", "exit"))
    End Sub

    <Fact>
    Sub CancelOnRegistrationEndsTheProgram()
        FreshDatabase()
        Assert.Equal("", Drive("susConsole.exe", "form:frmReg", "click:cmdCancel"))
    End Sub

    <Fact>
    Sub RegistrationRefusesEachEntryAndWritesNothing()
        FreshDatabase()
        Dim before As String = Query("SELECT * FROM Control")
        Dim f As New Console.frmReg
        f.Show()
        ' Empty name, empty password, then two refused passwords; even the all-digit one fails,
        ' because Crypt2 gives back an empty key.
        For Each entry In {("", "123", "登録名を入力してください。"), ("name", "", "パスワードを入力してください。"),
                           ("name", "12a", "パスワードが正しくありません。"), ("name", "123", "パスワードが正しくありません。")}
            f.txtName.Text = entry.Item1
            f.txtPwd.Text = entry.Item2
            Assert.Equal({entry.Item3}, Messages(Sub() f.cmdReg.PerformClick()))
            Assert.False(f.IsDisposed)
        Next
        ' A refusal empties the password box and registers nothing, either in memory or in
        ' Control.
        Assert.Equal("", f.txtPwd.Text)
        Assert.False(Console.ConsoleData.Touroku)
        Assert.Equal(before, Query("SELECT * FROM Control"))
        f.Dispose()
    End Sub

    <Fact>
    Sub AddAndEditRowsShowInTheWindowAndTheDatabase()
        FreshDatabase(Rows)
        ' Main sets DBPath and DBName on a normal start; the test builds frmMain directly, so it
        ' sets them itself.
        Console.ServerData.DBPath = Common & "\SuspiciousUSBShutout"
        Console.ServerData.DBName = "susDatabase"
        Dim f As New Console.frmMain
        f.Show()
        ' OK with no serial number is refused with one message; the row then added gets Tno 3.
        Assert.Equal("msg=シリアル番号を指定して下さい。",
                     Played({"form:frmEdit", "click:btnOK", "msg", "set:txtSno=S3", "set:txtMname=m3", "click:btnOK"}, Sub() f.btnAdd.PerformClick()))
        Assert.Equal("3|S3|NULL|NULL|m3", Query("SELECT * FROM USBList WHERE Tno = 3"))

        ' List item 1 is ListInfoTbl(2), as the table starts at index 1, so frmEdit shows S2.
        f.lvList.Items(1).Selected = True
        Assert.Equal("txtSno=S2",
                     Played({"form:frmEdit", "show:txtSno", "set:txtSno=S2x", "set:txtOwner=o2", "set:txtMname=", "click:btnOK"}, Sub() f.btnEdit.PerformClick()))
        Assert.Equal("1|S1|o1|u1|m1;2|S2x|o2|NULL|NULL;3|S3|NULL|NULL|m3", Query("SELECT * FROM USBList"))
        ' A cleared txtMname is stored as NULL and shown empty once the list is read again.
        Assert.Equal("S1|o1|u1|m1" & vbLf & "S2x|o2||" & vbLf & "S3|||m3", Played({"form:frmMain", "list:lvList"}, Sub() Application.DoEvents()))
        f.Dispose()
    End Sub
End Class
