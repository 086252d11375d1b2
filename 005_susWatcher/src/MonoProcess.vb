''' <summary>
''' Under Mono every program's ProcessName is the runtime's ("mono-sgen"), and the program's exe is
''' the runtime's first argument. ProcessAliveCheck (susWatcher, susClientEndRequest) asks MonoExe.
''' </summary>
Module MonoProcess
    ''' <summary>The exe that a Mono process runs; empty for any other process.</summary>
    Function MonoExe(ByVal p As Process) As String
        Try
            If p.ProcessName.StartsWith("mono") Then Return IO.Path.GetFileName(IO.File.ReadAllText("/proc/" & p.Id & "/cmdline").Split(Chr(0))(1))
        Catch ex As Exception
        End Try
        Return ""
    End Function
End Module
