''' <summary>
''' The console's main window: the USBList rows, held in ServerData.ListInfoTbl from index 1, with
''' buttons to add a row and to edit the selected one in frmEdit.
''' </summary>
Public Class frmMain

    Private Sub frmMain_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ListLoad()
    End Sub

    ''' <summary>Reads the USBList rows into ListInfoTbl and shows them.</summary>
    Private Sub ListLoad()
        If Not DBFunctionSUSR.DBOpen(DBFunctionSUSR.cn1, DBName, DBPath, "20") Then End
        If Not DBFunctionSUSR.RecordSelect(DBFunctionSUSR.cn1, DBFunctionSUSR.cmd1, DBFunctionSUSR.dr1, DBName, _
                                           "USBList", "Tno, SNo, Owner, Uname, Mname", "21") Then End
        ListInfoCnt = 0
        ReDim ListInfoTbl(0)
        lvList.Items.Clear()
        Do Until DBFunctionSUSR.dr1.EOF
            ListInfoCnt += 1
            ReDim Preserve ListInfoTbl(ListInfoCnt)
            With ListInfoTbl(ListInfoCnt)
                .Tno = DBFunctionSUSR.dr1.Fields.Item(0).Value
                .Sno = DBFunctionSUSR.dr1.Fields.Item(1).Value.ToString()
                .Owner = DBFunctionSUSR.dr1.Fields.Item(2).Value.ToString()
                .Uname = DBFunctionSUSR.dr1.Fields.Item(3).Value.ToString()
                .Mname = DBFunctionSUSR.dr1.Fields.Item(4).Value.ToString()
                lvList.Items.Add(New ListViewItem(New String() {.Sno, .Owner, .Uname, .Mname}))
            End With
            DBFunctionSUSR.dr1.MoveNext()
        Loop
        DBFunctionSUSR.dr1.Close()
        If Not DBFunctionSUSR.DBClose(DBFunctionSUSR.cn1, "22") Then End
    End Sub

    Private Sub btnAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAdd.Click
        ConsoleData.EAFlag = True
        EditRow()
    End Sub

    Private Sub btnEdit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEdit.Click
        If lvList.SelectedIndices.Count = 0 Then Exit Sub
        ListInfoWk = ListInfoTbl(lvList.SelectedIndices(0) + 1)
        ConsoleData.EAFlag = False
        EditRow()
    End Sub

    ''' <summary>Shows frmEdit, and reads the list again when it wrote its row.</summary>
    Private Sub EditRow()
        ConsoleData.EditFlag = False
        Dim frm As New frmEdit
        frm.ShowDialog(Me)
        If ConsoleData.EditFlag Then ListLoad()
    End Sub
End Class
