Partial Class frm_ELRELIO_BAT_BASIC_DISPLAY
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frm_ELRELIO_BAT_BASIC_DISPLAY))
        Me.GrCurrentReading = New System.Windows.Forms.GroupBox()
        Me.btnSuspendResume = New System.Windows.Forms.Button()
        Me.txtA2D_Fast = New System.Windows.Forms.TextBox()
        Me.DLED_A2D = New NineRays.Win.Widgets.DigitalLED()
        Me.LbLA2DPoints = New System.Windows.Forms.Label()
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
        Me.LbLStability = New System.Windows.Forms.Label()
        Me.LbLUnitWgt = New System.Windows.Forms.Label()
        Me.LbLWeight_C = New System.Windows.Forms.Label()
        Me.LbLStabilityComments = New System.Windows.Forms.Label()
        Me.DLED_Weight = New NineRays.Win.Widgets.DigitalLED()
        Me.LbLWeight = New System.Windows.Forms.Label()
        Me.lblErrMessage = New System.Windows.Forms.Label()
        Me.txtStatus = New System.Windows.Forms.TextBox()
        Me.clstPorts = New System.Windows.Forms.CheckedListBox()
        Me.LBLWork = New System.Windows.Forms.Label()
        Me.GrPortName = New System.Windows.Forms.GroupBox()
        Me.LbLShortPortName = New System.Windows.Forms.Label()
        Me.LbLAutoSize = New System.Windows.Forms.Label()
        Me.GrBaudrate = New System.Windows.Forms.GroupBox()
        Me.LbLBaudRate = New System.Windows.Forms.Label()
        Me.txtWork = New System.Windows.Forms.TextBox()
        Me.TimerMainLoop = New System.Windows.Forms.Timer(Me.components)
        Me.btnSaveToBoard = New System.Windows.Forms.Button()
        Me.GrCurrntBoardsDateTime = New System.Windows.Forms.GroupBox()
        Me.btnSetCurrentDateTime = New System.Windows.Forms.Button()
        Me.LbLCurrentBoardDateTime = New System.Windows.Forms.Label()
        Me.LbLCurrntPC_DateTime = New System.Windows.Forms.Label()
        Me.GrBoardParams_base = New System.Windows.Forms.GroupBox()
        Me.Ckbx_Base = New System.Windows.Forms.CheckBox()
        Me.btnSave_base = New System.Windows.Forms.Button()
        Me.txtSN_base = New System.Windows.Forms.TextBox()
        Me.txtTemp_base = New System.Windows.Forms.TextBox()
        Me.txtWeight_base = New System.Windows.Forms.TextBox()
        Me.txtStatus_base = New System.Windows.Forms.TextBox()
        Me.txtName_base = New System.Windows.Forms.TextBox()
        Me.txtRS485_base = New System.Windows.Forms.TextBox()
        Me.btnSaveAll = New System.Windows.Forms.Button()
        Me.btnOk = New System.Windows.Forms.Button()
        Me.LbLTotalBoards = New System.Windows.Forms.Label()
        Me.LbLIterations = New System.Windows.Forms.Label()
        Me.btnShowTotalWeght = New System.Windows.Forms.Button()
        Me.btnShowNextGroup = New System.Windows.Forms.Button()
        Me.LbLCurrentGroup = New System.Windows.Forms.Label()
        Me.btnRefreshDateTime = New System.Windows.Forms.Button()
        Me.btnRetry = New System.Windows.Forms.Button()
        Me.ProgressBarSaveAll = New System.Windows.Forms.ProgressBar()
        Me.TimerStartOK = New System.Windows.Forms.Timer(Me.components)
        Me.LbLOkCounter = New System.Windows.Forms.Label()
        Me.SerialPort2 = New System.IO.Ports.SerialPort(Me.components)
        Me.ComboBox2 = New System.Windows.Forms.ComboBox()
        Me.BtnClose = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.RichTextBox2 = New System.Windows.Forms.RichTextBox()
        Me.RichTextBox1 = New System.Windows.Forms.RichTextBox()
        Me.ComboBox1 = New System.Windows.Forms.ComboBox()
        Me.BtnWrite = New System.Windows.Forms.Button()
        Me.BtnInit = New System.Windows.Forms.Button()
        Me.BtnSelectAnotherPort = New System.Windows.Forms.Button()
        Me.TimerAfterRetry = New System.Windows.Forms.Timer(Me.components)
        Me.TimerParkenson = New System.Windows.Forms.Timer(Me.components)
        Me.GrCurrentReading.SuspendLayout()
        Me.GrPortName.SuspendLayout()
        Me.GrBaudrate.SuspendLayout()
        Me.GrCurrntBoardsDateTime.SuspendLayout()
        Me.GrBoardParams_base.SuspendLayout()
        Me.SuspendLayout()
        '
        'GrCurrentReading
        '
        Me.GrCurrentReading.Controls.Add(Me.btnSuspendResume)
        Me.GrCurrentReading.Controls.Add(Me.txtA2D_Fast)
        Me.GrCurrentReading.Controls.Add(Me.DLED_A2D)
        Me.GrCurrentReading.Controls.Add(Me.LbLA2DPoints)
        Me.GrCurrentReading.Controls.Add(Me.ProgressBar1)
        Me.GrCurrentReading.Controls.Add(Me.LbLStability)
        Me.GrCurrentReading.Controls.Add(Me.LbLUnitWgt)
        Me.GrCurrentReading.Controls.Add(Me.LbLWeight_C)
        Me.GrCurrentReading.Controls.Add(Me.LbLStabilityComments)
        Me.GrCurrentReading.Controls.Add(Me.DLED_Weight)
        Me.GrCurrentReading.Controls.Add(Me.LbLWeight)
        Me.GrCurrentReading.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.GrCurrentReading.Location = New System.Drawing.Point(703, 13)
        Me.GrCurrentReading.Name = "GrCurrentReading"
        Me.GrCurrentReading.Size = New System.Drawing.Size(679, 134)
        Me.GrCurrentReading.TabIndex = 23
        Me.GrCurrentReading.TabStop = False
        Me.GrCurrentReading.Text = "Current Reading"
        Me.GrCurrentReading.Visible = False
        '
        'btnSuspendResume
        '
        Me.btnSuspendResume.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.btnSuspendResume.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.btnSuspendResume.Location = New System.Drawing.Point(604, 11)
        Me.btnSuspendResume.Name = "btnSuspendResume"
        Me.btnSuspendResume.Size = New System.Drawing.Size(67, 29)
        Me.btnSuspendResume.TabIndex = 104
        Me.btnSuspendResume.Text = "Suspend"
        Me.btnSuspendResume.UseVisualStyleBackColor = False
        Me.btnSuspendResume.Visible = False
        '
        'txtA2D_Fast
        '
        Me.txtA2D_Fast.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.txtA2D_Fast.Location = New System.Drawing.Point(13, 17)
        Me.txtA2D_Fast.Name = "txtA2D_Fast"
        Me.txtA2D_Fast.Size = New System.Drawing.Size(76, 22)
        Me.txtA2D_Fast.TabIndex = 92
        Me.txtA2D_Fast.Text = "123456"
        Me.txtA2D_Fast.Visible = False
        '
        'DLED_A2D
        '
        Me.DLED_A2D.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.DLED_A2D.BackColor = System.Drawing.Color.Black
        Me.DLED_A2D.Bevel.InnerBorder = True
        Me.DLED_A2D.Bevel.OutterBorder = True
        Me.DLED_A2D.Bevel.Style = NineRays.Win.Widgets.BevelStyle.Sunken
        Me.DLED_A2D.Digits.ActiveColor = System.Drawing.Color.Red
        Me.DLED_A2D.Digits.AntiAlias = True
        Me.DLED_A2D.Digits.DigitSpace = 4
        Me.DLED_A2D.Digits.InactiveColor = System.Drawing.Color.Black
        Me.DLED_A2D.Digits.SegmentSpace = 0
        Me.DLED_A2D.Digits.SegmentThickness = 4
        Me.DLED_A2D.Font = New System.Drawing.Font("Times New Roman", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.DLED_A2D.ForeColor = System.Drawing.Color.Black
        Me.DLED_A2D.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.DLED_A2D.Location = New System.Drawing.Point(517, 79)
        Me.DLED_A2D.Name = "DLED_A2D"
        Me.DLED_A2D.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.DLED_A2D.Size = New System.Drawing.Size(137, 33)
        Me.DLED_A2D.TabIndex = 88
        Me.DLED_A2D.Text = "7899543"
        '
        'LbLA2DPoints
        '
        Me.LbLA2DPoints.Enabled = False
        Me.LbLA2DPoints.Font = New System.Drawing.Font("Microsoft Sans Serif", 18.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.LbLA2DPoints.Location = New System.Drawing.Point(444, 81)
        Me.LbLA2DPoints.Name = "LbLA2DPoints"
        Me.LbLA2DPoints.Size = New System.Drawing.Size(70, 29)
        Me.LbLA2DPoints.TabIndex = 29
        Me.LbLA2DPoints.Text = "A / D"
        Me.LbLA2DPoints.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Location = New System.Drawing.Point(21, 112)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(614, 14)
        Me.ProgressBar1.Step = 1
        Me.ProgressBar1.TabIndex = 29
        Me.ProgressBar1.Visible = False
        '
        'LbLStability
        '
        Me.LbLStability.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.LbLStability.Location = New System.Drawing.Point(435, 18)
        Me.LbLStability.Name = "LbLStability"
        Me.LbLStability.Size = New System.Drawing.Size(163, 22)
        Me.LbLStability.TabIndex = 90
        Me.LbLStability.Text = "Stability 100 %"
        Me.LbLStability.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LbLStability.Visible = False
        '
        'LbLUnitWgt
        '
        Me.LbLUnitWgt.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.LbLUnitWgt.Location = New System.Drawing.Point(380, 57)
        Me.LbLUnitWgt.Name = "LbLUnitWgt"
        Me.LbLUnitWgt.Size = New System.Drawing.Size(58, 35)
        Me.LbLUnitWgt.TabIndex = 30
        Me.LbLUnitWgt.Text = "kg"
        Me.LbLUnitWgt.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LbLWeight_C
        '
        Me.LbLWeight_C.Enabled = False
        Me.LbLWeight_C.Font = New System.Drawing.Font("Microsoft Sans Serif", 22.2!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.LbLWeight_C.Location = New System.Drawing.Point(7, 52)
        Me.LbLWeight_C.Name = "LbLWeight_C"
        Me.LbLWeight_C.Size = New System.Drawing.Size(135, 38)
        Me.LbLWeight_C.TabIndex = 31
        Me.LbLWeight_C.Text = "Weight"
        Me.LbLWeight_C.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LbLStabilityComments
        '
        Me.LbLStabilityComments.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.LbLStabilityComments.Location = New System.Drawing.Point(437, 45)
        Me.LbLStabilityComments.Name = "LbLStabilityComments"
        Me.LbLStabilityComments.Size = New System.Drawing.Size(173, 24)
        Me.LbLStabilityComments.TabIndex = 91
        Me.LbLStabilityComments.Text = "(100% = Best Stability)"
        Me.LbLStabilityComments.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LbLStabilityComments.Visible = False
        '
        'DLED_Weight
        '
        Me.DLED_Weight.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.DLED_Weight.BackColor = System.Drawing.Color.Black
        Me.DLED_Weight.Bevel.InnerBorder = True
        Me.DLED_Weight.Bevel.OutterBorder = True
        Me.DLED_Weight.Bevel.Style = NineRays.Win.Widgets.BevelStyle.Sunken
        Me.DLED_Weight.Digits.ActiveColor = System.Drawing.Color.GreenYellow
        Me.DLED_Weight.Digits.AntiAlias = True
        Me.DLED_Weight.Digits.DigitHeight = 45
        Me.DLED_Weight.Digits.DigitSpace = 5
        Me.DLED_Weight.Digits.DigitWidth = 17
        Me.DLED_Weight.Digits.InactiveColor = System.Drawing.Color.Black
        Me.DLED_Weight.Digits.SegmentSpace = 0
        Me.DLED_Weight.Digits.SegmentThickness = 6
        Me.DLED_Weight.Font = New System.Drawing.Font("Times New Roman", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.DLED_Weight.ForeColor = System.Drawing.Color.Black
        Me.DLED_Weight.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.DLED_Weight.Location = New System.Drawing.Point(153, 28)
        Me.DLED_Weight.Name = "DLED_Weight"
        Me.DLED_Weight.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.DLED_Weight.Size = New System.Drawing.Size(212, 68)
        Me.DLED_Weight.TabIndex = 89
        Me.DLED_Weight.Text = "      7899"
        '
        'LbLWeight
        '
        Me.LbLWeight.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LbLWeight.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.LbLWeight.Font = New System.Drawing.Font("Microsoft Sans Serif", 25.8!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.LbLWeight.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LbLWeight.Location = New System.Drawing.Point(150, 42)
        Me.LbLWeight.Name = "LbLWeight"
        Me.LbLWeight.Size = New System.Drawing.Size(214, 49)
        Me.LbLWeight.TabIndex = 28
        Me.LbLWeight.Text = "LbLWgt_PC"
        Me.LbLWeight.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.LbLWeight.Visible = False
        '
        'lblErrMessage
        '
        Me.lblErrMessage.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lblErrMessage.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.lblErrMessage.Location = New System.Drawing.Point(13, 417)
        Me.lblErrMessage.Name = "lblErrMessage"
        Me.lblErrMessage.Size = New System.Drawing.Size(590, 72)
        Me.lblErrMessage.TabIndex = 103
        Me.lblErrMessage.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'txtStatus
        '
        Me.txtStatus.AccessibleDescription = "TextBox to display information and status."
        Me.txtStatus.AccessibleName = "Status TextBox"
        Me.txtStatus.Location = New System.Drawing.Point(888, 293)
        Me.txtStatus.Multiline = True
        Me.txtStatus.Name = "txtStatus"
        Me.txtStatus.ReadOnly = True
        Me.txtStatus.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtStatus.Size = New System.Drawing.Size(96, 73)
        Me.txtStatus.TabIndex = 91
        Me.txtStatus.Visible = False
        '
        'clstPorts
        '
        Me.clstPorts.AccessibleDescription = "Checked ListBox to display the 4 main COM ports."
        Me.clstPorts.AccessibleName = "ComPorts CheckedListBox"
        Me.clstPorts.Enabled = False
        Me.clstPorts.Location = New System.Drawing.Point(835, 326)
        Me.clstPorts.Name = "clstPorts"
        Me.clstPorts.Size = New System.Drawing.Size(73, 19)
        Me.clstPorts.TabIndex = 90
        Me.clstPorts.TabStop = False
        Me.clstPorts.Visible = False
        '
        'LBLWork
        '
        Me.LBLWork.Location = New System.Drawing.Point(306, 458)
        Me.LBLWork.Name = "LBLWork"
        Me.LBLWork.Size = New System.Drawing.Size(58, 23)
        Me.LBLWork.TabIndex = 93
        Me.LBLWork.Text = "Work"
        Me.LBLWork.Visible = False
        '
        'GrPortName
        '
        Me.GrPortName.BackColor = System.Drawing.SystemColors.ControlLight
        Me.GrPortName.Controls.Add(Me.LbLShortPortName)
        Me.GrPortName.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.GrPortName.Location = New System.Drawing.Point(710, 340)
        Me.GrPortName.Name = "GrPortName"
        Me.GrPortName.Size = New System.Drawing.Size(122, 52)
        Me.GrPortName.TabIndex = 101
        Me.GrPortName.TabStop = False
        Me.GrPortName.Text = "Communication port"
        '
        'LbLShortPortName
        '
        Me.LbLShortPortName.BackColor = System.Drawing.SystemColors.Control
        Me.LbLShortPortName.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LbLShortPortName.Cursor = System.Windows.Forms.Cursors.Default
        Me.LbLShortPortName.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.LbLShortPortName.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LbLShortPortName.Location = New System.Drawing.Point(8, 17)
        Me.LbLShortPortName.Name = "LbLShortPortName"
        Me.LbLShortPortName.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LbLShortPortName.Size = New System.Drawing.Size(102, 17)
        Me.LbLShortPortName.TabIndex = 99
        Me.LbLShortPortName.Text = "USB port COM254"
        Me.LbLShortPortName.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'LbLAutoSize
        '
        Me.LbLAutoSize.AutoSize = True
        Me.LbLAutoSize.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.LbLAutoSize.Location = New System.Drawing.Point(812, 474)
        Me.LbLAutoSize.Name = "LbLAutoSize"
        Me.LbLAutoSize.Size = New System.Drawing.Size(69, 16)
        Me.LbLAutoSize.TabIndex = 102
        Me.LbLAutoSize.Text = "AutoSize"
        Me.LbLAutoSize.Visible = False
        '
        'GrBaudrate
        '
        Me.GrBaudrate.BackColor = System.Drawing.SystemColors.ControlLight
        Me.GrBaudrate.Controls.Add(Me.LbLBaudRate)
        Me.GrBaudrate.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GrBaudrate.Location = New System.Drawing.Point(833, 340)
        Me.GrBaudrate.Name = "GrBaudrate"
        Me.GrBaudrate.Size = New System.Drawing.Size(84, 52)
        Me.GrBaudrate.TabIndex = 127
        Me.GrBaudrate.TabStop = False
        Me.GrBaudrate.Text = "Baud Rate"
        '
        'LbLBaudRate
        '
        Me.LbLBaudRate.BackColor = System.Drawing.SystemColors.Control
        Me.LbLBaudRate.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LbLBaudRate.Cursor = System.Windows.Forms.Cursors.Default
        Me.LbLBaudRate.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.LbLBaudRate.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LbLBaudRate.Location = New System.Drawing.Point(10, 19)
        Me.LbLBaudRate.Name = "LbLBaudRate"
        Me.LbLBaudRate.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LbLBaudRate.Size = New System.Drawing.Size(63, 21)
        Me.LbLBaudRate.TabIndex = 99
        Me.LbLBaudRate.Text = "115200"
        Me.LbLBaudRate.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'txtWork
        '
        Me.txtWork.AcceptsReturn = True
        Me.txtWork.BackColor = System.Drawing.SystemColors.Window
        Me.txtWork.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtWork.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.txtWork.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtWork.Location = New System.Drawing.Point(751, 10)
        Me.txtWork.MaxLength = 6
        Me.txtWork.Name = "txtWork"
        Me.txtWork.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtWork.Size = New System.Drawing.Size(36, 17)
        Me.txtWork.TabIndex = 205
        Me.txtWork.Text = "0"
        Me.txtWork.Visible = False
        '
        'TimerMainLoop
        '
        Me.TimerMainLoop.Interval = 200
        '
        'btnSaveToBoard
        '
        Me.btnSaveToBoard.Location = New System.Drawing.Point(692, 513)
        Me.btnSaveToBoard.Name = "btnSaveToBoard"
        Me.btnSaveToBoard.Size = New System.Drawing.Size(231, 26)
        Me.btnSaveToBoard.TabIndex = 218
        Me.btnSaveToBoard.Text = "Save to Board"
        Me.btnSaveToBoard.Visible = False
        '
        'GrCurrntBoardsDateTime
        '
        Me.GrCurrntBoardsDateTime.Controls.Add(Me.btnSetCurrentDateTime)
        Me.GrCurrntBoardsDateTime.Controls.Add(Me.LbLCurrentBoardDateTime)
        Me.GrCurrntBoardsDateTime.Controls.Add(Me.LbLCurrntPC_DateTime)
        Me.GrCurrntBoardsDateTime.Font = New System.Drawing.Font("Tahoma", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.GrCurrntBoardsDateTime.Location = New System.Drawing.Point(691, 240)
        Me.GrCurrntBoardsDateTime.Name = "GrCurrntBoardsDateTime"
        Me.GrCurrntBoardsDateTime.Size = New System.Drawing.Size(253, 99)
        Me.GrCurrntBoardsDateTime.TabIndex = 222
        Me.GrCurrntBoardsDateTime.TabStop = False
        Me.GrCurrntBoardsDateTime.Text = "Current Board's Date/Time"
        Me.GrCurrntBoardsDateTime.Visible = False
        '
        'btnSetCurrentDateTime
        '
        Me.btnSetCurrentDateTime.Location = New System.Drawing.Point(23, 68)
        Me.btnSetCurrentDateTime.Name = "btnSetCurrentDateTime"
        Me.btnSetCurrentDateTime.Size = New System.Drawing.Size(199, 26)
        Me.btnSetCurrentDateTime.TabIndex = 215
        Me.btnSetCurrentDateTime.Text = "SetCurrentDateTime"
        '
        'LbLCurrentBoardDateTime
        '
        Me.LbLCurrentBoardDateTime.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LbLCurrentBoardDateTime.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.LbLCurrentBoardDateTime.Location = New System.Drawing.Point(22, 21)
        Me.LbLCurrentBoardDateTime.Name = "LbLCurrentBoardDateTime"
        Me.LbLCurrentBoardDateTime.Size = New System.Drawing.Size(200, 18)
        Me.LbLCurrentBoardDateTime.TabIndex = 214
        Me.LbLCurrentBoardDateTime.Text = "LbLCurrentBoardDateTime"
        Me.LbLCurrentBoardDateTime.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'LbLCurrntPC_DateTime
        '
        Me.LbLCurrntPC_DateTime.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LbLCurrntPC_DateTime.Font = New System.Drawing.Font("Tahoma", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.LbLCurrntPC_DateTime.Location = New System.Drawing.Point(22, 41)
        Me.LbLCurrntPC_DateTime.Name = "LbLCurrntPC_DateTime"
        Me.LbLCurrntPC_DateTime.Size = New System.Drawing.Size(200, 18)
        Me.LbLCurrntPC_DateTime.TabIndex = 213
        Me.LbLCurrntPC_DateTime.Text = "YY-MM-DD HH:mm"
        Me.LbLCurrntPC_DateTime.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'GrBoardParams_base
        '
        Me.GrBoardParams_base.Controls.Add(Me.Ckbx_Base)
        Me.GrBoardParams_base.Controls.Add(Me.btnSave_base)
        Me.GrBoardParams_base.Controls.Add(Me.txtSN_base)
        Me.GrBoardParams_base.Controls.Add(Me.txtTemp_base)
        Me.GrBoardParams_base.Controls.Add(Me.txtWeight_base)
        Me.GrBoardParams_base.Controls.Add(Me.txtStatus_base)
        Me.GrBoardParams_base.Controls.Add(Me.txtName_base)
        Me.GrBoardParams_base.Controls.Add(Me.txtRS485_base)
        Me.GrBoardParams_base.Location = New System.Drawing.Point(10, 16)
        Me.GrBoardParams_base.Name = "GrBoardParams_base"
        Me.GrBoardParams_base.Size = New System.Drawing.Size(672, 46)
        Me.GrBoardParams_base.TabIndex = 223
        Me.GrBoardParams_base.TabStop = False
        '
        'Ckbx_Base
        '
        Me.Ckbx_Base.Font = New System.Drawing.Font("Tahoma", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.Ckbx_Base.Location = New System.Drawing.Point(83, 21)
        Me.Ckbx_Base.Name = "Ckbx_Base"
        Me.Ckbx_Base.Size = New System.Drawing.Size(24, 21)
        Me.Ckbx_Base.TabIndex = 7
        Me.Ckbx_Base.Visible = False
        '
        'btnSave_base
        '
        Me.btnSave_base.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnSave_base.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.btnSave_base.Location = New System.Drawing.Point(609, 17)
        Me.btnSave_base.Name = "btnSave_base"
        Me.btnSave_base.Size = New System.Drawing.Size(54, 27)
        Me.btnSave_base.TabIndex = 6
        Me.btnSave_base.Text = "Save"
        Me.btnSave_base.Visible = False
        '
        'txtSN_base
        '
        Me.txtSN_base.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.txtSN_base.Location = New System.Drawing.Point(123, 17)
        Me.txtSN_base.Name = "txtSN_base"
        Me.txtSN_base.ReadOnly = True
        Me.txtSN_base.Size = New System.Drawing.Size(104, 26)
        Me.txtSN_base.TabIndex = 5
        Me.txtSN_base.Text = "S/N"
        '
        'txtTemp_base
        '
        Me.txtTemp_base.BackColor = System.Drawing.SystemColors.Control
        Me.txtTemp_base.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.txtTemp_base.Location = New System.Drawing.Point(510, 17)
        Me.txtTemp_base.Name = "txtTemp_base"
        Me.txtTemp_base.ReadOnly = True
        Me.txtTemp_base.Size = New System.Drawing.Size(98, 26)
        Me.txtTemp_base.TabIndex = 4
        Me.txtTemp_base.Text = "Temp. (°C)"
        '
        'txtWeight_base
        '
        Me.txtWeight_base.BackColor = System.Drawing.SystemColors.Control
        Me.txtWeight_base.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.txtWeight_base.Location = New System.Drawing.Point(380, 17)
        Me.txtWeight_base.Name = "txtWeight_base"
        Me.txtWeight_base.ReadOnly = True
        Me.txtWeight_base.Size = New System.Drawing.Size(127, 26)
        Me.txtWeight_base.TabIndex = 3
        Me.txtWeight_base.Text = "Weight (kg)"
        '
        'txtStatus_base
        '
        Me.txtStatus_base.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.txtStatus_base.Location = New System.Drawing.Point(123, 17)
        Me.txtStatus_base.Name = "txtStatus_base"
        Me.txtStatus_base.ReadOnly = True
        Me.txtStatus_base.Size = New System.Drawing.Size(4, 26)
        Me.txtStatus_base.TabIndex = 2
        Me.txtStatus_base.Text = "Status"
        '
        'txtName_base
        '
        Me.txtName_base.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.txtName_base.Location = New System.Drawing.Point(230, 17)
        Me.txtName_base.Name = "txtName_base"
        Me.txtName_base.ReadOnly = True
        Me.txtName_base.Size = New System.Drawing.Size(147, 26)
        Me.txtName_base.TabIndex = 1
        Me.txtName_base.Text = "Product ID"
        '
        'txtRS485_base
        '
        Me.txtRS485_base.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.txtRS485_base.Location = New System.Drawing.Point(13, 17)
        Me.txtRS485_base.Name = "txtRS485_base"
        Me.txtRS485_base.ReadOnly = True
        Me.txtRS485_base.Size = New System.Drawing.Size(104, 26)
        Me.txtRS485_base.TabIndex = 0
        Me.txtRS485_base.Tag = "0"
        Me.txtRS485_base.Text = "RS485 addr."
        '
        'btnSaveAll
        '
        Me.btnSaveAll.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnSaveAll.Font = New System.Drawing.Font("Tahoma", 13.8!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.btnSaveAll.Location = New System.Drawing.Point(732, 252)
        Me.btnSaveAll.Name = "btnSaveAll"
        Me.btnSaveAll.Size = New System.Drawing.Size(163, 45)
        Me.btnSaveAll.TabIndex = 224
        Me.btnSaveAll.Text = "Save All"
        Me.btnSaveAll.Visible = False
        '
        'btnOk
        '
        Me.btnOk.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnOk.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.btnOk.Location = New System.Drawing.Point(610, 417)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Size = New System.Drawing.Size(74, 72)
        Me.btnOk.TabIndex = 225
        Me.btnOk.Text = "OK"
        '
        'LbLTotalBoards
        '
        Me.LbLTotalBoards.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LbLTotalBoards.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.LbLTotalBoards.Location = New System.Drawing.Point(687, 101)
        Me.LbLTotalBoards.Name = "LbLTotalBoards"
        Me.LbLTotalBoards.Size = New System.Drawing.Size(253, 33)
        Me.LbLTotalBoards.TabIndex = 226
        Me.LbLTotalBoards.Text = "Total Load Cells"
        Me.LbLTotalBoards.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.LbLTotalBoards.Visible = False
        '
        'LbLIterations
        '
        Me.LbLIterations.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LbLIterations.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.LbLIterations.Location = New System.Drawing.Point(703, 139)
        Me.LbLIterations.Name = "LbLIterations"
        Me.LbLIterations.Size = New System.Drawing.Size(230, 29)
        Me.LbLIterations.TabIndex = 227
        Me.LbLIterations.Text = "Cycles: 0"
        Me.LbLIterations.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.LbLIterations.Visible = False
        '
        'btnShowTotalWeght
        '
        Me.btnShowTotalWeght.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnShowTotalWeght.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.btnShowTotalWeght.Location = New System.Drawing.Point(703, 27)
        Me.btnShowTotalWeght.Name = "btnShowTotalWeght"
        Me.btnShowTotalWeght.Size = New System.Drawing.Size(231, 74)
        Me.btnShowTotalWeght.TabIndex = 228
        Me.btnShowTotalWeght.Text = "Show Total Weight/Force on Full Screen"
        Me.btnShowTotalWeght.Visible = False
        '
        'btnShowNextGroup
        '
        Me.btnShowNextGroup.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.btnShowNextGroup.Location = New System.Drawing.Point(703, 211)
        Me.btnShowNextGroup.Name = "btnShowNextGroup"
        Me.btnShowNextGroup.Size = New System.Drawing.Size(230, 34)
        Me.btnShowNextGroup.TabIndex = 229
        Me.btnShowNextGroup.Text = "Show Next Group"
        Me.btnShowNextGroup.Visible = False
        '
        'LbLCurrentGroup
        '
        Me.LbLCurrentGroup.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LbLCurrentGroup.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.LbLCurrentGroup.Location = New System.Drawing.Point(703, 173)
        Me.LbLCurrentGroup.Name = "LbLCurrentGroup"
        Me.LbLCurrentGroup.Size = New System.Drawing.Size(230, 30)
        Me.LbLCurrentGroup.TabIndex = 230
        Me.LbLCurrentGroup.Text = "CurrentGroup "
        Me.LbLCurrentGroup.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.LbLCurrentGroup.Visible = False
        '
        'btnRefreshDateTime
        '
        Me.btnRefreshDateTime.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.btnRefreshDateTime.Location = New System.Drawing.Point(710, 302)
        Me.btnRefreshDateTime.Name = "btnRefreshDateTime"
        Me.btnRefreshDateTime.Size = New System.Drawing.Size(206, 48)
        Me.btnRefreshDateTime.TabIndex = 231
        Me.btnRefreshDateTime.Text = "Refresh Board's Date/Time"
        Me.btnRefreshDateTime.Visible = False
        '
        'btnRetry
        '
        Me.btnRetry.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnRetry.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.btnRetry.Location = New System.Drawing.Point(688, 417)
        Me.btnRetry.Name = "btnRetry"
        Me.btnRetry.Size = New System.Drawing.Size(74, 72)
        Me.btnRetry.TabIndex = 239
        Me.btnRetry.Text = "Retry"
        '
        'ProgressBarSaveAll
        '
        Me.ProgressBarSaveAll.Location = New System.Drawing.Point(13, 492)
        Me.ProgressBarSaveAll.Name = "ProgressBarSaveAll"
        Me.ProgressBarSaveAll.Size = New System.Drawing.Size(522, 17)
        Me.ProgressBarSaveAll.TabIndex = 240
        Me.ProgressBarSaveAll.Value = 10
        Me.ProgressBarSaveAll.Visible = False
        '
        'TimerStartOK
        '
        Me.TimerStartOK.Interval = 1000
        '
        'LbLOkCounter
        '
        Me.LbLOkCounter.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.LbLOkCounter.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.LbLOkCounter.Location = New System.Drawing.Point(536, 492)
        Me.LbLOkCounter.Name = "LbLOkCounter"
        Me.LbLOkCounter.Size = New System.Drawing.Size(67, 34)
        Me.LbLOkCounter.TabIndex = 241
        Me.LbLOkCounter.Text = "LbLOkCounter"
        Me.LbLOkCounter.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.LbLOkCounter.Visible = False
        '
        'SerialPort2
        '
        Me.SerialPort2.PortName = "COM6"
        '
        'ComboBox2
        '
        Me.ComboBox2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox2.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!)
        Me.ComboBox2.FormattingEnabled = True
        Me.ComboBox2.Items.AddRange(New Object() {"9600", "38400", "57600", "115200"})
        Me.ComboBox2.Location = New System.Drawing.Point(281, 86)
        Me.ComboBox2.Name = "ComboBox2"
        Me.ComboBox2.Size = New System.Drawing.Size(121, 28)
        Me.ComboBox2.TabIndex = 250
        '
        'BtnClose
        '
        Me.BtnClose.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!)
        Me.BtnClose.Location = New System.Drawing.Point(327, 124)
        Me.BtnClose.Name = "BtnClose"
        Me.BtnClose.Size = New System.Drawing.Size(75, 32)
        Me.BtnClose.TabIndex = 249
        Me.BtnClose.Text = "Close"
        Me.BtnClose.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!)
        Me.Label2.Location = New System.Drawing.Point(10, 163)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(58, 17)
        Me.Label2.TabIndex = 248
        Me.Label2.Text = "Output"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!)
        Me.Label1.Location = New System.Drawing.Point(10, 96)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(46, 17)
        Me.Label1.TabIndex = 247
        Me.Label1.Text = "Input"
        '
        'RichTextBox2
        '
        Me.RichTextBox2.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.RichTextBox2.Location = New System.Drawing.Point(10, 190)
        Me.RichTextBox2.Name = "RichTextBox2"
        Me.RichTextBox2.Size = New System.Drawing.Size(167, 78)
        Me.RichTextBox2.TabIndex = 246
        Me.RichTextBox2.Text = ""
        '
        'RichTextBox1
        '
        Me.RichTextBox1.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.RichTextBox1.Location = New System.Drawing.Point(10, 128)
        Me.RichTextBox1.Name = "RichTextBox1"
        Me.RichTextBox1.Size = New System.Drawing.Size(174, 28)
        Me.RichTextBox1.TabIndex = 245
        Me.RichTextBox1.Text = ""
        '
        'ComboBox1
        '
        Me.ComboBox1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox1.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!)
        Me.ComboBox1.FormattingEnabled = True
        Me.ComboBox1.Location = New System.Drawing.Point(190, 86)
        Me.ComboBox1.Name = "ComboBox1"
        Me.ComboBox1.Size = New System.Drawing.Size(75, 28)
        Me.ComboBox1.TabIndex = 244
        '
        'BtnWrite
        '
        Me.BtnWrite.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!)
        Me.BtnWrite.Location = New System.Drawing.Point(190, 120)
        Me.BtnWrite.Name = "BtnWrite"
        Me.BtnWrite.Size = New System.Drawing.Size(75, 32)
        Me.BtnWrite.TabIndex = 243
        Me.BtnWrite.Text = "Write"
        Me.BtnWrite.UseVisualStyleBackColor = True
        '
        'BtnInit
        '
        Me.BtnInit.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!)
        Me.BtnInit.Location = New System.Drawing.Point(84, 91)
        Me.BtnInit.Name = "BtnInit"
        Me.BtnInit.Size = New System.Drawing.Size(75, 32)
        Me.BtnInit.TabIndex = 242
        Me.BtnInit.Text = "Init"
        Me.BtnInit.UseVisualStyleBackColor = True
        '
        'BtnSelectAnotherPort
        '
        Me.BtnSelectAnotherPort.Cursor = System.Windows.Forms.Cursors.Hand
        Me.BtnSelectAnotherPort.Enabled = False
        Me.BtnSelectAnotherPort.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.BtnSelectAnotherPort.Location = New System.Drawing.Point(766, 417)
        Me.BtnSelectAnotherPort.Name = "BtnSelectAnotherPort"
        Me.BtnSelectAnotherPort.Size = New System.Drawing.Size(74, 72)
        Me.BtnSelectAnotherPort.TabIndex = 251
        Me.BtnSelectAnotherPort.Text = "Select Another Port"
        '
        'TimerAfterRetry
        '
        Me.TimerAfterRetry.Interval = 500
        '
        'TimerParkenson
        '
        Me.TimerParkenson.Interval = 1000
        '
        'frm_ELRELIO_BAT_BASIC_DISPLAY
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(984, 551)
        Me.Controls.Add(Me.BtnSelectAnotherPort)
        Me.Controls.Add(Me.ComboBox2)
        Me.Controls.Add(Me.BtnClose)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.RichTextBox2)
        Me.Controls.Add(Me.RichTextBox1)
        Me.Controls.Add(Me.ComboBox1)
        Me.Controls.Add(Me.BtnWrite)
        Me.Controls.Add(Me.BtnInit)
        Me.Controls.Add(Me.btnOk)
        Me.Controls.Add(Me.LbLOkCounter)
        Me.Controls.Add(Me.ProgressBarSaveAll)
        Me.Controls.Add(Me.btnRetry)
        Me.Controls.Add(Me.btnRefreshDateTime)
        Me.Controls.Add(Me.LbLCurrentGroup)
        Me.Controls.Add(Me.btnShowNextGroup)
        Me.Controls.Add(Me.btnShowTotalWeght)
        Me.Controls.Add(Me.LbLIterations)
        Me.Controls.Add(Me.LbLTotalBoards)
        Me.Controls.Add(Me.btnSaveAll)
        Me.Controls.Add(Me.GrBoardParams_base)
        Me.Controls.Add(Me.GrCurrntBoardsDateTime)
        Me.Controls.Add(Me.btnSaveToBoard)
        Me.Controls.Add(Me.lblErrMessage)
        Me.Controls.Add(Me.GrPortName)
        Me.Controls.Add(Me.txtWork)
        Me.Controls.Add(Me.LbLAutoSize)
        Me.Controls.Add(Me.txtStatus)
        Me.Controls.Add(Me.GrBaudrate)
        Me.Controls.Add(Me.LBLWork)
        Me.Controls.Add(Me.clstPorts)
        Me.Controls.Add(Me.GrCurrentReading)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.Name = "frm_ELRELIO_BAT_BASIC_DISPLAY"
        Me.Text = "ELRELIO-BAT-BASIC-DISPLAY"
        Me.GrCurrentReading.ResumeLayout(False)
        Me.GrCurrentReading.PerformLayout()
        Me.GrPortName.ResumeLayout(False)
        Me.GrBaudrate.ResumeLayout(False)
        Me.GrCurrntBoardsDateTime.ResumeLayout(False)
        Me.GrBoardParams_base.ResumeLayout(False)
        Me.GrBoardParams_base.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
