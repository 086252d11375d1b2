Imports Xunit
Imports DB = susOldDataCleanUp.DBFunctionSUSR

''' <summary>susOldDataCleanUp's schedule, and the DBFunctionSUSR rules that it and susConsole use.</summary>
Public Class CleanUpTests
    ''' <summary>300 padded rows 13 months old, and one each 11 months old and new.</summary>
    Private Shared Sub LogRecords()
        Dim old As String = Now.AddMonths(-13).ToString("yyyy-MM-dd HH:mm:ss")
        ' The recursive CTE counts 1 to 300, so 300 old rows go in, each with a 200-character user
        ' name from printf('%.200c', 'u'); deleting these padded rows leaves free pages that only
        ' compaction removes.
        FreshDatabase("WITH RECURSIVE n(i) AS (SELECT 1 UNION ALL SELECT i + 1 FROM n WHERE i < 300) " &
                      "INSERT INTO AccessInfo SELECT '2', '" & old & "', printf('%.200c', 'u'), 'pc' FROM n",
                      "INSERT INTO AccessInfo VALUES ('2', '" & Now.AddMonths(-11).ToString("yyyy-MM-dd HH:mm:ss") & "', 'kept', 'pc')",
                      "INSERT INTO AccessInfo VALUES ('1', datetime('now', 'localtime'), 'new', 'pc')")
    End Sub

    <Fact>
    Sub InItsHourItDeletesRecordsOlderThanTwelveMonthsAndCompacts()
        LogRecords()
        ' RegTimerDay is stored as DayOfWeek + 1, from Sunday 1 to Saturday 7, and RegTimerTime as
        ' the current hour, so the run is due now.
        WriteSreg(ServerKey, "RegTimerTime=" & Now.Hour, "RegTimerDay=" & (Now.DayOfWeek + 1))
        Dim p As Process = Start("susOldDataCleanUp.exe")
        ' CleanUpworking=0 in the server settings marks the run as finished; the process is then
        ' killed rather than awaited.
        Assert.True(Eventually(Function() ReadSreg(ServerKey).Contains("CleanUpworking=0")))
        p.Kill()
        Assert.Equal("kept;new", Query("SELECT UserName FROM AccessInfo ORDER BY dbDateTime"))
        ' A freelist count of 0 shows the file was compacted after the delete.
        Assert.Equal("0", Query("PRAGMA freelist_count"))
        Assert.False(IO.File.Exists(IO.Path.Combine(Common, "SuspiciousUSBShutout/Compact_susDatabase.sus")))
    End Sub

    <Fact>
    Sub InAnotherHourOrOnAnotherDayNothingIsDeleted()
        ' First comes the next hour (23 wraps to 0) with day 0, then this hour on tomorrow's day
        ' value: on Saturday, (6 + 1) Mod 7 + 1 = 1, Sunday's value.
        For Each schedule As String() In {New String() {"RegTimerTime=" & (Now.Hour + 1) Mod 24, "RegTimerDay=0"},
                                          New String() {"RegTimerTime=" & Now.Hour, "RegTimerDay=" & ((Now.DayOfWeek + 1) Mod 7 + 1)}}
            LogRecords()
            WriteSreg(ServerKey, schedule)
            Dim p As Process = Start("susOldDataCleanUp.exe")
            ' A run that does not happen gives no sign, so the test just waits four seconds before
            ' checking.
            Threading.Thread.Sleep(4000)
            p.Kill()
            Assert.Equal("302", Query("SELECT COUNT(*) FROM AccessInfo"))
            Assert.DoesNotContain("CleanUpworking", ReadSreg(ServerKey))
        Next
    End Sub

    <Fact>
    Sub AnEndRequestIsClearedAndEndsIt()
        WriteSreg(ServerKey, "CleanUpEndRequerst=1")
        ' CleanUpEndRequerst is spelled as the program reads it; the program must exit within 30
        ' seconds and reset the key to 0.
        Assert.True(Start("susOldDataCleanUp.exe").WaitForExit(30000))
        Assert.Contains("CleanUpEndRequerst=0", ReadSreg(ServerKey))
    End Sub

    Private Shared Function Open() As Boolean
        Return DB.DBOpen(DB.cn1, "susDatabase", Common & "\SuspiciousUSBShutout", "1")
    End Function

    <Fact>
    Sub DatabaseCallsCountDeleteInsertAndUpdateAsTheirCallersAsk()
        ' Tno is assigned by the database; the last check expects S4 at Tno 4, not the freed 3.
        FreshDatabase("INSERT INTO USBList (SNo, Owner) VALUES ('S1', 'o1'), ('S2', 'o2'), ('S3', 'o3')")
        Dim n As Integer
        Assert.True(Open())
        ' SNo <> 'S2' matches S1 and S3, so n is 2.
        Assert.True(DB.RecordCountGet(DB.cn1, DB.cmd1, DB.dr1, "susDatabase", "USBList", "SNo <> 'S2'", n, "2"))
        Assert.Equal(2, n)
        Assert.True(DB.RecordDelete(DB.cn1, DB.cmd1, DB.dr1, "susDatabase", "USBList", "SNo = 'S3'", "3"))
        ' Values are SQL literals: NULL for none, and 'u''4' stores u'4.
        Assert.True(DB.RecordInsert(DB.cn1, DB.cmd1, DB.dr1, "susDatabase", "USBList", "SNo, Owner, Uname, Mname", "'S4', NULL, 'u''4', NULL", "4"))
        Assert.True(DB.RecordUpdate(DB.cn1, DB.cmd1, DB.dr1, "susDatabase", "USBList", "Tno = 1", "Sno = 'S1x', Owner = NULL", "", "5"))
        ' An empty SET list takes the delete-then-insert path with no WHERE, so Control ends
        ' holding only this row, one value per column.
        Assert.True(DB.RecordUpdate(DB.cn1, DB.cmd1, DB.dr1, "susDatabase", "Control", "", "", "'2026-01-02 03:04:05', TRUE, 'name', 'pwd', FALSE", "6"))
        Assert.True(DB.RecordCountGet(DB.cn1, DB.cmd1, DB.dr1, "susDatabase", "USBList", "", n, "7"))
        Assert.True(DB.DBClose(DB.cn1, "8"))
        Assert.Equal(3, n)
        Assert.Equal("1|S1x|NULL|NULL|NULL;2|S2|o2|NULL|NULL;4|S4|NULL|u'4|NULL", Query("SELECT * FROM USBList"))
        Assert.Equal("2026-01-02 03:04:05|True|name|pwd|False", Query("SELECT * FROM Control"))
    End Sub

    <Fact>
    Sub AFailedCallShowsItsStepCodeAndReturnsFalse()
        FreshDatabase()
        Dim n As Integer
        Assert.True(Open())
        Assert.Collection(Messages(Sub() Assert.False(DB.RecordCountGet(DB.cn1, DB.cmd1, DB.dr1, "susDatabase", "NoTable", "", n, "9"))),
                          Sub(m) Assert.EndsWith("(9)", m))
        Assert.True(DB.DBClose(DB.cn1, "8"))
        IO.File.Delete(Database)
        ' DBOpen now fails, as the Jet layer opens with FailIfMissing=True instead of making an
        ' empty file; the one message carries Open's step code 1.
        Assert.Collection(Messages(Sub() Assert.False(Open())), Sub(m) Assert.EndsWith("(1)", m))
    End Sub
End Class
