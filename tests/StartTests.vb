' The start, its presets and the port list watch.
Public Class StartTests

    <Fact>
    Public Sub Start_fills_company_control_boxes_and_ports_from_the_csv()
        ' Only withBoard is passed, so the app opens without a board stub and with its default
        ' preset file, which is the source of every value asserted below.
        Using app As New App(withBoard:=False)
            ' The checks wait until the form reports Visible, so startup loading has had its
            ' chance to fill the lists and boxes.
            app.WaitFor(Function() app.Read(Function() app.Form.Visible), "the window")
            app.Act(Sub()
                        Dim f = app.Form
                        Assert.Equal({"Acme Lifts", "Nordhaven Cranes"}, f.Company_Name.Items.Cast(Of String)())
                        Assert.Equal({"AL-100", "AL-220"}, f.Control_List.Items.Cast(Of String)())
                        ' The twenty boxes are compared in order: channel A, then B, then
                        ' frequency and aux for X, then the same for Y.
                        Assert.Equal({"150", "850", "400", "20", "150", "850", "400", "20", "200", "10", "120", "800", "350", "25", "120", "800", "350", "25", "200", "10"},
                                     {f.XA_min, f.XA_max, f.XA_imax, f.XA_ramp, f.XB_min, f.XB_max, f.XB_imax, f.XB_ramp, f.X_freq, f.X_auxd,
                                      f.YA_min, f.YA_max, f.YA_imax, f.YA_ramp, f.YB_min, f.YB_max, f.YB_imax, f.YB_ramp, f.Y_freq, f.Y_auxd}.Select(Function(b) b.Text))
                        Assert.False(f.Gated_X.Checked OrElse f.Gated_Y.Checked)
                        Assert.Equal("10", f.DB_Pctn.Text)
                        ' Both sides are sorted first, so only the set of port names matters, not
                        ' the order the form lists them in.
                        Assert.Equal(My.Computer.Ports.SerialPortNames.OrderBy(Function(p) p), f.Serial_ports.Items.Cast(Of String)().OrderBy(Function(p) p))
                        Assert.Equal(New Drawing.Size(531, 59), f.PictureBox1.Image.Size)
                    End Sub)
        End Using
    End Sub

    <Fact>
    Public Sub Missing_csv_shows_the_message_then_opens_with_empty_preset_lists()
        ' Passing csv:=Nothing starts the app with no preset file at all.
        Using app As New App(csv:=Nothing, withBoard:=False)
            ' The close message is read before the window is awaited, because the message comes
            ' first and the window opens only after it.
            Assert.StartsWith("Could not open Config file: ", app.CloseMessage())
            app.WaitFor(Function() app.Read(Function() app.Form.Visible), "the window")
            ' Summing both counts lets one assertion require that both lists are empty.
            Assert.Equal(0, app.Read(Function() app.Form.Company_Name.Items.Count + app.Form.Control_List.Items.Count))
        End Using
    End Sub

    <Fact>
    Public Sub Choosing_a_company_or_a_control_loads_its_preset()
        Using app As New App(withBoard:=False)
            ' Index 1 is the second company, Nordhaven Cranes in the default file, whose only
            ' control is NC-7.
            app.Act(Sub() app.Form.Company_Name.SelectedIndex = 1)
            app.Act(Sub()
                        Assert.Equal({"NC-7"}, app.Form.Control_List.Items.Cast(Of String)())
                        Assert.Equal("700", app.Form.XA_max.Text)
                        Assert.True(app.Form.Gated_X.Checked)
                        Assert.False(app.Form.Gated_Y.Checked)
                        Assert.Equal("15", app.Form.DB_Pctn.Text)
                    End Sub)
            ' Going back to index 0 refills the control list, so the next index 1 picks AL-220.
            app.Act(Sub() app.Form.Company_Name.SelectedIndex = 0)
            app.Act(Sub() app.Form.Control_List.SelectedIndex = 1)
            app.Act(Sub()
                        Assert.Equal("900", app.Form.XA_max.Text)
                        Assert.Equal("12", app.Form.Y_auxd.Text)
                        Assert.False(app.Form.Gated_X.Checked)
                    End Sub)
        End Using
    End Sub

    <Fact>
    Public Sub Port_list_watch_follows_a_port_that_appears_and_goes_away()
        Using app As New App(withBoard:=False)
            ' The port is expected to show up while the stub board exists and to go away once it
            ' is disposed.
            Using board As New Stubs.Board("/dev/ttyUSB1")
                app.WaitFor(Function() app.Read(Function() app.Form.Serial_ports.Items.Contains("/dev/ttyUSB1")), "the new port", 1)
                ' A newly found port is expected to become the selection, as the last item in the
                ' list.
                app.Act(Sub() Assert.Equal(app.Form.Serial_ports.Items.Count - 1, app.Form.Serial_ports.SelectedIndex))
            End Using
            ' This runs after the board is disposed, so the port should leave the list.
            app.WaitFor(Function() Not app.Read(Function() app.Form.Serial_ports.Items.Contains("/dev/ttyUSB1")), "the port to go", 1)
        End Using
    End Sub
End Class
