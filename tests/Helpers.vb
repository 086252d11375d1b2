Imports System.Diagnostics

<Assembly: Xunit.CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>What the tests share: message boxes, the .sreg files, and child processes.</summary>
Module Helpers
    ''' <summary>Where the programs keep their .sreg files and database on this host.</summary>
    Public ReadOnly Common As String = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData)
    Public ReadOnly Bin As String = AppDomain.CurrentDomain.BaseDirectory
    ''' <summary>The client's and the server's settings keys (the .sreg files under Common).</summary>
    Public Const ClientKey As String = "Software\SuspiciousUSBShutout\Client"
    Public Const ServerKey As String = "Software\SuspiciousUSBShutout\Server"

    ''' <summary>Runs action on this thread while another answers each message box that opens.</summary>
    Function Messages(ByVal action As Action) As List(Of String)
        Dim texts As New List(Of String)
        Dim seen As New HashSet(Of Form)
        Dim done As Boolean = False
        Dim answerer As New Threading.Thread(
            Sub()
                Do Until done
                    Dim box As Form = Driver.OpenForm(Function(f) Driver.IsMessageBox(f) AndAlso Not seen.Contains(f))
                    If box IsNot Nothing Then
                        seen.Add(box)
                        SyncLock texts
                            texts.Add(Driver.Answer(box))
                        End SyncLock
                    End If
                    Threading.Thread.Sleep(30)
                Loop
            End Sub)
        answerer.Start()
        Try
            action()
            Application.DoEvents()
        Finally
            done = True
            answerer.Join()
        End Try
        Return texts
    End Function

    ''' <summary>Runs action on this thread while Driver steps are played against its windows.</summary>
    Function Played(ByVal steps() As String, ByVal action As Action) As String
        Dim output As New IO.StringWriter
        Dim player As New Threading.Thread(Sub() Driver.Play(steps, output))
        player.Start()
        action()
        player.Join()
        Return output.ToString().Replace(vbCr, "").TrimEnd(ChrW(10))
    End Function

    ''' <summary>Writes KEY.sreg with these "name=value" lines, as the programs' REG section.</summary>
    Sub WriteSreg(ByVal key As String, ByVal ParamArray lines() As String)
        Dim path As String = IO.Path.Combine(Common, key.Replace("\", "/") & ".sreg")
        IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(path))
        IO.File.WriteAllText(path, "[REG]" & vbCrLf & String.Join("", lines.Select(Function(l) l & vbCrLf)))
    End Sub

    Function ReadSreg(ByVal key As String) As String
        Dim path As String = IO.Path.Combine(Common, key.Replace("\", "/") & ".sreg")
        Return If(IO.File.Exists(path), IO.File.ReadAllText(path), "")
    End Function

    Public ReadOnly Database As String = IO.Path.Combine(Common, "SuspiciousUSBShutout/susDatabase.sus")

    ''' <summary>Makes the server's database anew from the schema, then runs these statements on it.</summary>
    Sub FreshDatabase(ByVal ParamArray statements() As String)
        IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(Database))
        IO.File.Delete(Database)
        Query(IO.File.ReadAllText(IO.Path.Combine(Bin, "susDatabase.sql")) & String.Join(";", statements))
    End Sub

    ''' <summary>Runs SQL on the database; gives back the rows it reads, "a|b" each, joined by ";".</summary>
    Function Query(ByVal sql As String) As String
        Dim rows As New List(Of String)
        Using db As New Mono.Data.Sqlite.SqliteConnection("Data Source=" & Database), cmd As Mono.Data.Sqlite.SqliteCommand = db.CreateCommand()
            db.Open()
            cmd.CommandText = sql
            Using r As Mono.Data.Sqlite.SqliteDataReader = cmd.ExecuteReader()
                While r.Read()
                    rows.Add(String.Join("|", Enumerable.Range(0, r.FieldCount).Select(Function(i) Text(r.GetValue(i)))))
                End While
            End Using
        End Using
        Return String.Join(";", rows)
    End Function

    Private Function Text(ByVal value As Object) As String
        If TypeOf value Is DBNull Then Return "NULL"
        If TypeOf value Is Date Then Return CDate(value).ToString("yyyy-MM-dd HH:mm:ss")
        Return CStr(value)
    End Function

    ''' <summary>Waits for a condition, 30 s unless told; true when it came.</summary>
    Function Eventually(ByVal condition As Func(Of Boolean), Optional ByVal seconds As Integer = 30) As Boolean
        Dim limit As Date = Now.AddSeconds(seconds)
        Do Until condition()
            If Now > limit Then Return False
            Threading.Thread.Sleep(100)
        Loop
        Return True
    End Function

    ''' <summary>Starts a program of the test folder under Mono, as the README starts it.</summary>
    Function Start(ByVal exe As String, ByVal ParamArray args() As String) As Process
        Dim info As New ProcessStartInfo("mono", """" & IO.Path.Combine(Bin, exe) & """ " & String.Join(" ", args.Select(Function(a) """" & a & """")))
        info.UseShellExecute = False
        info.RedirectStandardOutput = True
        info.WorkingDirectory = Bin
        Return Process.Start(info)
    End Function

    ''' <summary>Whether susSub1 runs, as susWatcher itself checks it.</summary>
    Function Sub1Running(Optional ByRef id As Integer = 0) As Boolean
        Return susWatcher.susWatcher.ProcessAliveCheck("susSub1.exe", "susSub1.exe".Length, id)
    End Function

    Sub StopSub1()
        Dim id As Integer
        Do While Sub1Running(id)
            Process.GetProcessById(id).Kill()
            Threading.Thread.Sleep(300)
        Loop
    End Sub

    ''' <summary>Plays Driver steps against a program's own start, to its end; gives back what it printed.</summary>
    Function Drive(ByVal exe As String, ByVal ParamArray steps() As String) As String
        ' A file, not a pipe: a program that it starts (susSub1) would hold the pipe open.
        Dim output As String = IO.Path.GetTempFileName()
        Dim p As Process = Start("susTests.exe", {output, exe}.Concat(steps).ToArray())
        Dim ended As Boolean = p.WaitForExit(60000)
        If Not ended Then p.Kill()
        Return (IO.File.ReadAllText(output) & If(ended, "", "killed")).Replace(vbCr, "").TrimEnd(ChrW(10))
    End Function
End Module

''' <summary>The server stand-in, on the port that Server.sreg names; Lines holds what it printed.</summary>
Class ServerStandIn
    Implements IDisposable
    Public Const Port As Integer = 50100
    Public ReadOnly Lines As New List(Of String)
    Private ReadOnly Server As Process

    Sub New()
        WriteSreg(ServerKey, "PortNo=" & Port)
        Server = Start("susServer.exe")
        AddHandler Server.OutputDataReceived, Sub(sender, e) If e.Data IsNot Nothing Then SyncLock Lines : Lines.Add(e.Data) : End SyncLock
        Server.BeginOutputReadLine()
        Eventually(Function() Records("") > 0)
    End Sub

    ''' <summary>The records it got whose JobId is jobId ("" once it listens: its first line).</summary>
    Function Records(ByVal jobId As String) As Integer
        SyncLock Lines
            Return If(jobId = "", Lines.Count, Lines.Where(Function(l) l.StartsWith("record " & jobId & " ")).Count())
        End SyncLock
    End Function

    Sub Dispose() Implements IDisposable.Dispose
        Server.Kill()
        Server.WaitForExit()
    End Sub
End Class
