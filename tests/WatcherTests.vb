Imports Xunit
Imports Watcher = susWatcher

''' <summary>susWatcher with the server stand-in: the USB list, its menu, the trial's end, and the log queue.</summary>
Public Class WatcherTests
    ''' <summary>
    ''' Two USBList rows with NULLs in different columns; the tests expect ListCnt=2 from them, and
    ''' a NULL comes back as an empty field in ListTbl, as in "AB12|o1|user1|".
    ''' </summary>
    Const Rows As String = "INSERT INTO USBList (SNo, Owner, Uname, Mname) VALUES ('AB12', 'o1', 'user1', NULL), ('Z9', NULL, NULL, 'pc2')"
    Shared ReadOnly Folder As String = IO.Path.Combine(Common, "SuspiciousUSBShutout/Client")
    ''' <summary>
    ''' The cache and queue files are per user, named after Environment.UserName, in the client
    ''' folder under Common.
    ''' </summary>
    Friend Shared ReadOnly Cache As String = IO.Path.Combine(Folder, "ListInfoFile_" & Environment.UserName)
    Shared ReadOnly Queue As String = IO.Path.Combine(Folder, "WorkFile_" & Environment.UserName)

    ''' <summary>Client settings that point at the stand-in on this machine; no cache, queue or susSub1.</summary>
    Friend Shared Sub Client(Optional ByVal reqIntvl As Integer = 60)
        WriteSreg(ClientKey, "Mode=Online", "IPAddress=127.0.0.1", "PortNo=" & ServerStandIn.Port, "ReqIntvl=" & reqIntvl)
        IO.Directory.CreateDirectory(Folder)
        IO.File.Delete(Cache)
        IO.File.Delete(Queue)
        StopSub1()
    End Sub

    <Fact>
    Sub StartTakesTheListFromTheServerElseFromTheCacheFileAndStartsSusSub1()
        FreshDatabase(Rows)
        Client()
        Using server As New ServerStandIn
            ' Drive waits for frmWatcher before reading the field, and the Using block ends only
            ' after Drive returns, so the server is up for the whole run.
            Assert.Equal("susWatcher.DataArea.ListCnt=2", Drive("susWatcher.exe", "form:frmWatcher", "value:susWatcher.DataArea.ListCnt", "exit"))
        End Using
        Assert.True(Sub1Running())
        ' The cache file that run wrote is fed back through SaveData and MakeListTbl in this
        ' process; ListTbl's first entry is skipped and the rest must match the two inserted rows.
        Watcher.DataArea.SaveData = IO.File.ReadAllText(Cache)
        Watcher.susWatcher.MakeListTbl()
        Assert.Equal({"AB12|o1|user1|", "Z9|||pc2"}, Watcher.DataArea.ListTbl.Skip(1).Select(Function(r) String.Join("|", r.Sno, r.Owner, r.Uname, r.Mname)))

        ' With the cache file the list is read from it: the server is down.
        StopSub1()
        ' With no ServerStandIn running, the count still comes out as 2, from the cache file
        ' written above.
        Assert.Equal("susWatcher.DataArea.ListCnt=2", Drive("susWatcher.exe", "form:frmWatcher", "value:susWatcher.DataArea.ListCnt", "exit"))
        StopSub1()
    End Sub

    <Fact>
    Sub TheMenuReadsTheListAgainOrSaysItCouldNot()
        FreshDatabase(Rows)
        Client()
        Using server As New ServerStandIn
            Assert.Equal("msg=USBリストを読み込みました。", Drive("susWatcher.exe", "form:frmWatcher", "click:mnuReq", "msg", "exit"))
        End Using
        ' The same menu click as above, now with the server gone, must give the other message.
        Assert.Equal("msg=USBリストを読み込みませんでした。", Drive("susWatcher.exe", "form:frmWatcher", "click:mnuReq", "msg", "exit"))
        StopSub1()
    End Sub

    <Fact>
    Sub AnExpiredTrialEndsItFromTheMenu()
        FreshDatabase(Rows)
        Client()
        Using server As New ServerStandIn
            ' Drive runs on a task so that this thread can change the database during the
            ' watcher's four-second sleep before the menu click.
            Dim run As Threading.Tasks.Task(Of String) = Threading.Tasks.Task.Run(Function() Drive("susWatcher.exe", "form:frmWatcher", "sleep:4000", "click:mnuReq", "msg"))
            ' The start's request and the send thread's first one are answered with the list.
            Assert.True(Eventually(Function() server.Records("0") >= 2))
            ' ExpireFlag is set only after the two JobId "0" records, so the menu's request is the
            ' first to meet the expired trial; afterwards the cache file must be gone and susSub1
            ' stopped.
            Query("UPDATE Control SET ExpireFlag = TRUE")
            Assert.Equal("msg=試用期間が切れていますので終了します。", run.Result)
        End Using
        Assert.False(IO.File.Exists(Cache))
        Assert.False(Sub1Running())
    End Sub

    Private Shared Function Record(ByVal user As String) As Watcher.DataArea.LogFmt_STR
        ' Every record shares JobId "2", one date and machine "pc"; only the user name tells them
        ' apart, which is how the queue's order is checked.
        Return New Watcher.DataArea.LogFmt_STR With {.JobId = "2", .wDate = #1/2/2026 3:04:05 AM#, .UserName = user, .MachineName = "pc"}
    End Function

    <Fact>
    Sub RecordsStayQueuedInOrderWhileTheServerIsDownAndAllReachItLater()
        FreshDatabase()
        Client()
        Watcher.DataArea.IP = "127.0.0.1"
        Watcher.DataArea.PortNo = ServerStandIn.Port
        Watcher.DataArea.WorkFilePath = Queue
        ' ReceiveData is set to "OK" first so that AgentThread clearing it, with no server
        ' listening, is visible.
        Watcher.DataArea.ReceiveData = "OK"
        Watcher.susAgentThread.AgentThread()
        Assert.False(Watcher.DataArea.SendResult)
        Assert.Equal("", Watcher.DataArea.ReceiveData)

        ' With the server down, each SendServer appends a tab-separated line to the queue file in
        ' call order, the date written by ToString() under the current settings.
        Watcher.susWatcher.SendServer(Record("a"))
        Watcher.susWatcher.SendServer(Record("b"))
        Dim queued As String = "2" & vbTab & #1/2/2026 3:04:05 AM#.ToString() & vbTab
        Assert.Equal({queued & "a" & vbTab & "pc", queued & "b" & vbTab & "pc"}, IO.File.ReadAllLines(Queue))
        Using server As New ServerStandIn
            ' Once the server is up, SendServerY empties the queue: the file is deleted and
            ' AccessInfo holds a then b, in rowid order.
            Watcher.susWatcher.SendServerY()
        End Using
        Assert.False(IO.File.Exists(Queue))
        Assert.Equal("2|2026-01-02 03:04:05|a|pc;2|2026-01-02 03:04:05|b|pc", Query("SELECT * FROM AccessInfo ORDER BY rowid"))

        ' A queued line whose date was written under other regional settings is left out; the lines after it are still sent.
        Using server As New ServerStandIn
            Dim c As String = "2|2026-01-02 03:04:05|c|pc"
            ' In both cases "x" never reaches AccessInfo while "c" does; a new record "d" sent by
            ' SendServer lands after the queued "c".
            For Each send In {(New Action(Sub() Watcher.susWatcher.SendServer(Record("d"))), c & ";2|2026-01-02 03:04:05|d|pc"),
                              (New Action(AddressOf Watcher.susWatcher.SendServerY), c)}
                ' The table is emptied and the queue written anew on each pass so that both cases
                ' start from the same state.
                Query("DELETE FROM AccessInfo")
                IO.File.WriteAllText(Queue, "2" & vbTab & "16.12.2026 10:00:00" & vbTab & "x" & vbTab & "pc" & vbCrLf & queued & "c" & vbTab & "pc" & vbCrLf)
                send.Item1()
                Assert.False(IO.File.Exists(Queue))
                Assert.Equal(send.Item2, Query("SELECT * FROM AccessInfo ORDER BY rowid"))
            Next
        End Using
    End Sub

    <Fact>
    Sub EveryReqIntvlMinutesItAsksForTheListAndSendsTheQueue()
        FreshDatabase(Rows)
        Client(1)
        IO.File.WriteAllText(Cache, "")
        ' This queued date comes from Now.ToString(), so it is written under the current settings.
        IO.File.WriteAllText(Queue, "1" & vbTab & Now.ToString() & vbTab & "queued" & vbTab & "pc" & vbCrLf)
        Dim agent As Process = Start("susWatcher.exe")
        ' The watcher first runs five seconds with no server; Client(1) sets ReqIntvl to one
        ' minute, so the 90 s wait spans at least one interval after the server starts, in which
        ' the queued row must arrive, the queue file vanish and the cache file fill.
        Threading.Thread.Sleep(5000)
        Using server As New ServerStandIn
            Assert.True(Eventually(Function() Query("SELECT UserName FROM AccessInfo") = "queued" AndAlso Not IO.File.Exists(Queue) AndAlso
                                          New IO.FileInfo(Cache).Exists AndAlso New IO.FileInfo(Cache).Length > 0, 90))
        End Using
        ' The watcher is killed before the susSub1 it started is stopped.
        agent.Kill()
        agent.WaitForExit()
        StopSub1()
    End Sub
End Class
