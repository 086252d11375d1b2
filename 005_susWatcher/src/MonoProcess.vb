''' <summary>
''' Under Mono every other program's ProcessName is the runtime's ("mono-sgen"), and the program's
''' exe is the runtime's first argument. The start checks and ProcessAliveCheck (susClientInit,
''' susOldDataCleanUp, susWatcher, susClientEndRequest) ask for names through this module.
''' </summary>
Module MonoProcess
    ''' <summary>
    ''' A process's name as Windows gives it: for a Mono process, its exe's name without ".exe";
    ''' for any other, its ProcessName; "" for a process that has ended.
    ''' </summary>
    Function ProcessName(ByVal p As Process) As String
        Try
            If Not p.ProcessName.StartsWith("mono") Then Return p.ProcessName
            Return IO.Path.GetFileNameWithoutExtension(IO.File.ReadAllText("/proc/" & p.Id & "/cmdline").Split(Chr(0))(1))
        Catch ex As Exception
            Return ""
        End Try
    End Function

    ''' <summary>The running processes of this name, as Process.GetProcessesByName gives them on Windows.</summary>
    Function GetProcessesByName(ByVal name As String) As Process()
        Return Process.GetProcesses.Where(Function(p) ProcessName(p) = name).ToArray()
    End Function
End Module
