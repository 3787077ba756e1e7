' Stand-in for the serial event thread that .NET has and Mono lacks: Mono's SerialPort never raises
' DataReceived. This starts a program as its own Sub Main does, on a UI thread of its own, and while
' it runs a worker thread raises DataReceived of every SerialPort its first form holds whenever bytes
' are waiting, so the form's handler runs as on Windows.
Imports System.IO.Ports
Imports System.Reflection

Public Class SerialEvents
    Private Shared ReadOnly Raise As MethodInfo = GetType(SerialPort).GetMethod("OnDataReceived", BindingFlags.NonPublic Or BindingFlags.Instance, Nothing, {GetType(SerialDataReceivedEventArgs)}, Nothing)

    ''' <summary>Starts the program in exe; returns its UI thread, which ends when the program does.</summary>
    Public Shared Function Start(exe As String) As Threading.Thread
        Dim program = Assembly.LoadFrom(exe)
        Dim folder = IO.Path.GetDirectoryName(IO.Path.GetFullPath(exe))
        ' Loaded this way the exe's .config is not applied: its own assemblies are found in its folder.
        AddHandler AppDomain.CurrentDomain.AssemblyResolve,
            Function(sender, e)
                Dim file = IO.Path.Combine(folder, New AssemblyName(e.Name).Name & ".dll")
                Return If(IO.File.Exists(file), Assembly.LoadFrom(file), Nothing)
            End Function
        Dim earlier = Application.OpenForms.Cast(Of Form).ToList()
        Dim ports As New List(Of SerialPort)
        Dim ui As New Threading.Thread(
            Sub()
                Try
                    program.EntryPoint.Invoke(Nothing, New Object() {New String() {}})
                Finally
                    ' As when a process ends, its ports close, which ends a read still waiting on them.
                    SyncLock ports
                        ports.ForEach(Sub(port) port.Close())
                    End SyncLock
                End Try
            End Sub)
        ui.IsBackground = True
        ui.SetApartmentState(Threading.ApartmentState.STA)
        ui.Start()
        Dim events As New Threading.Thread(Sub() Pump(ui, ports, earlier))
        events.IsBackground = True
        events.Start()
        Return ui
    End Function

    Private Shared Sub Pump(ui As Threading.Thread, ports As List(Of SerialPort), earlier As List(Of Form))
        Dim chars As Object = Activator.CreateInstance(GetType(SerialDataReceivedEventArgs), BindingFlags.NonPublic Or BindingFlags.Instance,
                                                      Nothing, New Object() {SerialData.Chars}, Nothing)
        Do While ui.IsAlive
            Threading.Thread.Sleep(5)
            Try
                Dim form = If(ports.Count = 0, Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(f) Not earlier.Contains(f)), Nothing)
                If form IsNot Nothing Then
                    Dim found = form.GetType().GetFields(BindingFlags.NonPublic Or BindingFlags.Instance).Where(Function(f) f.FieldType Is GetType(SerialPort))
                    If found.Any() Then form.Invoke(New Action(Of Form)(AddressOf MarshalTimers), form)
                    SyncLock ports
                        ports.AddRange(found.Select(Function(f) CType(f.GetValue(form), SerialPort)))
                    End SyncLock
                End If
                For Each port In ports
                    If port.IsOpen AndAlso port.BytesToRead > 0 Then Raise.Invoke(port, New Object() {chars})
                Next
            Catch ex As Exception
                ' A handler that fails on this thread must not end it; the form's own Catch blocks speak for the port.
            End Try
        Loop
    End Sub

    ''' <summary>
    ''' A WinForms Timer that .NET lets another thread start or stop (the form's reply handler stops
    ''' RX_timeout on this thread) is changed unguarded by Mono while its own thread runs it. Run on the
    ''' form's thread, this puts in place of each of its timers one that hands such a change to that
    ''' thread, as .NET does; the form's Handles are moved with it.
    ''' </summary>
    Private Shared Sub MarshalTimers(form As Form)
        For Each field In form.GetType().GetFields(BindingFlags.NonPublic Or BindingFlags.Instance).Where(Function(f) f.FieldType Is GetType(Timer))
            Dim old = CType(field.GetValue(form), Timer)
            Dim timer As New UiTimer(form) With {.Interval = old.Interval}
            GC.SuppressFinalize(timer) ' no stop from the finalizer's thread once the form is gone
            form.GetType().GetProperty(field.Name.TrimStart("_"c), BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(form, timer)
            timer.Enabled = old.Enabled
            old.Enabled = False
        Next
    End Sub

    Private Class UiTimer
        Inherits Timer
        Private ReadOnly owner As Control

        Public Sub New(owner As Control)
            Me.owner = owner
        End Sub

        Public Overrides Property Enabled As Boolean
            Get
                Return MyBase.Enabled
            End Get
            Set(value As Boolean)
                If owner.InvokeRequired Then
                    owner.BeginInvoke(New Action(Of Boolean)(AddressOf SetEnabled), value)
                Else
                    SetEnabled(value)
                End If
            End Set
        End Property

        Private Sub SetEnabled(value As Boolean)
            MyBase.Enabled = value
        End Sub
    End Class
End Class
