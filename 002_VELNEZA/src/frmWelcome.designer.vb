<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmWelcome
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)


    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Friend WithEvents LbLWelcome As System.Windows.Forms.Label
    Friend WithEvents LbLAutoSize0 As System.Windows.Forms.Label
    Friend WithEvents LbLAutosize As System.Windows.Forms.Label
    Friend WithEvents LbLCalib As System.Windows.Forms.Label
    Friend WithEvents LBLFoot As System.Windows.Forms.Label
    Friend WithEvents LbL_ELRELIO_WIM As System.Windows.Forms.Label
    Friend WithEvents LbLWelcomTo As System.Windows.Forms.Label
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmWelcome))
        Me.LbLWelcome = New System.Windows.Forms.Label()
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
        Me.LbLAutoSize0 = New System.Windows.Forms.Label()
        Me.LbLAutosize = New System.Windows.Forms.Label()
        Me.LbLCalib = New System.Windows.Forms.Label()
        Me.LBLFoot = New System.Windows.Forms.Label()
        Me.LbL_ELRELIO_WIM = New System.Windows.Forms.Label()
        Me.LbLWelcomTo = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'LbLWelcome
        '
        Me.LbLWelcome.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LbLWelcome.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.LbLWelcome.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.LbLWelcome.ForeColor = System.Drawing.Color.Silver
        Me.LbLWelcome.Location = New System.Drawing.Point(17, 32)
        Me.LbLWelcome.Name = "LbLWelcome"
        Me.LbLWelcome.Size = New System.Drawing.Size(585, 149)
        Me.LbLWelcome.TabIndex = 0
        Me.LbLWelcome.Text = "Welcome to ELRELIO-WIM-CALIBRATION"
        Me.LbLWelcome.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.LbLWelcome.Visible = False
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ProgressBar1.Location = New System.Drawing.Point(24, 209)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(568, 20)
        Me.ProgressBar1.TabIndex = 1
        Me.ProgressBar1.Visible = False
        '
        'LbLAutoSize0
        '
        Me.LbLAutoSize0.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LbLAutoSize0.AutoSize = True
        Me.LbLAutoSize0.BackColor = System.Drawing.Color.White
        Me.LbLAutoSize0.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.LbLAutoSize0.ForeColor = System.Drawing.Color.Silver
        Me.LbLAutoSize0.Location = New System.Drawing.Point(7, 35)
        Me.LbLAutoSize0.Name = "LbLAutoSize0"
        Me.LbLAutoSize0.Size = New System.Drawing.Size(622, 25)
        Me.LbLAutoSize0.TabIndex = 5
        Me.LbLAutoSize0.Text = "* The current calibration (= the calibration that  resides on"
        Me.LbLAutoSize0.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.LbLAutoSize0.Visible = False
        '
        'LbLAutosize
        '
        Me.LbLAutosize.AutoSize = True
        Me.LbLAutosize.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.LbLAutosize.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.LbLAutosize.Location = New System.Drawing.Point(53, 153)
        Me.LbLAutosize.Name = "LbLAutosize"
        Me.LbLAutosize.Size = New System.Drawing.Size(80, 20)
        Me.LbLAutosize.TabIndex = 6
        Me.LbLAutosize.Text = "Autoaize"
        Me.LbLAutosize.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.LbLAutosize.Visible = False
        '
        'LbLCalib
        '
        Me.LbLCalib.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.LbLCalib.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.LbLCalib.Location = New System.Drawing.Point(167, 153)
        Me.LbLCalib.Name = "LbLCalib"
        Me.LbLCalib.Size = New System.Drawing.Size(104, 23)
        Me.LbLCalib.TabIndex = 9
        Me.LbLCalib.Tag = "LBL"
        Me.LbLCalib.Text = "Label3"
        Me.LbLCalib.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'LBLFoot
        '
        Me.LBLFoot.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.LBLFoot.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.LBLFoot.Location = New System.Drawing.Point(287, 153)
        Me.LBLFoot.Name = "LBLFoot"
        Me.LBLFoot.Size = New System.Drawing.Size(104, 24)
        Me.LBLFoot.TabIndex = 10
        Me.LBLFoot.Tag = "LBLFoot"
        Me.LBLFoot.Text = "LbLFoot"
        Me.LBLFoot.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'LbL_ELRELIO_WIM
        '
        Me.LbL_ELRELIO_WIM.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.LbL_ELRELIO_WIM.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.LbL_ELRELIO_WIM.Location = New System.Drawing.Point(347, 14)
        Me.LbL_ELRELIO_WIM.Name = "LbL_ELRELIO_WIM"
        Me.LbL_ELRELIO_WIM.Size = New System.Drawing.Size(40, 15)
        Me.LbL_ELRELIO_WIM.TabIndex = 8
        Me.LbL_ELRELIO_WIM.Tag = "LBL"
        Me.LbL_ELRELIO_WIM.Text = "Label2"
        Me.LbL_ELRELIO_WIM.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'LbLWelcomTo
        '
        Me.LbLWelcomTo.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.LbLWelcomTo.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.LbLWelcomTo.Location = New System.Drawing.Point(100, 7)
        Me.LbLWelcomTo.Name = "LbLWelcomTo"
        Me.LbLWelcomTo.Size = New System.Drawing.Size(40, 16)
        Me.LbLWelcomTo.TabIndex = 7
        Me.LbLWelcomTo.Tag = "LBL"
        Me.LbLWelcomTo.Text = "Label1"
        Me.LbLWelcomTo.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'frmWelcome
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(618, 237)
        Me.Controls.Add(Me.LBLFoot)
        Me.Controls.Add(Me.LbLCalib)
        Me.Controls.Add(Me.LbL_ELRELIO_WIM)
        Me.Controls.Add(Me.LbLWelcomTo)
        Me.Controls.Add(Me.LbLAutosize)
        Me.Controls.Add(Me.LbLAutoSize0)
        Me.Controls.Add(Me.ProgressBar1)
        Me.Controls.Add(Me.LbLWelcome)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "frmWelcome"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Welcome to ELRELIO-WIM-CALIBRATION"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
