<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmInitELRELIOPort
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

    Friend WithEvents MenuSelectBaudRate As System.Windows.Forms.MenuItem
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents btnUserAction As System.Windows.Forms.Button
    Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Friend WithEvents chkRememberPort As System.Windows.Forms.CheckBox
    Friend WithEvents LbLRelama As System.Windows.Forms.Label
    Friend WithEvents chkManualPortSelection As System.Windows.Forms.CheckBox
    Friend WithEvents btnStart As System.Windows.Forms.Button
    Friend WithEvents LbLMsg As System.Windows.Forms.Label
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.Port_LIST = New System.Windows.Forms.ListBox()
        Me.btnUserAction = New System.Windows.Forms.Button()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.chkRememberPort = New System.Windows.Forms.CheckBox()
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
        Me.LbLRelama = New System.Windows.Forms.Label()
        Me.chkManualPortSelection = New System.Windows.Forms.CheckBox()
        Me.btnStart = New System.Windows.Forms.Button()
        Me.LbLMsg = New System.Windows.Forms.Label()
        Me.MenuBaudRate = New System.Windows.Forms.MenuItem()
        Me.MenuSelectBaudRate = New System.Windows.Forms.MenuItem()
        Me.MenuBR19200 = New System.Windows.Forms.MenuItem()
        Me.MainMenu = New System.Windows.Forms.MainMenu(Me.components)
        Me.MenuExit = New System.Windows.Forms.MenuItem()
        Me.MenuTools = New System.Windows.Forms.MenuItem()
        Me.MenuBR28800 = New System.Windows.Forms.MenuItem()
        Me.MenuBR38400 = New System.Windows.Forms.MenuItem()
        Me.MenuBR57600 = New System.Windows.Forms.MenuItem()
        Me.MenuBR115200 = New System.Windows.Forms.MenuItem()
        Me.ChkFast_Start_Selected_Port = New System.Windows.Forms.CheckBox()
        Me.SuspendLayout()
        '
        'Port_LIST
        '
        Me.Port_LIST.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Port_LIST.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.Port_LIST.HorizontalExtent = 320
        Me.Port_LIST.HorizontalScrollbar = True
        Me.Port_LIST.ItemHeight = 16
        Me.Port_LIST.Location = New System.Drawing.Point(32, 11)
        Me.Port_LIST.Name = "Port_LIST"
        Me.Port_LIST.ScrollAlwaysVisible = True
        Me.Port_LIST.Size = New System.Drawing.Size(391, 148)
        Me.Port_LIST.TabIndex = 2
        '
        'btnUserAction
        '
        Me.btnUserAction.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.btnUserAction.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.btnUserAction.Location = New System.Drawing.Point(36, 219)
        Me.btnUserAction.Name = "btnUserAction"
        Me.btnUserAction.Size = New System.Drawing.Size(223, 32)
        Me.btnUserAction.TabIndex = 12
        Me.btnUserAction.Text = "btnUserAction"
        '
        'Timer1
        '
        Me.Timer1.Enabled = True
        Me.Timer1.Interval = 200
        '
        'chkRememberPort
        '
        Me.chkRememberPort.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.chkRememberPort.Checked = True
        Me.chkRememberPort.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkRememberPort.Location = New System.Drawing.Point(51, 267)
        Me.chkRememberPort.Name = "chkRememberPort"
        Me.chkRememberPort.Size = New System.Drawing.Size(111, 16)
        Me.chkRememberPort.TabIndex = 14
        Me.chkRememberPort.Text = "Remember Port"
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.ProgressBar1.Location = New System.Drawing.Point(50, 296)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(356, 16)
        Me.ProgressBar1.TabIndex = 103
        '
        'LbLRelama
        '
        Me.LbLRelama.BackColor = System.Drawing.SystemColors.Control
        Me.LbLRelama.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.LbLRelama.Location = New System.Drawing.Point(36, 14)
        Me.LbLRelama.Name = "LbLRelama"
        Me.LbLRelama.Size = New System.Drawing.Size(315, 174)
        Me.LbLRelama.TabIndex = 104
        Me.LbLRelama.Text = "Made in VELLENO"
        Me.LbLRelama.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'chkManualPortSelection
        '
        Me.chkManualPortSelection.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.chkManualPortSelection.Location = New System.Drawing.Point(296, 267)
        Me.chkManualPortSelection.Name = "chkManualPortSelection"
        Me.chkManualPortSelection.Size = New System.Drawing.Size(136, 16)
        Me.chkManualPortSelection.TabIndex = 105
        Me.chkManualPortSelection.Text = "Manual Port Selection"
        '
        'btnStart
        '
        Me.btnStart.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.btnStart.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.btnStart.Location = New System.Drawing.Point(36, 134)
        Me.btnStart.Name = "btnStart"
        Me.btnStart.Size = New System.Drawing.Size(223, 32)
        Me.btnStart.TabIndex = 106
        Me.btnStart.Text = "Start"
        Me.btnStart.Visible = False
        '
        'LbLMsg
        '
        Me.LbLMsg.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.LbLMsg.BackColor = System.Drawing.SystemColors.Control
        Me.LbLMsg.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.LbLMsg.Location = New System.Drawing.Point(29, 139)
        Me.LbLMsg.Name = "LbLMsg"
        Me.LbLMsg.Size = New System.Drawing.Size(407, 74)
        Me.LbLMsg.TabIndex = 109
        Me.LbLMsg.Text = "Msg"
        Me.LbLMsg.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'MenuBaudRate
        '
        Me.MenuBaudRate.Index = -1
        Me.MenuBaudRate.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuSelectBaudRate})
        Me.MenuBaudRate.Text = "Baud Rate"
        '
        'MenuSelectBaudRate
        '
        Me.MenuSelectBaudRate.Index = 0
        Me.MenuSelectBaudRate.Text = " &Baud Rate for SCI port"
        '
        'MenuBR19200
        '
        Me.MenuBR19200.Index = 0
        Me.MenuBR19200.Text = "19200"
        '
        'MainMenu
        '
        Me.MainMenu.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuExit, Me.MenuTools})
        '
        'MenuExit
        '
        Me.MenuExit.Index = 0
        Me.MenuExit.Text = "&Exit"
        '
        'MenuTools
        '
        Me.MenuTools.Index = 1
        Me.MenuTools.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuBR19200, Me.MenuBR28800, Me.MenuBR38400, Me.MenuBR57600, Me.MenuBR115200})
        Me.MenuTools.Text = "&Baud Rate"
        '
        'MenuBR28800
        '
        Me.MenuBR28800.Index = 1
        Me.MenuBR28800.Text = "28800"
        '
        'MenuBR38400
        '
        Me.MenuBR38400.Index = 2
        Me.MenuBR38400.Text = "38400"
        '
        'MenuBR57600
        '
        Me.MenuBR57600.Index = 3
        Me.MenuBR57600.Text = "57600"
        '
        'MenuBR115200
        '
        Me.MenuBR115200.Index = 4
        Me.MenuBR115200.Text = "115200"
        '
        'ChkFast_Start_Selected_Port
        '
        Me.ChkFast_Start_Selected_Port.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.ChkFast_Start_Selected_Port.Checked = True
        Me.ChkFast_Start_Selected_Port.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ChkFast_Start_Selected_Port.Location = New System.Drawing.Point(296, 236)
        Me.ChkFast_Start_Selected_Port.Name = "ChkFast_Start_Selected_Port"
        Me.ChkFast_Start_Selected_Port.Size = New System.Drawing.Size(164, 16)
        Me.ChkFast_Start_Selected_Port.TabIndex = 111
        Me.ChkFast_Start_Selected_Port.Text = "Fast Start Selected Port"
        '
        'frmInitELRELIOPort
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(474, 326)
        Me.Controls.Add(Me.ChkFast_Start_Selected_Port)
        Me.Controls.Add(Me.chkRememberPort)
        Me.Controls.Add(Me.btnStart)
        Me.Controls.Add(Me.chkManualPortSelection)
        Me.Controls.Add(Me.ProgressBar1)
        Me.Controls.Add(Me.btnUserAction)
        Me.Controls.Add(Me.Port_LIST)
        Me.Controls.Add(Me.LbLRelama)
        Me.Controls.Add(Me.LbLMsg)
        Me.MaximizeBox = False
        Me.Menu = Me.MainMenu
        Me.Name = "frmInitELRELIOPort"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Port Selection"
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents Port_LIST As System.Windows.Forms.ListBox
    Friend WithEvents MenuBaudRate As System.Windows.Forms.MenuItem
    Friend WithEvents MenuBR19200 As System.Windows.Forms.MenuItem
    Friend WithEvents MainMenu As System.Windows.Forms.MainMenu
    Friend WithEvents MenuExit As System.Windows.Forms.MenuItem
    Friend WithEvents MenuTools As System.Windows.Forms.MenuItem
    Friend WithEvents MenuBR28800 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuBR38400 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuBR57600 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuBR115200 As System.Windows.Forms.MenuItem
    Friend WithEvents ChkFast_Start_Selected_Port As System.Windows.Forms.CheckBox
End Class
