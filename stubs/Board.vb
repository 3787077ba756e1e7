' Stand-in for the ELBENOR board (a device, not rebuilt): the plainest board that answers on a pty
' as shared/board.md reads it off the form's code. Its serial end is linked under a name that
' My.Computer.Ports.SerialPortNames lists; the stick is moved from outside with MoveStick.
Imports System.Runtime.InteropServices

Public Class Board
    Implements IDisposable

    <DllImport("libc", SetLastError:=True)> Private Shared Function posix_openpt(flags As Integer) As Integer
    End Function
    <DllImport("libc")> Private Shared Function grantpt(fd As Integer) As Integer
    End Function
    <DllImport("libc")> Private Shared Function unlockpt(fd As Integer) As Integer
    End Function
    <DllImport("libc")> Private Shared Function ptsname(fd As Integer) As IntPtr
    End Function
    <DllImport("libc", SetLastError:=True)> Private Shared Function open(path As String, flags As Integer) As Integer
    End Function
    <DllImport("libc")> Private Shared Function close(fd As Integer) As Integer
    End Function
    <DllImport("libc")> Private Shared Function read(fd As Integer, buf As Byte(), count As IntPtr) As IntPtr
    End Function
    <DllImport("libc")> Private Shared Function write(fd As Integer, buf As Byte(), count As IntPtr) As IntPtr
    End Function
    <DllImport("libc")> Private Shared Function tcgetattr(fd As Integer, termios As Byte()) As Integer
    End Function
    <DllImport("libc")> Private Shared Sub cfmakeraw(termios As Byte())
    End Sub
    <DllImport("libc")> Private Shared Function tcsetattr(fd As Integer, action As Integer, termios As Byte()) As Integer
    End Function
    <DllImport("libc", SetLastError:=True)> Private Shared Function symlink(target As String, link As String) As Integer
    End Function

    Private Const O_RDWR As Integer = 2
    Private Const O_NOCTTY As Integer = &H100
    Private Const PROMPT As String = "->"

    ''' <summary>Operating value keys with their field widths.</summary>
    Public Shared ReadOnly Widths As New Dictionary(Of String, Integer) From {
        {"AN", 4}, {"AM", 4}, {"AR", 4}, {"AS", 4}, {"BN", 4}, {"BM", 4}, {"BR", 4}, {"BS", 4}, {"AD", 2}, {"FR", 3}}
    ''' <summary>1-based reply column of each key in the SX/SY reply.</summary>
    Private Shared ReadOnly Columns As New Dictionary(Of String, Integer) From {
        {"AN", 14}, {"AM", 21}, {"AR", 29}, {"AS", 39}, {"BN", 52}, {"BM", 59}, {"BR", 67}, {"BS", 77}, {"AD", 95}, {"FR", 103}}

    ''' <summary>Stored operating values, keyed by axis and key, e.g. "XAN".</summary>
    Public ReadOnly Values As New Dictionary(Of String, Integer)
    ''' <summary>HALL sensor registers written by H2: and read by H1:; a new board's hold 0.</summary>
    Public ReadOnly Sensor As New Dictionary(Of Integer, Integer)
    ''' <summary>Calibration registers 1 to 8: scales X above/below, Y above/below, centres X/Y, deadbands X/Y.</summary>
    Public ReadOnly Calibration As Integer() = {0, 1, 1, 1, 1, 4000, 4000, 2, 2}
    ''' <summary>False: the board is unpowered and answers nothing.</summary>
    Public Powered As Boolean = True
    Public ReadOnly PortName As String

    Private ReadOnly master As Integer
    Private ReadOnly slave As Integer
    Private ReadOnly gate As New Object
    Private stickX As Integer = 4000
    Private stickY As Integer = 4000
    Private debugOn As Boolean
    Private bootUntil As DateTime
    Private stopped As Boolean

    ''' <summary>Opens a pty, links its serial end at portName and starts answering.</summary>
    Public Sub New(portName As String)
        Dim termios(255) As Byte
        Dim seed As Integer = 100
        For Each axis In {"X", "Y"}
            For Each key In Widths.Keys
                Values(axis & key) = Math.Min(seed, CInt(10 ^ Widths(key)) - 1)
                seed += 37
            Next
        Next
        master = posix_openpt(O_RDWR Or O_NOCTTY)
        If master < 0 OrElse grantpt(master) <> 0 OrElse unlockpt(master) <> 0 Then Throw New IO.IOException("no pty")
        Dim slaveName = Marshal.PtrToStringAnsi(ptsname(master))
        ' The board keeps its own handle on the serial end so the line stays up while the form's port is closed.
        slave = open(slaveName, O_RDWR Or O_NOCTTY)
        tcgetattr(slave, termios)
        cfmakeraw(termios)
        tcsetattr(slave, 0, termios)
        Me.PortName = portName
        IO.File.Delete(portName)
        If symlink(slaveName, portName) <> 0 Then Throw New IO.IOException("cannot link " & portName)
        Start(AddressOf Listen)
        Start(AddressOf Stream)
    End Sub

    Private Shared Sub Start(body As Threading.ThreadStart)
        Dim t As New Threading.Thread(body)
        t.IsBackground = True
        t.Start()
    End Sub

    ''' <summary>Moves the stick to raw position x, y (about 4000 at rest).</summary>
    Public Sub MoveStick(x As Integer, y As Integer)
        SyncLock gate
            stickX = x
            stickY = y
        End SyncLock
    End Sub

    Private Sub Send(reply As String)
        Dim bytes = Text.Encoding.ASCII.GetBytes(reply & PROMPT)
        write(master, bytes, New IntPtr(bytes.Length))
    End Sub

    Private Sub Listen()
        Dim buf(255) As Byte
        Dim line As New Text.StringBuilder
        Do
            Dim n = read(master, buf, New IntPtr(buf.Length)).ToInt32()
            If n <= 0 Then
                If stopped Then Exit Do
                Threading.Thread.Sleep(20)
                Continue Do
            End If
            For i = 0 To n - 1
                If buf(i) = 13 Then
                    SyncLock gate
                        If Powered AndAlso DateTime.Now >= bootUntil Then Answer(line.ToString())
                    End SyncLock
                    line.Clear()
                ElseIf buf(i) <> 10 Then
                    line.Append(ChrW(buf(i)))
                End If
            Next
        Loop
        close(master)
    End Sub

    Private Sub Answer(cmd As String)
        If cmd = "DS" Then
            debugOn = Not debugOn
            Return
        End If
        debugOn = False
        If cmd = "BE" Then
            bootUntil = DateTime.Now.AddSeconds(2)
        ElseIf cmd = "SX" OrElse cmd = "SY" Then
            Send(Reply(cmd.Substring(1)))
        ElseIf cmd.StartsWith("S") AndAlso cmd.Length > 4 AndAlso cmd(4) = "="c AndAlso Values.ContainsKey(cmd.Substring(1, 3)) Then
            Dim value = cmd.Substring(5)
            If value.Length = 0 OrElse value.Length > Widths(cmd.Substring(2, 2)) OrElse Not value.All(AddressOf Char.IsDigit) Then
                Send("ERROR")
            Else
                Values(cmd.Substring(1, 3)) = CInt(value)
                Send("OK")
            End If
        ElseIf cmd.StartsWith("H1:") AndAlso IsHex(cmd.Substring(3)) Then
            Dim addr = Convert.ToInt32(cmd.Substring(3), 16)
            Send(cmd.Substring(3) & "-" & If(Sensor.ContainsKey(addr), Sensor(addr), 0).ToString("x4"))
        ElseIf (cmd.StartsWith("H2:") OrElse cmd.StartsWith("IS:")) AndAlso cmd.Length = 12 AndAlso cmd(7) = ","c AndAlso
               IsHex(cmd.Substring(3, 4)) AndAlso IsHex(cmd.Substring(8)) Then
            Dim addr = Convert.ToInt32(cmd.Substring(3, 4), 16)
            Dim value = Convert.ToInt32(cmd.Substring(8), 16)
            If cmd.StartsWith("H2:") Then
                Sensor(addr) = value
            ElseIf addr >= 1 AndAlso addr <= 8 Then
                Calibration(addr) = value
            Else
                Send("ERROR")
                Return
            End If
            Send("OK")
        Else
            Send("ERROR")
        End If
    End Sub

    Private Shared Function IsHex(text As String) As Boolean
        Return text.Length = 4 AndAlso text.All(AddressOf Uri.IsHexDigit)
    End Function

    ''' <summary>The SX/SY reply: the axis' tag and its ten values at the form's columns.</summary>
    Private Function Reply(axis As String) As String
        Dim text As Char() = Space(105).ToCharArray()
        For Each key In Columns.Keys
            Dim field = key & "=" & Values(axis & key).ToString().PadLeft(Widths(key), "0"c)
            field.CopyTo(0, text, Columns(key) - 4, field.Length)
        Next
        Call (axis & "FR ").CopyTo(0, text, Columns("FR") - 5, 4)
        Return New String(text)
    End Function

    ''' <summary>Output as the board scales it: travel from the centre less half the deadband, divided by that side's scale.</summary>
    Private Function Scaled(raw As Integer, reg As Integer) As Integer
        Dim travel = raw - Calibration(4 + reg)
        Dim half = Calibration(6 + reg) \ 2
        If Math.Abs(travel) <= half Then Return 0
        If travel > 0 Then Return (travel - half) \ Math.Max(1, Calibration(reg * 2 - 1))
        Return -((-travel - half) \ Math.Max(1, Calibration(reg * 2)))
    End Function

    Private Sub Stream()
        Do Until stopped
            Threading.Thread.Sleep(100)
            SyncLock gate
                If debugOn AndAlso Powered AndAlso Not stopped Then
                    Send("Debug out:    " & String.Join("  ", {stickX, stickY, Scaled(stickX, 1), Scaled(stickY, 2)}.Select(Function(v) (v And &HFFFF).ToString("X4"))))
                End If
            End SyncLock
        Loop
    End Sub

    ''' <summary>Removes the link and hangs up the line.</summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Under the lock, so no frame is sent once the line may be closed and its number used again.
        SyncLock gate
            stopped = True
        End SyncLock
        IO.File.Delete(PortName)
        close(slave)
    End Sub
End Class
