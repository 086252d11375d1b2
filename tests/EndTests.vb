Imports Xunit

''' <summary>susWatcher's watch over susSub1, and susClientEndRequest ending both.</summary>
Public Class EndTests
    ''' <summary>Starts susWatcher, with a cache file, against the stand-in; returns once susSub1 runs.</summary>
    Private Shared Function Agent() As Process
        ' Client() deletes the cache file, so an empty one is written again here; the watcher then
        ' starts with a cache file present, as the summary says.
        FreshDatabase()
        WatcherTests.Client()
        IO.File.WriteAllText(WatcherTests.Cache, "")
        Dim p As Process = Start("susWatcher.exe")
        ' Agent returns only once susSub1 shows up under the same check susWatcher uses; if that
        ' takes over 30 s the assertion fails before the process is handed back.
        Assert.True(Eventually(Function() Sub1Running()))
        Return p
    End Function

    <Fact>
    Sub ADeadSusSub1IsReportedAndStartedAgain()
        Using server As New ServerStandIn
            Dim p As Process = Agent()
            Threading.Thread.Sleep(10000)
            ' After ten quiet seconds with susSub1 alive, no JobId "1" record has reached the
            ' server and exactly one susSub1 process exists.
            Assert.Equal(0, server.Records("1"))
            Assert.Equal(1, susWatcher.MonoProcess.GetProcessesByName("susSub1").Length)

            StopSub1()
            ' Once susSub1 is killed, one JobId "1" record must arrive and susSub1 must run again,
            ' within 60 s rather than Eventually's default 30.
            Assert.True(Eventually(Function() server.Records("1") = 1 AndAlso Sub1Running(), 60))
            ' The watcher is killed before susSub1 is stopped, since a live watcher starts susSub1
            ' again.
            p.Kill()
            p.WaitForExit()
            StopSub1()
        End Using
    End Sub

    <Fact>
    Sub EndRequestEndsSusWatcherAndSusSub1ThenDeletesTheSettings()
        Using server As New ServerStandIn
            Dim p As Process = Agent()
            Assert.True(Start("susClientEndRequest.exe").WaitForExit(60000))
            Assert.True(p.WaitForExit(10000))
            Assert.False(Sub1Running())
            Assert.Equal(1, server.Records("3"))
        End Using
        ' Checked after the Using block has killed the server: every value is emptied except
        ' ReqIntvl=60, and the two EndRequest names are present with empty values.
        Assert.Equal("[REG]" & vbCrLf & "Mode=" & vbCrLf & "IPAddress=" & vbCrLf & "PortNo=" & vbCrLf & "ReqIntvl=60" & vbCrLf &
                     "EndRequest=" & vbCrLf & "EndRequestSub1=" & vbCrLf, ReadSreg(ClientKey))

        ' With neither program running, nothing is asked.
        WriteSreg(ClientKey, "Mode=Online", "IPAddress=127.0.0.1", "PortNo=" & ServerStandIn.Port)
        Assert.True(Start("susClientEndRequest.exe").WaitForExit(60000))
        ' Unlike the run above, the file ends with no ReqIntvl or EndRequest lines.
        Assert.Equal("[REG]" & vbCrLf & "Mode=" & vbCrLf & "IPAddress=" & vbCrLf & "PortNo=" & vbCrLf, ReadSreg(ClientKey))
    End Sub
End Class
