''' <summary>
''' Asks the running susWatcher and susSub1 processes to stop, then clears their registry settings.
''' On load it quits if another copy of itself is running, sets a registry flag for each of those
''' processes it finds, and starts Timer1. Timer1 polls until neither flag reads "1", then starts
''' Timer2. Timer2 deletes the flags and connection values and ends the program.
''' </summary>
Public Class frmsusClientEndReq

    Public Sub New()
        MyBase.New()

        'この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        '初期化を InitializeComponent() 呼び出しの後で追加します。

    End Sub

    Dim EndRequestStab As String = "EndRequestSub1"
    Dim ProcID As Integer

    Private Sub frmsusClientEndReq_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' A UBound of 0 means the list has exactly one entry, this process; any other count ends
        ' the program at once.
        If UBound(MonoProcess.GetProcessesByName(System.Diagnostics.Process.GetCurrentProcess.ProcessName)) <> 0 Then
            End
        End If
        ApPath = Application.StartupPath
        ' The label is centred on the form, e.g. a form 300 wide and a label 120 wide give Left =
        ' 90.
        Label1.Left = (Me.Width - Label1.Width) / 2
        If ProcessAliveCheck("susWatcher.exe" _
                        , "susWatcher.exe".Length() _
                        , ProcID) Then
            SetReg(RegKey, EndRequest, "1")
        End If
        If ProcessAliveCheck("susSub1.exe" _
                        , "susSub1.exe".Length() _
                        , ProcID) Then
            SetReg(RegKey, EndRequestStab, "1")
        End If
        Timer1.Enabled = True
    End Sub

    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        ' If neither process was running, neither flag was set, so the first tick already passes.
        If GetReg(RegKey, EndRequest) <> "1" And GetReg(RegKey, EndRequestStab) <> "1" Then
            Timer1.Enabled = False
            Label1.Text = "susWatcherを終了しました。"
            Label1.Left = (Me.Width - Label1.Width) / 2
            Timer2.Enabled = True
        End If
    End Sub

    Private Sub Timer2_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer2.Tick
        ' This tick runs only once, because End stops the program.
        DeleteReg(RegKey, EndRequest)
        DeleteReg(RegKey, EndRequestStab)
        DeleteReg(RegKey, RegMode)
        DeleteReg(RegKey, RegIP)
        DeleteReg(RegKey, RegPort)
        End
    End Sub

    Function ProcessAliveCheck(ByRef myName As String _
                                , ByVal ExeLength As Integer _
                                , ByRef ProcessID As Integer) As Boolean
        Dim Proclist As System.Diagnostics.Process
        Dim Procs As System.Diagnostics.Process()

        Procs = System.Diagnostics.Process.GetProcesses
        ProcessAliveCheck = False
        For Each Proclist In Procs
            ' For "susWatcher.exe" with length 14, Mid keeps the first 10 characters,
            ' "susWatcher", because process names carry no extension. The first match wins.
            If MonoProcess.ProcessName(Proclist) = Mid(myName, 1, ExeLength - 4) Then
                ProcessID = Proclist.Id
                ProcessAliveCheck = True
                Exit For
            End If
        Next

    End Function
End Class
