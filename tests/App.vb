' Test helper: runs the real program through the serial event thread of stubs/, in a folder of its
' own holding the preset CSV a test writes, with the board stand-in on /dev/ttyUSB0; the test acts
' on the form's own controls on its UI thread.
Imports LanlaVia.Stubs

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Class App
    Implements IDisposable

    Public Const PRESETS As String =
        "Acme Lifts,AL-100,150,850,400,20,150,850,400,20,200,10,120,800,350,25,120,800,350,25,200,10,0,0,10" & vbLf &
        "Acme Lifts,AL-220,200,900,450,30,200,900,450,30,250,12,180,880,420,30,180,880,420,30,250,12,0,0,12" & vbLf &
        "Nordhaven Cranes,NC-7,100,700,300,15,100,700,300,15,150,5,100,700,300,15,100,700,300,15,150,5,1,0,15" & vbLf

    Public ReadOnly Folder As String = IO.Path.Combine(IO.Path.GetTempPath(), "lanlavia-" & Guid.NewGuid().ToString("N"))
    Public ReadOnly Board As Board
    Private ReadOnly ui As Threading.Thread
    Private ReadOnly earlier As List(Of Form)
    Private failure As Exception

    Public Sub New(Optional csv As String = PRESETS, Optional withBoard As Boolean = True)
        IO.Directory.CreateDirectory(Folder)
        If csv IsNot Nothing Then IO.File.WriteAllText(IO.Path.Combine(Folder, "ELBENOR_config_list.csv"), csv)
        Environment.CurrentDirectory = Folder
        If withBoard Then Board = New Board("/dev/ttyUSB0")
        earlier = Application.OpenForms.Cast(Of Form).ToList()
        ui = SerialEvents.Start(GetType(ELBENOR_config).Assembly.Location)
        ' Loaded once the port watch runs, the last step of the form's Load; or a message stops the Load.
        WaitFor(Function() Application.OpenForms.Cast(Of Form).Any(
                    Function(f) Not earlier.Contains(f) AndAlso f.Visible AndAlso (f.GetType().Name = "MessageBoxForm" OrElse TryCast(f, ELBENOR_config)?.com_Port_srch.Enabled)), "the program's window")
    End Sub

    Public ReadOnly Property Form As ELBENOR_config
        Get
            Return Application.OpenForms.OfType(Of ELBENOR_config).First(Function(f) Not earlier.Contains(f))
        End Get
    End Property

    ''' <summary>Runs f on the form's UI thread and returns its value.</summary>
    Public Function Read(Of T)(f As Func(Of T)) As T
        Return CType(Form.Invoke(f), T)
    End Function

    Public Sub Act(a As Action)
        Form.Invoke(a)
    End Sub

    ''' <summary>Clicks a button as a user does, without waiting for what the click starts.</summary>
    Public Sub Click(button As Button)
        Form.BeginInvoke(New Action(Sub()
                                        Try
                                            button.PerformClick()
                                        Catch ex As Exception
                                            failure = ex ' a user's click would show it; WaitFor reports it
                                        End Try
                                    End Sub))
    End Sub

    ''' <summary>Selects the board's port and clicks "Open port"; waits for the reads to end.</summary>
    Public Sub OpenPort(Optional port As String = "/dev/ttyUSB0")
        Act(Sub() Form.Serial_ports.SelectedItem = port)
        Click(Form.open_Port)
        WaitFor(Function() Read(Function() Form.CM_status.Text = "Values refreshed" OrElse Form.CM_status.Text = "ELBENOR not connected"), "the port's reads")
    End Sub

    Public Sub WaitForStatus(status As String)
        WaitFor(Function() Read(Function() Form.CM_status.Text) = status, status)
    End Sub

    Public Sub ShowTab(page As TabPage)
        Act(Sub() Form.ELBENOR_setup_config.SelectedTab = page)
    End Sub

    Public Sub WaitFor(condition As Func(Of Boolean), what As String, Optional seconds As Integer = 10)
        Dim clock = Stopwatch.StartNew()
        Do Until Holds(condition)
            If failure IsNot Nothing Then Throw New Exception("a click failed", failure)
            If clock.Elapsed.TotalSeconds > seconds Then Throw New TimeoutException("waited for " & what & Status())
            Threading.Thread.Sleep(20)
        Loop
    End Sub

    Private Function Status() As String
        Try
            Return "; status: " & Read(Function() Form.CM_status.Text)
        Catch ex As Exception
            Return ""
        End Try
    End Function

    Private Shared Function Holds(condition As Func(Of Boolean)) As Boolean
        Try
            Return condition()
        Catch ex As InvalidOperationException
            Return False ' the forms changed while they were read
        End Try
    End Function

    ''' <summary>Waits for a modal message box, reads its text and clicks its OK button.</summary>
    Public Function CloseMessage() As String
        Dim box As Form = Nothing
        WaitFor(Function()
                    box = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(f) f.GetType().Name = "MessageBoxForm")
                    Return box IsNot Nothing AndAlso box.Visible
                End Function, "a message box")
        Dim text = CStr(box.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(box))
        Dim ok = CType(box.GetType().GetField("buttons", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(box), Button())(0)
        box.Invoke(New Action(AddressOf ok.PerformClick))
        WaitFor(Function() Not box.Visible, "the message box to close")
        Return text
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        WaitFor(Function() Form.com_Port_srch.Enabled, "the end of the form's Load")
        Form.BeginInvoke(New Action(AddressOf Form.Close))
        If Not ui.Join(10000) Then Throw New TimeoutException("the program did not end")
        If Board IsNot Nothing Then Board.Dispose()
        Environment.CurrentDirectory = IO.Path.GetTempPath()
        IO.Directory.Delete(Folder, True)
    End Sub
End Class
