''' <summary>
''' The console's start: the database as the server programs set it, the Control row into
''' ControlTbl, the registration dialog while the product is not registered, then the USB list.
''' </summary>
Module susConsole
    <STAThread()>
    Sub main()
        DBPath = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\SuspiciousUSBShutout"
        DBName = "susDatabase"

        If Not DBFunctionSUSR.DBOpen(DBFunctionSUSR.cn1, DBName, DBPath, "1") Then End
        If Not DBFunctionSUSR.RecordSelect(DBFunctionSUSR.cn1, DBFunctionSUSR.cmd1, DBFunctionSUSR.dr1, DBName, _
                                           "Control", "FirstAccessDate, RegFlag, UName, PWD", "2") Then End
        If Not DBFunctionSUSR.dr1.EOF Then
            ControlTbl.FirstAccessDate = DBFunctionSUSR.dr1.Fields.Item(0).Value
            ControlTbl.RegFlag = DBFunctionSUSR.dr1.Fields.Item(1).Value
            ControlTbl.UName = DBFunctionSUSR.dr1.Fields.Item(2).Value.ToString()
            ControlTbl.PWD = DBFunctionSUSR.dr1.Fields.Item(3).Value.ToString()
        End If
        DBFunctionSUSR.dr1.Close()
        If Not DBFunctionSUSR.DBClose(DBFunctionSUSR.cn1, "3") Then End

        If Not ControlTbl.RegFlag Then
            Dim reg As New frmReg
            reg.ShowDialog()
        End If
        Application.Run(New frmMain)
    End Sub
End Module
