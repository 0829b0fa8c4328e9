' Declares the state of a Windows Forms window and contains only constants and fields, with no
' methods. The constants fix load limits, analog-to-digital count ranges, buffer lengths, suspend
' status codes and column formats for text output. Fields keep current calibration values next to
' _old and _new copies, so one value can be compared with another or restored after an edit. Dim
' fields are private to the class, while Friend members can also be read and written by other code
' in the same assembly.
Imports Microsoft.Win32
Imports NineRays
Imports System.IO.Ports
Imports System.ComponentModel
Imports System.Threading
Imports NineRays.Win.Widgets


Partial Public Class frm_ELRELIO_BAT_BASIC_DISPLAY
    Inherits System.Windows.Forms.Form

#Region "Basic Fields"

    ''' <summary>
    ''' Constants are implicitly Shared, so code elsewhere in the assembly can read this 8 without
    ''' holding a form instance.
    ''' </summary>
    Friend Const GroupSizeMax As Integer = 8


    Dim fStarWelcomeWidth As Single
    Dim fStarWelcomeHeight As Single
    Dim Color_Data_Changed As System.Drawing.Color

    Dim Flag_ReadError2 As Boolean

    ''' <summary>
    ''' Holds line feed, carriage return, slash, backslash, double quote, comma, angle brackets,
    ''' pipe, colon, asterisk and question mark, with spaces between them. Chr(34) supplies the
    ''' double quote.
    ''' </summary>
    Private Const csInvalidChars4FileName As String = Chr(10) + Chr(13) + " /  \  " + Chr(34) + "  ,  >  <  |  :  *  ?"

    Dim LbLWork2_is_Visible_Start_time As Integer

    Dim PrevLbLNext_Text As String
    Dim Port_Stop_Flag As Boolean
    Dim Port_Cont_Flag As Boolean
    Dim ValidLibName As String

#End Region


    Dim txtMaximumLoad_BackColor As System.Drawing.Color

    Dim Virtual_Weight As Single


    Dim fCard_version As Single

    Dim Save_SerialNumber_Flag As Boolean
    Dim Save_CalibrationNumber_Flag As Boolean

    Dim Old_txtCalib_Name_text As String
    Dim New_txtCalib_Name_text As String
    Dim Next_txtCalib_Name_text As String

    Dim Stability_Flag As Boolean
    Dim fNew_Date_calib As Single
    Dim fNew_Time_calib As Single
    Dim csCard_Not_Calibrated As String

    Const cELRELIO_Calib_Config_txt As String = "ELRELIO-Calib-Config.txt"
    'Change Zero balance weight + number of paterns + maximum load(Capacity)
    Const cMaxLoadApplied As Single = 150000
    ''' <summary>
    ''' Each full-scale limit sits just above its applied-load counterpart: 160000 against 150000 at
    ''' the top, and 4 against 3 at the bottom.
    ''' </summary>
    Const cMaxFullLoadCell As Single = 160000
    Const cMinLoadApplied As Single = 3
    Const cMinFullLoadCell As Single = 4

    Const A2D_buffer_size As Integer = 10
    Const Show_frequency As Integer = 5

    ''' <summary>
    ''' Roughly 45 percent of Delta_A2D_MaxLoad_Efficiancy, because 16777216 times 0.45 is
    ''' 7549747.2.
    ''' </summary>
    Const Delta_A2D_MaxLoad As Integer = 7549747
    ''' <summary>
    ''' 16777216 equals 2 to the 24th power.
    ''' </summary>
    Const Delta_A2D_MaxLoad_Efficiancy As Integer = 16777216
    Const Waiting_proc_Wgt_A2D2 As Single = 0.3
    Const cDeltaExpected_Wgt_Proc2 As Single = 0.3
    ''' <summary>
    ''' A symmetric window of plus or minus 7000000 counts. It is narrower than half of 16777216,
    ''' which is 8388608.
    ''' </summary>
    Const cMin_Zero_A2D As Integer = -7000000
    Const cMax_Zero_A2D As Integer = 7000000


    Const WGT_buffer_size As Integer = 10

    Dim WGT_SUM_samples As Single

    Dim Protocoll_String As String

    Dim Protocoll_Step1_Flag As Boolean
    Dim Control_I2 As Boolean
    Dim Control_S As Boolean


    Dim Timer_counter As Integer
    Dim MaxProgrBar As Integer

    Dim iE_X As Integer
    Dim iE_X_wgt As Integer
    Dim iE_X1 As Integer
    Dim iE_X2 As Integer
    Dim iE_X3 As Integer
    Dim iE_X4 As Integer

    Dim fE_X1 As Single
    Dim fE_X2 As Single
    Dim fE_X3 As Single
    Dim fE_X4 As Single

    Dim DLED_A2D_Width_0_5 As Single

    Dim VirtStartTime As Integer

    Dim NewResolution_Index As Integer
    Dim OldCBX_Text_mV_V As String
    Dim OldCBX_Text_Unit As String
    Dim OldCBX_Text_Resol_ind As String

    Dim Activated_form_End_Flag As Boolean

    Dim Overflow_Flag As Boolean
    Dim Overflow_Zero_Flag As Boolean
    ''' <summary>
    ''' Friend, so code elsewhere in the same assembly can set or read this flag directly on the
    ''' form instance.
    ''' </summary>
    Friend Overflow_Sample_Weight_Flag As Boolean
    Dim fCurLoadCellmV_V As Single
    Dim sCur_Unit As String
    Dim fResponse As Single
    Dim fCurLoadCellsCapacity As Single
    Dim fCurMaximumLoad As Single
    Dim Last As Object
    Dim fCurResolution As Single
    Dim sCur_Calib_Name_old As String
    Dim fcbxCurLoadCellmV_V_old As Single
    Dim ftxtCurLoadCellmV_V_old As Single
    ''' <summary>
    ''' The _new values are Friend so other code in the assembly can fill them in. The matching _old
    ''' fields are private, so only this class can read or reset them.
    ''' </summary>
    Friend fcbxCurLoadCellmV_V_new As Single
    Friend ftxtCurLoadCellmV_V_new As Single
    Friend fCurLoadCellmV_V_new As Single

    Dim sCur_Unit_old As String
    Dim fCurLoadCellsCapacity_old As Single
    Friend fCurMaximumLoad_old As Single
    Friend fWgt_point1_old As Single
    Friend fWgt_point1_new As Single
    Friend fCurResolution_old As Single
    Dim iZeroA2D_Old As Integer
    Friend sCur_Calib_Name_New As String
    Friend sCur_Unit_new As String
    Friend fCurLoadCellsCapacity_new As Single
    Friend fCurMaximumLoad_new As Single
    Friend fCurResolution_new As Single
    Friend dGain_new As Double
    Friend fZeroBalance_REAL_New2 As Single
    Friend fLoadCellmV_V_REAL_New2 As Single
    Friend sCur_Board_Serial_Number_New2 As String
    Friend sCur_Calib_Serial_Number_New2 As String
    Dim sCur_Calib_Name As String

    Dim sCurLoadCellsCapacity_last As String
    Dim sCurMaximumLoad_last As String
    Dim Old_ZeroA2D_Tip As String
    Dim New_ZeroA2D_Tip As String


    Dim A2D_WGT_Flag As Boolean
    Dim WGT_Flag As Boolean

    ''' <summary>
    ''' A stability buffer of 44 is longer than A2D_buffer_size and WGT_buffer_size, which are both
    ''' 10.
    ''' </summary>
    Const A2D_Stability_buffer As Integer = 44
    Dim Resolution_PC As Single
    Dim AfterCalibration_flag As Boolean
    Dim AfterCalibration_flag_protocoll As Boolean

    ''' <summary>
    ''' Long is 64-bit, so these index and count fields can hold values beyond the Integer range.
    ''' </summary>
    Dim Cur_ind As Long
    Dim Max_ind As Long
    Dim Min_ind As Long
    Dim Max2_ind As Long
    Dim Min2_ind As Long

    Dim Cur_A2D As Long

    Dim WGT_on_scale_Flag As Boolean

    Dim Zero_A2D_Aver As Long
    Dim Zero_A2D_index As Integer
    Dim Zero_A2D_Start As Integer

    Dim sCard_version As String

    Dim Detected_Driver As String

    'Variables to test all available ports
    Dim NumDevs As Integer

    Dim ELRELIO_WIM_CurrentRequest As String
    Dim ELRELIO_WIM_CurrentResponse As String

    Dim sMinProcentWeight As String
    Dim CurResolusion() As String

    Dim Calib_Counter As String
    Dim Calib_Date As String
    Dim Calib_Time As String
    Dim Calib_LoadCellmV_V As String
    Dim Calib_FullLoadCellCapacity As String
    Dim Calib_MaximumAppliedCapacity As String
    Dim Calib_Resolution As String
    Dim Calib_ZeroA2D As String
    Dim Calib_Gain As String
    Dim Calib_Unit_Index As String
    Dim Calib_A2D As String

    Private components As System.ComponentModel.IContainer


    ''' <summary>
    ''' Values 1 through 5 are distinct, and Status_Suspend_End takes 0. Because they are Public
    ''' constants, any code can compare a status against them without a form instance.
    ''' </summary>
    Public Const Status_Suspend_Start As Integer = 1
    Public Const Status_Suspend_Close_Port As Integer = 2
    Public Const Status_Suspend_Open_Port As Integer = 3
    Public Const Status_Suspend_Stop As Integer = 4

    Public Const Status_Suspend_ProbablyPortIsEasy As Integer = 5 'last operation setting "busy" = 0 or setting "only reading weight - suspend" etc.. 

    Public Const Status_Suspend_End As Integer = 0


    Dim CurrST_DL_Par As ST_DL_Par

    Const csAddrToInfo As String = "->"

    Dim TodayNow As Date

    Const csLastShortFileNameBDdata As String = "LastPath.txt"

    ''' <summary>
    ''' In composite formatting a negative alignment pads on the right and a positive one pads on
    ''' the left. For example, String.Format(ProductIdFormat, "AB") gives AB followed by 18 spaces,
    ''' and String.Format(Wgt_Frc_Format, "12.5") gives 10 spaces then 12.5. Values longer than the
    ''' width are not cut.
    ''' </summary>
    Const ProductIdFormat As String = "{0, -20}"
    Const DateTimeFormat As String = "{0, -21}"
    Const Wgt_Frc_Format As String = "{0, 14}"
    Const WgtUnit_Format As String = "{0, -8}"
    Const TemperatFormat As String = "{0, 15}"
    Const RS485AddrFormat As String = "{0, 15}"

    ''' <summary>
    ''' Friend and implicitly Shared, so the count of 20 is readable across the assembly without an
    ''' instance.
    ''' </summary>
    Friend Const ciStartOK_counter As Integer = 20

    'Variables to test all available ports
    Private myPort() As String 'Array of available COM ports

End Class
