<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ELBENOR_config
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.ELBENOR_ser_port = New System.IO.Ports.SerialPort(Me.components)
        Me.Serial_ports = New System.Windows.Forms.ListBox()
        Me.open_Port = New System.Windows.Forms.Button()
        Me.close_Port = New System.Windows.Forms.Button()
        Me.Panel5 = New System.Windows.Forms.Panel()
        Me.RX_timeout = New System.Windows.Forms.Timer(Me.components)
        Me.Comm_stat_bar = New System.Windows.Forms.StatusStrip()
        Me.ToolStripStatusLabel1 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.CM_status = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripStatusLabel2 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.OP_status = New System.Windows.Forms.ToolStripStatusLabel()
        Me.Panel11 = New System.Windows.Forms.Panel()
        Me.Firmware_files = New System.Windows.Forms.OpenFileDialog()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog()
        Me.com_Port_srch = New System.Windows.Forms.Timer(Me.components)
        Me.debug_Out = New System.Windows.Forms.Timer(Me.components)
        Me.Upgrade = New System.Windows.Forms.TabPage()
        Me.Reflash_JS = New System.Windows.Forms.Button()
        Me.Calibration = New System.Windows.Forms.TabPage()
        Me.Calibration_functions = New System.Windows.Forms.Panel()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.DB_Pctn = New System.Windows.Forms.TextBox()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Gated_Y = New System.Windows.Forms.CheckBox()
        Me.Gated_X = New System.Windows.Forms.CheckBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Calibration_block = New System.Windows.Forms.GroupBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Time_out = New System.Windows.Forms.ProgressBar()
        Me.Parm_Stat = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label73 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Start_calibration = New System.Windows.Forms.Button()
        Me.X_axis_scaled = New System.Windows.Forms.TextBox()
        Me.Y_axis_scaled = New System.Windows.Forms.TextBox()
        Me.Operating = New System.Windows.Forms.TabPage()
        Me.Op_rfresh_settings = New System.Windows.Forms.Button()
        Me.Op_wr_settings = New System.Windows.Forms.Button()
        Me.Panel4 = New System.Windows.Forms.Panel()
        Me.Label54 = New System.Windows.Forms.Label()
        Me.Label45 = New System.Windows.Forms.Label()
        Me.Label60 = New System.Windows.Forms.Label()
        Me.Label44 = New System.Windows.Forms.Label()
        Me.YB_imax = New System.Windows.Forms.TextBox()
        Me.XB_imax = New System.Windows.Forms.TextBox()
        Me.Label64 = New System.Windows.Forms.Label()
        Me.Label43 = New System.Windows.Forms.Label()
        Me.Label68 = New System.Windows.Forms.Label()
        Me.Label94 = New System.Windows.Forms.Label()
        Me.Label42 = New System.Windows.Forms.Label()
        Me.XA_imax = New System.Windows.Forms.TextBox()
        Me.YA_imax = New System.Windows.Forms.TextBox()
        Me.Panel8 = New System.Windows.Forms.Panel()
        Me.Label50 = New System.Windows.Forms.Label()
        Me.Label49 = New System.Windows.Forms.Label()
        Me.Y_auxd = New System.Windows.Forms.TextBox()
        Me.Label53 = New System.Windows.Forms.Label()
        Me.X_auxd = New System.Windows.Forms.TextBox()
        Me.Label55 = New System.Windows.Forms.Label()
        Me.Label56 = New System.Windows.Forms.Label()
        Me.Label40 = New System.Windows.Forms.Label()
        Me.Label57 = New System.Windows.Forms.Label()
        Me.Label35 = New System.Windows.Forms.Label()
        Me.Label65 = New System.Windows.Forms.Label()
        Me.Label38 = New System.Windows.Forms.Label()
        Me.Label66 = New System.Windows.Forms.Label()
        Me.Label39 = New System.Windows.Forms.Label()
        Me.Label67 = New System.Windows.Forms.Label()
        Me.Y_freq = New System.Windows.Forms.TextBox()
        Me.X_freq = New System.Windows.Forms.TextBox()
        Me.YB_ramp = New System.Windows.Forms.TextBox()
        Me.XB_ramp = New System.Windows.Forms.TextBox()
        Me.YB_min = New System.Windows.Forms.TextBox()
        Me.XB_min = New System.Windows.Forms.TextBox()
        Me.YB_max = New System.Windows.Forms.TextBox()
        Me.XB_max = New System.Windows.Forms.TextBox()
        Me.Label36 = New System.Windows.Forms.Label()
        Me.Label30 = New System.Windows.Forms.Label()
        Me.Label28 = New System.Windows.Forms.Label()
        Me.YA_ramp = New System.Windows.Forms.TextBox()
        Me.XA_ramp = New System.Windows.Forms.TextBox()
        Me.YA_min = New System.Windows.Forms.TextBox()
        Me.XA_min = New System.Windows.Forms.TextBox()
        Me.YA_max = New System.Windows.Forms.TextBox()
        Me.Label72 = New System.Windows.Forms.Label()
        Me.XA_max = New System.Windows.Forms.TextBox()
        Me.Label27 = New System.Windows.Forms.Label()
        Me.ELBENOR_setup_config = New System.Windows.Forms.TabControl()
        Me.Company_Name = New System.Windows.Forms.ComboBox()
        Me.Control_List = New System.Windows.Forms.ComboBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Panel5.SuspendLayout
        Me.Comm_stat_bar.SuspendLayout
        Me.Panel11.SuspendLayout
        CType(Me.PictureBox1,System.ComponentModel.ISupportInitialize).BeginInit
        Me.Upgrade.SuspendLayout
        Me.Calibration.SuspendLayout
        Me.Calibration_functions.SuspendLayout
        Me.GroupBox1.SuspendLayout
        Me.Panel2.SuspendLayout
        Me.Panel1.SuspendLayout
        Me.Calibration_block.SuspendLayout
        Me.Operating.SuspendLayout
        Me.Panel4.SuspendLayout
        Me.Panel8.SuspendLayout
        Me.ELBENOR_setup_config.SuspendLayout
        Me.SuspendLayout
        '
        'ELBENOR_ser_port
        '
        '
        'Serial_ports
        '
        Me.Serial_ports.FormattingEnabled = true
        Me.Serial_ports.Location = New System.Drawing.Point(7, 8)
        Me.Serial_ports.Name = "Serial_ports"
        Me.Serial_ports.ScrollAlwaysVisible = true
        Me.Serial_ports.Size = New System.Drawing.Size(76, 43)
        Me.Serial_ports.TabIndex = 3
        '
        'open_Port
        '
        Me.open_Port.Location = New System.Drawing.Point(7, 57)
        Me.open_Port.Name = "open_Port"
        Me.open_Port.Size = New System.Drawing.Size(76, 30)
        Me.open_Port.TabIndex = 0
        Me.open_Port.Text = "Open port"
        Me.open_Port.UseVisualStyleBackColor = true
        '
        'close_Port
        '
        Me.close_Port.Enabled = false
        Me.close_Port.Location = New System.Drawing.Point(7, 90)
        Me.close_Port.Name = "close_Port"
        Me.close_Port.Size = New System.Drawing.Size(76, 30)
        Me.close_Port.TabIndex = 0
        Me.close_Port.Text = "Close port"
        Me.close_Port.UseVisualStyleBackColor = true
        '
        'Panel5
        '
        Me.Panel5.Controls.Add(Me.Serial_ports)
        Me.Panel5.Controls.Add(Me.open_Port)
        Me.Panel5.Controls.Add(Me.close_Port)
        Me.Panel5.Location = New System.Drawing.Point(3, 3)
        Me.Panel5.Name = "Panel5"
        Me.Panel5.Size = New System.Drawing.Size(89, 127)
        Me.Panel5.TabIndex = 21
        '
        'RX_timeout
        '
        Me.RX_timeout.Interval = 500
        '
        'Comm_stat_bar
        '
        Me.Comm_stat_bar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripStatusLabel1, Me.CM_status, Me.ToolStripStatusLabel2, Me.OP_status})
        Me.Comm_stat_bar.Location = New System.Drawing.Point(0, 341)
        Me.Comm_stat_bar.Name = "Comm_stat_bar"
        Me.Comm_stat_bar.Size = New System.Drawing.Size(525, 22)
        Me.Comm_stat_bar.TabIndex = 26
        Me.Comm_stat_bar.Text = "StatusStrip1"
        '
        'ToolStripStatusLabel1
        '
        Me.ToolStripStatusLabel1.ForeColor = System.Drawing.Color.Blue
        Me.ToolStripStatusLabel1.Name = "ToolStripStatusLabel1"
        Me.ToolStripStatusLabel1.Size = New System.Drawing.Size(131, 17)
        Me.ToolStripStatusLabel1.Text = "Communication status:"
        '
        'CM_status
        '
        Me.CM_status.Name = "CM_status"
        Me.CM_status.Size = New System.Drawing.Size(86, 17)
        Me.CM_status.Text = "No connection"
        '
        'ToolStripStatusLabel2
        '
        Me.ToolStripStatusLabel2.ForeColor = System.Drawing.Color.Blue
        Me.ToolStripStatusLabel2.Name = "ToolStripStatusLabel2"
        Me.ToolStripStatusLabel2.Size = New System.Drawing.Size(98, 17)
        Me.ToolStripStatusLabel2.Text = "Parameter status:"
        '
        'OP_status
        '
        Me.OP_status.Name = "OP_status"
        Me.OP_status.Size = New System.Drawing.Size(22, 17)
        Me.OP_status.Text = "Ok"
        '
        'Panel11
        '
        Me.Panel11.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel11.Controls.Add(Me.Panel5)
        Me.Panel11.Location = New System.Drawing.Point(316, 85)
        Me.Panel11.Name = "Panel11"
        Me.Panel11.Size = New System.Drawing.Size(99, 136)
        Me.Panel11.TabIndex = 27
        '
        'Firmware_files
        '
        Me.Firmware_files.DefaultExt = "hex"
        Me.Firmware_files.FileName = "Firmware_files"
        '
        'PictureBox1
        '
        Me.PictureBox1.BackColor = System.Drawing.Color.FromArgb(CType(CType(25,Byte),Integer), CType(CType(37,Byte),Integer), CType(CType(49,Byte),Integer))
        Me.PictureBox1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PictureBox1.Image = My.Resources.Resources.SG_Logo
        Me.PictureBox1.Location = New System.Drawing.Point(0, 2)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(531, 59)
        Me.PictureBox1.TabIndex = 28
        Me.PictureBox1.TabStop = false
        '
        'com_Port_srch
        '
        Me.com_Port_srch.Interval = 500
        '
        'debug_Out
        '
        Me.debug_Out.Interval = 500
        '
        'Upgrade
        '
        Me.Upgrade.Controls.Add(Me.Reflash_JS)
        Me.Upgrade.Location = New System.Drawing.Point(4, 22)
        Me.Upgrade.Name = "Upgrade"
        Me.Upgrade.Padding = New System.Windows.Forms.Padding(3)
        Me.Upgrade.Size = New System.Drawing.Size(299, 252)
        Me.Upgrade.TabIndex = 2
        Me.Upgrade.Text = "Joystick upgrade"
        Me.Upgrade.UseVisualStyleBackColor = true
        '
        'Reflash_JS
        '
        Me.Reflash_JS.Enabled = false
        Me.Reflash_JS.Location = New System.Drawing.Point(83, 95)
        Me.Reflash_JS.Name = "Reflash_JS"
        Me.Reflash_JS.Size = New System.Drawing.Size(107, 51)
        Me.Reflash_JS.TabIndex = 0
        Me.Reflash_JS.Text = "Enter reprogram mode"
        Me.Reflash_JS.UseVisualStyleBackColor = true
        '
        'Calibration
        '
        Me.Calibration.BackColor = System.Drawing.SystemColors.ControlLight
        Me.Calibration.Controls.Add(Me.Calibration_functions)
        Me.Calibration.DataBindings.Add(New System.Windows.Forms.Binding("Enabled", My.MySettings.Default, "Enabled", true, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged))
        Me.Calibration.Enabled = My.MySettings.Default.Enabled
        Me.Calibration.Location = New System.Drawing.Point(4, 22)
        Me.Calibration.Name = "Calibration"
        Me.Calibration.Padding = New System.Windows.Forms.Padding(3)
        Me.Calibration.Size = New System.Drawing.Size(299, 252)
        Me.Calibration.TabIndex = 1
        Me.Calibration.Text = "Calibration"
        Me.Calibration.UseVisualStyleBackColor = true
        '
        'Calibration_functions
        '
        Me.Calibration_functions.Controls.Add(Me.GroupBox1)
        Me.Calibration_functions.Controls.Add(Me.Calibration_block)
        Me.Calibration_functions.Location = New System.Drawing.Point(3, 0)
        Me.Calibration_functions.Name = "Calibration_functions"
        Me.Calibration_functions.Size = New System.Drawing.Size(296, 290)
        Me.Calibration_functions.TabIndex = 29
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Panel2)
        Me.GroupBox1.Controls.Add(Me.Panel1)
        Me.GroupBox1.Location = New System.Drawing.Point(180, 8)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(112, 200)
        Me.GroupBox1.TabIndex = 29
        Me.GroupBox1.TabStop = false
        Me.GroupBox1.Text = "Options"
        '
        'Panel2
        '
        Me.Panel2.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.Panel2.Controls.Add(Me.Label11)
        Me.Panel2.Controls.Add(Me.Label2)
        Me.Panel2.Controls.Add(Me.Label3)
        Me.Panel2.Controls.Add(Me.DB_Pctn)
        Me.Panel2.Location = New System.Drawing.Point(10, 91)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(92, 60)
        Me.Panel2.TabIndex = 40
        '
        'Label11
        '
        Me.Label11.AutoSize = true
        Me.Label11.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Label11.Location = New System.Drawing.Point(15, 9)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(65, 13)
        Me.Label11.TabIndex = 38
        Me.Label11.Text = "Deadband"
        '
        'Label2
        '
        Me.Label2.AutoSize = true
        Me.Label2.Location = New System.Drawing.Point(4, 35)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(44, 13)
        Me.Label2.TabIndex = 34
        Me.Label2.Text = "Center :"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label3
        '
        Me.Label3.AutoSize = true
        Me.Label3.Location = New System.Drawing.Point(69, 35)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(15, 13)
        Me.Label3.TabIndex = 37
        Me.Label3.Text = "%"
        '
        'DB_Pctn
        '
        Me.DB_Pctn.Location = New System.Drawing.Point(48, 31)
        Me.DB_Pctn.Name = "DB_Pctn"
        Me.DB_Pctn.Size = New System.Drawing.Size(22, 20)
        Me.DB_Pctn.TabIndex = 32
        Me.DB_Pctn.Text = "10"
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel1.Controls.Add(Me.Gated_Y)
        Me.Panel1.Controls.Add(Me.Gated_X)
        Me.Panel1.Controls.Add(Me.Label6)
        Me.Panel1.Location = New System.Drawing.Point(10, 20)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(92, 65)
        Me.Panel1.TabIndex = 27
        '
        'Gated_Y
        '
        Me.Gated_Y.AutoSize = true
        Me.Gated_Y.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Gated_Y.Location = New System.Drawing.Point(9, 41)
        Me.Gated_Y.Name = "Gated_Y"
        Me.Gated_Y.Size = New System.Drawing.Size(69, 17)
        Me.Gated_Y.TabIndex = 9
        Me.Gated_Y.Text = "- Y Axis"
        Me.Gated_Y.UseVisualStyleBackColor = true
        '
        'Gated_X
        '
        Me.Gated_X.AutoSize = true
        Me.Gated_X.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Gated_X.Location = New System.Drawing.Point(9, 25)
        Me.Gated_X.Name = "Gated_X"
        Me.Gated_X.Size = New System.Drawing.Size(69, 17)
        Me.Gated_X.TabIndex = 9
        Me.Gated_X.Text = "- X Axis"
        Me.Gated_X.UseVisualStyleBackColor = true
        '
        'Label6
        '
        Me.Label6.AutoSize = true
        Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Label6.Location = New System.Drawing.Point(16, 6)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(41, 13)
        Me.Label6.TabIndex = 8
        Me.Label6.Text = "Gated"
        '
        'Calibration_block
        '
        Me.Calibration_block.Controls.Add(Me.Label1)
        Me.Calibration_block.Controls.Add(Me.Time_out)
        Me.Calibration_block.Controls.Add(Me.Parm_Stat)
        Me.Calibration_block.Controls.Add(Me.Label4)
        Me.Calibration_block.Controls.Add(Me.Label73)
        Me.Calibration_block.Controls.Add(Me.Label5)
        Me.Calibration_block.Controls.Add(Me.Start_calibration)
        Me.Calibration_block.Controls.Add(Me.X_axis_scaled)
        Me.Calibration_block.Controls.Add(Me.Y_axis_scaled)
        Me.Calibration_block.Location = New System.Drawing.Point(8, 8)
        Me.Calibration_block.Name = "Calibration_block"
        Me.Calibration_block.Size = New System.Drawing.Size(170, 200)
        Me.Calibration_block.TabIndex = 28
        Me.Calibration_block.TabStop = false
        Me.Calibration_block.Text = "Calibration"
        '
        'Label1
        '
        Me.Label1.AutoSize = true
        Me.Label1.Location = New System.Drawing.Point(39, 153)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(93, 13)
        Me.Label1.TabIndex = 31
        Me.Label1.Text = "Calibration timeout"
        '
        'Time_out
        '
        Me.Time_out.Location = New System.Drawing.Point(9, 169)
        Me.Time_out.Maximum = 5000
        Me.Time_out.Name = "Time_out"
        Me.Time_out.Size = New System.Drawing.Size(149, 23)
        Me.Time_out.TabIndex = 30
        '
        'Parm_Stat
        '
        Me.Parm_Stat.Font = New System.Drawing.Font("Microsoft Sans Serif", 12!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Parm_Stat.Location = New System.Drawing.Point(10, 123)
        Me.Parm_Stat.Name = "Parm_Stat"
        Me.Parm_Stat.Size = New System.Drawing.Size(148, 26)
        Me.Parm_Stat.TabIndex = 10
        Me.Parm_Stat.TabStop = false
        '
        'Label4
        '
        Me.Label4.AutoSize = true
        Me.Label4.Location = New System.Drawing.Point(20, 38)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(36, 13)
        Me.Label4.TabIndex = 8
        Me.Label4.Text = "X Axis"
        '
        'Label73
        '
        Me.Label73.AutoSize = true
        Me.Label73.Location = New System.Drawing.Point(47, 16)
        Me.Label73.Name = "Label73"
        Me.Label73.Size = New System.Drawing.Size(73, 13)
        Me.Label73.TabIndex = 9
        Me.Label73.Text = "Scaled output"
        '
        'Label5
        '
        Me.Label5.AutoSize = true
        Me.Label5.Location = New System.Drawing.Point(20, 61)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(36, 13)
        Me.Label5.TabIndex = 8
        Me.Label5.Text = "Y Axis"
        '
        'Start_calibration
        '
        Me.Start_calibration.Location = New System.Drawing.Point(39, 89)
        Me.Start_calibration.Name = "Start_calibration"
        Me.Start_calibration.Size = New System.Drawing.Size(90, 28)
        Me.Start_calibration.TabIndex = 0
        Me.Start_calibration.Text = "Start calibration"
        Me.Start_calibration.UseVisualStyleBackColor = true
        '
        'X_axis_scaled
        '
        Me.X_axis_scaled.Location = New System.Drawing.Point(62, 35)
        Me.X_axis_scaled.Name = "X_axis_scaled"
        Me.X_axis_scaled.Size = New System.Drawing.Size(47, 20)
        Me.X_axis_scaled.TabIndex = 5
        '
        'Y_axis_scaled
        '
        Me.Y_axis_scaled.Location = New System.Drawing.Point(62, 58)
        Me.Y_axis_scaled.Name = "Y_axis_scaled"
        Me.Y_axis_scaled.Size = New System.Drawing.Size(47, 20)
        Me.Y_axis_scaled.TabIndex = 6
        '
        'Operating
        '
        Me.Operating.BackColor = System.Drawing.SystemColors.ControlLight
        Me.Operating.Controls.Add(Me.Op_rfresh_settings)
        Me.Operating.Controls.Add(Me.Op_wr_settings)
        Me.Operating.Controls.Add(Me.Panel4)
        Me.Operating.Controls.Add(Me.Panel8)
        Me.Operating.Location = New System.Drawing.Point(4, 22)
        Me.Operating.Name = "Operating"
        Me.Operating.Padding = New System.Windows.Forms.Padding(3)
        Me.Operating.Size = New System.Drawing.Size(299, 252)
        Me.Operating.TabIndex = 0
        Me.Operating.Text = "Operating setup"
        Me.Operating.UseVisualStyleBackColor = true
        '
        'Op_rfresh_settings
        '
        Me.Op_rfresh_settings.Enabled = false
        Me.Op_rfresh_settings.Location = New System.Drawing.Point(205, 163)
        Me.Op_rfresh_settings.Name = "Op_rfresh_settings"
        Me.Op_rfresh_settings.Size = New System.Drawing.Size(69, 29)
        Me.Op_rfresh_settings.TabIndex = 24
        Me.Op_rfresh_settings.Text = "Refresh"
        Me.Op_rfresh_settings.UseVisualStyleBackColor = true
        '
        'Op_wr_settings
        '
        Me.Op_wr_settings.Enabled = false
        Me.Op_wr_settings.Location = New System.Drawing.Point(205, 210)
        Me.Op_wr_settings.Name = "Op_wr_settings"
        Me.Op_wr_settings.Size = New System.Drawing.Size(69, 29)
        Me.Op_wr_settings.TabIndex = 23
        Me.Op_wr_settings.Text = "Write setup"
        Me.Op_wr_settings.UseVisualStyleBackColor = true
        '
        'Panel4
        '
        Me.Panel4.Controls.Add(Me.Label54)
        Me.Panel4.Controls.Add(Me.Label45)
        Me.Panel4.Controls.Add(Me.Label60)
        Me.Panel4.Controls.Add(Me.Label44)
        Me.Panel4.Controls.Add(Me.YB_imax)
        Me.Panel4.Controls.Add(Me.XB_imax)
        Me.Panel4.Controls.Add(Me.Label64)
        Me.Panel4.Controls.Add(Me.Label43)
        Me.Panel4.Controls.Add(Me.Label68)
        Me.Panel4.Controls.Add(Me.Label94)
        Me.Panel4.Controls.Add(Me.Label42)
        Me.Panel4.Controls.Add(Me.XA_imax)
        Me.Panel4.Controls.Add(Me.YA_imax)
        Me.Panel4.Location = New System.Drawing.Point(182, 6)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(112, 129)
        Me.Panel4.TabIndex = 0
        '
        'Label54
        '
        Me.Label54.AutoSize = true
        Me.Label54.Location = New System.Drawing.Point(77, 95)
        Me.Label54.Name = "Label54"
        Me.Label54.Size = New System.Drawing.Size(22, 13)
        Me.Label54.TabIndex = 7
        Me.Label54.Text = "mA"
        '
        'Label45
        '
        Me.Label45.AutoSize = true
        Me.Label45.Location = New System.Drawing.Point(77, 49)
        Me.Label45.Name = "Label45"
        Me.Label45.Size = New System.Drawing.Size(22, 13)
        Me.Label45.TabIndex = 7
        Me.Label45.Text = "mA"
        '
        'Label60
        '
        Me.Label60.AutoSize = true
        Me.Label60.Location = New System.Drawing.Point(9, 96)
        Me.Label60.Name = "Label60"
        Me.Label60.Size = New System.Drawing.Size(21, 13)
        Me.Label60.TabIndex = 11
        Me.Label60.Text = "YB"
        '
        'Label44
        '
        Me.Label44.AutoSize = true
        Me.Label44.Location = New System.Drawing.Point(9, 49)
        Me.Label44.Name = "Label44"
        Me.Label44.Size = New System.Drawing.Size(21, 13)
        Me.Label44.TabIndex = 11
        Me.Label44.Text = "XB"
        '
        'YB_imax
        '
        Me.YB_imax.Location = New System.Drawing.Point(34, 92)
        Me.YB_imax.Name = "YB_imax"
        Me.YB_imax.Size = New System.Drawing.Size(37, 20)
        Me.YB_imax.TabIndex = 19
        '
        'XB_imax
        '
        Me.XB_imax.Location = New System.Drawing.Point(34, 46)
        Me.XB_imax.Name = "XB_imax"
        Me.XB_imax.Size = New System.Drawing.Size(37, 20)
        Me.XB_imax.TabIndex = 8
        '
        'Label64
        '
        Me.Label64.AutoSize = true
        Me.Label64.Location = New System.Drawing.Point(77, 72)
        Me.Label64.Name = "Label64"
        Me.Label64.Size = New System.Drawing.Size(22, 13)
        Me.Label64.TabIndex = 2
        Me.Label64.Text = "mA"
        '
        'Label43
        '
        Me.Label43.AutoSize = true
        Me.Label43.Location = New System.Drawing.Point(77, 26)
        Me.Label43.Name = "Label43"
        Me.Label43.Size = New System.Drawing.Size(22, 13)
        Me.Label43.TabIndex = 2
        Me.Label43.Text = "mA"
        '
        'Label68
        '
        Me.Label68.AutoSize = true
        Me.Label68.Location = New System.Drawing.Point(9, 72)
        Me.Label68.Name = "Label68"
        Me.Label68.Size = New System.Drawing.Size(21, 13)
        Me.Label68.TabIndex = 2
        Me.Label68.Text = "YA"
        '
        'Label94
        '
        Me.Label94.AutoSize = true
        Me.Label94.Font = New System.Drawing.Font("Microsoft Sans Serif", 9!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Label94.Location = New System.Drawing.Point(3, 4)
        Me.Label94.Name = "Label94"
        Me.Label94.Size = New System.Drawing.Size(83, 15)
        Me.Label94.TabIndex = 0
        Me.Label94.Text = "Coil Current"
        '
        'Label42
        '
        Me.Label42.AutoSize = true
        Me.Label42.Location = New System.Drawing.Point(9, 26)
        Me.Label42.Name = "Label42"
        Me.Label42.Size = New System.Drawing.Size(21, 13)
        Me.Label42.TabIndex = 2
        Me.Label42.Text = "XA"
        '
        'XA_imax
        '
        Me.XA_imax.Location = New System.Drawing.Point(34, 23)
        Me.XA_imax.Name = "XA_imax"
        Me.XA_imax.Size = New System.Drawing.Size(37, 20)
        Me.XA_imax.TabIndex = 4
        '
        'YA_imax
        '
        Me.YA_imax.Location = New System.Drawing.Point(34, 69)
        Me.YA_imax.Name = "YA_imax"
        Me.YA_imax.Size = New System.Drawing.Size(37, 20)
        Me.YA_imax.TabIndex = 15
        '
        'Panel8
        '
        Me.Panel8.Controls.Add(Me.Label50)
        Me.Panel8.Controls.Add(Me.Label49)
        Me.Panel8.Controls.Add(Me.Y_auxd)
        Me.Panel8.Controls.Add(Me.Label53)
        Me.Panel8.Controls.Add(Me.X_auxd)
        Me.Panel8.Controls.Add(Me.Label55)
        Me.Panel8.Controls.Add(Me.Label56)
        Me.Panel8.Controls.Add(Me.Label40)
        Me.Panel8.Controls.Add(Me.Label57)
        Me.Panel8.Controls.Add(Me.Label35)
        Me.Panel8.Controls.Add(Me.Label65)
        Me.Panel8.Controls.Add(Me.Label38)
        Me.Panel8.Controls.Add(Me.Label66)
        Me.Panel8.Controls.Add(Me.Label39)
        Me.Panel8.Controls.Add(Me.Label67)
        Me.Panel8.Controls.Add(Me.Y_freq)
        Me.Panel8.Controls.Add(Me.X_freq)
        Me.Panel8.Controls.Add(Me.YB_ramp)
        Me.Panel8.Controls.Add(Me.XB_ramp)
        Me.Panel8.Controls.Add(Me.YB_min)
        Me.Panel8.Controls.Add(Me.XB_min)
        Me.Panel8.Controls.Add(Me.YB_max)
        Me.Panel8.Controls.Add(Me.XB_max)
        Me.Panel8.Controls.Add(Me.Label36)
        Me.Panel8.Controls.Add(Me.Label30)
        Me.Panel8.Controls.Add(Me.Label28)
        Me.Panel8.Controls.Add(Me.YA_ramp)
        Me.Panel8.Controls.Add(Me.XA_ramp)
        Me.Panel8.Controls.Add(Me.YA_min)
        Me.Panel8.Controls.Add(Me.XA_min)
        Me.Panel8.Controls.Add(Me.YA_max)
        Me.Panel8.Controls.Add(Me.Label72)
        Me.Panel8.Controls.Add(Me.XA_max)
        Me.Panel8.Controls.Add(Me.Label27)
        Me.Panel8.Location = New System.Drawing.Point(6, 5)
        Me.Panel8.Name = "Panel8"
        Me.Panel8.Size = New System.Drawing.Size(172, 241)
        Me.Panel8.TabIndex = 0
        '
        'Label50
        '
        Me.Label50.AutoSize = true
        Me.Label50.Location = New System.Drawing.Point(143, 214)
        Me.Label50.Name = "Label50"
        Me.Label50.Size = New System.Drawing.Size(14, 13)
        Me.Label50.TabIndex = 13
        Me.Label50.Text = "S"
        '
        'Label49
        '
        Me.Label49.AutoSize = true
        Me.Label49.Location = New System.Drawing.Point(7, 214)
        Me.Label49.Name = "Label49"
        Me.Label49.Size = New System.Drawing.Size(31, 13)
        Me.Label49.TabIndex = 14
        Me.Label49.Text = "Auxd"
        '
        'Y_auxd
        '
        Me.Y_auxd.Location = New System.Drawing.Point(100, 211)
        Me.Y_auxd.Name = "Y_auxd"
        Me.Y_auxd.Size = New System.Drawing.Size(37, 20)
        Me.Y_auxd.TabIndex = 22
        '
        'Label53
        '
        Me.Label53.AutoSize = true
        Me.Label53.Location = New System.Drawing.Point(143, 192)
        Me.Label53.Name = "Label53"
        Me.Label53.Size = New System.Drawing.Size(20, 13)
        Me.Label53.TabIndex = 7
        Me.Label53.Text = "Hz"
        '
        'X_auxd
        '
        Me.X_auxd.Location = New System.Drawing.Point(53, 211)
        Me.X_auxd.Name = "X_auxd"
        Me.X_auxd.Size = New System.Drawing.Size(37, 20)
        Me.X_auxd.TabIndex = 11
        '
        'Label55
        '
        Me.Label55.AutoSize = true
        Me.Label55.Location = New System.Drawing.Point(143, 158)
        Me.Label55.Name = "Label55"
        Me.Label55.Size = New System.Drawing.Size(22, 13)
        Me.Label55.TabIndex = 7
        Me.Label55.Text = "mS"
        '
        'Label56
        '
        Me.Label56.AutoSize = true
        Me.Label56.Location = New System.Drawing.Point(143, 135)
        Me.Label56.Name = "Label56"
        Me.Label56.Size = New System.Drawing.Size(22, 13)
        Me.Label56.TabIndex = 9
        Me.Label56.Text = "mA"
        '
        'Label40
        '
        Me.Label40.AutoSize = true
        Me.Label40.Location = New System.Drawing.Point(7, 192)
        Me.Label40.Name = "Label40"
        Me.Label40.Size = New System.Drawing.Size(28, 13)
        Me.Label40.TabIndex = 11
        Me.Label40.Text = "Freq"
        '
        'Label57
        '
        Me.Label57.AutoSize = true
        Me.Label57.Location = New System.Drawing.Point(143, 113)
        Me.Label57.Name = "Label57"
        Me.Label57.Size = New System.Drawing.Size(22, 13)
        Me.Label57.TabIndex = 8
        Me.Label57.Text = "mA"
        '
        'Label35
        '
        Me.Label35.AutoSize = true
        Me.Label35.Location = New System.Drawing.Point(7, 158)
        Me.Label35.Name = "Label35"
        Me.Label35.Size = New System.Drawing.Size(45, 13)
        Me.Label35.TabIndex = 11
        Me.Label35.Text = "B Ramp"
        '
        'Label65
        '
        Me.Label65.AutoSize = true
        Me.Label65.Location = New System.Drawing.Point(143, 76)
        Me.Label65.Name = "Label65"
        Me.Label65.Size = New System.Drawing.Size(22, 13)
        Me.Label65.TabIndex = 2
        Me.Label65.Text = "mS"
        '
        'Label38
        '
        Me.Label38.AutoSize = true
        Me.Label38.Location = New System.Drawing.Point(7, 135)
        Me.Label38.Name = "Label38"
        Me.Label38.Size = New System.Drawing.Size(34, 13)
        Me.Label38.TabIndex = 10
        Me.Label38.Text = "B Min"
        '
        'Label66
        '
        Me.Label66.AutoSize = true
        Me.Label66.Location = New System.Drawing.Point(143, 53)
        Me.Label66.Name = "Label66"
        Me.Label66.Size = New System.Drawing.Size(22, 13)
        Me.Label66.TabIndex = 2
        Me.Label66.Text = "mA"
        '
        'Label39
        '
        Me.Label39.AutoSize = true
        Me.Label39.Location = New System.Drawing.Point(7, 113)
        Me.Label39.Name = "Label39"
        Me.Label39.Size = New System.Drawing.Size(37, 13)
        Me.Label39.TabIndex = 6
        Me.Label39.Text = "B Max"
        '
        'Label67
        '
        Me.Label67.AutoSize = true
        Me.Label67.Location = New System.Drawing.Point(143, 31)
        Me.Label67.Name = "Label67"
        Me.Label67.Size = New System.Drawing.Size(22, 13)
        Me.Label67.TabIndex = 2
        Me.Label67.Text = "mA"
        '
        'Y_freq
        '
        Me.Y_freq.Location = New System.Drawing.Point(100, 189)
        Me.Y_freq.Name = "Y_freq"
        Me.Y_freq.Size = New System.Drawing.Size(37, 20)
        Me.Y_freq.TabIndex = 20
        '
        'X_freq
        '
        Me.X_freq.Location = New System.Drawing.Point(53, 189)
        Me.X_freq.Name = "X_freq"
        Me.X_freq.Size = New System.Drawing.Size(37, 20)
        Me.X_freq.TabIndex = 9
        '
        'YB_ramp
        '
        Me.YB_ramp.Location = New System.Drawing.Point(100, 155)
        Me.YB_ramp.Name = "YB_ramp"
        Me.YB_ramp.Size = New System.Drawing.Size(37, 20)
        Me.YB_ramp.TabIndex = 18
        '
        'XB_ramp
        '
        Me.XB_ramp.Location = New System.Drawing.Point(53, 155)
        Me.XB_ramp.Name = "XB_ramp"
        Me.XB_ramp.Size = New System.Drawing.Size(37, 20)
        Me.XB_ramp.TabIndex = 7
        '
        'YB_min
        '
        Me.YB_min.Location = New System.Drawing.Point(100, 132)
        Me.YB_min.Name = "YB_min"
        Me.YB_min.Size = New System.Drawing.Size(37, 20)
        Me.YB_min.TabIndex = 17
        '
        'XB_min
        '
        Me.XB_min.Location = New System.Drawing.Point(53, 132)
        Me.XB_min.Name = "XB_min"
        Me.XB_min.Size = New System.Drawing.Size(37, 20)
        Me.XB_min.TabIndex = 6
        '
        'YB_max
        '
        Me.YB_max.Location = New System.Drawing.Point(100, 110)
        Me.YB_max.Name = "YB_max"
        Me.YB_max.Size = New System.Drawing.Size(37, 20)
        Me.YB_max.TabIndex = 16
        '
        'XB_max
        '
        Me.XB_max.Location = New System.Drawing.Point(53, 110)
        Me.XB_max.Name = "XB_max"
        Me.XB_max.Size = New System.Drawing.Size(37, 20)
        Me.XB_max.TabIndex = 5
        '
        'Label36
        '
        Me.Label36.AutoSize = true
        Me.Label36.Location = New System.Drawing.Point(7, 77)
        Me.Label36.Name = "Label36"
        Me.Label36.Size = New System.Drawing.Size(45, 13)
        Me.Label36.TabIndex = 2
        Me.Label36.Text = "A Ramp"
        '
        'Label30
        '
        Me.Label30.AutoSize = true
        Me.Label30.Location = New System.Drawing.Point(7, 53)
        Me.Label30.Name = "Label30"
        Me.Label30.Size = New System.Drawing.Size(34, 13)
        Me.Label30.TabIndex = 2
        Me.Label30.Text = "A Min"
        '
        'Label28
        '
        Me.Label28.AutoSize = true
        Me.Label28.Location = New System.Drawing.Point(7, 31)
        Me.Label28.Name = "Label28"
        Me.Label28.Size = New System.Drawing.Size(37, 13)
        Me.Label28.TabIndex = 2
        Me.Label28.Text = "A Max"
        '
        'YA_ramp
        '
        Me.YA_ramp.Location = New System.Drawing.Point(100, 73)
        Me.YA_ramp.Name = "YA_ramp"
        Me.YA_ramp.Size = New System.Drawing.Size(37, 20)
        Me.YA_ramp.TabIndex = 14
        '
        'XA_ramp
        '
        Me.XA_ramp.Location = New System.Drawing.Point(53, 73)
        Me.XA_ramp.Name = "XA_ramp"
        Me.XA_ramp.Size = New System.Drawing.Size(37, 20)
        Me.XA_ramp.TabIndex = 3
        '
        'YA_min
        '
        Me.YA_min.Location = New System.Drawing.Point(100, 50)
        Me.YA_min.Name = "YA_min"
        Me.YA_min.Size = New System.Drawing.Size(37, 20)
        Me.YA_min.TabIndex = 13
        '
        'XA_min
        '
        Me.XA_min.Location = New System.Drawing.Point(53, 50)
        Me.XA_min.Name = "XA_min"
        Me.XA_min.Size = New System.Drawing.Size(37, 20)
        Me.XA_min.TabIndex = 2
        '
        'YA_max
        '
        Me.YA_max.Location = New System.Drawing.Point(100, 28)
        Me.YA_max.Name = "YA_max"
        Me.YA_max.Size = New System.Drawing.Size(37, 20)
        Me.YA_max.TabIndex = 12
        '
        'Label72
        '
        Me.Label72.AutoSize = true
        Me.Label72.Font = New System.Drawing.Font("Microsoft Sans Serif", 9!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Label72.Location = New System.Drawing.Point(98, 5)
        Me.Label72.Name = "Label72"
        Me.Label72.Size = New System.Drawing.Size(46, 15)
        Me.Label72.TabIndex = 0
        Me.Label72.Text = "Y-Axis"
        '
        'XA_max
        '
        Me.XA_max.Location = New System.Drawing.Point(53, 28)
        Me.XA_max.Name = "XA_max"
        Me.XA_max.Size = New System.Drawing.Size(37, 20)
        Me.XA_max.TabIndex = 1
        '
        'Label27
        '
        Me.Label27.AutoSize = true
        Me.Label27.Font = New System.Drawing.Font("Microsoft Sans Serif", 9!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Label27.Location = New System.Drawing.Point(49, 5)
        Me.Label27.Name = "Label27"
        Me.Label27.Size = New System.Drawing.Size(47, 15)
        Me.Label27.TabIndex = 0
        Me.Label27.Text = "X-Axis"
        '
        'ELBENOR_setup_config
        '
        Me.ELBENOR_setup_config.Controls.Add(Me.Calibration)
        Me.ELBENOR_setup_config.Controls.Add(Me.Operating)
        Me.ELBENOR_setup_config.Controls.Add(Me.Upgrade)
        Me.ELBENOR_setup_config.Location = New System.Drawing.Point(0, 63)
        Me.ELBENOR_setup_config.Name = "ELBENOR_setup_config"
        Me.ELBENOR_setup_config.SelectedIndex = 0
        Me.ELBENOR_setup_config.Size = New System.Drawing.Size(307, 278)
        Me.ELBENOR_setup_config.TabIndex = 25
        '
        'Company_Name
        '
        Me.Company_Name.FormattingEnabled = true
        Me.Company_Name.Location = New System.Drawing.Point(313, 261)
        Me.Company_Name.Name = "Company_Name"
        Me.Company_Name.Size = New System.Drawing.Size(121, 21)
        Me.Company_Name.TabIndex = 29
        '
        'Control_List
        '
        Me.Control_List.FormattingEnabled = true
        Me.Control_List.Location = New System.Drawing.Point(313, 306)
        Me.Control_List.Name = "Control_List"
        Me.Control_List.Size = New System.Drawing.Size(205, 21)
        Me.Control_List.TabIndex = 30
        '
        'Label7
        '
        Me.Label7.AutoSize = true
        Me.Label7.Location = New System.Drawing.Point(313, 243)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(54, 13)
        Me.Label7.TabIndex = 31
        Me.Label7.Text = "Company:"
        '
        'Label8
        '
        Me.Label8.AutoSize = true
        Me.Label8.Location = New System.Drawing.Point(313, 289)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(83, 13)
        Me.Label8.TabIndex = 32
        Me.Label8.Text = "Control Number:"
        '
        'ELBENOR_config
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6!, 13!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.ControlLight
        Me.ClientSize = New System.Drawing.Size(525, 363)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Control_List)
        Me.Controls.Add(Me.Company_Name)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.Panel11)
        Me.Controls.Add(Me.Comm_stat_bar)
        Me.Controls.Add(Me.ELBENOR_setup_config)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "ELBENOR_config"
        Me.Text = "ELBENOR operational setup and configuration"
        Me.Panel5.ResumeLayout(false)
        Me.Comm_stat_bar.ResumeLayout(false)
        Me.Comm_stat_bar.PerformLayout
        Me.Panel11.ResumeLayout(false)
        CType(Me.PictureBox1,System.ComponentModel.ISupportInitialize).EndInit
        Me.Upgrade.ResumeLayout(false)
        Me.Calibration.ResumeLayout(false)
        Me.Calibration_functions.ResumeLayout(false)
        Me.GroupBox1.ResumeLayout(false)
        Me.Panel2.ResumeLayout(false)
        Me.Panel2.PerformLayout
        Me.Panel1.ResumeLayout(false)
        Me.Panel1.PerformLayout
        Me.Calibration_block.ResumeLayout(false)
        Me.Calibration_block.PerformLayout
        Me.Operating.ResumeLayout(false)
        Me.Panel4.ResumeLayout(false)
        Me.Panel4.PerformLayout
        Me.Panel8.ResumeLayout(false)
        Me.Panel8.PerformLayout
        Me.ELBENOR_setup_config.ResumeLayout(false)
        Me.ResumeLayout(false)
        Me.PerformLayout

End Sub
    Friend WithEvents ELBENOR_ser_port As System.IO.Ports.SerialPort
    Friend WithEvents Serial_ports As System.Windows.Forms.ListBox
    Friend WithEvents open_Port As System.Windows.Forms.Button
    Friend WithEvents close_Port As System.Windows.Forms.Button
    Friend WithEvents Panel5 As System.Windows.Forms.Panel
    Friend WithEvents RX_timeout As System.Windows.Forms.Timer
    Friend WithEvents Comm_stat_bar As System.Windows.Forms.StatusStrip
    Friend WithEvents CM_status As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ToolStripStatusLabel1 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents Panel11 As System.Windows.Forms.Panel
    Friend WithEvents ToolStripStatusLabel2 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents OP_status As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents Firmware_files As System.Windows.Forms.OpenFileDialog
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents SaveFileDialog1 As System.Windows.Forms.SaveFileDialog
    Friend WithEvents com_Port_srch As System.Windows.Forms.Timer
    Friend WithEvents debug_Out As System.Windows.Forms.Timer
    Friend WithEvents Upgrade As System.Windows.Forms.TabPage
    Friend WithEvents Reflash_JS As System.Windows.Forms.Button
    Friend WithEvents Calibration As System.Windows.Forms.TabPage
    Friend WithEvents Calibration_functions As System.Windows.Forms.Panel
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Gated_Y As System.Windows.Forms.CheckBox
    Friend WithEvents Gated_X As System.Windows.Forms.CheckBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Calibration_block As System.Windows.Forms.GroupBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Time_out As System.Windows.Forms.ProgressBar
    Friend WithEvents Parm_Stat As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label73 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Start_calibration As System.Windows.Forms.Button
    Friend WithEvents X_axis_scaled As System.Windows.Forms.TextBox
    Friend WithEvents Y_axis_scaled As System.Windows.Forms.TextBox
    Friend WithEvents Operating As System.Windows.Forms.TabPage
    Friend WithEvents Op_rfresh_settings As System.Windows.Forms.Button
    Friend WithEvents Op_wr_settings As System.Windows.Forms.Button
    Friend WithEvents Label50 As System.Windows.Forms.Label
    Friend WithEvents Y_auxd As System.Windows.Forms.TextBox
    Friend WithEvents Label53 As System.Windows.Forms.Label
    Friend WithEvents Label55 As System.Windows.Forms.Label
    Friend WithEvents Label56 As System.Windows.Forms.Label
    Friend WithEvents Label57 As System.Windows.Forms.Label
    Friend WithEvents Y_freq As System.Windows.Forms.TextBox
    Friend WithEvents YB_ramp As System.Windows.Forms.TextBox
    Friend WithEvents YB_min As System.Windows.Forms.TextBox
    Friend WithEvents YB_max As System.Windows.Forms.TextBox
    Friend WithEvents Label65 As System.Windows.Forms.Label
    Friend WithEvents Label66 As System.Windows.Forms.Label
    Friend WithEvents Label67 As System.Windows.Forms.Label
    Friend WithEvents YA_ramp As System.Windows.Forms.TextBox
    Friend WithEvents YA_min As System.Windows.Forms.TextBox
    Friend WithEvents YA_max As System.Windows.Forms.TextBox
    Friend WithEvents Label72 As System.Windows.Forms.Label
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents Label54 As System.Windows.Forms.Label
    Friend WithEvents Label45 As System.Windows.Forms.Label
    Friend WithEvents Label60 As System.Windows.Forms.Label
    Friend WithEvents Label44 As System.Windows.Forms.Label
    Friend WithEvents YB_imax As System.Windows.Forms.TextBox
    Friend WithEvents XB_imax As System.Windows.Forms.TextBox
    Friend WithEvents Label64 As System.Windows.Forms.Label
    Friend WithEvents Label43 As System.Windows.Forms.Label
    Friend WithEvents Label68 As System.Windows.Forms.Label
    Friend WithEvents Label94 As System.Windows.Forms.Label
    Friend WithEvents Label42 As System.Windows.Forms.Label
    Friend WithEvents XA_imax As System.Windows.Forms.TextBox
    Friend WithEvents YA_imax As System.Windows.Forms.TextBox
    Friend WithEvents Panel8 As System.Windows.Forms.Panel
    Friend WithEvents Label49 As System.Windows.Forms.Label
    Friend WithEvents X_auxd As System.Windows.Forms.TextBox
    Friend WithEvents Label40 As System.Windows.Forms.Label
    Friend WithEvents Label35 As System.Windows.Forms.Label
    Friend WithEvents Label38 As System.Windows.Forms.Label
    Friend WithEvents Label39 As System.Windows.Forms.Label
    Friend WithEvents X_freq As System.Windows.Forms.TextBox
    Friend WithEvents XB_ramp As System.Windows.Forms.TextBox
    Friend WithEvents XB_min As System.Windows.Forms.TextBox
    Friend WithEvents XB_max As System.Windows.Forms.TextBox
    Friend WithEvents Label36 As System.Windows.Forms.Label
    Friend WithEvents Label30 As System.Windows.Forms.Label
    Friend WithEvents Label28 As System.Windows.Forms.Label
    Friend WithEvents XA_ramp As System.Windows.Forms.TextBox
    Friend WithEvents XA_min As System.Windows.Forms.TextBox
    Friend WithEvents XA_max As System.Windows.Forms.TextBox
    Friend WithEvents Label27 As System.Windows.Forms.Label
    Friend WithEvents ELBENOR_setup_config As System.Windows.Forms.TabControl
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents DB_Pctn As System.Windows.Forms.TextBox
    Friend WithEvents Company_Name As System.Windows.Forms.ComboBox
    Friend WithEvents Control_List As System.Windows.Forms.ComboBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label

End Class
