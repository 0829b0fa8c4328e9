Imports NineRays.Win.Widgets
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ELRELIO_BAT_RS485ADDR
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ELRELIO_BAT_RS485ADDR))
        Me.DLED_Weight = New NineRays.Win.Widgets.DigitalLED()
        Me.LbLUnit = New System.Windows.Forms.Label()
        Me.LbLRS485 = New System.Windows.Forms.Label()
        Me.GrSN = New System.Windows.Forms.GroupBox()
        Me.LbLSN = New System.Windows.Forms.Label()
        Me.GrName = New System.Windows.Forms.GroupBox()
        Me.LbLName = New System.Windows.Forms.Label()
        Me.GrTemperature = New System.Windows.Forms.GroupBox()
        Me.LbLTemperature = New System.Windows.Forms.Label()
        Me.GrCycleCounter = New System.Windows.Forms.GroupBox()
        Me.LbLCycleCounter = New System.Windows.Forms.Label()
        Me.btnShowAllBoards = New System.Windows.Forms.Button()
        Me.GrDateTime = New System.Windows.Forms.GroupBox()
        Me.LbLDateTime = New System.Windows.Forms.Label()
        Me.btnSave = New System.Windows.Forms.Button()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.LbLErrMessage = New System.Windows.Forms.Label()
        Me.GrTare = New System.Windows.Forms.GroupBox()
        Me.LightOnOff = New NineRays.Win.Widgets.Light()
        Me.btnTareOff = New System.Windows.Forms.Button()
        Me.btnTareOn = New System.Windows.Forms.Button()
        Me.Timer = New System.Windows.Forms.Timer(Me.components)
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.GrVoltage_mvV = New System.Windows.Forms.GroupBox()
        Me.LbLVoltage_mvV = New System.Windows.Forms.Label()
        Me.LbLTotalWgtN_A = New System.Windows.Forms.Label()
        Me.LbLCounters = New System.Windows.Forms.Label()
        Me.GrTesting = New System.Windows.Forms.GroupBox()
        Me.LbLTesting = New System.Windows.Forms.Label()
        Me.GrSN.SuspendLayout()
        Me.GrName.SuspendLayout()
        Me.GrTemperature.SuspendLayout()
        Me.GrCycleCounter.SuspendLayout()
        Me.GrDateTime.SuspendLayout()
        Me.GrTare.SuspendLayout()
        Me.GrVoltage_mvV.SuspendLayout()
        Me.GrTesting.SuspendLayout()
        Me.SuspendLayout()
        '
        'DLED_Weight
        '
        Me.DLED_Weight.BackColor = System.Drawing.Color.Black
        Me.DLED_Weight.Bevel.InnerBorder = True
        Me.DLED_Weight.Bevel.OutterBorder = True
        Me.DLED_Weight.Bevel.Style = CType(3, NineRays.Win.Widgets.BevelStyle)
        Me.DLED_Weight.Digits.ActiveColor = System.Drawing.Color.GreenYellow
        Me.DLED_Weight.Digits.AntiAlias = True
        Me.DLED_Weight.Digits.DigitHeight = 128
        Me.DLED_Weight.Digits.DigitSpace = 10
        Me.DLED_Weight.Digits.DigitWidth = 62
        Me.DLED_Weight.Digits.InactiveColor = System.Drawing.Color.Black
        Me.DLED_Weight.Digits.SegmentThickness = 16
        Me.DLED_Weight.Font = New System.Drawing.Font("Tahoma", 19.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.DLED_Weight.ForeColor = System.Drawing.Color.Black
        Me.DLED_Weight.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.DLED_Weight.Location = New System.Drawing.Point(26, 26)
        Me.DLED_Weight.Name = "DLED_Weight"
        Me.DLED_Weight.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.DLED_Weight.Size = New System.Drawing.Size(546, 180)
        Me.DLED_Weight.TabIndex = 90
        Me.DLED_Weight.Text = "12345678"
        '
        'LbLUnit
        '
        Me.LbLUnit.BackColor = System.Drawing.Color.Black
        Me.LbLUnit.Font = New System.Drawing.Font("Tahoma", 48.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LbLUnit.ForeColor = System.Drawing.Color.GreenYellow
        Me.LbLUnit.Location = New System.Drawing.Point(576, 82)
        Me.LbLUnit.Name = "LbLUnit"
        Me.LbLUnit.Size = New System.Drawing.Size(206, 57)
        Me.LbLUnit.TabIndex = 91
        Me.LbLUnit.Text = "ton"
        Me.LbLUnit.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'LbLRS485
        '
        Me.LbLRS485.BackColor = System.Drawing.Color.Black
        Me.LbLRS485.Font = New System.Drawing.Font("Tahoma", 24.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LbLRS485.ForeColor = System.Drawing.Color.GreenYellow
        Me.LbLRS485.Location = New System.Drawing.Point(576, 26)
        Me.LbLRS485.Name = "LbLRS485"
        Me.LbLRS485.Size = New System.Drawing.Size(206, 55)
        Me.LbLRS485.TabIndex = 92
        Me.LbLRS485.Text = "RS485# 1"
        Me.LbLRS485.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'GrSN
        '
        Me.GrSN.Controls.Add(Me.LbLSN)
        Me.GrSN.Font = New System.Drawing.Font("Tahoma", 16.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.GrSN.Location = New System.Drawing.Point(26, 213)
        Me.GrSN.Name = "GrSN"
        Me.GrSN.Size = New System.Drawing.Size(193, 84)
        Me.GrSN.TabIndex = 93
        Me.GrSN.TabStop = False
        Me.GrSN.Text = "S/N"
        '
        'LbLSN
        '
        Me.LbLSN.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LbLSN.Font = New System.Drawing.Font("Tahoma", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.LbLSN.Location = New System.Drawing.Point(11, 32)
        Me.LbLSN.Name = "LbLSN"
        Me.LbLSN.Size = New System.Drawing.Size(170, 39)
        Me.LbLSN.TabIndex = 0
        Me.LbLSN.Text = "LCB-100001"
        Me.LbLSN.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'GrName
        '
        Me.GrName.Controls.Add(Me.LbLName)
        Me.GrName.Font = New System.Drawing.Font("Tahoma", 16.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.GrName.Location = New System.Drawing.Point(220, 213)
        Me.GrName.Name = "GrName"
        Me.GrName.Size = New System.Drawing.Size(217, 84)
        Me.GrName.TabIndex = 94
        Me.GrName.TabStop = False
        Me.GrName.Text = "Product ID"
        '
        'LbLName
        '
        Me.LbLName.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LbLName.Font = New System.Drawing.Font("Tahoma", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.LbLName.Location = New System.Drawing.Point(6, 32)
        Me.LbLName.Name = "LbLName"
        Me.LbLName.Size = New System.Drawing.Size(208, 52)
        Me.LbLName.TabIndex = 0
        Me.LbLName.Text = "LCB-100001"
        Me.LbLName.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'GrTemperature
        '
        Me.GrTemperature.Controls.Add(Me.LbLTemperature)
        Me.GrTemperature.Font = New System.Drawing.Font("Tahoma", 16.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.GrTemperature.Location = New System.Drawing.Point(440, 213)
        Me.GrTemperature.Name = "GrTemperature"
        Me.GrTemperature.Size = New System.Drawing.Size(133, 84)
        Me.GrTemperature.TabIndex = 95
        Me.GrTemperature.TabStop = False
        Me.GrTemperature.Text = "Temperature (°C)"
        '
        'LbLTemperature
        '
        Me.LbLTemperature.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LbLTemperature.Font = New System.Drawing.Font("Tahoma", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.LbLTemperature.Location = New System.Drawing.Point(6, 32)
        Me.LbLTemperature.Name = "LbLTemperature"
        Me.LbLTemperature.Size = New System.Drawing.Size(111, 39)
        Me.LbLTemperature.TabIndex = 0
        Me.LbLTemperature.Text = "24"
        Me.LbLTemperature.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'GrCycleCounter
        '
        Me.GrCycleCounter.BackColor = System.Drawing.Color.Black
        Me.GrCycleCounter.Controls.Add(Me.LbLCycleCounter)
        Me.GrCycleCounter.Font = New System.Drawing.Font("Tahoma", 16.2!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.GrCycleCounter.ForeColor = System.Drawing.Color.GreenYellow
        Me.GrCycleCounter.Location = New System.Drawing.Point(576, 141)
        Me.GrCycleCounter.Name = "GrCycleCounter"
        Me.GrCycleCounter.Size = New System.Drawing.Size(206, 64)
        Me.GrCycleCounter.TabIndex = 96
        Me.GrCycleCounter.TabStop = False
        Me.GrCycleCounter.Text = "Cycle Counter"
        '
        'LbLCycleCounter
        '
        Me.LbLCycleCounter.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LbLCycleCounter.Font = New System.Drawing.Font("Tahoma", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.LbLCycleCounter.Location = New System.Drawing.Point(2, 32)
        Me.LbLCycleCounter.Name = "LbLCycleCounter"
        Me.LbLCycleCounter.Size = New System.Drawing.Size(201, 39)
        Me.LbLCycleCounter.TabIndex = 0
        Me.LbLCycleCounter.Text = "0"
        Me.LbLCycleCounter.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btnShowAllBoards
        '
        Me.btnShowAllBoards.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnShowAllBoards.Location = New System.Drawing.Point(576, 212)
        Me.btnShowAllBoards.Name = "btnShowAllBoards"
        Me.btnShowAllBoards.Size = New System.Drawing.Size(205, 84)
        Me.btnShowAllBoards.TabIndex = 97
        Me.btnShowAllBoards.Text = "Show All Load Cells"
        '
        'GrDateTime
        '
        Me.GrDateTime.Controls.Add(Me.LbLDateTime)
        Me.GrDateTime.Font = New System.Drawing.Font("Tahoma", 16.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.GrDateTime.Location = New System.Drawing.Point(28, 304)
        Me.GrDateTime.Name = "GrDateTime"
        Me.GrDateTime.Size = New System.Drawing.Size(199, 51)
        Me.GrDateTime.TabIndex = 98
        Me.GrDateTime.TabStop = False
        Me.GrDateTime.Text = "Date/Time"
        Me.GrDateTime.Visible = False
        '
        'LbLDateTime
        '
        Me.LbLDateTime.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LbLDateTime.Font = New System.Drawing.Font("Tahoma", 16.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.LbLDateTime.Location = New System.Drawing.Point(19, 32)
        Me.LbLDateTime.Name = "LbLDateTime"
        Me.LbLDateTime.Size = New System.Drawing.Size(229, 26)
        Me.LbLDateTime.TabIndex = 0
        Me.LbLDateTime.Text = "DD-MM-YYYY HH:mm:SS"
        Me.LbLDateTime.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btnSave
        '
        Me.btnSave.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnSave.Location = New System.Drawing.Point(580, 302)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(110, 52)
        Me.btnSave.TabIndex = 99
        Me.btnSave.Text = "Save"
        '
        'btnClose
        '
        Me.btnClose.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnClose.Location = New System.Drawing.Point(695, 302)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(87, 52)
        Me.btnClose.TabIndex = 100
        Me.btnClose.Text = "Exit"
        '
        'LbLErrMessage
        '
        Me.LbLErrMessage.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LbLErrMessage.Font = New System.Drawing.Font("Tahoma", 16.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.LbLErrMessage.Location = New System.Drawing.Point(26, 381)
        Me.LbLErrMessage.Name = "LbLErrMessage"
        Me.LbLErrMessage.Size = New System.Drawing.Size(756, 26)
        Me.LbLErrMessage.TabIndex = 101
        Me.LbLErrMessage.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'GrTare
        '
        Me.GrTare.Controls.Add(Me.LightOnOff)
        Me.GrTare.Controls.Add(Me.btnTareOff)
        Me.GrTare.Controls.Add(Me.btnTareOn)
        Me.GrTare.Font = New System.Drawing.Font("Tahoma", 16.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.GrTare.Location = New System.Drawing.Point(354, 304)
        Me.GrTare.Name = "GrTare"
        Me.GrTare.Size = New System.Drawing.Size(216, 51)
        Me.GrTare.TabIndex = 102
        Me.GrTare.TabStop = False
        Me.GrTare.Text = "Tare ON/OFF"
        '
        'LightOnOff
        '
        Me.LightOnOff.Bevel.Style = CType(0, NineRays.Win.Widgets.BevelStyle)
        Me.LightOnOff.Location = New System.Drawing.Point(78, 19)
        Me.LightOnOff.Name = "LightOnOff"
        Me.LightOnOff.Size = New System.Drawing.Size(40, 41)
        Me.LightOnOff.TabIndex = 103
        '
        'btnTareOff
        '
        Me.btnTareOff.Location = New System.Drawing.Point(117, 19)
        Me.btnTareOff.Name = "btnTareOff"
        Me.btnTareOff.Size = New System.Drawing.Size(58, 40)
        Me.btnTareOff.TabIndex = 101
        Me.btnTareOff.Text = "OFF"
        '
        'btnTareOn
        '
        Me.btnTareOn.Location = New System.Drawing.Point(13, 19)
        Me.btnTareOn.Name = "btnTareOn"
        Me.btnTareOn.Size = New System.Drawing.Size(58, 40)
        Me.btnTareOn.TabIndex = 100
        Me.btnTareOn.Text = "ON"
        '
        'Timer
        '
        Me.Timer.Interval = 500
        '
        'GrVoltage_mvV
        '
        Me.GrVoltage_mvV.Controls.Add(Me.LbLVoltage_mvV)
        Me.GrVoltage_mvV.Font = New System.Drawing.Font("Tahoma", 16.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.GrVoltage_mvV.Location = New System.Drawing.Point(235, 304)
        Me.GrVoltage_mvV.Name = "GrVoltage_mvV"
        Me.GrVoltage_mvV.Size = New System.Drawing.Size(115, 51)
        Me.GrVoltage_mvV.TabIndex = 103
        Me.GrVoltage_mvV.TabStop = False
        Me.GrVoltage_mvV.Text = "Output (mV)"
        '
        'LbLVoltage_mvV
        '
        Me.LbLVoltage_mvV.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LbLVoltage_mvV.Font = New System.Drawing.Font("Tahoma", 16.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.LbLVoltage_mvV.Location = New System.Drawing.Point(6, 26)
        Me.LbLVoltage_mvV.Name = "LbLVoltage_mvV"
        Me.LbLVoltage_mvV.Size = New System.Drawing.Size(111, 26)
        Me.LbLVoltage_mvV.TabIndex = 0
        Me.LbLVoltage_mvV.Text = "N / A"
        Me.LbLVoltage_mvV.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'LbLTotalWgtN_A
        '
        Me.LbLTotalWgtN_A.BackColor = System.Drawing.Color.Black
        Me.LbLTotalWgtN_A.Cursor = System.Windows.Forms.Cursors.Hand
        Me.LbLTotalWgtN_A.Font = New System.Drawing.Font("Tahoma", 48.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LbLTotalWgtN_A.ForeColor = System.Drawing.Color.GreenYellow
        Me.LbLTotalWgtN_A.Location = New System.Drawing.Point(278, 166)
        Me.LbLTotalWgtN_A.Name = "LbLTotalWgtN_A"
        Me.LbLTotalWgtN_A.Size = New System.Drawing.Size(205, 57)
        Me.LbLTotalWgtN_A.TabIndex = 104
        Me.LbLTotalWgtN_A.Text = "N / A"
        Me.LbLTotalWgtN_A.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.LbLTotalWgtN_A.Visible = False
        '
        'LbLCounters
        '
        Me.LbLCounters.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LbLCounters.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.LbLCounters.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LbLCounters.Font = New System.Drawing.Font("Tahoma", 16.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.LbLCounters.Location = New System.Drawing.Point(26, 0)
        Me.LbLCounters.Name = "LbLCounters"
        Me.LbLCounters.Size = New System.Drawing.Size(746, 26)
        Me.LbLCounters.TabIndex = 105
        Me.LbLCounters.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.LbLCounters.Visible = False
        '
        'GrTesting
        '
        Me.GrTesting.Controls.Add(Me.LbLTesting)
        Me.GrTesting.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.GrTesting.Location = New System.Drawing.Point(26, 303)
        Me.GrTesting.Name = "GrTesting"
        Me.GrTesting.Size = New System.Drawing.Size(193, 51)
        Me.GrTesting.TabIndex = 106
        Me.GrTesting.TabStop = False
        Me.GrTesting.Text = "Testing"
        Me.GrTesting.Visible = False
        '
        'LbLTesting
        '
        Me.LbLTesting.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LbLTesting.Font = New System.Drawing.Font("Tahoma", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.LbLTesting.Location = New System.Drawing.Point(11, 22)
        Me.LbLTesting.Name = "LbLTesting"
        Me.LbLTesting.Size = New System.Drawing.Size(111, 26)
        Me.LbLTesting.TabIndex = 0
        Me.LbLTesting.Text = "LBLTesting"
        Me.LbLTesting.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'ELRELIO_BAT_RS485ADDR
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(17, 42)
        Me.ClientSize = New System.Drawing.Size(800, 415)
        Me.ControlBox = False
        Me.Controls.Add(Me.GrTesting)
        Me.Controls.Add(Me.LbLCounters)
        Me.Controls.Add(Me.LbLTotalWgtN_A)
        Me.Controls.Add(Me.GrVoltage_mvV)
        Me.Controls.Add(Me.GrTare)
        Me.Controls.Add(Me.LbLErrMessage)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.btnSave)
        Me.Controls.Add(Me.GrDateTime)
        Me.Controls.Add(Me.btnShowAllBoards)
        Me.Controls.Add(Me.GrCycleCounter)
        Me.Controls.Add(Me.GrTemperature)
        Me.Controls.Add(Me.GrName)
        Me.Controls.Add(Me.GrSN)
        Me.Controls.Add(Me.LbLRS485)
        Me.Controls.Add(Me.LbLUnit)
        Me.Controls.Add(Me.DLED_Weight)
        Me.Font = New System.Drawing.Font("Tahoma", 25.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Name = "ELRELIO_BAT_RS485ADDR"
        Me.Text = "ELRELIO_BAT_RS485ADDR"
        Me.GrSN.ResumeLayout(False)
        Me.GrName.ResumeLayout(False)
        Me.GrTemperature.ResumeLayout(False)
        Me.GrCycleCounter.ResumeLayout(False)
        Me.GrDateTime.ResumeLayout(False)
        Me.GrTare.ResumeLayout(False)
        Me.GrVoltage_mvV.ResumeLayout(False)
        Me.GrTesting.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents DLED_Weight As NineRays.Win.Widgets.DigitalLED
    Friend WithEvents LbLUnit As System.Windows.Forms.Label
    Friend WithEvents LbLRS485 As System.Windows.Forms.Label
    Friend WithEvents GrSN As System.Windows.Forms.GroupBox
    Friend WithEvents LbLSN As System.Windows.Forms.Label
    Friend WithEvents GrName As System.Windows.Forms.GroupBox
    Friend WithEvents GrTemperature As System.Windows.Forms.GroupBox
    Friend WithEvents LbLName As System.Windows.Forms.Label
    Friend WithEvents LbLTemperature As System.Windows.Forms.Label
    Friend WithEvents GrCycleCounter As System.Windows.Forms.GroupBox
    Friend WithEvents LbLCycleCounter As System.Windows.Forms.Label
    Friend WithEvents btnShowAllBoards As System.Windows.Forms.Button
    Friend WithEvents GrDateTime As System.Windows.Forms.GroupBox
    Friend WithEvents LbLDateTime As System.Windows.Forms.Label
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents LbLErrMessage As System.Windows.Forms.Label
    Friend WithEvents GrTare As System.Windows.Forms.GroupBox
    Friend WithEvents btnTareOn As System.Windows.Forms.Button
    Friend WithEvents btnTareOff As System.Windows.Forms.Button
    Friend WithEvents LightOnOff As NineRays.Win.Widgets.Light
    Friend WithEvents Timer As System.Windows.Forms.Timer
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents GrVoltage_mvV As System.Windows.Forms.GroupBox
    Friend WithEvents LbLVoltage_mvV As System.Windows.Forms.Label
    Friend WithEvents LbLTotalWgtN_A As System.Windows.Forms.Label
    Friend WithEvents GrTesting As GroupBox
    Friend WithEvents LbLTesting As Label
    Friend WithEvents LbLCounters As Label
End Class
