Partial Class frm_ELRELIO_BAT_BASIC_DISPLAY
    Inherits System.Windows.Forms.Form

    Friend WithEvents btnSaveAll As System.Windows.Forms.Button
    Friend WithEvents btnOk As System.Windows.Forms.Button
    Friend WithEvents LbLTotalBoards As System.Windows.Forms.Label
    Friend WithEvents LbLIterations As System.Windows.Forms.Label
    Friend WithEvents Ckbx_Base As System.Windows.Forms.CheckBox
    Friend WithEvents btnShowTotalWeght As System.Windows.Forms.Button
    Friend WithEvents btnShowNextGroup As System.Windows.Forms.Button
    Friend WithEvents LbLCurrentGroup As System.Windows.Forms.Label
    Friend WithEvents btnRefreshDateTime As System.Windows.Forms.Button
    Friend WithEvents txtStatus_base As System.Windows.Forms.TextBox
    Friend WithEvents btnRetry As System.Windows.Forms.Button
    Friend WithEvents ProgressBarSaveAll As System.Windows.Forms.ProgressBar
    Friend WithEvents TimerStartOK As System.Windows.Forms.Timer
    Friend WithEvents LbLOkCounter As System.Windows.Forms.Label
End Class
