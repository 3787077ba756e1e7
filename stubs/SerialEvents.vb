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
        Dim ui As New Threading.Thread(Sub() program.EntryPoint.Invoke(Nothing, New Object() {New String() {}}))
        ui.SetApartmentState(Threading.ApartmentState.STA)
        ui.Start()
        Dim events As New Threading.Thread(Sub() Pump(ui))
        events.IsBackground = True
        events.Start()
        Return ui
    End Function

    Private Shared Sub Pump(ui As Threading.Thread)
        Dim ports As New List(Of SerialPort)
        Dim chars As Object = Activator.CreateInstance(GetType(SerialDataReceivedEventArgs), BindingFlags.NonPublic Or BindingFlags.Instance,
                                                      Nothing, New Object() {SerialData.Chars}, Nothing)
        Do While ui.IsAlive
            Threading.Thread.Sleep(5)
            If ports.Count = 0 AndAlso Application.OpenForms.Count > 0 Then
                Dim form = Application.OpenForms(0)
                For Each field In form.GetType().GetFields(BindingFlags.NonPublic Or BindingFlags.Instance)
                    If field.FieldType Is GetType(SerialPort) Then ports.Add(CType(field.GetValue(form), SerialPort))
                Next
            End If
            For Each port In ports
                Try
                    If port.IsOpen AndAlso port.BytesToRead > 0 Then Raise.Invoke(port, New Object() {chars})
                Catch ex As Exception
                    ' A handler that fails on this thread must not end it; the form's own Catch blocks speak for the port.
                End Try
            Next
        Loop
    End Sub
End Class
