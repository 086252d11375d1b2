Imports Xunit
Imports Client = susClientInit

''' <summary>susClientInit: its start loads the client settings; 設定 saves them; closing resets.</summary>
Public Class ClientInitTests
    ''' <summary>
    ''' Reads a value through susClientInit's own RegAccess7, so the checks see exactly what the
    ''' program stored.
    ''' </summary>
    Private Shared Function Stored(ByVal name As String) As String
        Return Client.RegAccess7.GetReg(ClientKey, name)
    End Function

    <Fact>
    Sub StartShowsStoredSettingsElseTheIniCopiedFromWkDir()
        WriteSreg(ClientKey, "Mode=Offline", "IPAddress=srv01", "PortNo=50001", "ReqIntvl=5", "AddCnt=0", "DelCnt=0")
        Assert.Equal("cmbMode=Offline" & vbLf & "txtIP=srv01" & vbLf & "txtPort=50001",
                     Drive("susClientInit.exe", "form:frmInit", "show:cmbMode", "show:txtIP", "show:txtPort", "exit"))

        ' PortNo missing: the ini is read, after it is copied from the wkDir folder.
        WriteSreg(ClientKey, "Mode=Offline", "IPAddress=srv01", "ReqIntvl=5", "AddCnt=0", "DelCnt=0")
        ' With PortNo missing, the ini's values (Online, srv02, 50002) differ from every stored
        ' one, so the shown values prove the ini was read.
        Dim wk As String = IO.Path.Combine(IO.Path.GetTempPath(), "wkDir")
        IO.Directory.CreateDirectory(wk)
        IO.Directory.CreateDirectory(IO.Path.Combine(Common, "SuspiciousUSBShutout/Client"))
        IO.File.WriteAllText(IO.Path.Combine(wk, "susClientInit.ini"),
            "[NETSECTION]" & vbCrLf & "susMode=Online" & vbCrLf & "susIPAddress=srv02" & vbCrLf & "susPortNo=50002" & vbCrLf)
        ' wkDir names the folder the ini comes from; after the run the value must be empty and the
        ' ini must sit in the common Client folder.
        Client.RegAccess7.SetRegX(ClientKey, "wkDir", wk)
        Assert.Equal("cmbMode=Online" & vbLf & "txtIP=srv02" & vbLf & "txtPort=50002",
                     Drive("susClientInit.exe", "form:frmInit", "show:cmbMode", "show:txtIP", "show:txtPort", "exit"))
        Assert.Equal("", Client.RegAccess7.GetRegX(ClientKey, "wkDir"))
        Assert.True(IO.File.Exists(IO.Path.Combine(Common, "SuspiciousUSBShutout/Client/susClientInit.ini")))
    End Sub

    <Fact>
    Sub ASecondCopyEndsAtOnceWhileTheFirstRuns()
        ' The first copy gets three seconds to start; a second copy must then exit within ten
        ' seconds while the first runs on.
        Dim first As Process = Start("susClientInit.exe")
        Threading.Thread.Sleep(3000)
        Try
            Assert.True(Start("susClientInit.exe").WaitForExit(10000))
            Assert.False(first.HasExited)
        Finally
            first.Kill()
            first.WaitForExit()
        End Try
    End Sub

    ''' <summary>
    ''' Fills the shared DataArea and ADataArea values that the form reads when it is made.
    ''' </summary>
    Private Shared Function Opened() As Client.frmInit
        Client.DataArea.IP = "srv01"
        Client.DataArea.Port = "50001"
        Client.ADataArea.Mode = "Online"
        Client.DataArea.ReqIntvl = 15
        Client.DataArea.AddCnt = 1
        ' The letter arrays are used from index 1, matching the counts of 1 and the keys
        ' AddLetter1 and DelLetter1.
        Client.DataArea.AddLetter = {"", "E:\"}
        Client.DataArea.DelCnt = 1
        Client.DataArea.DelLetter = {"", "F:\"}
        Client.susClientInit.SetFlag = False
        Dim f As New Client.frmInit
        f.Show()
        Return f
    End Function

    <Fact>
    Sub SaveWritesEverySettingAndCloses()
        ' Settings start empty, so every value read back after the save must have been written by
        ' it.
        WriteSreg(ClientKey)
        Dim f As Client.frmInit = Opened()
        f.txtIP.Text = "srv03"
        f.txtPort.Text = "50003"
        f.cmbMode.Text = "Offline"
        ' Button2 saves: it must show no message and close the form.
        Assert.Empty(Messages(Sub() f.Button2.PerformClick()))
        Assert.True(f.IsDisposed)
        ' ReqIntvl and the letters can only come from DataArea, since the test sets them only
        ' there.
        Assert.Equal({"Offline", "srv03", "50003", "15", "1", "E:\", "1", "F:\"},
                     {"Mode", "IPAddress", "PortNo", "ReqIntvl", "AddCnt", "AddLetter1", "DelCnt", "DelLetter1"}.Select(AddressOf Stored))
    End Sub

    <Fact>
    Sub SaveRefusesEachBadEntryAndWritesNothing()
        WriteSreg(ClientKey, "Mode=Online")
        Dim f As Client.frmInit = Opened()
        ' Each case is (IP, port, mode) with its one message: an empty IP, a port that is not a
        ' whole number, a port out of range at 65536 and at 0, then the mode Local.
        For Each bad In {({"", "50003", "Online"}, "IPアドレス又はホスト名の指定が正しくありません。"),
                         ({"srv03", "5x", "Online"}, "ポート番号の指定が正しくありません。"),
                         ({"srv03", "1.5", "Online"}, "ポート番号の指定が正しくありません。"),
                         ({"srv03", "65536", "Online"}, "ポート番号の範囲が正しくありません。"),
                         ({"srv03", "0", "Online"}, "ポート番号の範囲が正しくありません。"),
                         ({"srv03", "50003", "Local"}, "モードの指定が正しくありません。")}
            f.txtIP.Text = bad.Item1(0)
            f.txtPort.Text = bad.Item1(1)
            f.cmbMode.Text = bad.Item1(2)
            Assert.Equal({bad.Item2}, Messages(Sub() f.Button2.PerformClick()))
            Assert.False(f.IsDisposed)
            ' The stored settings stay the one Mode=Online line, so a refused save writes nothing.
            Assert.Equal("[REG]" & vbCrLf & "Mode=Online" & vbCrLf, ReadSreg(ClientKey))
        Next
        ' The form stays open after every refusal, so the test disposes it.
        f.Dispose()
    End Sub

    <Fact>
    Sub ClosingUnsavedWritesTheDefaultsAndKeepsTheLetters()
        WriteSreg(ClientKey, "Mode=Offline", "IPAddress=srv01", "PortNo=50001", "AddCnt=1", "AddLetter1=E:\")
        Dim f As Client.frmInit = Opened()
        f.Close()
        Assert.Equal({"Online", "127.0.0.1", "49600", "15", "1", "E:\"},
                     {"Mode", "IPAddress", "PortNo", "ReqIntvl", "AddCnt", "AddLetter1"}.Select(AddressOf Stored))
    End Sub
End Class
