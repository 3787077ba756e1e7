' Runs a Windows Forms tool that talks to an ELBENOR board over a serial port using short text
' commands, each ending in a carriage return. Presets load from a CSV file into Control_Configs
' and are copied into the setting fields when a company and control are chosen; the fields are
' read from the board with SX and SY and written back with S<code>=<value>. A command that waits
' for a reply sets the WAIT_RX bit in RX_stat and spins with Application.DoEvents.
' ELBENOR_ser_port_DataReceived, on the port's thread, parses the reply up to the "->" prompt and
' clears the bit, or RX_timeout's Tick sets TIMEOUT_RX instead. Debug frames feed raw joystick
' readings into Oper_X_axis and Oper_Y_axis; calibration turns them into centers, scales and
' deadbands and writes them with IS: commands, while sensor defaults go out with H2: commands.
Imports System.IO
Imports System.IO.Ports
Imports System.Threading

Public Class ELBENOR_config
    ''' <summary>
    ''' Sensor parameter values. Hall_Rd_Click assigns kAlpha_P, kBeta_P and kt_P from the hex
    ''' replies to H1: reads, and only after its whole sweep has finished.
    ''' </summary>
    Structure Hall_OPER_Params
        Dim pinFilter_P As Integer
        Dim kAlpha_P As Integer
        Dim kBeta_P As Integer
        Dim k_a_b_Res_P As Integer
        Dim ortho_B1B2_P As Integer
        Dim fhyst_P As Integer
        Dim hal_op_P As Integer
        Dim virt_gmin_gmax_P As Integer
        Dim kt_P As Integer
        Dim k_t_Res_P As Integer
        Dim smism_sel_P As Integer
        Dim userid_L_P As Integer
        Dim userid_H_P As Integer
        Dim free_LL_P As Integer
        Dim free_LH_P As Integer
        Dim free_HL_P As Integer
        Dim free_HH_P As Integer
    End Structure
    ''' <summary>
    ''' Per-axis calibration state. raw_Out is the latest raw reading from a debug frame, and Center
    ''' is the raw reading captured by Reset_range. A_range and B_range are the largest deflections
    ''' seen above and below Center, less half the deadband. A_Scale and B_Scale are those ranges
    ''' divided by OUT_RES, and calc_Dband is the largest full deadband seen.
    ''' </summary>
    Structure Hall_AXIS_cal_Data_t
        Dim raw_Out As Integer
        Dim calc_Out As Integer
        Dim calc_Dband As Integer
        Dim Center As Integer
        Dim A_range As Integer
        Dim B_range As Integer
        Dim A_Scale As Integer
        Dim B_Scale As Integer
    End Structure
    ''' <summary>
    ''' One preset row from the CSV, with the company name in column 0, the control number in column
    ''' 1 and these fields in declaration order after that. Values stay as text so they can be
    ''' copied straight into the setting fields and sent as typed. Gated_X and Gated_Y are bytes: 1
    ''' checks the matching gate box and any other value clears it.
    ''' </summary>
    Structure CAN_Setup_t
        Dim Control_Number As String
        Dim Xa_Min As String
        Dim Xa_Max As String
        Dim Xa_Coil As String
        Dim Xa_Ramp As String
        Dim Xb_Min As String
        Dim Xb_Max As String
        Dim Xb_Coil As String
        Dim Xb_Ramp As String
        Dim X_Freq As String
        Dim X_Aux_Delay As String
        Dim Ya_Min As String
        Dim Ya_Max As String
        Dim Ya_Coil As String
        Dim Ya_Ramp As String
        Dim Yb_Min As String
        Dim Yb_Max As String
        Dim Yb_Coil As String
        Dim Yb_Ramp As String
        Dim Y_Freq As String
        Dim Y_Aux_Delay As String
        Dim Gated_X As Byte
        Dim Gated_Y As Byte
        Dim Dead_Band As String
    End Structure
    ''' <summary>
    ''' One company from the CSV with its preset rows; Control_Cfg is sized by counting the
    ''' company's rows in the file before any row is copied in.
    ''' </summary>
    Structure Control_Setup_t
        Dim Company_Name As String
        Dim Control_Cfg() As CAN_Setup_t
    End Structure

    ''' <summary>
    ''' Text of the last reply, meaning everything before the "-&gt;" prompt.
    ''' ELBENOR_ser_port_DataReceived writes it on the port's thread, and Hall_Rd_Click and
    ''' Rst_range_Click read it on the UI thread, so it holds whichever reply arrived last.
    ''' </summary>
    Dim ELBENOR_data As String
    Dim ELBENOR_cmd As String
    ''' <summary>
    ''' Latest raw X and Y readings from a debug frame; Reset_range copies them into the axis
    ''' centers.
    ''' </summary>
    Dim X_val As Integer
    Dim Y_val As Integer
    Dim X_min As Integer
    Dim X_max As Integer
    Dim Y_min As Integer
    Dim Y_max As Integer
    ''' <summary>
    ''' Bit flags for the command and reply handshake, using the _RX constants. A sender sets
    ''' WAIT_RX and loops while it is set. ELBENOR_ser_port_DataReceived replaces the value with
    ''' OK_RX, RD_RX or ERROR_RX, or clears just WAIT_RX for any other frame. RX_timeout_Tick
    ''' replaces it with TIMEOUT_RX.
    ''' </summary>
    Dim RX_stat As Byte
    ''' <summary>
    ''' Set to DBG_RX by each debug frame and cleared by each debug_Out tick, so a tick that finds
    ''' it still zero knows no debug frame has arrived since the previous tick.
    ''' </summary>
    Dim Datain_stat As Byte
    Dim prim_HALL As Hall_OPER_Params
    ''' <summary>
    ''' Calibration state for each axis. Every debug frame updates it, Reset_range restarts it and
    ''' Set_JS_Params sends it to the board.
    ''' </summary>
    Dim Oper_X_axis, Oper_Y_axis As Hall_AXIS_cal_Data_t

    ''' <summary>
    ''' Each constant is a separate bit of RX_stat, so several can be tested at once; for example,
    ''' Op_wr_settings_Click masks with ERROR_RX Or TIMEOUT_RX, which is &amp;H12, to catch either
    ''' failure in one test.
    ''' </summary>
    Const WAIT_RX As Integer = &H1
    Const TIMEOUT_RX As Integer = &H2
    Const OK_RX As Integer = &H4
    Const RD_RX As Integer = &H8
    Const ERROR_RX As Integer = &H10
    Const SET_PARAM As Integer = &H20

    ''' <summary>
    ''' Value Datain_stat takes once a debug frame has arrived in the current debug_Out interval.
    ''' </summary>
    Const DBG_RX As Integer = &H1
    ''' <summary>
    ''' Raw-reading thresholds for the calibration stages. A reading between JS_CEN_L and JS_CEN_H
    ''' counts as centered, one at or above JS_POS_L as fully up or right, and one at or below
    ''' JS_NEG_L as fully down or left.
    ''' </summary>
    Const JS_CEN_H As Integer = 5000
    Const JS_CEN_L As Integer = 3000
    Const JS_POS_L As Integer = 5500
    Const JS_NEG_L As Integer = 2500

    ''' <summary>
    ''' Prefix of the sensor writes made by Set_HC_Param and Init_HALL_sensor. The four-digit hex
    ''' addresses below follow it, or follow H1: when Hall_Rd_Click and Rst_range_Click read a value
    ''' back.
    ''' </summary>
    Const PRIM_SENS As String = "H2:"
    Const PINFLTER As String = "1001"
    Const KALPHA As String = "1022"
    Const KBETA As String = "1024"
    Const K_A_B_RES As Double = 0.0000305180437933928446154
    Const ORTHO_B1B2 As String = "1026"
    Const FHYST As String = "1028"
    Const HAL_OP As String = "102A"
    Const VIRT_GMIN_GMAX As String = "102E"
    Const KT As String = "1030"
    Const K_T_RES As Double = 0.0000152590218966964223
    Const SMISM_SEL As String = "1032"
    Const USERID_L As String = "103A"
    Const USERID_H As String = "103C"
    Const FREE_LL As String = "1018"
    Const FREE_LH As String = "1026"
    Const FREE_HL As String = "1028"
    Const FREE_HH As String = "103E"

    ''' <summary>
    ''' Values written by Init_HALL_sensor and expected back by Rst_range_Click. The Double values
    ''' are truncated with Int and turned into hex before use; the String values are sent exactly as
    ''' written. KT_PL_GATE replaces KT_PL whenever either gate box is checked.
    ''' </summary>
    Const KALPHA_PL As Double = 45874.5
    Const KBETA_PL As Double = 45874.5
    Const ORTHO_PL As String = "0000"
    Const FHYST_PL As String = "0118"
    Const HAL_OP_PL As String = "0008"
    Const VIRT_GMIN_GMAX_PL As String = "2900"
    Const KT_PL As Double = 23592.6
    Const KT_PL_GATE As Double = 39321.0
    Const SMISM_SEL_PL As String = "8901"

    ''' <summary>
    ''' Labels for the failure message of Op_wr_settings_Click, one per S command; the message shows
    ''' the label of the last write that was tried.
    ''' </summary>
    Const SXAM As String = "Set XA Max"
    Const SXAN As String = "Set XA Min"
    Const SXAR As String = "Set XA Ramp"
    Const SXAS As String = "Set XA current max"
    Const SXBM As String = "Set XB Max"
    Const SXBN As String = "Set XB Min"
    Const SXBR As String = "Set XB Ramp"
    Const SXBS As String = "Set XB current max"
    Const SXFR As String = "Set X Frequency"
    Const SXDB As String = "Set X Deadband"
    Const SXAD As String = "Set X Auxilary delay"
    Const SYAM As String = "Set YA Max"
    Const SYAN As String = "Set YA Min"
    Const SYAR As String = "Set YA Ramp"
    Const SYAS As String = "Set YA current max"
    Const SYBM As String = "Set YB Max"
    Const SYBN As String = "Set YB Min"
    Const SYBR As String = "Set YB Ramp"
    Const SYBS As String = "Set YB current max"
    Const SYFR As String = "Set Y Frequency"
    Const SYDB As String = "Set Y Deadband"
    Const SYAD As String = "Set Y Auxilary delay"

    ''' <summary>
    ''' Divisor that turns axis travel into a scale (travel/50).
    ''' </summary>
    Const OUT_RES As Integer = 50

    ''' <summary>
    ''' Presets by company, indexed the same way as the Company_Name list. Slots 0 to 100 leave room
    ''' for 101 companies; slots past the last company loaded keep a Control_Cfg of Nothing.
    ''' </summary>
    Public Control_Configs(100) As Control_Setup_t

    ''' <summary>
    ''' Loads presets from ELBENOR_config_list.csv in the working directory, fills the port list and
    ''' starts the port search. A missing or malformed file only shows a message; the form still
    ''' opens, with empty preset lists.
    ''' </summary>
    Private Sub ELBENOR_Util_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim Srch_port As String
        Dim fileReader As String
        Dim Company_Found As String
        Dim Control_cntr As Integer
        Dim Control_mnfs As Integer
        Dim Control_inst As Integer

        ' The file name has no folder, so it is looked up relative to the working directory.
        Dim Config_List As String = "ELBENOR_config_list.csv"
        Dim Control_Setup() As String
        Dim Control_search() As String
        Dim Control_length As Integer

        Try
            Using sr As New StreamReader(Config_List)
                ' Splits the whole file into lines on the platform line break. A file ending with
                ' a line break gives a final empty element, and that empty element is what stops
                ' both loops below.
                Control_Setup = System.Text.RegularExpressions.Regex.Split(sr.ReadToEnd(), System.Environment.NewLine)
                Control_length = Control_Setup.Length
                ' Rewinding lets the whole text be read a second time into fileReader, which is
                ' used only to count each company's rows.
                sr.BaseStream.Position = 0
                fileReader = sr.ReadToEnd

                Control_cntr = 0
                Control_mnfs = 0
                Control_inst = 0
                ' Column 0 of the first row names the first company. The loops below expect each
                ' company's rows to be grouped together.
                Control_search = Control_Setup(Control_inst).Split(",")
                Company_Found = Control_search(0)

                ' A company's row count is the number of rows that start with "name,". The array
                ' therefore has one slot per row only if the company's rows are consecutive.
                ' Example: three rows starting "Name," give indices 0 to 2.
                Control_Configs(Control_mnfs).Control_Cfg = New CAN_Setup_t(InStrCount(System.Environment.NewLine & fileReader, System.Environment.NewLine & Company_Found + ",") - 1) {}
                Control_Configs(Control_mnfs).Company_Name = Company_Found

                ' Outer loop, one pass per company. The last element is never parsed as a row,
                ' since it is the empty piece after the final line break.
                While Control_inst < Control_length - 1

                    ' Copies rows into the current company's array while column 0 still matches
                    ' its name. Each row needs at least 25 columns, indices 0 to 24, and gate
                    ' columns that CByte accepts (0 to 255). Otherwise an exception ends loading
                    ' through the Catch, and the two lists stay empty because they are filled only
                    ' after this loop.
                    Do While Control_search(0) = Company_Found
                        Control_Configs(Control_mnfs).Control_Cfg(Control_cntr).Control_Number = Control_search(1)
                        Control_Configs(Control_mnfs).Control_Cfg(Control_cntr).Xa_Min = Control_search(2)
                        Control_Configs(Control_mnfs).Control_Cfg(Control_cntr).Xa_Max = Control_search(3)
                        Control_Configs(Control_mnfs).Control_Cfg(Control_cntr).Xa_Coil = Control_search(4)
                        Control_Configs(Control_mnfs).Control_Cfg(Control_cntr).Xa_Ramp = Control_search(5)
                        Control_Configs(Control_mnfs).Control_Cfg(Control_cntr).Xb_Min = Control_search(6)
                        Control_Configs(Control_mnfs).Control_Cfg(Control_cntr).Xb_Max = Control_search(7)
                        Control_Configs(Control_mnfs).Control_Cfg(Control_cntr).Xb_Coil = Control_search(8)
                        Control_Configs(Control_mnfs).Control_Cfg(Control_cntr).Xb_Ramp = Control_search(9)
                        Control_Configs(Control_mnfs).Control_Cfg(Control_cntr).X_Freq = Control_search(10)
                        Control_Configs(Control_mnfs).Control_Cfg(Control_cntr).X_Aux_Delay = Control_search(11)
                        Control_Configs(Control_mnfs).Control_Cfg(Control_cntr).Ya_Min = Control_search(12)
                        Control_Configs(Control_mnfs).Control_Cfg(Control_cntr).Ya_Max = Control_search(13)
                        Control_Configs(Control_mnfs).Control_Cfg(Control_cntr).Ya_Coil = Control_search(14)
                        Control_Configs(Control_mnfs).Control_Cfg(Control_cntr).Ya_Ramp = Control_search(15)
                        Control_Configs(Control_mnfs).Control_Cfg(Control_cntr).Yb_Min = Control_search(16)
                        Control_Configs(Control_mnfs).Control_Cfg(Control_cntr).Yb_Max = Control_search(17)
                        Control_Configs(Control_mnfs).Control_Cfg(Control_cntr).Yb_Coil = Control_search(18)
                        Control_Configs(Control_mnfs).Control_Cfg(Control_cntr).Yb_Ramp = Control_search(19)
                        Control_Configs(Control_mnfs).Control_Cfg(Control_cntr).Y_Freq = Control_search(20)
                        Control_Configs(Control_mnfs).Control_Cfg(Control_cntr).Y_Aux_Delay = Control_search(21)
                        Control_Configs(Control_mnfs).Control_Cfg(Control_cntr).Gated_X = CByte(Control_search(22))
                        Control_Configs(Control_mnfs).Control_Cfg(Control_cntr).Gated_Y = CByte(Control_search(23))
                        Control_Configs(Control_mnfs).Control_Cfg(Control_cntr).Dead_Band = Control_search(24)
                        ' Advances to the next line. Splitting the final empty line gives a single
                        ' empty field, which ends this loop.
                        Control_cntr = Control_cntr + 1
                        Control_inst = Control_inst + 1
                        Control_search = Control_Setup(Control_inst).Split(",")
                    Loop

                    ' A non-empty first field starts the next company. It takes the next slot, and
                    ' its array is sized by the same row count used for the first company.
                    If Control_search(0) <> "" Then
                        Control_cntr = 0
                        Control_mnfs = Control_mnfs + 1
                        Company_Found = Control_search(0)
                        Control_Configs(Control_mnfs).Control_Cfg = New CAN_Setup_t(InStrCount(System.Environment.NewLine & fileReader, System.Environment.NewLine & Company_Found + ",") - 1) {}
                        Control_Configs(Control_mnfs).Company_Name = Company_Found
                    End If

                End While

                ' Control_mnfs holds the index of the last company, so this adds companies 0
                ' through Control_mnfs; for example, two companies give indices 0 and 1.
                Control_cntr = 0
                While Control_mnfs >= Control_cntr
                    Company_Name.Items.Add(Control_Configs(Control_cntr).Company_Name)
                    Control_cntr = Control_cntr + 1
                End While
                ' Selecting the first company raises Company_Name_SelectedIndexChanged, which
                ' fills Control_List. The list is then rebuilt here from company 0, and selecting
                ' its first control raises Control_List_SelectedIndexChanged, which copies that
                ' preset into the fields.
                Company_Name.SelectedIndex = 0
                Control_cntr = 0
                Control_List.Items.Clear()

                While Control_Configs(0).Control_Cfg.Length > Control_cntr
                    Control_List.Items.Add(Control_Configs(0).Control_Cfg(Control_cntr).Control_Number)
                    Control_cntr = Control_cntr + 1
                End While
                Control_List.SelectedIndex = 0
            End Using

        Catch ex As Exception
            MsgBox("Could not open Config file: " & ex.Message)
        End Try
        ' Runs after the Try, so port names are listed even when the presets failed to load.
        For Each Srch_port In My.Computer.Ports.SerialPortNames
            Serial_ports.Items.Add(Srch_port)
        Next

        ' Scales start at 1, the same value Reset_range gives them at the start of each
        ' calibration.
        Oper_X_axis.A_Scale = 1
        Oper_X_axis.B_Scale = 1
        Oper_Y_axis.A_Scale = 1
        Oper_Y_axis.B_Scale = 1

        ' Until a port opens, only Open port is usable. The com_Port_srch timer then keeps the
        ' port list current for as long as the port stays closed.
        Disable_COM_ctrls()
        Datain_stat = 0
        com_Port_srch.Enabled = True

    End Sub

    Private Sub Open_port_click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles open_Port.Click

        ' SelectedIndex is -1 when no port has been picked.
        If Serial_ports.SelectedIndex <> -1 Then

            Try
                ELBENOR_ser_port.PortName = CStr(Serial_ports.SelectedItem)
                ELBENOR_ser_port.Open()
                ' A 50 ms pause. Bytes received during it are discarded, so the first command
                ' starts from an empty buffer.
                System.Threading.Thread.Sleep(50)
                ELBENOR_ser_port.DiscardInBuffer()
                ELBENOR_ser_port.DiscardOutBuffer()
                ' The Handles clause already binds the handler and Reflash_JS_Click unbinds it;
                ' removing it first keeps one binding however often the port is opened.
                RemoveHandler ELBENOR_ser_port.DataReceived, AddressOf Me.ELBENOR_ser_port_DataReceived
                AddHandler ELBENOR_ser_port.DataReceived, AddressOf Me.ELBENOR_ser_port_DataReceived

            Catch ex As Exception
                ' When opening fails, the message is shown and the IsOpen test below then reports
                ' the port as unavailable.
                MsgBox("restart the application " & ex.ToString)
            End Try

            If ELBENOR_ser_port.IsOpen = True Then
                Enable_COM_ctrls()
                CM_status.Text = "Port open"
                CM_status.ForeColor = Color.Green
                ' Reads the X settings with SX, then the Y settings only if X did not time out;
                ' the replies fill the fields through ELBENOR_ser_port_DataReceived. RX_stat after
                ' the reads decides which status line is shown.
                Rd_OP_Param("X")
                If (RX_stat <> TIMEOUT_RX) Then
                    Rd_OP_Param("Y")
                Else
                    CM_status.Text = "ELBENOR not connected"
                    CM_status.ForeColor = Color.Red

                End If
                If (RX_stat <> TIMEOUT_RX) Then

                    CM_status.Text = "Values refreshed"
                    CM_status.ForeColor = Color.Green

                Else
                    CM_status.Text = "ELBENOR not connected"
                    CM_status.ForeColor = Color.Red
                End If
                ' Starts debug_Out, which sends DS on any tick that comes after an interval with
                ' no debug frame.
                debug_Out.Enabled = True
            Else
                Disable_COM_ctrls()
                CM_status.Text = "Port unavailable please select another"
                CM_status.ForeColor = Color.Red
            End If
        Else
            MsgBox("Please select a serial port from the list")
        End If
    End Sub

    Private Sub close_Port_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles close_Port.Click

        ' The debug timer stops first so it does not write to the port while the port is closing.
        Try
            debug_Out.Enabled = False
            ELBENOR_ser_port.Close()

        Catch ex As Exception

            ELBENOR_ser_port.PortName = " "
        End Try

        Disable_COM_ctrls()
        CM_status.Text = "Port closed"
    End Sub

    ''' <summary>
    ''' Reads the sensor's parameters one address at a time with H1: commands and keeps the KALPHA,
    ''' KBETA and KT values. It first sends VR, waits for any frame to clear WAIT_RX and then
    ''' discards whatever is left in the input buffer.
    ''' </summary>
    Private Sub Hall_Rd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim Srch_port As String
        Dim Hall_setup As Integer
        Dim temp_data As String
        ' Parsed values are held in locals and copied into prim_HALL only after the whole sweep,
        ' so any early exit leaves prim_HALL unchanged.
        Dim temp_kAlpha_P As UInt16
        Dim temp_kBeta_P As UInt16
        Dim temp_kt_P As UInt16

        temp_kAlpha_P = 0
        temp_kBeta_P = 0
        temp_kt_P = 0

        ELBENOR_ser_port.DiscardInBuffer()
        ELBENOR_ser_port.DiscardOutBuffer()

        RX_stat = WAIT_RX
        ELBENOR_data = ""
        ELBENOR_cmd = "VR" & vbCr
        Try
            ELBENOR_ser_port.Write(ELBENOR_cmd)

        Catch exT As TimeoutException
            CM_status.Text = "Command timed out"
            CM_status.ForeColor = Color.Red
            Exit Sub
        Catch ex As Exception
            ' Any other write failure tries to close the port. Only if Close also throws are the
            ' controls reset and the port list rebuilt from the names the system reports.
            Try
                ELBENOR_ser_port.Close()

            Catch ex1 As Exception

                ELBENOR_ser_port.PortName = " "
                Disable_COM_ctrls()
                CM_status.Text = "Port no longer available"
                Serial_ports.Items.Clear()
                CM_status.ForeColor = Color.Red
                For Each Srch_port In My.Computer.Ports.SerialPortNames
                    Serial_ports.Items.Add(Srch_port)
                Next
                Exit Sub
            End Try
        End Try

        CM_status.Text = "Waiting for reply " & ELBENOR_ser_port.BytesToRead
        CM_status.ForeColor = Color.Blue
        RX_timeout.Enabled = True
        ' Spins until the reply handler or RX_timeout_Tick clears WAIT_RX. DoEvents keeps the form
        ' responsive and lets the handler's Invoke calls run on the UI thread.
        While ((RX_stat And WAIT_RX) = WAIT_RX)
            Application.DoEvents()
        End While

        ELBENOR_ser_port.DiscardInBuffer()

        ' Reads every address from &H1022 through &H1032, 17 in all, not just the named ones;
        ' &H1023, for example, is read too. Hex gives upper case with no leading zeros, so the
        ' command for &H1022 is H1:1022.
        For Hall_setup = &H1022 To &H1032
            RX_stat = WAIT_RX
            ELBENOR_data = ""
            ELBENOR_cmd = "H1:" & Hex(Hall_setup) & vbCr
            Try
                ELBENOR_ser_port.Write(ELBENOR_cmd)

            Catch exT As TimeoutException
                CM_status.Text = "Command timed out"
                CM_status.ForeColor = Color.Red
                Exit Sub
            Catch ex As Exception
                Try
                    ELBENOR_ser_port.Close()

                Catch ex1 As Exception

                    ELBENOR_ser_port.PortName = " "
                    Disable_COM_ctrls()
                    CM_status.Text = "Port no longer available"
                    CM_status.ForeColor = Color.Red
                    Serial_ports.Items.Clear()
                    For Each Srch_port In My.Computer.Ports.SerialPortNames
                        Serial_ports.Items.Add(Srch_port)
                    Next
                    Exit Sub
                End Try
            End Try

            CM_status.Text = "Waiting for reply "
            CM_status.ForeColor = Color.Blue
            RX_timeout.Enabled = True

            While ((RX_stat And WAIT_RX) = WAIT_RX)
                Application.DoEvents()
            End While

            ' The reply to the final address, &H1032, is read but not parsed.
            If Hall_setup < &H1032 Then
                ' Takes the four characters after the first "-" in the reply as the hex value. If
                ' there is no "-", InStr gives 0 and the first four characters are taken instead.
                ' If those four characters are "rror", the read ends without storing anything.
                temp_data = Mid(ELBENOR_data, InStr(ELBENOR_data, "-", CompareMethod.Binary) + 1, 4)
                If temp_data = "rror" Then
                    Exit Sub
                End If

                ' Convert.ToInt16 with base 16 turns the address constant into the number the loop
                ' counter is compared with; for example, "1022" becomes 4130.
                If Hall_setup = Convert.ToInt16(KALPHA, 16) Then
                    Try
                        ' A reply slice that is not valid hex leaves the value at 0.
                        temp_kAlpha_P = Convert.ToUInt16(temp_data, 16)
                    Catch
                        temp_kAlpha_P = 0
                    End Try

                End If
                If Hall_setup = Convert.ToInt16(KBETA, 16) Then
                    Try
                        temp_kBeta_P = Convert.ToUInt16(temp_data, 16)
                    Catch
                        temp_kBeta_P = 0
                    End Try
                End If

                If Hall_setup = Convert.ToInt16(KT, 16) Then
                    Try
                        temp_kt_P = Convert.ToUInt16(temp_data, 16)
                    Catch
                        temp_kt_P = 0
                    End Try
                End If
            End If
        Next Hall_setup

        prim_HALL.kAlpha_P = temp_kAlpha_P
        prim_HALL.kBeta_P = temp_kBeta_P
        prim_HALL.kt_P = temp_kt_P

        CM_status.Text = "HALL Values refreshed"
        CM_status.ForeColor = Color.Green

    End Sub

    ''' <summary>
    ''' Runs on the serial port's thread for each DataReceived event and parses one reply per call.
    ''' Debug frames update the raw readings, the scaled display and the calibration state. XFR and
    ''' YFR frames fill the setting fields, and OK and ERROR frames set RX_stat. Text controls are
    ''' updated through the Set... methods, which marshal to the UI thread.
    ''' </summary>
    Public Sub ELBENOR_ser_port_DataReceived(ByVal sender As Object, ByVal e As System.IO.Ports.SerialDataReceivedEventArgs) Handles ELBENOR_ser_port.DataReceived

        Dim X_val_ch As String
        Dim Y_val_ch As String
        Dim Cord_start As Integer
        Dim Cord_count As Integer
        Dim Srch_port As String
        Dim Op_value As String


        Try
            ' ReadTo blocks until "->" arrives or the port's read timeout passes. It returns the
            ' text before the prompt, without the prompt. Any failure, including a read timeout,
            ' closes the port and ends the handler, so the previous reply is not parsed again. The
            ' controls are disabled and the port list rebuilt, on the UI thread, only if Close
            ' itself throws.
            ELBENOR_data = ELBENOR_ser_port.ReadTo("->")
        Catch ex As Exception

            Try
                ELBENOR_ser_port.Close()

            Catch ex1 As Exception

                ' BeginInvoke queues the reset on the UI thread without waiting for it, because
                ' this handler runs on the port's thread.
                Me.BeginInvoke(New MethodInvoker(
                    Sub()
                        ELBENOR_ser_port.PortName = " "
                        Disable_COM_ctrls()
                        CM_status.Text = "Port no longer available"
                        CM_status.ForeColor = Color.Red
                        Serial_ports.Items.Clear()
                        For Each Srch_port In My.Computer.Ports.SerialPortNames
                            Serial_ports.Items.Add(Srch_port)
                        Next
                    End Sub))
            End Try
            Exit Sub

        End Try

        ' Tests run in order, so a frame matching several patterns is taken by the first one: a
        ' debug frame wins over XFR or YFR, and those win over OK and ERROR. CompareMethod.Text
        ' makes each match case-insensitive, and a nonzero InStr position counts as True.
        If InStr(ELBENOR_data, "Debug out:", CompareMethod.Text) Then

            ' Marks that a debug frame arrived, so debug_Out_Tick will not send DS on its next
            ' tick.
            Datain_stat = DBG_RX
            ' Raw readings are four hex digits at fixed columns 15 and 21 of the frame. Val with
            ' the &H prefix parses them; for example, "1F40" gives 8000.
            X_val_ch = Mid(ELBENOR_data, 15, 4)
            Y_val_ch = Mid(ELBENOR_data, 21, 4)

            X_val = Val("&H" & X_val_ch)
            Y_val = Val("&H" & Y_val_ch)
            Oper_X_axis.raw_Out = X_val
            Oper_Y_axis.raw_Out = Y_val

            ' Columns 27 and 33 hold the scaled values, which are shown on the form in decimal.
            X_val_ch = Mid(ELBENOR_data, 27, 4)
            Y_val_ch = Mid(ELBENOR_data, 33, 4)

            SetXaxisScaled(Val("&H" & X_val_ch).ToString)
            SetYaxisScaled(Val("&H" & Y_val_ch).ToString)


            ' A reading above center extends the A side; a reading at or below center extends the
            ' B side. Half of DB_Pctn percent of the deflection is taken off as deadband. Example
            ' with Center 4000, reading 5000 and DB_Pctn 10: Cord_start = 1000 × 0.05 = 50 and
            ' Cord_count = 1000 − 50 = 950. A_range becomes 950 if that is larger, A_Scale = 950 /
            ' 50 = 19, and calc_Dband becomes 100 if that is larger.
            If (X_val > Oper_X_axis.Center) Then
                ' When DB_Pctn text is not a number, Val gives 0, so no deadband is taken and the
                ' whole deflection counts.
                Cord_start = ((X_val - Oper_X_axis.Center) * (Val(DB_Pctn.Text) / 2 / 100))
                If X_val > Oper_X_axis.Center + Cord_start Then

                    Cord_count = X_val - Oper_X_axis.Center - Cord_start
                Else
                    Cord_count = 0
                End If
                If (Cord_count > Oper_X_axis.A_range) Then
                    Oper_X_axis.A_range = Cord_count
                End If

                ' At a range of 50 or less, the scale keeps its previous value, which is 1 after
                ' Reset_range. Assigning the Double quotient to an Integer rounds it to the
                ' nearest whole number, with halves going to the even number.
                If Oper_X_axis.A_range > OUT_RES Then
                    Oper_X_axis.A_Scale = Oper_X_axis.A_range / OUT_RES
                End If
                ' The stored deadband is the full width, twice the half taken off the deflection,
                ' and it only ever grows.
                Cord_start = Cord_start * 2
                If (Cord_start > Oper_X_axis.calc_Dband) Then
                    Oper_X_axis.calc_Dband = Cord_start
                End If
            Else
                ' The same steps for the B side, with the deflection measured downward from
                ' Center.
                Cord_start = ((Oper_X_axis.Center - X_val) * (Val(DB_Pctn.Text) / 2 / 100))
                If X_val < Oper_X_axis.Center - Cord_start Then

                    Cord_count = Oper_X_axis.Center - X_val - Cord_start
                Else
                    Cord_count = 0
                End If
                If (Cord_count > Oper_X_axis.B_range) Then
                    Oper_X_axis.B_range = Cord_count
                End If

                If Oper_X_axis.B_range > OUT_RES Then
                    Oper_X_axis.B_Scale = Oper_X_axis.B_range / OUT_RES
                End If
                Cord_start = Cord_start * 2
                If (Cord_start > Oper_X_axis.calc_Dband) Then
                    Oper_X_axis.calc_Dband = Cord_start
                End If
            End If

            ' The Y axis follows the same rules as X, using its own center and ranges.
            If (Y_val > Oper_Y_axis.Center) Then
                Cord_start = ((Y_val - Oper_Y_axis.Center) * (Val(DB_Pctn.Text) / 2 / 100))
                If Y_val > Oper_Y_axis.Center + Cord_start Then

                    Cord_count = Y_val - Oper_Y_axis.Center - Cord_start
                Else
                    Cord_count = 0
                End If
                If (Cord_count > Oper_Y_axis.A_range) Then
                    Oper_Y_axis.A_range = Cord_count
                End If

                If Oper_Y_axis.A_range > OUT_RES Then
                    Oper_Y_axis.A_Scale = Oper_Y_axis.A_range / OUT_RES
                End If
                Cord_start = Cord_start * 2
                If (Cord_start > Oper_Y_axis.calc_Dband) Then
                    Oper_Y_axis.calc_Dband = Cord_start
                End If
            Else
                Cord_start = ((Oper_Y_axis.Center - Y_val) * (Val(DB_Pctn.Text) / 2 / 100))
                If Y_val < Oper_Y_axis.Center - Cord_start Then

                    Cord_count = Oper_Y_axis.Center - Y_val - Cord_start
                Else
                    Cord_count = 0
                End If


                If (Cord_count > Oper_Y_axis.B_range) Then
                    Oper_Y_axis.B_range = Cord_count
                End If

                If Oper_Y_axis.B_range > OUT_RES Then
                    Oper_Y_axis.B_Scale = Oper_Y_axis.B_range / OUT_RES
                End If
                Cord_start = Cord_start * 2
                If (Cord_start > Oper_Y_axis.calc_Dband) Then
                    Oper_Y_axis.calc_Dband = Cord_start
                End If
            End If
            ' With only X gated, the Y axis gets a fixed deadband of 8000 and X's scales; with
            ' only Y gated, the X axis takes them from Y. With both or neither gated, each axis
            ' keeps its own values. These overrides run on every debug frame, after the computed
            ' values.
            If Gated_X.Checked = True AndAlso Gated_Y.Checked = False Then
                Cord_start = 8000
                Oper_Y_axis.calc_Dband = Cord_start
                Oper_Y_axis.B_Scale = Oper_X_axis.B_Scale
                Oper_Y_axis.A_Scale = Oper_X_axis.A_Scale
            End If

            If Gated_Y.Checked = True Then
                If Gated_X.Checked = False Then
                    Cord_start = 8000
                    Oper_X_axis.calc_Dband = Cord_start
                    Oper_X_axis.B_Scale = Oper_Y_axis.B_Scale
                    Oper_X_axis.A_Scale = Oper_Y_axis.A_Scale
                End If
            End If

        ElseIf InStr(ELBENOR_data, "XFR ", CompareMethod.Text) Then
            ' XFR and YFR replies carry ten settings at fixed columns. Val reads the leading
            ' decimal digits of each slice, so "250," gives 250 and a blank slice gives 0. In
            ' reply order they are A min, A max, A ramp and A current max, the same four for B,
            ' then auxiliary delay and frequency.
            Op_value = Val(Mid(ELBENOR_data, 14, 4)).ToString()
            SetXAminOp(Op_value)
            Op_value = Val(Mid(ELBENOR_data, 21, 4)).ToString()
            SetXAmaxOp(Op_value)
            Op_value = Val(Mid(ELBENOR_data, 29, 4)).ToString()
            SetXArampOp(Op_value)
            Op_value = Val(Mid(ELBENOR_data, 39, 4)).ToString()
            SetXAimaxOp(Op_value)
            Op_value = Val(Mid(ELBENOR_data, 52, 4)).ToString()
            SetXBminOp(Op_value)
            Op_value = Val(Mid(ELBENOR_data, 59, 4)).ToString()
            SetXBmaxOp(Op_value)
            Op_value = Val(Mid(ELBENOR_data, 67, 4)).ToString()
            SetXBrampOp(Op_value)
            Op_value = Val(Mid(ELBENOR_data, 77, 4)).ToString()
            SetXBimaxOp(Op_value)
            Op_value = Val(Mid(ELBENOR_data, 95, 2)).ToString()
            SetXauxdOp(Op_value)
            Op_value = Val(Mid(ELBENOR_data, 103, 3)).ToString()
            SetXfreqOp(Op_value)
            ' RD_RX ends the wait in Rd_OP_Param and marks that a settings reply was parsed.
            RX_stat = RD_RX
        ElseIf InStr(ELBENOR_data, "YFR ", CompareMethod.Text) Then

            Op_value = Val(Mid(ELBENOR_data, 14, 4)).ToString()
            SetYAminOp(Op_value)
            Op_value = Val(Mid(ELBENOR_data, 21, 4)).ToString()
            SetYAmaxOp(Op_value)
            Op_value = Val(Mid(ELBENOR_data, 29, 4)).ToString()
            SetYArampOp(Op_value)
            Op_value = Val(Mid(ELBENOR_data, 39, 4)).ToString()
            SetYAimaxOp(Op_value)
            Op_value = Val(Mid(ELBENOR_data, 52, 4)).ToString()
            SetYBminOp(Op_value)
            Op_value = Val(Mid(ELBENOR_data, 59, 4)).ToString()
            SetYBmaxOp(Op_value)
            Op_value = Val(Mid(ELBENOR_data, 67, 4)).ToString()
            SetYBrampOp(Op_value)
            Op_value = Val(Mid(ELBENOR_data, 77, 4)).ToString()
            SetYBimaxOp(Op_value)
            Op_value = Val(Mid(ELBENOR_data, 95, 2)).ToString()
            SetYauxdOp(Op_value)
            Op_value = Val(Mid(ELBENOR_data, 103, 3)).ToString()
            SetYfreqOp(Op_value)
            RX_stat = RD_RX


        ElseIf InStr(ELBENOR_data, "OK", CompareMethod.Text) Then
            RX_stat = OK_RX
        ElseIf InStr(ELBENOR_data, "ERROR", CompareMethod.Text) Then
            RX_stat = ERROR_RX
        Else
            ' Any other frame ends a pending wait but keeps the other bits of RX_stat; for
            ' example, &H1 becomes 0 and &H5 becomes &H4.
            RX_stat = RX_stat And Not WAIT_RX

        End If
        ' A frame that ends the wait stops the reply timeout, as does any frame while no command is
        ' pending; a debug frame during a wait leaves it running.
        If (RX_stat And WAIT_RX) = 0 Then RX_timeout.Enabled = False
    End Sub

    ''' <summary>
    ''' Signature shared by the Set... methods, so each one can pass itself to Invoke.
    ''' </summary>
    Private Delegate Sub SetTextCallback(ByVal [text] As String)

    ''' <summary>
    ''' Shows the X scaled reading from a debug frame. When called from the port's thread, it
    ''' re-enters itself on the UI thread through Invoke, which waits until the UI thread has run
    ''' it. The UI thread therefore has to keep processing messages while the handler runs, which
    ''' the DoEvents loops do.
    ''' </summary>
    Private Sub SetXaxisScaled(ByVal [text] As String)
        ' InvokeRequired required compares the thread ID of the
        ' calling thread to the thread ID of the creating thread.
        ' If these threads are different, it returns true.
        If Me.X_axis_scaled.InvokeRequired Then
            Dim d As New SetTextCallback(AddressOf SetXaxisScaled)
            Me.Invoke(d, New Object() {[text]})
        Else
            Me.X_axis_scaled.Text = [text]
        End If
    End Sub

    ''' <summary>
    ''' Y counterpart of SetXaxisScaled, using the same Invoke pattern.
    ''' </summary>
    Private Sub SetYaxisScaled(ByVal [text] As String)
        ' InvokeRequired required compares the thread ID of the
        ' calling thread to the thread ID of the creating thread.
        ' If these threads are different, it returns true.
        If Me.Y_axis_scaled.InvokeRequired Then
            Dim d As New SetTextCallback(AddressOf SetYaxisScaled)
            Me.Invoke(d, New Object() {[text]})
        Else
            Me.Y_axis_scaled.Text = [text]
        End If
    End Sub

    ''' <summary>
    ''' Shows the X A maximum from an XFR reply, on the UI thread.
    ''' </summary>
    Private Sub SetXAmaxOp(ByVal [text] As String)
        ' InvokeRequired required compares the thread ID of the
        ' calling thread to the thread ID of the creating thread.
        ' If these threads are different, it returns true.
        If Me.XA_max.InvokeRequired Then
            Dim d As New SetTextCallback(AddressOf SetXAmaxOp)
            Me.Invoke(d, New Object() {[text]})
        Else
            Me.XA_max.Text = [text]
        End If
    End Sub

    ''' <summary>
    ''' Shows the X A minimum from an XFR reply, on the UI thread.
    ''' </summary>
    Private Sub SetXAminOp(ByVal [text] As String)
        ' InvokeRequired required compares the thread ID of the
        ' calling thread to the thread ID of the creating thread.
        ' If these threads are different, it returns true.
        If Me.XA_min.InvokeRequired Then
            Dim d As New SetTextCallback(AddressOf SetXAminOp)
            Me.Invoke(d, New Object() {[text]})
        Else
            Me.XA_min.Text = [text]
        End If
    End Sub

    ''' <summary>
    ''' Shows the X A ramp from an XFR reply, on the UI thread.
    ''' </summary>
    Private Sub SetXArampOp(ByVal [text] As String)
        ' InvokeRequired required compares the thread ID of the
        ' calling thread to the thread ID of the creating thread.
        ' If these threads are different, it returns true.
        If Me.XA_ramp.InvokeRequired Then
            Dim d As New SetTextCallback(AddressOf SetXArampOp)
            Me.Invoke(d, New Object() {[text]})
        Else
            Me.XA_ramp.Text = [text]
        End If
    End Sub

    ''' <summary>
    ''' Shows the X A current maximum from an XFR reply, on the UI thread.
    ''' </summary>
    Private Sub SetXAimaxOp(ByVal [text] As String)
        ' InvokeRequired required compares the thread ID of the
        ' calling thread to the thread ID of the creating thread.
        ' If these threads are different, it returns true.
        If Me.XA_imax.InvokeRequired Then
            Dim d As New SetTextCallback(AddressOf SetXAimaxOp)
            Me.Invoke(d, New Object() {[text]})
        Else
            Me.XA_imax.Text = [text]
        End If
    End Sub

    ''' <summary>
    ''' Shows the X B maximum from an XFR reply, on the UI thread.
    ''' </summary>
    Private Sub SetXBmaxOp(ByVal [text] As String)
        ' InvokeRequired required compares the thread ID of the
        ' calling thread to the thread ID of the creating thread.
        ' If these threads are different, it returns true.
        If Me.XB_max.InvokeRequired Then
            Dim d As New SetTextCallback(AddressOf SetXBmaxOp)
            Me.Invoke(d, New Object() {[text]})
        Else
            Me.XB_max.Text = [text]
        End If
    End Sub

    ''' <summary>
    ''' Shows the X B minimum from an XFR reply, on the UI thread.
    ''' </summary>
    Private Sub SetXBminOp(ByVal [text] As String)
        ' InvokeRequired required compares the thread ID of the
        ' calling thread to the thread ID of the creating thread.
        ' If these threads are different, it returns true.
        If Me.XB_min.InvokeRequired Then
            Dim d As New SetTextCallback(AddressOf SetXBminOp)
            Me.Invoke(d, New Object() {[text]})
        Else
            Me.XB_min.Text = [text]
        End If
    End Sub

    ''' <summary>
    ''' Shows the X B ramp from an XFR reply, on the UI thread.
    ''' </summary>
    Private Sub SetXBrampOp(ByVal [text] As String)
        ' InvokeRequired required compares the thread ID of the
        ' calling thread to the thread ID of the creating thread.
        ' If these threads are different, it returns true.
        If Me.XB_ramp.InvokeRequired Then
            Dim d As New SetTextCallback(AddressOf SetXBrampOp)
            Me.Invoke(d, New Object() {[text]})
        Else
            Me.XB_ramp.Text = [text]
        End If
    End Sub

    ''' <summary>
    ''' Shows the X B current maximum from an XFR reply, on the UI thread.
    ''' </summary>
    Private Sub SetXBimaxOp(ByVal [text] As String)
        ' InvokeRequired required compares the thread ID of the
        ' calling thread to the thread ID of the creating thread.
        ' If these threads are different, it returns true.
        If Me.XB_imax.InvokeRequired Then
            Dim d As New SetTextCallback(AddressOf SetXBimaxOp)
            Me.Invoke(d, New Object() {[text]})
        Else
            Me.XB_imax.Text = [text]
        End If
    End Sub
    ''' <summary>
    ''' Shows the X frequency, parsed from a three-character slice of the XFR reply.
    ''' </summary>
    Private Sub SetXfreqOp(ByVal [text] As String)
        ' InvokeRequired required compares the thread ID of the
        ' calling thread to the thread ID of the creating thread.
        ' If these threads are different, it returns true.
        If Me.X_freq.InvokeRequired Then
            Dim d As New SetTextCallback(AddressOf SetXfreqOp)
            Me.Invoke(d, New Object() {[text]})
        Else
            Me.X_freq.Text = [text]
        End If
    End Sub

    ''' <summary>
    ''' Shows the X auxiliary delay, parsed from a two-character slice of the XFR reply.
    ''' </summary>
    Private Sub SetXauxdOp(ByVal [text] As String)
        ' InvokeRequired required compares the thread ID of the
        ' calling thread to the thread ID of the creating thread.
        ' If these threads are different, it returns true.
        If Me.X_auxd.InvokeRequired Then
            Dim d As New SetTextCallback(AddressOf SetXauxdOp)
            Me.Invoke(d, New Object() {[text]})
        Else
            Me.X_auxd.Text = [text]
        End If
    End Sub


    ''' <summary>
    ''' Shows the Y A maximum from a YFR reply, on the UI thread.
    ''' </summary>
    Private Sub SetYAmaxOp(ByVal [text] As String)
        ' InvokeRequired required compares the thread ID of the
        ' calling thread to the thread ID of the creating thread.
        ' If these threads are different, it returns true.
        If Me.YA_max.InvokeRequired Then
            Dim d As New SetTextCallback(AddressOf SetYAmaxOp)
            Me.Invoke(d, New Object() {[text]})
        Else
            Me.YA_max.Text = [text]
        End If
    End Sub

    ''' <summary>
    ''' Shows the Y A minimum from a YFR reply, on the UI thread.
    ''' </summary>
    Private Sub SetYAminOp(ByVal [text] As String)
        ' InvokeRequired required compares the thread ID of the
        ' calling thread to the thread ID of the creating thread.
        ' If these threads are different, it returns true.
        If Me.YA_min.InvokeRequired Then
            Dim d As New SetTextCallback(AddressOf SetYAminOp)
            Me.Invoke(d, New Object() {[text]})
        Else
            Me.YA_min.Text = [text]
        End If
    End Sub

    ''' <summary>
    ''' Shows the Y A ramp from a YFR reply, on the UI thread.
    ''' </summary>
    Private Sub SetYArampOp(ByVal [text] As String)
        ' InvokeRequired required compares the thread ID of the
        ' calling thread to the thread ID of the creating thread.
        ' If these threads are different, it returns true.
        If Me.YA_ramp.InvokeRequired Then
            Dim d As New SetTextCallback(AddressOf SetYArampOp)
            Me.Invoke(d, New Object() {[text]})
        Else
            Me.YA_ramp.Text = [text]
        End If
    End Sub

    ''' <summary>
    ''' Shows the Y A current maximum from a YFR reply, on the UI thread.
    ''' </summary>
    Private Sub SetYAimaxOp(ByVal [text] As String)
        ' InvokeRequired required compares the thread ID of the
        ' calling thread to the thread ID of the creating thread.
        ' If these threads are different, it returns true.
        If Me.YA_imax.InvokeRequired Then
            Dim d As New SetTextCallback(AddressOf SetYAimaxOp)
            Me.Invoke(d, New Object() {[text]})
        Else
            Me.YA_imax.Text = [text]
        End If
    End Sub

    ''' <summary>
    ''' Shows the Y B maximum from a YFR reply, on the UI thread.
    ''' </summary>
    Private Sub SetYBmaxOp(ByVal [text] As String)
        ' InvokeRequired required compares the thread ID of the
        ' calling thread to the thread ID of the creating thread.
        ' If these threads are different, it returns true.
        If Me.YB_max.InvokeRequired Then
            Dim d As New SetTextCallback(AddressOf SetYBmaxOp)
            Me.Invoke(d, New Object() {[text]})
        Else
            Me.YB_max.Text = [text]
        End If
    End Sub

    ''' <summary>
    ''' Shows the Y B minimum from a YFR reply, on the UI thread.
    ''' </summary>
    Private Sub SetYBminOp(ByVal [text] As String)
        ' InvokeRequired required compares the thread ID of the
        ' calling thread to the thread ID of the creating thread.
        ' If these threads are different, it returns true.
        If Me.YB_min.InvokeRequired Then
            Dim d As New SetTextCallback(AddressOf SetYBminOp)
            Me.Invoke(d, New Object() {[text]})
        Else
            Me.YB_min.Text = [text]
        End If
    End Sub

    ''' <summary>
    ''' Shows the Y B ramp from a YFR reply, on the UI thread.
    ''' </summary>
    Private Sub SetYBrampOp(ByVal [text] As String)
        ' InvokeRequired required compares the thread ID of the
        ' calling thread to the thread ID of the creating thread.
        ' If these threads are different, it returns true.
        If Me.YB_ramp.InvokeRequired Then
            Dim d As New SetTextCallback(AddressOf SetYBrampOp)
            Me.Invoke(d, New Object() {[text]})
        Else
            Me.YB_ramp.Text = [text]
        End If
    End Sub

    ''' <summary>
    ''' Shows the Y B current maximum from a YFR reply, on the UI thread.
    ''' </summary>
    Private Sub SetYBimaxOp(ByVal [text] As String)
        ' InvokeRequired required compares the thread ID of the
        ' calling thread to the thread ID of the creating thread.
        ' If these threads are different, it returns true.
        If Me.YB_imax.InvokeRequired Then
            Dim d As New SetTextCallback(AddressOf SetYBimaxOp)
            Me.Invoke(d, New Object() {[text]})
        Else
            Me.YB_imax.Text = [text]
        End If
    End Sub

    ''' <summary>
    ''' Shows the Y frequency, parsed from a three-character slice of the YFR reply.
    ''' </summary>
    Private Sub SetYfreqOp(ByVal [text] As String)
        ' InvokeRequired required compares the thread ID of the
        ' calling thread to the thread ID of the creating thread.
        ' If these threads are different, it returns true.
        If Me.Y_freq.InvokeRequired Then
            Dim d As New SetTextCallback(AddressOf SetYfreqOp)
            Me.Invoke(d, New Object() {[text]})
        Else
            Me.Y_freq.Text = [text]
        End If
    End Sub

    ''' <summary>
    ''' Shows the Y auxiliary delay, parsed from a two-character slice of the YFR reply.
    ''' </summary>
    Private Sub SetYauxdOp(ByVal [text] As String)
        ' InvokeRequired required compares the thread ID of the
        ' calling thread to the thread ID of the creating thread.
        ' If these threads are different, it returns true.
        If Me.Y_auxd.InvokeRequired Then
            Dim d As New SetTextCallback(AddressOf SetYauxdOp)
            Me.Invoke(d, New Object() {[text]})
        Else
            Me.Y_auxd.Text = [text]
        End If
    End Sub

    ''' <summary>
    ''' Counts occurrences by recursion, one call level per match. Each new search starts one
    ''' character after the previous match's start, so overlapping matches count: "aaaa" searched
    ''' for "aa" gives 3. Count is passed ByRef down the calls, so the value returned at the top is
    ''' the total. The loader prefixes both strings with a line break so that only whole first
    ''' fields match.
    ''' </summary>
    Public Function InStrCount(ByVal SourceString As String, _
          ByVal SearchString As String, _
          Optional ByRef StartPos As Integer = 0, _
          Optional ByRef Count As Integer = 0) _
          As Integer

        ' Recursive function counts instances of one string in another
        ' SourceString: string to search in
        ' SearchString: the one to look for
        ' StartPos: used for recursion

        If SourceString.IndexOf(SearchString, StartPos) > -1 Then
            ' The second IndexOf repeats the search just made, to get the position the next call
            ' starts from.
            Count = Count + 1
            InStrCount(SourceString, SearchString, _
              SourceString.IndexOf(SearchString, StartPos) + 1, Count)
        End If

        Return Count

    End Function

    ''' <summary>
    ''' Sends DS without waiting for a reply. A write timeout only shows a status; any other failure
    ''' tries to close the port and, if that also fails, resets the controls and the port list.
    ''' </summary>
    Private Sub Toggle_debug(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim Srch_port As String


        ELBENOR_cmd = "DS" & vbCr

        Try
            ELBENOR_ser_port.Write(ELBENOR_cmd)

        Catch exT As TimeoutException
            CM_status.Text = "Command timed out"
            CM_status.ForeColor = Color.Red
            Exit Sub
        Catch ex As Exception
            Try
                ELBENOR_ser_port.Close()

            Catch ex1 As Exception

                ELBENOR_ser_port.PortName = " "
                Disable_COM_ctrls()
                CM_status.Text = "Port no longer available"
                CM_status.ForeColor = Color.Red
                Serial_ports.Items.Clear()
                For Each Srch_port In My.Computer.Ports.SerialPortNames
                    Serial_ports.Items.Add(Srch_port)
                Next
            End Try

            Exit Sub

        End Try
    End Sub

    ''' <summary>
    ''' Writes the calibration results to "IS:" addresses 0001 to 0008 in this order: X A/B scales,
    ''' Y A/B scales, X and Y centers, X and Y deadbands. Each write waits for its reply, and a
    ''' timeout stops the rest.
    ''' </summary>
    Private Sub Set_JS_Params()

        ' Scales, centers and deadbands are decimal Integers at this point; Set_IS_Param converts
        ' each one to hex.
        Set_IS_Param("0001", Oper_X_axis.A_Scale.ToString)
        If (RX_stat <> TIMEOUT_RX) Then
            Set_IS_Param("0002", Oper_X_axis.B_Scale.ToString)
            If (RX_stat <> TIMEOUT_RX) Then
                Set_IS_Param("0003", Oper_Y_axis.A_Scale.ToString)
                If (RX_stat <> TIMEOUT_RX) Then
                    Set_IS_Param("0004", Oper_Y_axis.B_Scale.ToString)
                    If (RX_stat <> TIMEOUT_RX) Then
                        Set_IS_Param("0005", Oper_X_axis.Center.ToString)
                        If (RX_stat <> TIMEOUT_RX) Then
                            Set_IS_Param("0006", Oper_Y_axis.Center.ToString)
                            If (RX_stat <> TIMEOUT_RX) Then
                                Set_IS_Param("0007", Oper_X_axis.calc_Dband.ToString)
                                If (RX_stat <> TIMEOUT_RX) Then
                                    Set_IS_Param("0008", Oper_Y_axis.calc_Dband.ToString)
                                    If (RX_stat <> TIMEOUT_RX) Then
                                        ' After all eight writes succeed without a timeout, DS is
                                        ' written twice and no reply is awaited.
                                        ELBENOR_cmd = "DS" & vbCr
                                        ELBENOR_ser_port.Write(ELBENOR_cmd)
                                        ELBENOR_ser_port.Write(ELBENOR_cmd)
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Writes one sensor parameter as H2:addr,data and waits for the reply. data is hex text,
    ''' left-padded with zeros to four characters, so "118" becomes "0118"; longer text is sent
    ''' unchanged. Write failures are not caught here.
    ''' </summary>
    Private Sub Set_HC_Param(ByVal addr As String, ByVal data As String)

        Dim cmd As String
        Dim sub_data As String

        RX_timeout.Enabled = True
        sub_data = data
        While (sub_data.Length < 4)
            sub_data = "0" & sub_data
        End While

        ' Or keeps any other bits. The wait ends when the handler replaces RX_stat or
        ' RX_timeout_Tick sets TIMEOUT_RX.
        RX_stat = RX_stat Or WAIT_RX
        cmd = PRIM_SENS & addr & "," & sub_data & vbCr
        ELBENOR_ser_port.Write(cmd)

        CM_status.Text = "Waiting for reply "
        CM_status.ForeColor = Color.Blue
        While ((RX_stat And WAIT_RX) = WAIT_RX)
            Application.DoEvents()
        End While

        ' Only TIMEOUT_RX selects the error text.
        If (RX_stat <> TIMEOUT_RX) Then
            CM_status.Text = "New value written"
            CM_status.ForeColor = Color.Green
        Else
            CM_status.Text = "Error setting value"
            CM_status.ForeColor = Color.Red
        End If
        RX_timeout.Enabled = False

    End Sub

    ''' <summary>
    ''' Writes one calibration value as IS:addr,data and waits for the reply. data is decimal text,
    ''' turned into hex and padded to four digits: "4000" gives "FA0" and then "0FA0", and "19"
    ''' gives "0013".
    ''' </summary>
    Private Sub Set_IS_Param(ByVal addr As String, ByVal data As String)
        
        Dim cmd As String
        Dim sub_data As String

        RX_timeout.Enabled = True

        sub_data = Hex(Val(data))
        While (sub_data.Length < 4)
            sub_data = "0" & sub_data
        End While
        RX_stat = RX_stat Or WAIT_RX
        ' The command ends with a carriage return, like every command sent to the board; the reply
        ' handler reads up to the "->" prompt that follows the reply.
        cmd = "IS:" & addr & "," & sub_data & vbCr
        ELBENOR_ser_port.Write(cmd)

        CM_status.Text = "Waiting for reply "
        CM_status.ForeColor = Color.Blue
        While ((RX_stat And WAIT_RX) = WAIT_RX)
            Application.DoEvents()
        End While

        If (RX_stat <> TIMEOUT_RX) Then
            CM_status.Text = "New value written"
            CM_status.ForeColor = Color.Green
        Else
            CM_status.Text = "Error setting value"
            CM_status.ForeColor = Color.Red
        End If
        RX_timeout.Enabled = False

    End Sub

    ''' <summary>
    ''' Writes one operating setting as S&lt;addr&gt;=&lt;data&gt;, for example SXAM=250, and waits
    ''' until a reply or the timeout clears WAIT_RX. Op_wr_settings_Click reads RX_stat afterwards
    ''' to tell OK, ERROR and timeout apart.
    ''' </summary>
    Private Sub Set_OP_Param(ByVal addr As String, ByVal data As String)

        Dim cmd As String 'The control command 
        'data should not be more than 3 charactors
        RX_timeout.Enabled = True
        RX_stat = RX_stat Or WAIT_RX
        cmd = "S" & addr & "=" & data & vbCr
        ELBENOR_ser_port.Write(cmd)

        ' Mid(cmd, 1, 4) is the S and the three-letter code, for example SXAM.
        CM_status.Text = "Waiting for reply to " & Mid(cmd, 1, 4)
        CM_status.ForeColor = Color.Blue
        While ((RX_stat And WAIT_RX) = WAIT_RX)
            Application.DoEvents()
        End While

    End Sub

    ''' <summary>
    ''' Asks the board for one axis's settings with SX or SY; the XFR or YFR reply fills the fields
    ''' through the handler and sets RD_RX. Write timeouts go straight to the error status. After a
    ''' failed write where Close succeeds, the method goes on to wait and ends through the reply
    ''' timeout.
    ''' </summary>
    Private Sub Rd_OP_Param(ByVal addr As String)

        ' Setting RX_stat to WAIT_RX alone clears any earlier result, so the TIMEOUT_RX tests
        ' below cannot see an old timeout.
        RX_stat = WAIT_RX
        Dim cmd As String 'The control command 
        Dim Srch_port As String

        cmd = "S" & addr & vbCr
        ' A write that cannot finish within 500 ms throws TimeoutException.
        ELBENOR_ser_port.WriteTimeout = 500

        Try
            ELBENOR_ser_port.Write(cmd)

        Catch exT As TimeoutException
            'ELBENOR does not respond to set time out
            GoTo Tock_it
        Catch ex As Exception
            Try
                ELBENOR_ser_port.Close()

            Catch ex1 As Exception

                ELBENOR_ser_port.PortName = " "
                Disable_COM_ctrls()
                CM_status.Text = "Port no longer available"
                CM_status.ForeColor = Color.Red
                Serial_ports.Items.Clear()
                For Each Srch_port In My.Computer.Ports.SerialPortNames
                    Serial_ports.Items.Add(Srch_port)
                Next
                GoTo Tock_it
            End Try
        End Try

        If RX_stat <> TIMEOUT_RX Then 'Timeout handled soley by RX_timeout_Tick
            RX_timeout.Enabled = True
            CM_status.Text = "Waiting for reply"
            CM_status.ForeColor = Color.Blue
            While ((RX_stat And WAIT_RX) = WAIT_RX)
                Application.DoEvents()
            End While
        End If
        ' Reaching Tock_it from here means the reply timed out; success jumps to Tock_done, and
        ' both paths stop RX_timeout.
        If RX_stat <> TIMEOUT_RX Then

            GoTo Tock_done
        End If
Tock_it:
        CM_status.Text = "Error reading value"
        CM_status.ForeColor = Color.Red
Tock_done:
        RX_timeout.Enabled = False

    End Sub

    ''' <summary>
    ''' Ends any pending wait as a timeout. TIMEOUT_RX And Not WAIT_RX is &amp;H2 And Not &amp;H1,
    ''' which is &amp;H2, so RX_stat becomes TIMEOUT_RX alone. The timer is not stopped here; the
    ''' waiting methods and the reply handler disable it.
    ''' </summary>
    Private Sub RX_timeout_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RX_timeout.Tick
        RX_stat = TIMEOUT_RX And Not WAIT_RX
    End Sub

    ''' <summary>
    ''' Re-reads both axes' settings into the fields with SX and then SY; nothing happens while the
    ''' port is closed.
    ''' </summary>
    Private Sub Op_settings_refresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Op_rfresh_settings.Click

        If ELBENOR_ser_port.IsOpen = True Then
            Rd_OP_Param("X")
            Rd_OP_Param("Y")

            CM_status.Text = "Values refreshed"
            CM_status.ForeColor = Color.Green

        End If

    End Sub

    ''' <summary>
    ''' Writes all twenty settings in a fixed order, X then Y, each waiting for its reply, and stops
    ''' at the first ERROR or timeout. The button is disabled for the run and enabled again on
    ''' either outcome. On failure, the status names the last command tried, using Prev_Func.
    ''' </summary>
    Private Sub Op_wr_settings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Op_wr_settings.Click

        Dim Prev_Func As String

        '---Send values---
        Op_wr_settings.Enabled = False

        Set_OP_Param("XAS", XA_imax.Text)
        Prev_Func = SXAS

        ' ERROR_RX Or TIMEOUT_RX is &H12, so a zero result means the reply was neither an ERROR
        ' nor a timeout.
        If (RX_stat And (ERROR_RX Or TIMEOUT_RX)) = 0 Then

            Set_OP_Param("XAN", XA_min.Text)
            Prev_Func = SXAN
            If (RX_stat And (ERROR_RX Or TIMEOUT_RX)) = 0 Then

                Set_OP_Param("XAM", XA_max.Text)
                Prev_Func = SXAM
                If (RX_stat And (ERROR_RX Or TIMEOUT_RX)) = 0 Then

                    Set_OP_Param("XAR", XA_ramp.Text)
                    Prev_Func = SXAR
                    If (RX_stat And (ERROR_RX Or TIMEOUT_RX)) = 0 Then

                        Set_OP_Param("XBS", XB_imax.Text)
                        Prev_Func = SXBS
                        If (RX_stat And (ERROR_RX Or TIMEOUT_RX)) = 0 Then

                            Set_OP_Param("XBN", XB_min.Text)
                            Prev_Func = SXBN
                            If (RX_stat And (ERROR_RX Or TIMEOUT_RX)) = 0 Then

                                Set_OP_Param("XBM", XB_max.Text)
                                Prev_Func = SXBM
                                If (RX_stat And (ERROR_RX Or TIMEOUT_RX)) = 0 Then

                                    Set_OP_Param("XBR", XB_ramp.Text)
                                    Prev_Func = SXBR
                                    If (RX_stat And (ERROR_RX Or TIMEOUT_RX)) = 0 Then

                                        Set_OP_Param("XFR", X_freq.Text)
                                        Prev_Func = SXFR
                                        If (RX_stat And (ERROR_RX Or TIMEOUT_RX)) = 0 Then

                                            Set_OP_Param("XAD", X_auxd.Text)
                                            Prev_Func = SXAD
                                            If (RX_stat And (ERROR_RX Or TIMEOUT_RX)) = 0 Then
                                                '---Send values---

                                                Set_OP_Param("YAS", YA_imax.Text)
                                                Prev_Func = SYAS
                                                If (RX_stat And (ERROR_RX Or TIMEOUT_RX)) = 0 Then

                                                    Set_OP_Param("YAN", YA_min.Text)
                                                    Prev_Func = SYAN
                                                    If (RX_stat And (ERROR_RX Or TIMEOUT_RX)) = 0 Then

                                                        Set_OP_Param("YAM", YA_max.Text)
                                                        Prev_Func = SYAM
                                                        If (RX_stat And (ERROR_RX Or TIMEOUT_RX)) = 0 Then

                                                            Set_OP_Param("YAR", YA_ramp.Text)
                                                            Prev_Func = SYAR
                                                            If (RX_stat And (ERROR_RX Or TIMEOUT_RX)) = 0 Then

                                                                Set_OP_Param("YBS", YB_imax.Text)
                                                                Prev_Func = SYBS
                                                                If (RX_stat And (ERROR_RX Or TIMEOUT_RX)) = 0 Then

                                                                    Set_OP_Param("YBN", YB_min.Text)
                                                                    Prev_Func = SYBN
                                                                    If (RX_stat And (ERROR_RX Or TIMEOUT_RX)) = 0 Then

                                                                        Set_OP_Param("YBM", YB_max.Text)
                                                                        Prev_Func = SYBM
                                                                        If (RX_stat And (ERROR_RX Or TIMEOUT_RX)) = 0 Then

                                                                            Set_OP_Param("YBR", YB_ramp.Text)
                                                                            Prev_Func = SYBR
                                                                            If (RX_stat And (ERROR_RX Or TIMEOUT_RX)) = 0 Then

                                                                                Set_OP_Param("YFR", Y_freq.Text)
                                                                                Prev_Func = SYFR
                                                                                If (RX_stat And (ERROR_RX Or TIMEOUT_RX)) = 0 Then

                                                                                    Set_OP_Param("YAD", Y_auxd.Text)
                                                                                    Prev_Func = SYAD
                                                                                    If (RX_stat And (ERROR_RX Or TIMEOUT_RX)) = 0 Then
                                                                                        CM_status.Text = "New operating values written"
                                                                                        CM_status.ForeColor = Color.Green
                                                                                        Op_wr_settings.Enabled = True
                                                                                        Exit Sub
                                                                                    End If
                                                                                End If
                                                                            End If
                                                                        End If
                                                                    End If
                                                                End If
                                                            End If
                                                        End If
                                                    End If
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        End If
        ' Reached only when a step failed; the full-success path exits before this point.
        Op_wr_settings.Enabled = True
        CM_status.Text = "Error writing new values " & Prev_Func
        CM_status.ForeColor = Color.Red

    End Sub

    ''' <summary>
    ''' Works like Set_HC_Param, but the sensor prefix is passed in and write failures are handled.
    ''' data is padded to four characters, then sent as prefix, address, comma and data. A write
    ''' timeout, a port failure or a reply timeout all end at Tock_it with "Error setting value".
    ''' Every exit from the method disables RX_timeout.
    ''' </summary>
    Private Sub Set_HS_Param(ByVal addr As String, ByVal data As String, ByVal h_sens As String)
        Dim cmd As String
        Dim sub_data As String
        Dim Srch_port As String

        RX_timeout.Enabled = True
        sub_data = data
        While (sub_data.Length < 4)
            sub_data = "0" & sub_data
        End While

        RX_stat = RX_stat Or WAIT_RX
        cmd = h_sens & addr & "," & sub_data & vbCr
        Try
            ELBENOR_ser_port.Write(cmd)
        Catch exT As TimeoutException
            CM_status.Text = "Command timed out"
            CM_status.ForeColor = Color.Red
            GoTo Tock_it
        Catch ex As Exception
            Try
                ELBENOR_ser_port.Close()

            Catch ex1 As Exception

                ELBENOR_ser_port.PortName = " "
                Disable_COM_ctrls()
                CM_status.Text = "Port no longer available"
                CM_status.ForeColor = Color.Red
                Serial_ports.Items.Clear()
                For Each Srch_port In My.Computer.Ports.SerialPortNames
                    Serial_ports.Items.Add(Srch_port)
                Next
                GoTo Tock_it
            End Try

        End Try

        CM_status.Text = "Waiting for reply "
        CM_status.ForeColor = Color.Blue
        While ((RX_stat And WAIT_RX) = WAIT_RX)
            Application.DoEvents()
        End While
        If RX_stat <> TIMEOUT_RX Then
            CM_status.Text = "New value written"
            CM_status.ForeColor = Color.Green

        Else
            CM_status.Text = "Command timed out"
            CM_status.ForeColor = Color.Red
            GoTo Tock_it

        End If
        RX_timeout.Enabled = False
        Exit Sub
Tock_it:
        CM_status.Text = "Error setting value"
        CM_status.ForeColor = Color.Red
        RX_timeout.Enabled = False

    End Sub

    ''' <summary>
    ''' Sends CS and returns at once; any reply is handled only by the general reply handler.
    ''' </summary>
    Private Sub Calibrate_Solenoids(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ELBENOR_cmd = "CS" & vbCr
        ELBENOR_ser_port.Write(ELBENOR_cmd)
    End Sub

    ''' <summary>
    ''' Sends BE, stops parsing replies, gives the board 500 ms, closes the port so the flashing
    ''' tool can use it, then runs reflash.bat from the working directory.
    ''' </summary>
    Private Sub Reflash_JS_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Reflash_JS.Click

        Dim sw As New System.Diagnostics.Stopwatch
        Dim Srch_port As String


        ELBENOR_cmd = "BE" & vbCr

        Try
            ELBENOR_ser_port.DiscardInBuffer()
            ' Detaching the handler keeps bootloader output from being parsed as replies. Open port
            ' binds it again.
            RemoveHandler ELBENOR_ser_port.DataReceived, AddressOf Me.ELBENOR_ser_port_DataReceived
            Reflash_JS.Enabled = False
            Disable_COM_ctrls()
            ELBENOR_ser_port.Write(ELBENOR_cmd)
            ' Pumps messages until BE has left the output buffer, so the port is not closed with
            ' the command still queued.
            While (ELBENOR_ser_port.BytesToWrite > 0)
                Application.DoEvents()
            End While


            sw.Reset()
            sw.Start()
            ' This wait does not call DoEvents, so the form is not repainted during the 500 ms.
            While sw.ElapsedMilliseconds < 500

                CM_status.Text = "Waiting for bootloader"
                CM_status.ForeColor = Color.Blue
            End While
            sw.Stop()
            ' debug_Out is stopped so it does not write DS while the port closes; it is enabled
            ' again at the end of this method.
            debug_Out.Enabled = False
            ELBENOR_ser_port.DiscardInBuffer()
            ELBENOR_ser_port.Close()


        Catch ex As Exception
            ELBENOR_ser_port.PortName = " "
            Disable_COM_ctrls()
            CM_status.Text = "Port no longer available"
            CM_status.ForeColor = Color.Red
            Serial_ports.Items.Clear()
            For Each Srch_port In My.Computer.Ports.SerialPortNames
                Serial_ports.Items.Add(Srch_port)
            Next
        End Try
        ' The list is cleared so a port must be chosen again. com_Port_srch refills it on a later
        ' tick while the port is closed, since the empty list no longer matches the number of port
        ' names.
        Serial_ports.Items.Clear()
        Serial_ports.Refresh()

        ' reflash.bat is looked up in the working directory.
        If System.IO.File.Exists("reflash.bat") = True Then
            CM_status.Text = "Reflash file found"
            CM_status.ForeColor = Color.Blue
            ' Blocks for up to 4000 ms. Only a script that has ended within that time with exit
            ' code 0 counts as success.
            Dim flash = Process.Start(New ProcessStartInfo("reflash.bat") With {.WindowStyle = ProcessWindowStyle.Hidden})
            If flash.WaitForExit(4000) AndAlso flash.ExitCode = 0 Then
                CM_status.Text = "ELBENOR board reprogrammed"
                CM_status.ForeColor = Color.Green
            Else
                CM_status.Text = "ELBENOR board not reprogrammed"
                CM_status.ForeColor = Color.Red
            End If
        Else
            CM_status.Text = "Reflash file not found"
            CM_status.ForeColor = Color.Red
        End If
        debug_Out.Enabled = True

    End Sub


    ''' <summary>
    ''' Rebuilds the port list from the names the system reports now.
    ''' </summary>
    Private Sub Port_Refresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim Srch_port As String

        Serial_ports.Items.Clear()
        For Each Srch_port In My.Computer.Ports.SerialPortNames
            Serial_ports.Items.Add(Srch_port)
        Next
    End Sub

    Private Sub TabPage2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Calibration.Click

    End Sub

    Private Sub Label94_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label94.Click

    End Sub

    Private Sub TabPage1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Operating.Click

    End Sub

    Private Sub Panel5_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Panel5.Paint

    End Sub

    Private Sub Label80_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub Panel12_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs)

    End Sub

    ''' <summary>
    ''' Sends DS with no error handling, unlike Toggle_debug.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        ELBENOR_cmd = "DS" & vbCr

        ELBENOR_ser_port.Write(ELBENOR_cmd)

    End Sub
    ''' <summary>
    ''' Waits at least time_ms milliseconds while pumping messages, so replies, Invoke calls and
    ''' timer ticks keep being handled during the delay.
    ''' </summary>
    Private Sub Dly_MS(ByVal time_ms As Integer)
        Dim sw As New System.Diagnostics.Stopwatch

        sw.Restart()
        Do
            Application.DoEvents()
        Loop Until sw.ElapsedMilliseconds >= time_ms
        sw.Stop()
    End Sub

    ''' <summary>
    ''' Writes the sensor defaults in a fixed order, with 100 ms between writes: KALPHA, KBETA, KT,
    ''' ORTHO_B1B2, FHYST, HAL_OP, VIRT_GMIN_GMAX and SMISM_SEL. A timeout on any write skips the
    ''' rest and shows one message; a complete run exits without a message.
    ''' </summary>
    Private Sub Init_HALL_sensor()

        ' Hex(Int(KALPHA_PL)) truncates 45874.5 to 45874 and gives "B332", which Set_HS_Param
        ' sends unchanged because it already has four digits.
        Set_HS_Param(KALPHA, Hex(Int(KALPHA_PL)), PRIM_SENS)
        If RX_stat <> TIMEOUT_RX Then

            Dly_MS(100)
            Set_HS_Param(KBETA, Hex(Int(KBETA_PL)), PRIM_SENS)
            If RX_stat <> TIMEOUT_RX Then
                Dly_MS(100)
                ' The KT value depends on the gate boxes, and Rst_range_Click expects the same
                ' choice when it checks the sensor.
                If Gated_X.Checked = True Or Gated_Y.Checked = True Then
                    Set_HS_Param(KT, Hex(Int(KT_PL_GATE)), PRIM_SENS)
                    If RX_stat = TIMEOUT_RX Then
                        GoTo Tock_it
                    End If
                Else
                    Set_HS_Param(KT, Hex(Int(KT_PL)), PRIM_SENS)
                    If RX_stat = TIMEOUT_RX Then
                        GoTo Tock_it
                    End If
                End If

                Dly_MS(100)
                Set_HS_Param(ORTHO_B1B2, ORTHO_PL, PRIM_SENS)

                If RX_stat <> TIMEOUT_RX Then
                    Dly_MS(100)
                    Set_HS_Param(FHYST, FHYST_PL, PRIM_SENS)
                    If RX_stat <> TIMEOUT_RX Then
                        Dly_MS(100)
                        Set_HS_Param(HAL_OP, HAL_OP_PL, PRIM_SENS)
                        If RX_stat <> TIMEOUT_RX Then
                            Dly_MS(100)
                            Set_HS_Param(VIRT_GMIN_GMAX, VIRT_GMIN_GMAX_PL, PRIM_SENS)
                            If RX_stat <> TIMEOUT_RX Then
                                Dly_MS(100)
                                Set_HS_Param(SMISM_SEL, "0001", PRIM_SENS) 'disable saturation monitor and sensor miss monitor
                                If RX_stat <> TIMEOUT_RX Then
                                    Dly_MS(100)
                                    Exit Sub
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        End If
Tock_it:

        MsgBox("Error writing to HALL sensor")

    End Sub

    ''' <summary>
    ''' While the port is closed, compares the number of system port names with the list and
    ''' rebuilds the list only when they differ, then selects the last entry. Only the count is
    ''' compared, so the list stays as it is when a name changes but the count does not.
    ''' </summary>
    Private Sub com_Port_srch_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles com_Port_srch.Tick
        Dim Srch_port As String
        Dim com_counter As Byte


        If ELBENOR_ser_port.IsOpen = True Then

        Else
            com_counter = 0
            For Each Srch_port In My.Computer.Ports.SerialPortNames
                com_counter = com_counter + 1
            Next
            If Serial_ports.Items.Count <> com_counter Then

                Serial_ports.Items.Clear()
                For Each Srch_port In My.Computer.Ports.SerialPortNames
                    Serial_ports.Items.Add(Srch_port)
                Next

                If Serial_ports.Items.Count > 0 Then
                    Serial_ports.SelectedIndex = Serial_ports.Items.Count - 1
                End If

            End If

        End If

    End Sub

    ''' <summary>
    ''' Starts a calibration from the readings of the last debug frame. The joystick's current
    ''' position becomes each axis's center, ranges go to zero, scales to 1 and deadbands to 2;
    ''' ELBENOR_ser_port_DataReceived then grows them from new frames.
    ''' </summary>
    Private Sub Reset_range()
        Oper_X_axis.Center = X_val
        Oper_Y_axis.Center = Y_val

        Oper_X_axis.A_range = 0
        Oper_X_axis.B_range = 0
        Oper_Y_axis.A_range = 0
        Oper_Y_axis.B_range = 0
        Oper_X_axis.A_Scale = 1
        Oper_X_axis.B_Scale = 1
        Oper_Y_axis.A_Scale = 1
        Oper_Y_axis.B_Scale = 1

        Oper_X_axis.calc_Dband = 2
        Oper_Y_axis.calc_Dband = 2
    End Sub

    ''' <summary>
    ''' Reverses Disable_COM_ctrls for the port-dependent buttons; Calibration.Refresh repaints the
    ''' tab immediately.
    ''' </summary>
    Private Sub Enable_COM_ctrls()
        open_Port.Enabled = False
        Calibration.Enabled = True
        Start_calibration.Enabled = True
        Calibration.Refresh()
        close_Port.Enabled = True
        Op_rfresh_settings.Enabled = True
        Op_wr_settings.Enabled = True
        Reflash_JS.Enabled = True
    End Sub

    ''' <summary>
    ''' Leaves Open port as the only usable port button; debug_Out is not touched here.
    ''' </summary>
    Private Sub Disable_COM_ctrls()
        open_Port.Enabled = True
        close_Port.Enabled = False
        Op_rfresh_settings.Enabled = False
        Op_wr_settings.Enabled = False
        Calibration.Enabled = False
        Start_calibration.Enabled = False
        Reflash_JS.Enabled = False
    End Sub

    ''' <summary>
    ''' Sends DS when no debug frame has arrived since the previous tick, then clears Datain_stat
    ''' for the next interval. A write timeout is ignored; any other failure stops the timer and
    ''' tries to close the port.
    ''' </summary>
    Private Sub debug_Out_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles debug_Out.Tick
        Dim Srch_port As String

        If Datain_stat <> DBG_RX Then

            ELBENOR_cmd = "DS" & vbCr
            Try
                ELBENOR_ser_port.Write(ELBENOR_cmd)

            Catch exT As TimeoutException
            Catch ex As Exception
                Try
                    debug_Out.Enabled = False
                    ELBENOR_ser_port.Close()

                Catch ex1 As Exception

                    ELBENOR_ser_port.PortName = " "
                    Disable_COM_ctrls()
                    CM_status.Text = "Port no longer available"
                    CM_status.ForeColor = Color.Red

                    Serial_ports.Items.Clear()
                    For Each Srch_port In My.Computer.Ports.SerialPortNames
                        Serial_ports.Items.Add(Srch_port)
                    Next
                    If Serial_ports.Items.Count > 0 Then
                        Serial_ports.SelectedIndex = Serial_ports.Items.Count - 1
                    End If

                End Try

            End Try
        End If
        Datain_stat = 0

    End Sub

    ''' <summary>
    ''' Copies the chosen control's preset from the chosen company into the setting fields, the gate
    ''' boxes and DB_Pctn. A text box is assigned only when its text differs, so fields that already
    ''' match are not set again.
    ''' </summary>
    Private Sub Control_List_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Control_List.SelectedIndexChanged

        If XA_max.Text <> Control_Configs(Company_Name.SelectedIndex).Control_Cfg(Control_List.SelectedIndex).Xa_Max Then
            XA_max.Text = Control_Configs(Company_Name.SelectedIndex).Control_Cfg(Control_List.SelectedIndex).Xa_Max
        End If

        If XA_min.Text <> Control_Configs(Company_Name.SelectedIndex).Control_Cfg(Control_List.SelectedIndex).Xa_Min Then
            XA_min.Text = Control_Configs(Company_Name.SelectedIndex).Control_Cfg(Control_List.SelectedIndex).Xa_Min
        End If
        If XA_imax.Text <> Control_Configs(Company_Name.SelectedIndex).Control_Cfg(Control_List.SelectedIndex).Xa_Coil Then
            XA_imax.Text = Control_Configs(Company_Name.SelectedIndex).Control_Cfg(Control_List.SelectedIndex).Xa_Coil

        End If
        If XA_ramp.Text <> Control_Configs(Company_Name.SelectedIndex).Control_Cfg(Control_List.SelectedIndex).Xa_Ramp Then
            XA_ramp.Text = Control_Configs(Company_Name.SelectedIndex).Control_Cfg(Control_List.SelectedIndex).Xa_Ramp
        End If
        If XB_max.Text <> Control_Configs(Company_Name.SelectedIndex).Control_Cfg(Control_List.SelectedIndex).Xb_Max Then
            XB_max.Text = Control_Configs(Company_Name.SelectedIndex).Control_Cfg(Control_List.SelectedIndex).Xb_Max

        End If
        If XB_min.Text <> Control_Configs(Company_Name.SelectedIndex).Control_Cfg(Control_List.SelectedIndex).Xb_Min Then
            XB_min.Text = Control_Configs(Company_Name.SelectedIndex).Control_Cfg(Control_List.SelectedIndex).Xb_Min

        End If
        If XB_imax.Text <> Control_Configs(Company_Name.SelectedIndex).Control_Cfg(Control_List.SelectedIndex).Xb_Coil Then
            XB_imax.Text = Control_Configs(Company_Name.SelectedIndex).Control_Cfg(Control_List.SelectedIndex).Xb_Coil
        End If

        If XB_ramp.Text <> Control_Configs(Company_Name.SelectedIndex).Control_Cfg(Control_List.SelectedIndex).Xb_Ramp Then
            XB_ramp.Text = Control_Configs(Company_Name.SelectedIndex).Control_Cfg(Control_List.SelectedIndex).Xb_Ramp
        End If
        If X_freq.Text <> Control_Configs(Company_Name.SelectedIndex).Control_Cfg(Control_List.SelectedIndex).X_Freq Then
            X_freq.Text = Control_Configs(Company_Name.SelectedIndex).Control_Cfg(Control_List.SelectedIndex).X_Freq
        End If
        If X_auxd.Text <> Control_Configs(Company_Name.SelectedIndex).Control_Cfg(Control_List.SelectedIndex).X_Aux_Delay Then
            X_auxd.Text = Control_Configs(Company_Name.SelectedIndex).Control_Cfg(Control_List.SelectedIndex).X_Aux_Delay
        End If
        If YA_max.Text <> Control_Configs(Company_Name.SelectedIndex).Control_Cfg(Control_List.SelectedIndex).Ya_Max Then
            YA_max.Text = Control_Configs(Company_Name.SelectedIndex).Control_Cfg(Control_List.SelectedIndex).Ya_Max
        End If
        If YA_min.Text <> Control_Configs(Company_Name.SelectedIndex).Control_Cfg(Control_List.SelectedIndex).Ya_Min Then
            YA_min.Text = Control_Configs(Company_Name.SelectedIndex).Control_Cfg(Control_List.SelectedIndex).Ya_Min
        End If
        If YA_imax.Text <> Control_Configs(Company_Name.SelectedIndex).Control_Cfg(Control_List.SelectedIndex).Ya_Coil Then
            YA_imax.Text = Control_Configs(Company_Name.SelectedIndex).Control_Cfg(Control_List.SelectedIndex).Ya_Coil
        End If
        If YA_ramp.Text <> Control_Configs(Company_Name.SelectedIndex).Control_Cfg(Control_List.SelectedIndex).Ya_Ramp Then
            YA_ramp.Text = Control_Configs(Company_Name.SelectedIndex).Control_Cfg(Control_List.SelectedIndex).Ya_Ramp
        End If
        If YB_max.Text <> Control_Configs(Company_Name.SelectedIndex).Control_Cfg(Control_List.SelectedIndex).Yb_Max Then
            YB_max.Text = Control_Configs(Company_Name.SelectedIndex).Control_Cfg(Control_List.SelectedIndex).Yb_Max
        End If
        If YB_min.Text <> Control_Configs(Company_Name.SelectedIndex).Control_Cfg(Control_List.SelectedIndex).Yb_Min Then
            YB_min.Text = Control_Configs(Company_Name.SelectedIndex).Control_Cfg(Control_List.SelectedIndex).Yb_Min
        End If
        If YB_imax.Text <> Control_Configs(Company_Name.SelectedIndex).Control_Cfg(Control_List.SelectedIndex).Yb_Coil Then
            YB_imax.Text = Control_Configs(Company_Name.SelectedIndex).Control_Cfg(Control_List.SelectedIndex).Yb_Coil
        End If
        If YB_ramp.Text <> Control_Configs(Company_Name.SelectedIndex).Control_Cfg(Control_List.SelectedIndex).Yb_Ramp Then
            YB_ramp.Text = Control_Configs(Company_Name.SelectedIndex).Control_Cfg(Control_List.SelectedIndex).Yb_Ramp
        End If
        If Y_freq.Text <> Control_Configs(Company_Name.SelectedIndex).Control_Cfg(Control_List.SelectedIndex).Y_Freq Then
            Y_freq.Text = Control_Configs(Company_Name.SelectedIndex).Control_Cfg(Control_List.SelectedIndex).Y_Freq
        End If
        If Y_auxd.Text <> Control_Configs(Company_Name.SelectedIndex).Control_Cfg(Control_List.SelectedIndex).Y_Aux_Delay Then
            Y_auxd.Text = Control_Configs(Company_Name.SelectedIndex).Control_Cfg(Control_List.SelectedIndex).Y_Aux_Delay
        End If
        ' Only a gate value of 1 checks the box; 0 or any other number clears it.
        If Control_Configs(Company_Name.SelectedIndex).Control_Cfg(Control_List.SelectedIndex).Gated_X = 1 Then
            Gated_X.Checked = True
        Else
            Gated_X.Checked = False
        End If
        If Control_Configs(Company_Name.SelectedIndex).Control_Cfg(Control_List.SelectedIndex).Gated_Y = 1 Then
            Gated_Y.Checked = True
        Else
            Gated_Y.Checked = False
        End If
        DB_Pctn.Text = Control_Configs(Company_Name.SelectedIndex).Control_Cfg(Control_List.SelectedIndex).Dead_Band
    End Sub

    ''' <summary>
    ''' Runs calibration. It reads three sensor values with H1: and, if any differs from the
    ''' default, writes the defaults with Init_HALL_sensor, closes the port and asks for a
    ''' reconnect. Otherwise it guides the operator through up, down, right, left and back to center
    ''' while the handler grows the ranges from debug frames. It then writes the results with
    ''' Set_JS_Params.
    ''' </summary>
    Private Sub Rst_range_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Start_calibration.Click

        Dim tock_the_clock As New Stopwatch
        Dim tick_the_clock As New Stopwatch
        Dim init_needed As Integer

        ' Stops the reply timeout and the DS timer so neither runs during the reads below.
        RX_timeout.Enabled = False
        debug_Out.Enabled = False

        init_needed = 0
        ' Reset_range has to run first so the centers come from the resting joystick and the
        ' ranges start at zero.
        Reset_range()

        ELBENOR_cmd = "H1:" & KALPHA & vbCr
        RX_stat = RX_stat Or WAIT_RX
        ELBENOR_ser_port.Write(ELBENOR_cmd)
        If RX_stat <> TIMEOUT_RX Then

            Dly_MS(100)
            ' Dly_MS(100) gives the reply time to arrive in ELBENOR_data. Hex returns upper case, so
            ' the expected value is lowered to match the reply text. For example, Int(45874.5) =
            ' 45874 gives "B332", which becomes "b332". The comparison is case-sensitive.
            If InStr(ELBENOR_data, Hex(Int(KALPHA_PL)).ToLower, CompareMethod.Binary) = 0 Then
                ' init_needed collects one flag per value that did not match: 1 for KALPHA, 2 for
                ' KBETA and &H10 for KT. For example, a wrong KBETA and KT give &H12, and any
                ' nonzero total triggers Init_HALL_sensor.
                init_needed = 1

            End If
            ELBENOR_cmd = "H1:" & KBETA & vbCr
            RX_stat = RX_stat Or WAIT_RX
            ELBENOR_ser_port.Write(ELBENOR_cmd)

            If RX_stat <> TIMEOUT_RX Then

                Dly_MS(100)
                If InStr(ELBENOR_data, Hex(Int(KBETA_PL)).ToLower, CompareMethod.Binary) = 0 Then
                    init_needed = 2 + init_needed

                End If

                ELBENOR_cmd = "H1:" & KT & vbCr
                RX_stat = RX_stat Or WAIT_RX
                ELBENOR_ser_port.Write(ELBENOR_cmd)

                If RX_stat <> TIMEOUT_RX Then

                    Dly_MS(100)
                    ' The expected KT value depends on the gate boxes, matching what
                    ' Init_HALL_sensor writes.
                    If Gated_X.Checked = True Or Gated_Y.Checked = True Then
                        If InStr(ELBENOR_data, Hex(Int(KT_PL_GATE)).ToLower, CompareMethod.Binary) = 0 Then
                            init_needed = &H10 + init_needed
                        End If

                    Else
                        If InStr(ELBENOR_data, Hex(Int(KT_PL)).ToLower, CompareMethod.Binary) = 0 Then
                            init_needed = &H10 + init_needed

                        End If
                    End If
                    CM_status.Text = "Waiting for reply "
                    CM_status.ForeColor = Color.Blue

                    tock_the_clock.Reset()
                    tock_the_clock.Start()
                    ' Waits at most 500 ms for the last reply to clear WAIT_RX, using its own
                    ' stopwatch because RX_timeout is off.
                    While ((RX_stat And WAIT_RX) = WAIT_RX) And tock_the_clock.ElapsedMilliseconds < 500
                        Application.DoEvents()
                    End While
                    tock_the_clock.Stop()
                    If init_needed > 0 Then
                        Init_HALL_sensor()
                        ' Using closes the port and then disposes the port object.
                        Using (ELBENOR_ser_port)
                            ELBENOR_ser_port.Close()
                        End Using

                        open_Port.Enabled = True
                        close_Port.Enabled = False
                        Start_calibration.Enabled = False
                        Reflash_JS.Enabled = False
                        CM_status.Text = "Port closed"
                        CM_status.ForeColor = Color.Blue
                        MsgBox("Joystick initialized please unconnect/reconnect the control", , "Joystick status")

                    Else
                        ' Debug frames are needed from here on, because each stage below reads
                        ' raw_Out and only the handler updates it.
                        debug_Out.Enabled = True
                        Start_calibration.Enabled = False

                        ' The Y stages run unless X alone is gated; in that case the handler gives
                        ' the Y axis X's scales instead.
                        If (Gated_X.Checked = False) Or ((Gated_X.Checked = True) And (Gated_Y.Checked = True)) Then

                            ' Each stage uses two stopwatches. tock restarts whenever the stick is
                            ' not yet where the stage wants it, so the stage ends once that
                            ' position has held for 500 ms. tick times the whole stage: after 5000
                            ' ms the restarts stop, tock runs out and the stage reports a timeout.
                            ' Time_out shows tick's milliseconds while the stage waits.
                            tock_the_clock.Restart()
                            tick_the_clock.Restart()
                            Time_out.Value = 0
                            Do
                                Application.DoEvents()

                                ' Here the wanted state is Y off center: a Y reading strictly
                                ' between 3000 and 5000 keeps the stage waiting.
                                If (Oper_Y_axis.raw_Out < JS_CEN_H And Oper_Y_axis.raw_Out > JS_CEN_L And tick_the_clock.ElapsedMilliseconds < 5000) Then
                                    Parm_Stat.Text = "Move Joystick UP"
                                    tock_the_clock.Restart()
                                    Time_out.Value = CInt(tick_the_clock.ElapsedMilliseconds)
                                End If

                            Loop Until tock_the_clock.ElapsedMilliseconds >= 500
                            tock_the_clock.Stop()
                            tick_the_clock.Stop()
                            If tick_the_clock.ElapsedMilliseconds > 5000 Then
                                Parm_Stat.Text = "Center pos. Timeout"
                                GoTo Tock_it

                            End If
                        End If

                        If (Gated_X.Checked = False) Or ((Gated_X.Checked = True) And (Gated_Y.Checked = True)) Then

                            tock_the_clock.Restart()
                            tick_the_clock.Restart()
                            Do
                                Application.DoEvents()
                                ' Waits for Y to hold at or above 5500.
                                If (Oper_Y_axis.raw_Out < JS_POS_L And tick_the_clock.ElapsedMilliseconds < 5000) Then
                                    Parm_Stat.Text = "Joystick UP"
                                    tock_the_clock.Restart()
                                    Time_out.Value = CInt(tick_the_clock.ElapsedMilliseconds)
                                End If

                            Loop Until tock_the_clock.ElapsedMilliseconds >= 500


                            tock_the_clock.Stop()
                            tick_the_clock.Stop()
                            If tick_the_clock.ElapsedMilliseconds > 5000 Then
                                Parm_Stat.Text = "Up pos. Timeout"
                                GoTo Tock_it

                            End If

                            tock_the_clock.Restart()
                            tick_the_clock.Restart()

                            Do
                                Application.DoEvents()
                                ' Waits for Y to hold at or below 2500.
                                If (Oper_Y_axis.raw_Out > JS_NEG_L And tick_the_clock.ElapsedMilliseconds < 5000) Then
                                    Parm_Stat.Text = "Joystick DOWN"
                                    tock_the_clock.Restart()
                                    Time_out.Value = CInt(tick_the_clock.ElapsedMilliseconds)
                                End If
                            Loop Until tock_the_clock.ElapsedMilliseconds >= 500

                            tock_the_clock.Stop()
                            tick_the_clock.Stop()
                            If tick_the_clock.ElapsedMilliseconds > 5000 Then
                                Parm_Stat.Text = "Down pos. Timeout"
                                GoTo Tock_it

                            End If
                        End If
                        
                        ' The X stages run unless Y alone is gated.
                        If (Gated_Y.Checked = False) Or ((Gated_X.Checked = True) And (Gated_Y.Checked = True)) Then
                            tock_the_clock.Restart()
                            tick_the_clock.Restart()

                            Do
                                Application.DoEvents()

                                ' Waits for X to hold at or above 5500.
                                If (Oper_X_axis.raw_Out < JS_POS_L And tick_the_clock.ElapsedMilliseconds < 5000) Then
                                    Parm_Stat.Text = "Joystick Right"
                                    tock_the_clock.Restart()
                                    Time_out.Value = CInt(tick_the_clock.ElapsedMilliseconds)

                                End If

                            Loop Until tock_the_clock.ElapsedMilliseconds >= 500

                            tock_the_clock.Stop()
                            tick_the_clock.Stop()
                            If tick_the_clock.ElapsedMilliseconds > 5000 Then
                                Parm_Stat.Text = "Right pos. Timeout"
                                GoTo Tock_it

                            End If
                            tock_the_clock.Restart()
                            tick_the_clock.Restart()

                            Do
                                Application.DoEvents()

                                ' Waits for X to hold at or below 2500.
                                If (Oper_X_axis.raw_Out > JS_NEG_L And tick_the_clock.ElapsedMilliseconds < 5000) Then
                                    Parm_Stat.Text = "Joystick LEFT"
                                    tock_the_clock.Restart()
                                    Time_out.Value = CInt(tick_the_clock.ElapsedMilliseconds)

                                End If

                            Loop Until tock_the_clock.ElapsedMilliseconds >= 500
                            tock_the_clock.Stop()
                            tick_the_clock.Stop()
                            If tick_the_clock.ElapsedMilliseconds > 5000 Then
                                Parm_Stat.Text = "Left pos. Timeout"
                                GoTo Tock_it
                            End If
                        End If
                        Parm_Stat.Text = "Joystick Center"

                        ' This final wait has no time limit; it runs until the stick has been
                        ' released back to center.
                        tock_the_clock.Restart()
                        Do
                            Application.DoEvents()

                            ' Ends once raw X has stayed inside the center window for 500 ms.
                            If (Oper_X_axis.raw_Out > JS_CEN_H Or Oper_X_axis.raw_Out < JS_CEN_L) Then

                                tock_the_clock.Restart()

                            End If
                        Loop Until tock_the_clock.ElapsedMilliseconds >= 500

                        tock_the_clock.Restart()
                        Parm_Stat.Text = "Setting Joystick Parameters"
                        ' The ranges, scales and deadbands collected during the stages are written
                        ' to the board now.
                        Set_JS_Params()

                        ' A 500 ms pause that keeps processing messages before the operator tests
                        ' the stick.
                        tock_the_clock.Restart()
                        Do
                            Application.DoEvents()

                        Loop Until tock_the_clock.ElapsedMilliseconds >= 500
                        tock_the_clock.Stop()

                        Parm_Stat.Text = "Test Joystick Range"
                        Start_calibration.Enabled = True
                        ' Skips the timeout text; every path ends at Toggle, which clears the
                        ' progress bar and restarts debug_Out.
                        GoTo Toggle

' Reached from any stage that hit its 5000 ms limit; calibration can then be started again.
Tock_it:
                        Parm_Stat.Text = "Calibration timeout"

                        CM_status.Text = "No movement off center"
                        CM_status.ForeColor = Color.Red
                        Start_calibration.Enabled = True

                    End If

                End If
            End If
        End If

Toggle:
        Time_out.Value = 0
        debug_Out.Enabled = True

    End Sub

    ''' <summary>
    ''' Fills Control_List with the chosen company's control numbers; selecting entry 0 then loads
    ''' that preset into the fields through Control_List_SelectedIndexChanged. Every company found
    ''' in the file has at least one row, so entry 0 exists.
    ''' </summary>
    Private Sub Company_Name_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Company_Name.SelectedIndexChanged

        Dim Control_cntr As Integer
        Control_cntr = 0
        Control_List.Items.Clear()

        While Control_Configs(Company_Name.SelectedIndex).Control_Cfg.Length > Control_cntr
            Control_List.Items.Add(Control_Configs(Company_Name.SelectedIndex).Control_Cfg(Control_cntr).Control_Number)
            Control_cntr = Control_cntr + 1
        End While
        Control_List.SelectedIndex = 0

    End Sub
End Class
