' Calibration and reprogram mode against the board stand-in.
Public Class CalibrationTests

    ''' <summary>
    ''' Sets three HALL registers that H1: reads back. Without them Sensor is empty and every H1:
    ''' reply ends in 0000, and the first test shows the form then initialises the sensor and closes
    ''' the port instead of calibrating.
    ''' </summary>
    Private Shared Sub SensorAtDefaults(board As Stubs.Board)
        board.Sensor(&H1022) = &HB332
        board.Sensor(&H1024) = &HB332
        board.Sensor(&H1030) = &H5C28
    End Sub

    Private Shared Sub StartCalibration(app As App)
        ' OpenPort returns only once the status reads Values refreshed or ELBENOR not connected,
        ' so the tab switch and the waits below start after the port's first reads.
        app.OpenPort()
        app.ShowTab(app.Form.Calibration)
        ' The resting stick is taken as centre from the live output.
        app.WaitFor(Function() app.Read(Function() app.Form.X_axis_scaled.Text) <> "", "the live output")
        ' Start is clicked only after a Debug out frame has filled the scaled text, because
        ' Board's Stream sends frames only while its debug flag is on.
        app.Click(app.Form.Start_calibration)
    End Sub

    ''' <summary>
    ''' Polls Parm_Stat through App.WaitFor every 20 ms. The timeout test passes 15 seconds here
    ''' instead of the default 10.
    ''' </summary>
    Private Shared Sub WaitForStep(app As App, text As String, Optional seconds As Integer = 10)
        app.WaitFor(Function() app.Read(Function() app.Form.Parm_Stat.Text) = text, text, seconds)
    End Sub

    <Fact>
    Public Sub Sensor_off_its_defaults_is_initialised_for_the_gating_and_the_port_closed()
        Using app As New App()
            app.Act(Sub() app.Form.Company_Name.SelectedIndex = 1)
            StartCalibration(app)
            ' CloseMessage also clicks OK, so the form's code after the message runs before the
            ' registers are checked.
            Assert.Equal("Joystick initialized please unconnect/reconnect the control", app.CloseMessage())
            Dim expected As New Dictionary(Of Integer, Integer) From {
                {&H1022, &HB332}, {&H1024, &HB332}, {&H1030, &H9999}, {&H1026, 0}, {&H1028, &H118}, {&H102A, 8}, {&H102E, &H2900}, {&H1032, 1}}
            ' The board's Sensor map must match entry for entry, so a missing, extra or different
            ' H2: write fails the test.
            Assert.Equal(expected, app.Board.Sensor)
            app.Act(Sub() Assert.True(app.Form.open_Port.Enabled))
            ' Cleared so the second OpenPort does not return at once on the Values refreshed left
            ' by the first open.
            app.Act(Sub() app.Form.CM_status.Text = "")
            app.OpenPort()
            Assert.Equal("Values refreshed", app.Read(Function() app.Form.CM_status.Text))
        End Using
    End Sub

    <Fact>
    Public Sub Calibration_guides_the_moves_and_writes_what_it_measured()
        Using app As New App()
            SensorAtDefaults(app.Board)
            StartCalibration(app)
            ' Each move is made only after its prompt shows, so the form measures the stick where
            ' it asked. Up and down move Y 2000 either side of 4000; right and left do the same
            ' for X.
            WaitForStep(app, "Move Joystick UP")
            app.Board.MoveStick(4000, 6000)
            WaitForStep(app, "Joystick DOWN")
            app.Board.MoveStick(4000, 2000)
            WaitForStep(app, "Joystick Right")
            app.Board.MoveStick(6000, 4000)
            WaitForStep(app, "Joystick LEFT")
            app.Board.MoveStick(2000, 4000)
            WaitForStep(app, "Joystick Center")
            app.Board.MoveStick(4000, 4000)
            WaitForStep(app, "Test Joystick Range")
            ' The stick is moved 2000 to the left so that the live output is computed with the
            ' calibration just written.
            app.Board.MoveStick(2000, 4000)
            ' 2000 of travel less half of the 10% deadband is 1900, scale 1900/50 = 38; the deadband doubled is 200.
            Assert.Equal({0, 38, 38, 38, 38, 4000, 4000, 200, 200}, app.Board.Calibration)
            ' Traced through Scaled: travel 2000 - 4000 = -2000, half of the 200 deadband is 100,
            ' and -(1900 \ 38) = -50. With the new board's registers it would be -1999.
            app.WaitFor(Function() app.Read(Function() app.Form.X_axis_scaled.Text) = "-50", "output scaled by the new values")
        End Using
    End Sub

    <Fact>
    Public Sub Calibration_with_the_stick_at_rest_times_out()
        Using app As New App()
            SensorAtDefaults(app.Board)
            StartCalibration(app)
            ' The stick never leaves 4000, so no step advances. The board's registers then keep
            ' their initial values, which shows that no IS: write was sent.
            WaitForStep(app, "Calibration timeout", 15)
            Assert.Equal("No movement off center", app.Read(Function() app.Form.CM_status.Text))
            Assert.Equal({0, 1, 1, 1, 1, 4000, 4000, 2, 2}, app.Board.Calibration)
        End Using
    End Sub

    Private Shared Sub CopyReflashBat(app As App)
        ' Climbs four folders from the test assembly's folder to the one holding stubs/. The
        ' script goes into app.Folder, the program's current directory, which the last test shows
        ' is where it is looked for.
        Dim root = IO.Path.GetFullPath(IO.Path.Combine(IO.Path.GetDirectoryName(GetType(App).Assembly.Location), "../../../.."))
        IO.File.Copy(IO.Path.Combine(root, "stubs/reflash.bat"), IO.Path.Combine(app.Folder, "reflash.bat"))
    End Sub

    Private Shared Sub Reprogram(app As App, status As String)
        app.OpenPort()
        app.ShowTab(app.Form.Upgrade)
        app.Click(app.Form.Reflash_JS)
        ' Reprogram waits only for the given final status, so each test names the outcome it
        ' expects.
        app.WaitForStatus(status)
    End Sub

    <Fact>
    Public Sub Reprogram_mode_gives_up_the_port_runs_reflash_bat_and_lets_the_port_open_again()
        Using app As New App()
            CopyReflashBat(app)
            Reprogram(app, "ELBENOR board reprogrammed")
            ' reflash.log is written by the script into app.Folder; its opening text shows the
            ' script actually ran.
            Assert.StartsWith("reflash.bat ran", IO.File.ReadAllText(IO.Path.Combine(app.Folder, "reflash.log")))
            ' Board answers nothing for two seconds after a BE line, so an OpenPort made earlier
            ' could end at ELBENOR not connected.
            Threading.Thread.Sleep(2000) ' the board's bootloader pause
            app.OpenPort()
            Assert.Equal("Values refreshed", app.Read(Function() app.Form.CM_status.Text))
        End Using
    End Sub

    <Fact>
    Public Sub Reprogram_mode_says_so_when_reflash_bat_fails()
        Using app As New App()
            CopyReflashBat(app)
            IO.Directory.CreateDirectory(IO.Path.Combine(app.Folder, "reflash.log")) ' the script cannot write its log
            Reprogram(app, "ELBENOR board not reprogrammed")
        End Using
    End Sub

    <Fact>
    Public Sub Reprogram_mode_without_reflash_bat_says_so()
        Using app As New App()
            Reprogram(app, "Reflash file not found")
        End Using
    End Sub
End Class
