' The start command's entry: starts the board stand-in on its pty, then the program with the serial
' event thread. Lines "x y" on standard input move the board's stick.
Module Start
    Sub Main(args As String())
        Dim exe = args(0)
        Dim port = If(args.Length > 1, args(1), "/dev/ttyUSB0")
        Using board As New Board(port)
            Dim ui = SerialEvents.Start(exe)
            Dim stick As New Threading.Thread(
                Sub()
                    Dim line = Console.ReadLine()
                    Do While line IsNot Nothing
                        Dim xy = line.Split({" "c}, StringSplitOptions.RemoveEmptyEntries)
                        If xy.Length = 2 Then board.MoveStick(CInt(Val(xy(0))), CInt(Val(xy(1))))
                        line = Console.ReadLine()
                    Loop
                End Sub)
            stick.IsBackground = True
            stick.Start()
            ui.Join()
        End Using
    End Sub
End Module
