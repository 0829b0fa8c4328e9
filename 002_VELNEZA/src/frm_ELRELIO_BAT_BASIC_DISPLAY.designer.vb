Partial Class frm_ELRELIO_BAT_BASIC_DISPLAY
    Inherits System.Windows.Forms.Form

    Friend selected_loadCell As Integer = -1
    Dim LastDownloadSaved As String = ""
    Dim FolderSelectedByUser As String = ""
    Dim saveFolderName As String = GlobalConsts.DefaultBasicDisplayDataFolder
    Friend ProductID As String = ""
    Dim saveFolderNameForTest As String = "..\ELRELIO-BAT-BASIC-TEST-DATA\"
    Dim SelectedDataLoggerFileName As String = ""
    Dim GroupCounter As Integer = 0
    Dim GroupSize As Integer = 0
    Dim iFlag_ShowTotalWeight As Integer = 0
    Dim TotalBoards As Integer = 64
    Dim bFlag_ShowNextGroup As Boolean = False
    Dim GrBoardParams_Int(64) As Integer
    Dim GrBoardParams_Arr(64) As GroupBox
    Dim txtRS485_Arr(64) As TextBox
    Dim txtStatus_Arr(64) As TextBox
    Dim txtSN_Arr(64) As TextBox
    Dim txtName_Arr(64) As TextBox
    Dim txtWeight_Arr2(64) As TextBox
    Dim txtTemp_Arr(64) As TextBox
    Dim btnSave_Arr(64) As Button
    Dim Chckbox_Arr(64) As CheckBox
    Friend Unit_Arr(64) As String
    Dim Flag_TheSameWgtUnit As Boolean = False
    Dim Resolution_Arr(64) As String
    Dim Resolution_Format_Arr(64) As String
    Dim Flag_TheSameResolution_Format As Boolean = False
    Friend Versions_Arr(64) As String
    Dim ErrVersion_Arr(64) As Integer
    Dim ErrWeight_Arr(64) As Integer
    Dim ErrTemp_Arr(64) As Integer
    Dim WeightCounter_Arr(64) As Integer
    Dim TareStatus_Arr(64) As Integer
    Dim TotalWeightCounter_Arr(64) As Integer
    Dim Ignore_Arr(64) As Boolean
    Dim ReadTemperatureAfterX_wgtReadings As Integer = 2
    Dim Flag_AutoExit_From_Mode As Boolean = False
    Dim MenuItem642(64) As MenuItem
    Dim Board_isBuzy_by_another_Application As Boolean = False
    Dim TimeoutCounter2 As Integer = 0
    Dim iCard_version_EX As Integer = 0
    Dim adc_filtered As Integer = 0
    Dim adc_filtered_previous As Integer = 0
    Dim samples(10) As Integer
    Dim youngest_index As Integer = 0
    Dim oldest_index As Integer = 1
    Dim WGT_samples(10) As Single
    Dim Wgt_youngest_index As Integer = 0
    Dim At_least_1_calib_param_changed_Flag As Boolean = False
    Dim VirtTimerInterval As Integer = 25
    Dim cGraph_Max_Limit_Exceeded_Flag As Boolean = False
    Dim cGraph_Min_Limit_Exceeded_Flag As Boolean = False
    Dim MinTemp As String = CStr(-8388608)
    Dim MaxTemp As String = CStr(8388608)
    Dim CurToolTipText_FlagUp As Boolean = False
    Dim Virtual_counter As Long = 0
    Dim b_LoadCell_mV_V_Flag As Boolean = False
    Dim b_Unit_Flag As Boolean = False
    Dim b_TotalLoadCellCapacity_Flag As Boolean = False
    Dim b_MaximumLoad_Flag As Boolean = False
    Dim b_Resolution_Flag As Boolean = False
    Dim b_Zero_A2D_Flag As Boolean = False
    Dim b_Gain_Flag As Boolean = False
    Dim CurBackColor As Color = Color.White
    Dim iZeroA2D_new As Integer = 9999999
    Dim Weight_defined_flag As Boolean = False
    Dim Max_A2D As Long = -99999999
    Dim Min_A2D As Long = 99999999
    Dim Max2_A2D As Long = -99999999
    Dim Min2_A2D As Long = 99999999
    Dim Zero_A2D_Flag As Boolean = False
    Dim Zero_SkipTrue_NextFalse_Flag As Boolean = False
    Dim Weight_SkipTrue_NextFalse_Flag As Boolean = False
    Dim Weight_SkipTrue_NextFalse_Flag2 As Boolean = False
    Dim End_Reading_Flag As Boolean = False
    Dim Activated_form_Flag As Boolean = False
    Dim m_IsELRELIOFound As Boolean = False
    Dim m_ELRELIOPort As Integer = 0
    Dim cMaxNumberOfPorts As Integer = 255
    Dim RealMaxNumberOfPorts As Integer = 255
    Dim Serial_Number(255) As String
    Dim PortType As String = "COM"
    Dim CommunicationStatus As Boolean = False
    Dim oldtxtWeigh As String = ""
    Dim toolTip1 As New ToolTip()
    Dim toolTip_Big As New ToolTip()
    Dim MaxFactor As Double = Convert.ToDouble(1.2636185E-06F)
    Dim CurStep As Integer = 1
    Dim Flag_Ready As Boolean = False
    Dim iLoopCounter As Long = 0
    Dim lLoop_Counter As Long = 0
    Dim lW_Wgt_Counter As Long = 0
    Dim lR_Wgt_Counter As Long = 0
    Dim lLoops_Wgt_Limit As Long = 0
    Dim Rest_Wgt_Counter As Long = 0
    Dim Flag_Simulate_OverflowWgt As Boolean = False
    Dim lW_A2D_Counter As Long = 0
    Dim lR_A2D_Counter As Long = 0
    Dim lLoops_A2D_Limit As Long = 0
    Dim Rest_A2D_Counter As Long = 0
    Dim lW_Temper_Counter As Long = 0
    Dim lR_Temper_Counter As Long = 0
    Dim lLoops_Temper_Limit As Long = 0
    Dim Rest_Temper_Counter As Long = 0
    Dim sShow_All_CountersFile As String = "Show_All_Counters.txt"
    Dim sLast_All_CountersFile As String = "Last_All_Counters.txt"
    Dim Flag_show_AllWeightsCounter2 As Boolean = False
    Friend Status_Suspend_Current As Integer = 0
    Dim iLoopCounterSaveTestLimit As Long = 100
    Dim Flag_CTRL_O As Boolean = False
    Dim Error_MessageCounter As Integer = 1
    Dim Error_MessageName As String = ""
    Dim Flag_ShowCurrBoardTime As Boolean = False
    Dim Flag_Set_CurrBoardTime As Boolean = False
    Dim sUnitWgt As String = "Kg"
    Dim Start_YearMMDD As Integer = 0
    Dim Start_HHmmSS As Integer = 0
    Dim End_YearMMDD As Integer = 0
    Dim End_HHmmSS As Integer = 0
    Dim TimeInterval As Integer = 0
    Dim Flag_Do_selectFileName As Boolean = False
    Dim LastSender As Object = Nothing
    Dim selectedBoard As Integer = 0
    Dim LastSaveDateTime As String = ""
    Dim PrevBoardIndex As Integer = 0
    Dim CurrBoardIndex As Integer = 0
    Dim GeneralMode_Counter As Integer = 0
    Dim Flag_selected_Board As Boolean = False
    Dim Flag__Temperature_Errors As Boolean = False
    Dim Flag__Wgt_Errors As Boolean = False
    Dim Flag__Version_Errors As Boolean = False
    Dim Flag_show_btnRefreshBoardDateTime As Boolean = False
    Dim StartBoardDateTime As Integer = 0
    Dim StartShowRefreshedDateTime As Integer = 0
    Dim sTotal_Of_X_Loadcells As String = "Total_of_XXXXX_Loadcell(s)_"
    Dim sAll_Of_X_Loadcells2 As String = "All_XXXXX_Loadcell(s)_"
    Dim mLastFullFileNameBDdata As String = ""
    Dim DeltaValue As Integer = 10
    Dim Start_ShowPathSavedData As String = CStr(0)
    Dim g_saveFilePath As String = ""
    Dim lblErrMessage_StartLeft As Integer = 10
    Friend StartOK_counter As Integer = ciStartOK_counter
    Dim Flag_Simulate_LastWgtError As Boolean = False
    Dim Simulate_LastWgtError As String = ""
    Dim Flag_never_show_readingWgt_is_not_theSame As Boolean = False

    Public Sub New()
        InitializeComponent()
    End Sub

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If components IsNot Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents GrCurrentReading As System.Windows.Forms.GroupBox
    Friend WithEvents LbLUnitWgt As System.Windows.Forms.Label
    Friend WithEvents LbLA2DPoints As System.Windows.Forms.Label
    Friend WithEvents LbLWeight_C As System.Windows.Forms.Label
    Friend WithEvents LbLWeight As System.Windows.Forms.Label
    Friend WithEvents DLED_Weight As NineRays.Win.Widgets.DigitalLED
    Friend WithEvents DLED_A2D As NineRays.Win.Widgets.DigitalLED
    Friend WithEvents txtStatus As System.Windows.Forms.TextBox
    Friend WithEvents clstPorts As System.Windows.Forms.CheckedListBox
    Friend WithEvents SerialPort2 As System.IO.Ports.SerialPort
    Friend WithEvents LbLStability As System.Windows.Forms.Label
    Friend WithEvents LBLWork As System.Windows.Forms.Label
    Friend WithEvents LbLStabilityComments As System.Windows.Forms.Label
    Friend WithEvents txtA2D_Fast As System.Windows.Forms.TextBox
    Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Friend WithEvents GrPortName As System.Windows.Forms.GroupBox
    Public WithEvents LbLShortPortName As System.Windows.Forms.Label
    Friend WithEvents LbLAutoSize As System.Windows.Forms.Label
    Friend WithEvents GrBaudrate As System.Windows.Forms.GroupBox
    Public WithEvents LbLBaudRate As System.Windows.Forms.Label
    Friend WithEvents btnSuspendResume As System.Windows.Forms.Button
    Friend WithEvents CMenuItem1 As MenuItem
    Friend WithEvents CM_Lang As MenuItem
    Friend WithEvents lblErrMessage As Label
    Public WithEvents txtWork As TextBox
    Friend WithEvents TimerMainLoop As Timer
    Friend WithEvents ComboBox2 As ComboBox
    Friend WithEvents BtnClose As Button
    Friend WithEvents Label2 As Label
    Friend WithEvents Label1 As Label
    Friend WithEvents RichTextBox2 As RichTextBox
    Friend WithEvents RichTextBox1 As RichTextBox
    Friend WithEvents ComboBox1 As ComboBox
    Friend WithEvents BtnWrite As Button
    Friend WithEvents BtnInit As Button
    Friend WithEvents BtnSelectAnotherPort As Button
    Friend WithEvents TimerAfterRetry As Timer
    Friend WithEvents TimerParkenson As Timer
    Friend WithEvents btnSaveToBoard As Button
    Friend WithEvents GrCurrntBoardsDateTime As GroupBox
    Friend WithEvents LbLCurrentBoardDateTime As Label
    Friend WithEvents LbLCurrntPC_DateTime As Label
    Friend WithEvents btnSetCurrentDateTime As Button
    Friend WithEvents txtRS485_base As TextBox
    Friend WithEvents txtName_base As TextBox
    Friend WithEvents txtWeight_base As TextBox
    Friend WithEvents txtTemp_base As TextBox
    Friend WithEvents txtSN_base As TextBox
    Friend WithEvents GrBoardParams_base As GroupBox
    Friend WithEvents btnSave_base As Button
End Class
