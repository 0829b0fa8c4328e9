Partial Class FormStartCloudNessage
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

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

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents BtnStartCloud As Button
    Friend WithEvents LbLStartCloudMessage As Label
    Friend WithEvents TimerWelcome As Timer
    Friend WithEvents LbLSwitchTriggerMsg As Label
    Friend WithEvents LbLNextCloudMessage As Label
    Friend WithEvents BtnSkip As Button
    Friend WithEvents LbLCurrPort As Label
    Friend WithEvents BtnChangePort As Button

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormStartCloudNessage))
        Me.BtnStartCloud = New System.Windows.Forms.Button()
        Me.LbLStartCloudMessage = New System.Windows.Forms.Label()
        Me.TimerWelcome = New System.Windows.Forms.Timer(Me.components)
        Me.LbLSwitchTriggerMsg = New System.Windows.Forms.Label()
        Me.LbLNextCloudMessage = New System.Windows.Forms.Label()
        Me.BtnSkip = New System.Windows.Forms.Button()
        Me.LbLCurrPort = New System.Windows.Forms.Label()
        Me.BtnChangePort = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'BtnStartCloud
        '
        Me.BtnStartCloud.Font = New System.Drawing.Font("Tahoma", 13.8!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.BtnStartCloud.Location = New System.Drawing.Point(313, 409)
        Me.BtnStartCloud.Name = "BtnStartCloud"
        Me.BtnStartCloud.Size = New System.Drawing.Size(74, 35)
        Me.BtnStartCloud.TabIndex = 0
        Me.BtnStartCloud.Text = "Start"
        '
        'LbLStartCloudMessage
        '
        Me.LbLStartCloudMessage.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LbLStartCloudMessage.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.LbLStartCloudMessage.Font = New System.Drawing.Font("Tahoma", 16.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.LbLStartCloudMessage.Location = New System.Drawing.Point(13, 76)
        Me.LbLStartCloudMessage.Name = "LbLStartCloudMessage"
        Me.LbLStartCloudMessage.Size = New System.Drawing.Size(494, 305)
        Me.LbLStartCloudMessage.TabIndex = 1
        Me.LbLStartCloudMessage.Text = "LbLStartCloudMessage"
        Me.LbLStartCloudMessage.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'TimerWelcome
        '
        Me.TimerWelcome.Interval = 500
        '
        'LbLSwitchTriggerMsg
        '
        Me.LbLSwitchTriggerMsg.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LbLSwitchTriggerMsg.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.LbLSwitchTriggerMsg.Font = New System.Drawing.Font("Tahoma", 13.8!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.LbLSwitchTriggerMsg.Location = New System.Drawing.Point(13, 395)
        Me.LbLSwitchTriggerMsg.Name = "LbLSwitchTriggerMsg"
        Me.LbLSwitchTriggerMsg.Size = New System.Drawing.Size(254, 49)
        Me.LbLSwitchTriggerMsg.TabIndex = 2
        Me.LbLSwitchTriggerMsg.Text = "LbLSwitchTriggerMsg"
        Me.LbLSwitchTriggerMsg.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'LbLNextCloudMessage
        '
        Me.LbLNextCloudMessage.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LbLNextCloudMessage.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.LbLNextCloudMessage.Font = New System.Drawing.Font("Tahoma", 16.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.LbLNextCloudMessage.Location = New System.Drawing.Point(20, 305)
        Me.LbLNextCloudMessage.Name = "LbLNextCloudMessage"
        Me.LbLNextCloudMessage.Size = New System.Drawing.Size(493, 7)
        Me.LbLNextCloudMessage.TabIndex = 3
        Me.LbLNextCloudMessage.Text = "LbLNextCloudMessage"
        Me.LbLNextCloudMessage.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'BtnSkip
        '
        Me.BtnSkip.Font = New System.Drawing.Font("Tahoma", 13.8!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.BtnSkip.Location = New System.Drawing.Point(420, 409)
        Me.BtnSkip.Name = "BtnSkip"
        Me.BtnSkip.Size = New System.Drawing.Size(73, 35)
        Me.BtnSkip.TabIndex = 4
        Me.BtnSkip.Text = "Skip"
        '
        'LbLCurrPort
        '
        Me.LbLCurrPort.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LbLCurrPort.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.LbLCurrPort.Font = New System.Drawing.Font("Tahoma", 13.8!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.LbLCurrPort.Location = New System.Drawing.Point(16, 20)
        Me.LbLCurrPort.Name = "LbLCurrPort"
        Me.LbLCurrPort.Size = New System.Drawing.Size(286, 39)
        Me.LbLCurrPort.TabIndex = 6
        Me.LbLCurrPort.Text = "LbLCurrPort"
        Me.LbLCurrPort.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'BtnChangePort
        '
        Me.BtnChangePort.Font = New System.Drawing.Font("Tahoma", 13.8!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.BtnChangePort.Location = New System.Drawing.Point(313, 28)
        Me.BtnChangePort.Name = "BtnChangePort"
        Me.BtnChangePort.Size = New System.Drawing.Size(187, 34)
        Me.BtnChangePort.TabIndex = 5
        Me.BtnChangePort.Text = "ChangePort"
        Me.BtnChangePort.Visible = False
        '
        'FormStartCloudNessage
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(630, 517)
        Me.Controls.Add(Me.LbLCurrPort)
        Me.Controls.Add(Me.BtnChangePort)
        Me.Controls.Add(Me.BtnSkip)
        Me.Controls.Add(Me.LbLSwitchTriggerMsg)
        Me.Controls.Add(Me.LbLStartCloudMessage)
        Me.Controls.Add(Me.BtnStartCloud)
        Me.Controls.Add(Me.LbLNextCloudMessage)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "FormStartCloudNessage"
        Me.Text = "FormStartCloudNessage"
        Me.ResumeLayout(False)

    End Sub
End Class
