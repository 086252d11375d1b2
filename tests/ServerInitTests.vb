Imports Xunit
Imports Server = susServerInit

''' <summary>susServerInit: shows the server port, stores a valid one and ends, refuses a bad one.</summary>
Public Class ServerInitTests
    <Fact>
    Sub FirstStartWritesTheDefaultPortThenSaveStoresANewOneAndEnds()
        IO.File.Delete(IO.Path.Combine(Common, "Software/SuspiciousUSBShutout/Server.sreg"))
        ' Under Mono, making the .sreg file and granting the folder and database rights each show
        ' AccessRightChange's PlatformNotSupportedException message.
        Assert.EndsWith("txtPort=49600", Drive("susServerInit.exe", "msg", "msg", "msg", "form:frmInit", "show:txtPort", "exit"))
        Assert.Equal("49600", Server.RegAccess7.GetReg(ServerKey, "PortNo"))

        WriteSreg(ServerKey, "PortNo=50004", "EndRequest=1")
        Assert.Equal("txtPort=50004",
                     Drive("susServerInit.exe", "form:frmInit", "show:txtPort", "set:txtPort=50005", "click:Button2"))
        Assert.Equal("50005", Server.RegAccess7.GetReg(ServerKey, "PortNo"))
        Assert.Equal("", Server.RegAccess7.GetReg(ServerKey, "EndRequest"))
    End Sub

    <Fact>
    Sub SaveRefusesAnEmptyNonNumericOrOutOfRangePort()
        WriteSreg(ServerKey, "PortNo=50004")
        Dim f As New Server.frmInit
        f.Show()
        For Each bad In {("", "ポート番号の指定が正しくありません。"), ("port", "ポート番号の指定が正しくありません。"),
                         ("0", "ポート番号の範囲が正しくありません。"), ("65536", "ポート番号の範囲が正しくありません。")}
            f.txtPort.Text = bad.Item1
            Assert.Equal({bad.Item2}, Messages(Sub() f.Button2.PerformClick()))
            Assert.Equal("50004", Server.RegAccess7.GetReg(ServerKey, "PortNo"))
        Next
        f.Dispose()
    End Sub
End Class
