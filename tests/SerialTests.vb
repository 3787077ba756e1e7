' Talking to the board stand-in through the form's serial controls.
Public Class SerialTests

    ''' <summary>
    ''' Maps each Board.Values key, the axis letter followed by the field key, to the textbox that
    ''' shows it. Its 20 entries cover both axes' ten keys, so every comparison below checks every
    ''' value.
    ''' </summary>
    Private Shared Function Boxes(f As ELBENOR_config) As Dictionary(Of String, TextBox)
        Return New Dictionary(Of String, TextBox) From {
            {"XAN", f.XA_min}, {"XAM", f.XA_max}, {"XAR", f.XA_ramp}, {"XAS", f.XA_imax}, {"XBN", f.XB_min}, {"XBM", f.XB_max},
            {"XBR", f.XB_ramp}, {"XBS", f.XB_imax}, {"XAD", f.X_auxd}, {"XFR", f.X_freq},
            {"YAN", f.YA_min}, {"YAM", f.YA_max}, {"YAR", f.YA_ramp}, {"YAS", f.YA_imax}, {"YBN", f.YB_min}, {"YBM", f.YB_max},
            {"YBR", f.YB_ramp}, {"YBS", f.YB_imax}, {"YAD", f.Y_auxd}, {"YFR", f.Y_freq}}
    End Function

    ''' <summary>
    ''' Runs on the UI thread. The board pads each field with zeros, so XAN, seeded 100, is sent as
    ''' AN=0100 and its box must read 100. XAD's seed of 396 is capped at 99 by its width of 2.
    ''' </summary>
    Private Shared Sub AssertBoxesHold(app As App)
        app.Act(Sub()
                    For Each box In Boxes(app.Form)
                        Assert.Equal(app.Board.Values(box.Key).ToString(), box.Value.Text)
                    Next
                End Sub)
    End Sub

    <Fact>
    Public Sub Open_port_reads_the_boards_values_and_enables_the_serial_controls()
        Using app As New App()
            app.OpenPort()
            Assert.Equal("Values refreshed", app.Read(Function() app.Form.CM_status.Text))
            AssertBoxesHold(app)
            app.Act(Sub()
                        ' After a successful open the four serial buttons are on and Open port is
                        ' off; the close test checks the reverse.
                        Assert.True(app.Form.close_Port.Enabled AndAlso app.Form.Op_rfresh_settings.Enabled AndAlso app.Form.Op_wr_settings.Enabled AndAlso app.Form.Start_calibration.Enabled)
                        Assert.False(app.Form.open_Port.Enabled)
                    End Sub)
        End Using
    End Sub

    <Fact>
    Public Sub Open_port_without_a_choice_or_without_an_answer_says_so()
        Using app As New App()
            ' While unpowered, Board's Listen drops every line, so the open gets no answer. The
            ' first click has no port selected and only shows a message.
            app.Board.Powered = False
            app.Click(app.Form.open_Port)
            Assert.Equal("Please select a serial port from the list", app.CloseMessage())
            app.OpenPort()
            Assert.Equal("ELBENOR not connected", app.Read(Function() app.Form.CM_status.Text))
        End Using
    End Sub

    <Fact>
    Public Sub Refresh_shows_values_changed_on_the_board()
        Using app As New App()
            app.OpenPort()
            ' Changed after the open, so only a new SX/SY read can bring them into the boxes. 321
            ' and 77 fit the widths of 4 and 3.
            app.Board.Values("XAN") = 321
            app.Board.Values("YFR") = 77
            app.ShowTab(app.Form.Operating)
            ' Cleared so WaitForStatus waits for this refresh's own status, not the one left by
            ' OpenPort.
            app.Act(Sub() app.Form.CM_status.Text = "")
            app.Click(app.Form.Op_rfresh_settings)
            app.WaitForStatus("Values refreshed")
            AssertBoxesHold(app)
        End Using
    End Sub

    <Fact>
    Public Sub Write_setup_sends_the_boxes_and_refresh_shows_them_back()
        Using app As New App()
            app.OpenPort()
            app.Act(Sub() app.Form.Control_List.SelectedIndex = 1)
            ' Captured after the selection, whatever it put into the boxes, so the test does not
            ' depend on a particular preset row.
            Dim sent = app.Read(Function() Boxes(app.Form).ToDictionary(Function(b) b.Key, Function(b) b.Value.Text))
            app.ShowTab(app.Form.Operating)
            app.Click(app.Form.Op_wr_settings)
            app.WaitForStatus("New operating values written")
            ' Board stores a value only after an S command with 1 to width digits, so equality
            ' means every box was sent and accepted.
            Assert.Equal(sent, app.Board.Values.ToDictionary(Function(v) v.Key, Function(v) v.Value.ToString()))
            app.Click(app.Form.Op_rfresh_settings)
            app.WaitForStatus("Values refreshed")
            Assert.Equal(sent, app.Read(Function() Boxes(app.Form).ToDictionary(Function(b) b.Key, Function(b) b.Value.Text)))
        End Using
    End Sub

    <Fact>
    Public Sub Write_setup_stops_at_a_box_the_board_refuses()
        Using app As New App()
            app.OpenPort()
            Dim before = app.Board.Values("XAM")
            app.Act(Sub()
                        ' The board refuses the empty XA_min with ERROR. The writes reach XAS
                        ' before XAN and stop there, so 444 is stored while XAM, written after
                        ' XAN, keeps its earlier value.
                        app.Form.XA_imax.Text = "444"
                        app.Form.XA_min.Text = ""
                        app.Form.XA_max.Text = "555"
                    End Sub)
            app.ShowTab(app.Form.Operating)
            app.Click(app.Form.Op_wr_settings)
            app.WaitFor(Function() app.Read(Function() app.Form.CM_status.Text).StartsWith("Error writing"), "the refusal")
            Assert.Equal("Error writing new values Set XA Min", app.Read(Function() app.Form.CM_status.Text))
            Assert.Equal(444, app.Board.Values("XAS"))
            Assert.Equal(before, app.Board.Values("XAM"))
        End Using
    End Sub

    <Fact>
    Public Sub Write_setup_times_out_when_the_board_misses_a_command_while_live_output_streams()
        Using app As New App()
            app.OpenPort()
            app.WaitFor(Function() app.Read(Function() app.Form.X_axis_scaled.Text) <> "", "the live output")
            app.ShowTab(app.Form.Operating)
            ' The board misses the first command, then streams again while the form waits for its reply.
            app.Board.Powered = False
            app.Click(app.Form.Op_wr_settings)
            app.WaitForStatus("Waiting for reply to SXAS")
            Threading.Thread.Sleep(100)
            ' Once powered again, Stream resumes Debug out frames every 100 ms while the form is
            ' still waiting for SXAS. The test expects the timeout's error rather than a frame
            ' taken as the reply.
            app.Board.Powered = True
            app.WaitForStatus("Error writing new values Set XA current max")
        End Using
    End Sub

    <Fact>
    Public Sub Live_output_follows_the_stick()
        Using app As New App()
            app.OpenPort()
            ' Traced through Scaled with the new board's registers: X travel 500 less half of 2 is
            ' 499, divided by 1. Y travel -1000 gives -999, which is sent as FC19 because Stream
            ' masks each value to 16 bits.
            app.Board.MoveStick(4500, 3000)
            ' A new board: centres 4000, deadbands 2, scales 1; below centre as 16-bit two's complement.
            app.WaitFor(Function() app.Read(Function() app.Form.X_axis_scaled.Text = "499" AndAlso app.Form.Y_axis_scaled.Text = "-999"), "the scaled output")
        End Using
    End Sub

    <Fact>
    Public Sub Close_port_disables_the_serial_controls_and_watches_the_ports_again()
        Using app As New App()
            app.OpenPort()
            app.Click(app.Form.close_Port)
            app.WaitForStatus("Port closed")
            app.Act(Sub()
                        ' After Port closed every serial button is off and Open port is on again.
                        Assert.False(app.Form.close_Port.Enabled OrElse app.Form.Op_rfresh_settings.Enabled OrElse app.Form.Op_wr_settings.Enabled OrElse app.Form.Start_calibration.Enabled)
                        Assert.True(app.Form.open_Port.Enabled)
                    End Sub)
            ' A second board links /dev/ttyUSB1, and the form's port list must show it within 2
            ' seconds. The inner Using removes the link before the app closes.
            Using other As New Stubs.Board("/dev/ttyUSB1")
                app.WaitFor(Function() app.Read(Function() app.Form.Serial_ports.Items.Contains("/dev/ttyUSB1")), "the port watch", 2)
            End Using
        End Using
    End Sub
End Class
