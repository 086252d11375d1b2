''' <summary>
''' The program that susWatcher starts from its own folder and starts again when it dies. It runs
''' until the client value EndRequestSub1 is "1", then sets it back to "0" and ends.
''' </summary>
Module susSub1
    Sub main()
        Do Until GetReg("Software\SuspiciousUSBShutout\Client", "EndRequestSub1") = "1"
            Threading.Thread.Sleep(1000)
        Loop
        SetReg("Software\SuspiciousUSBShutout\Client", "EndRequestSub1", "0")
    End Sub
End Module
