Imports System.Reflection

''' <summary>
''' Run as a child process of a test: "susTests.exe OUTPUT PROGRAM.exe STEP...". It starts the
''' program's own entry point on this thread and plays the steps against its windows on another,
''' writing what it sees to the file OUTPUT. The program's End then ends this process, as it would end the program.
''' Steps: form:NAME (wait for it), show:CONTROL, set:CONTROL=TEXT, click:CONTROL (a button or
''' menu item), list:LISTVIEW (print its rows), select:LISTVIEW=ROW, msg (answer the next message
''' box, printing its text), value:MODULE.FIELD (print a field of the program), sleep:MS, exit. A test plays steps in its own process too (Helpers.Played).
''' </summary>
Module Driver
    Const Wait As Integer = 20000
    Private Program As Assembly

    <STAThread()>
    Sub Main(ByVal args() As String)
        Dim output As New IO.StreamWriter(args(0)) With {.AutoFlush = True}
        Program = Assembly.LoadFrom(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, args(1)))
        Dim steps As New Threading.Thread(Sub() If Not Play(args.Skip(2).ToArray(), output) Then Environment.Exit(2))
        steps.IsBackground = True
        steps.Start()
        Dim entry As MethodInfo = Program.EntryPoint
        entry.Invoke(Nothing, If(entry.GetParameters().Length = 0, Nothing, New Object() {New String() {}}))
    End Sub

    ''' <summary>Plays the steps, printing to output; false when a step waited in vain.</summary>
    Function Play(ByVal steps() As String, ByVal output As IO.TextWriter) As Boolean
        Dim frm As Form = Nothing
        Dim box As Form = Nothing
        Dim answered As New HashSet(Of Form)
        For Each stp As String In steps
            Dim verb As String = stp.Split(":"c)(0)
            Dim arg As String = stp.Substring(verb.Length + If(stp.Contains(":"), 1, 0))
            Select Case verb
                Case "form"
                    frm = Until(Function() OpenForm(Function(f) f.Name = arg AndAlso Shown(f)))
                    If frm Is Nothing Then Exit Select
                Case "show"
                    output.WriteLine(arg & "=" & CStr(frm.Invoke(New Func(Of Object)(Function() Member(frm, arg).Text))))
                Case "list"
                    frm.Invoke(New MethodInvoker(
                        Sub()
                            For Each row As ListViewItem In Member(frm, arg).Items
                                output.WriteLine(String.Join("|", row.SubItems.Cast(Of ListViewItem.ListViewSubItem).Select(Function(c) c.Text)))
                            Next
                        End Sub))
                Case "select"
                    Dim parts() As String = arg.Split("="c)
                    frm.Invoke(New MethodInvoker(Sub() Member(frm, parts(0)).Items(CInt(parts(1))).Selected = True))
                Case "set"
                    Dim parts() As String = arg.Split("="c)
                    frm.Invoke(New MethodInvoker(Sub() Member(frm, parts(0)).Text = parts(1)))
                Case "click"
                    frm.BeginInvoke(New MethodInvoker(Sub() Member(frm, arg).PerformClick()))
                Case "msg"
                    box = Until(Function() OpenForm(Function(f) IsMessageBox(f) AndAlso Not answered.Contains(f)))
                    If box IsNot Nothing Then
                        answered.Add(box)
                        output.WriteLine("msg=" & Answer(box))
                    End If
                Case "value"
                    Dim dot As Integer = arg.LastIndexOf("."c)
                    output.WriteLine(arg & "=" & CStr(Program.GetType(arg.Substring(0, dot)).GetField(arg.Substring(dot + 1)).GetValue(Nothing)))
                Case "sleep"
                    Threading.Thread.Sleep(CInt(arg))
                Case "exit"
                    Environment.Exit(0)
            End Select
            If (verb = "form" AndAlso frm Is Nothing) OrElse (verb = "msg" AndAlso box Is Nothing) Then
                output.WriteLine("timeout:" & stp)
                Return False
            End If
        Next
        Return True
    End Function

    ''' <summary>Polls until pick gives a form, or Nothing after the wait.</summary>
    Function Until(ByVal pick As Func(Of Form)) As Form
        Dim limit As Date = Now.AddMilliseconds(Wait)
        Do
            Dim f As Form = pick()
            If f IsNot Nothing Then Return f
            Threading.Thread.Sleep(50)
        Loop While Now < limit
        Return Nothing
    End Function

    Function OpenForm(ByVal test As Func(Of Form, Boolean)) As Form
        Try
            For Each f As Form In Application.OpenForms
                If f.IsHandleCreated AndAlso test(f) Then Return f
            Next
        Catch ex As InvalidOperationException
        End Try
        Return Nothing
    End Function

    ''' <summary>Whether the form has loaded and shown (Mono's own flag; Visible comes before Load).</summary>
    Function Shown(ByVal f As Form) As Boolean
        Return CBool(GetType(Form).GetField("is_loaded", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f))
    End Function

    Function IsMessageBox(ByVal f As Form) As Boolean
        Return f.GetType().Name = "MessageBoxForm"
    End Function

    ''' <summary>Closes a message box as its OK button would and gives back its text.</summary>
    Function Answer(ByVal box As Form) As String
        Dim text As String = CStr(box.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(box))
        box.BeginInvoke(New MethodInvoker(AddressOf box.Close))
        Return text
    End Function

    ''' <summary>A designer field of the form (its WithEvents property), by name.</summary>
    Function Member(ByVal frm As Form, ByVal name As String) As Object
        Return frm.GetType().GetProperty(name, BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance).GetValue(frm)
    End Function
End Module
