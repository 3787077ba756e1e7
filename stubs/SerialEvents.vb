' Stand-in for the serial event thread that .NET has and Mono lacks: Mono's SerialPort never raises
' DataReceived. This starts a program as its own Sub Main does, on a UI thread of its own, and while
' it runs a worker thread raises DataReceived of every SerialPort its first form holds whenever bytes
' are waiting, so the form's handler runs as on Windows.
Imports System.Collections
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
                Dim form = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(f) Not earlier.Contains(f))
                If ports.Count = 0 AndAlso form IsNot Nothing Then
                    Dim found = form.GetType().GetFields(BindingFlags.NonPublic Or BindingFlags.Instance).Where(Function(f) f.FieldType Is GetType(SerialPort))
                    If found.Any() Then form.Invoke(New Action(AddressOf GuardTimers))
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
    ''' Mono keeps a UI thread's WinForms timers in a plain list, which a Timer stopped on another thread
    ''' (as the form's reply handler stops RX_timeout) changes while the UI thread walks it; .NET hands
    ''' such a stop to the timer's own thread. Run on the UI thread, this puts a guarded list in its place.
    ''' </summary>
    Private Shared Sub GuardTimers()
        Dim x11 = GetType(Form).Assembly.GetType("System.Windows.Forms.XplatUIX11")
        Dim queues = CType(x11?.GetField("MessageQueues", BindingFlags.NonPublic Or BindingFlags.Static)?.GetValue(Nothing), Hashtable)
        Dim queue = queues?(Threading.Thread.CurrentThread)
        If queue Is Nothing Then Return
        Dim field = queue.GetType().GetField("timer_list", BindingFlags.NonPublic Or BindingFlags.Instance)
        field.SetValue(queue, New TimerList(CType(field.GetValue(queue), ICollection)))
    End Sub

    Private Class TimerList
        Inherits ArrayList
        Private Shared ReadOnly Stopped As New Timer()

        Public Sub New(timers As ICollection)
            MyBase.New(timers)
        End Sub

        Public Overrides Function Add(value As Object) As Integer
            SyncLock Me
                Return MyBase.Add(value)
            End SyncLock
        End Function

        Public Overrides Sub Remove(obj As Object)
            SyncLock Me
                MyBase.Remove(obj)
            End SyncLock
        End Sub

        Public Overrides ReadOnly Property Count As Integer
            Get
                SyncLock Me
                    Return MyBase.Count
                End SyncLock
            End Get
        End Property

        ''' <summary>A timer removed while the list is walked by index reads as a stopped one.</summary>
        Default Public Overrides Property Item(index As Integer) As Object
            Get
                SyncLock Me
                    Return If(index < MyBase.Count, MyBase.Item(index), Stopped)
                End SyncLock
            End Get
            Set(value As Object)
                SyncLock Me
                    MyBase.Item(index) = value
                End SyncLock
            End Set
        End Property

        Public Overrides Function GetEnumerator() As IEnumerator
            SyncLock Me
                Return ToArray().GetEnumerator()
            End SyncLock
        End Function
    End Class
End Class
