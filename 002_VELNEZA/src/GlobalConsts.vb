' Holds the application's shared state, board command strings and interface texts, plus helper
' routines, and hosts Main. Main checks for two DLL files, loads settings from text files, builds
' the welcome, main and port forms, resets the error log, and then shows the main form modally
' until it closes. Forms and modules elsewhere read and write these public fields. Init_Resolution
' and Init_Calib_Name_R_Command fill the lookup arrays ResolutionCalib, Board_Param_Name and
' iCalib_NameR, and GetCalibrationName needs the last of these. Log and settings files use
' relative names, so the working directory decides where they land, and the port log helpers
' replace the token PORT with the open port number.
Imports System.IO

Module GlobalConsts
    ''' <summary>
    ''' The RS485 address form, which Main creates after the welcome delay.
    ''' AddNewWirelessCommErrLogFile and GetDeltaDelayWirelesParam both use it, so they depend on
    ''' Main having reached that point.
    ''' </summary>
    Public Frm_SingleELRELIO_BAT As ELRELIO_BAT_RS485ADDR

#Region "Application Information: "

    ''' <summary>
    ''' The folder name has a leading backslash and no trailing one, so it can be appended directly
    ''' to a parent path, which is how Create_DefaultBDdataFullFolderName uses it.
    ''' </summary>
    Public Const csDefaultBasicDisplayDataFolder As String = "\ELRELIO-BAT-BASIC-DISPLAY-DATA"
    ''' <summary>
    ''' The same folder name with a trailing backslash, ready for a file name to be appended.
    ''' </summary>
    Public DefaultBasicDisplayDataFolder As String = "\ELRELIO-BAT-BASIC-DISPLAY-DATA\"

    ''' <summary>
    ''' Win32 import that returns the Windows folder path; the Win32 function fills a
    ''' caller-supplied buffer of the given size.
    ''' </summary>
    Public Declare Function GetWindowsDirectory Lib "kernel32" Alias "GetWindowsDirectoryA" _
     (ByVal lpBuffer As String, ByRef nSize As Integer) As Long

    ''' <summary>
    ''' Win32 Beep takes a frequency in hertz and a duration in milliseconds, and the call blocks
    ''' for that duration.
    ''' </summary>
    Public Declare Function Beep Lib "KERNEL32" (ByVal dwFreq As Integer, ByVal dwDuration As Integer) As Integer

    ''' <summary>
    ''' Import from the FTD2XX driver library that reports details of the device at the given index.
    ''' Numeric details come back through the ByRef parameters, and the result is the library's
    ''' status code, where 0 means success.
    ''' </summary>
    Public Declare Function FT_GetDeviceInfoDetail Lib "FTD2XX.dll" (ByVal Index As Integer, ByRef Flags As Integer, _
        ByRef TheType As Integer, ByRef ID As Integer, ByRef LocId As Integer, ByVal SerialNumber As String, _
        ByVal Description As String, ByRef Handle As Integer) As Integer

    ''' <summary>
    ''' Returns milliseconds since system start. It is declared as a signed Integer, so readings
    ''' past 2^31 milliseconds of uptime appear negative.
    ''' </summary>
    Public Declare Function GetTickCount Lib "KERNEL32" () As Integer

    Public Declare Function Sleep Lib "KERNEL32" () As Integer

    Public Const cELRELIO_Readings As String = "\ELRELIO_Readings"
    Public Const csOther As String = "other"
    ''' <summary>
    ''' Ends with a colon and a space, the separator form Get_RightPart works with; e.g.
    ''' Get_RightPart("Zero Balance: 12", csZero_Balance) returns "12".
    ''' </summary>
    Public Const csLoad_CellmV_V As String = "Load CellmV_V: "
    Public Const csZero_Balance As String = "Zero Balance: "

    Public savedFolder As String = "Saved Folder:"
    ''' <summary>
    ''' Contains the literal token XXXXX where the count of detected load cells belongs; nothing
    ''' here fills it in.
    ''' </summary>
    Public StartDisplay0 As String = "# of load cell(s) detected: XXXXX ,"
    Public StartDisplay1 As String = "Make sure all load cells are connected to RS485,"
    Public StartDisplay2 As String = "each one having a unique address, then click OK."
    Public msWaitPleaseInitLoadCells As String = "Wait please. Initializing load cells..."
    ''' <summary>
    ''' Has 65 slots, indices 0 to 64, one for each possible address in the range
    ''' ci_RS485_address_Min to ci_RS485_address_Max.
    ''' </summary>
    Public iFirstSwitchAddress(64) As Integer
    ''' <summary>
    ''' The highest address and the board count both start at 64, the top of the RS485 address
    ''' range.
    ''' </summary>
    Public giMaximalAddress As Integer = 64
    Public giTotal_NumberOfBoards As Integer = 64
    Public Const cD_RS485_adress As String = "0"

    Public gsBoardUserDefinedUnit As String = "N/A"

    Public Const ci_RS485_address_Min As Integer = 0
    Public Const ci_RS485_address_Max As Integer = 64

    Public iCalibrationNnumber As Integer = 0
    ''' <summary>
    ''' Eighteen slots, indices 0 to 17, which Init_Resolution fills with the selectable display
    ''' resolutions.
    ''' </summary>
    Public ResolutionCalib(17) As String

    Public Flag_UserStoppedAddressScanning As Boolean
    ''' <summary>
    ''' Text form of roughly the most negative Double value.
    ''' </summary>
    Public Const csELRELIO_WIM_Default_Value As String = "-1.797693e+308"

    Public Const csRS232_UserStoppedAddScan As String = "UserStoppedAddScan"
    Public Const cMax_Baudrate_Index As Integer = 7
    Public New_Baudrate_Index As Integer = 0
    ''' <summary>
    ''' Declared with cMax_Baudrate_Index as its upper bound, giving 8 slots, indices 0 to 7.
    ''' </summary>
    Public New_Baudrate_Value(cMax_Baudrate_Index) As Integer
    Public gAddressesCsan_Flag As Boolean = False

    Public gCaption_origin As String

    ''' <summary>
    ''' Main checks both DLL files with File.Exists on these bare names. They are therefore looked
    ''' up in the current working directory, not necessarily beside the executable.
    ''' </summary>
    Private sSDMan_dll As String = "SDMan.dll"
    Private sFile_SDMan_dll_not_exist As String = "File 'SDMan.dll' does not exist "
    Private sNineRays_dll As String = "NineRays.Win.Widgets.dll"
    Private sFile_sNineRays_dll_not_exist As String = "File '" & sNineRays_dll & "' does not exist "

    Public iEnd1_or_Ignore0 As Integer = 1

#Region "define: USB, COM and SCI"
    Public Const cShort_USB_PortName As String = "USB port COM"
    Public Const cShort_USB2SCI_PortName As String = "USB2SCI port COM"
    Public Const cShort_SCI_PortName As String = "SCI port COM"

#End Region

#End Region ' "Application Information: "

#Region "general: "

    Public Const cAppVersionNumber As String = "V2.00"
    Public Const cwordCardVersion As String = ", Card-Version "
    ''' <summary>
    ''' Ends with the card-version label and a space, so a card version can be appended directly.
    ''' Main adds only cAppVersionNumber to the welcome caption.
    ''' </summary>
    Public Const cAppVersion As String = cAppVersionNumber & cwordCardVersion

    Public Const cCR As String = vbCr
    ''' <summary>
    ''' cLFCR and cCRLF are both a line feed followed by a carriage return. Only c_CRLF is the usual
    ''' carriage return then line feed pair.
    ''' </summary>
    Public Const cLFCR As String = vbLf & vbCr
    Public Const cCRLF As String = vbLf & vbCr
    Public Const c_CRLF As String = vbCrLf

#End Region ' "general: "

#Region "Port selection related: "
    Public F_SEL_PRT As frmInitELRELIOPort

    Public gSelectedPort As Integer

    ''' <summary>
    ''' Fixed upper bound on port numbers; RealNumberOfPorts starts equal to it.
    ''' </summary>
    Public Const cNumberOfPorts As Integer = 255
    Public RealNumberOfPorts As Integer = 255

    Public TCIC_MONITORdetected_FLAG As Boolean
    Public Const cELRELIO_MONITORdetected As String = "ELRELIO-MONITOR detected more than one free TCIC card." & vbCr & "Select one of them to continue."
    Public New_address_Flag As Boolean
    Public iAutoContinuationStart As Integer
    Public iAutoContinuationLimit As Integer
    Public iDefault_Active_Address As Integer

    Public SelectAddress_Flag As Boolean = False

    Public PortNumber As String = " COM13"

    Public Master_M_Form_Coll As Microsoft.VisualBasic.Collection 'MODEM

    Public m_IsModemFound As Boolean = False
    Public m_ModemPort As Integer = 0
    Public m_ModemPortNumber As Integer = 0

    Public SelectPortOK As String = ""

    Public ProgressBarSelectPort As Integer = 0

    Public MasterForm_Flag As Boolean

    Public TotalAddressNumber As Integer = 0
    Public TotalAddressNumberMax As Integer = 0
    ''' <summary>
    ''' Background colours for address entries: light coral for unchecked, light green for checked
    ''' and found, yellow for checked but not found, and red for marked to be accessed first.
    ''' </summary>
    Public ColUnchecked As Color = Color.LightCoral
    Public ColChecked_And_Detected As Color = Color.LightGreen
    Public ColChecked_And_Not_Detected As Color = Color.Yellow
    Public ColMarkedToBeAccessedFirst As Color = Color.Red

    ''' <summary>
    ''' When True, DoStop breaks into the debugger.
    ''' </summary>
    Public cStop As Boolean = False
    Public SerialPortAddr0_FLag As Boolean = False
    Public Const csRS232adr0 As String = "RS232adr0"

    ''' <summary>
    ''' Default COM baud rate is 9600 and the USB rate is 921600; iBaudRateCur starts at the COM
    ''' rate.
    ''' </summary>
    Public Const cBaudRateComm As Integer = 9600
    Public Const cBaudRateUSB As Integer = 921600

    Public Const Driver_NONE As String = "NONE"
    Public Const Direct_Driver As String = "USB"
    Public Const COM_Port_Driver As String = "COM"
    Public Const Detected_COM_Port_Driver As String = " (detected: VCP (Virtual COM Port) Driver)"

    ''' <summary>
    ''' Every Add_to_LogFile call reuses this, taking a fresh FreeFile number and closing it again
    ''' before returning.
    ''' </summary>
    Public iFnumLog As Integer 'free file number for log file

    ''' <summary>
    ''' Main sets ApplDir from the working directory at startup. ApplDirParent holds its parent
    ''' folder, where the last port configuration file is kept.
    ''' </summary>
    Public ApplDir As String, ApplDirParent As String

    Public Master_M_Form As frm_ELRELIO_BAT_BASIC_DISPLAY

    Public zast As frmWelcome

    ''' <summary>
    ''' Kept in the parent of the application folder; Main joins the two into
    ''' PortList.qLastPortConfig_fileFull.
    ''' </summary>
    Public Const cLastPortConfig_txt As String = "LastPortConfigBAT.txt"
    ''' <summary>
    ''' Format with ten fixed decimals, e.g. 1.5 formats as 1.5000000000.
    ''' </summary>
    Public Const csGainFormat As String = "0.0000000000"

#End Region ' "Port selection related: "

#Region " login calibration np1 "
    Public LastResolutionIndex As Integer
    Public Flag_XXXX As Boolean = False

#End Region ' " login calibration np1 "

#Region " Calibration Constants Not_NUMERIC "

    Public Const sCritical_Error As String = "Critical error"


#Region " Constants: Error Descriptions "

    Public Const cExErrorInit_OpenPortBefore = "Please initialize and open port before using this method"
    Public Const cExErrorTimeOut = "Read Error: Timeout error"
    Public Const cExErrorReadFile_error_0 = "Read Error: ReadFile error 0"

    Public Const cExErrorWriteFile_error_0 = "Write Error - Bytes Written "

#End Region ' " Constants: Error Descriptions "


#End Region ' " Calibration Constants Not_NUMERIC "

#Region " LOAD CELL calibration data "
    ''' <summary>
    ''' Each board parameter has a number cN, used as its index in Board_Param_Name, and a name cM;
    ''' Init_Resolution pairs them.
    ''' </summary>
    Public Const cN1_LoadCell_mV_V As Integer = 1
    Public Const cM1_LoadCell_mV_V As String = "LoadCell_mV_V"

#Region " Unit calibration data "
    Public Const cN2_Unit As Integer = 2
    Public Const cM2_Unit As String = "Unit"
    Public Const ciUnitIndexDefinedByUser As Integer = 7
    Public Const cADDR73_UnitDefinedByUser As String = "73"

    Public Const csNan As String = "nan"
    Public Const udu_BoardUserDefaulUnit As String = "N/A"


#End Region ' " Unit calibration data "

#Region " Total Load Cell Capacity calibration data "
    ''' <summary>
    ''' Command strings here are a letter, a parameter number and a carriage return, with R to read
    ''' and W to write. Each numbered parameter also has a pair numbered 30 higher, e.g. R3 and R33,
    ''' R4 and R34, R11 and R41, labelled sim in the names.
    ''' </summary>
    Public Const cR32sin2_Unit = "R32" & vbCr
    Public Const cW32sim2_Unit As String = "W32" & vbCr

    Public DecSym As String
    Public DigGrSym As String

    Public Const cR3_TotalLoadCellCapacity As String = "R3" & vbCr
    Public Const cW3_TotalLoadCellCapacity As String = "W3" & vbCr
    Public Const cR33sim3_TotalLoadCellCapacity As String = "R33" & vbCr
    Public Const cW33sim3_TotalLoadCellCapacity As String = "W33" & vbCr

    ''' <summary>
    ''' Default text for the total capacity is 10000, and cN3 indexes its name in Board_Param_Name.
    ''' </summary>
    Public Const cD3_TotalLoadCellCapacity As String = "10000"
    Public Const cN3_TotalLoadCellCapacity As Integer = 3
    Public Const cM3_TotalLoadCellCapacity As String = "TotalLoadCellCapacity"

#End Region ' " Total Load Cell Capacity calibration data "

#Region " MaximumLoad calibration data "
    Public Const cR4_MaximumLoad As String = "R4" & vbCr
    Public Const cW4_MaximumLoad As String = "W4" & vbCr
    Public Const cR34sim4_MaximumLoad As String = "R34" & vbCr
    Public Const cW34sim4_MaximumLoad As String = "W34" & vbCr

    Public Const cD4_MaximumLoad As String = "1000"
    Public Const cN4_MaximumLoad As Integer = 4
    Public Const cM4_MaximumLoad As String = "MaximumLoad"
#End Region ' " MaximumLoad calibration data "

#Region " Resolution calibration data "
    Public Const cR5_Resolution As String = "R5" & vbCr
    Public Const cW5_Resolution As String = "W5" & vbCr
    Public Const cRsim5_Resolution As String = "R35" & vbCr
    Public Const cWsim5_Resolution As String = "W35" & vbCr

    Public Const cD5_Resolution As String = "7"
    Public Const cN5_Resolution As Integer = 5
    Public Const cM5_Resolution As String = "Resolution"

#End Region ' " Resolution calibration data "

#Region " Zero calibration data "
    Public Const cR26_REAL_Zero_Percent As String = "R26" & vbCr
    Public Const cW26_REAL_Zero_Percent As String = "W26" & vbCr
    Public Const cR36sim6_Zero_A2D As String = "R36" & vbCr
    Public Const cW36sim6_Zero_A2D As String = "W36" & vbCr

#End Region ' " Zero calibration data "

#Region " Date calibration data "
    Public Const cR8_Date As String = "R8" & vbCr
    Public Const cW8_Date As String = "W8" & vbCr
    Public Const cN8_Date As Integer = 8
    Public Const cM8_Date As String = "Date"
    Public Const cRsim8_Date As String = "R38" & vbCr
    Public Const cWsim8_Date As String = "W38" & vbCr

#End Region ' " Date calibration data "

#Region " Time calibration data "
    Public Const cR11_Time As String = "R11" & vbCr
    Public Const cW11_Time As String = "W11" & vbCr
    ''' <summary>
    ''' GetCalibrationName and Get_Clib_Name_From_Int32_Array also use cN11_Time as their loop
    ''' bound, so changing it changes how many name chunks are read and joined.
    ''' </summary>
    Public Const cN11_Time As Integer = 11 ' 20150330
    Public Const cM11_Time As String = "Time"
    Public Const cRsim11_Time As String = "R41" & vbCr
    Public Const cWsim11_Time As String = "W41" & vbCr

#End Region ' " Time calibration data "

#Region " Calibration Number data:   "
    Public Const cR9_CalibrationNnumber As String = "R9" & vbCr
    Public Const cW9_CalibrationNnumber As String = "W9" & vbCr

    Public Const cN9_CalibrationNnumber As Integer = 9

    Public Const cM9_CalibrationNnumber As String = "CalibrationNnumber"
    Public SimNext_calib_counter As Integer ' used when simulating 
    Public Const cRsim9_CalibrationNnumber As String = "R39" & vbCr
    Public Const cWsim9_CalibrationNnumber As String = "W39" & vbCr
    ''' <summary>
    ''' The calibration counter is allowed from 1 to 999999.
    ''' </summary>
    Public Const ciCalibrationNnumber_min As Integer = 1
    Public Const ciCalibrationNnumber_max As Integer = 999999

#End Region ' " Calibration Number data:   "

#Region " Calibration Name data:   "
    ''' <summary>
    ''' Calibration name commands use the numbers 274 to 284 after a lowercase r or w.
    ''' Init_Calib_Name_R_Command loads twelve of these strings into iCalib_NameR, and
    ''' GetCalibrationName strips the first character before sending.
    ''' </summary>
    Public Const cR1024_Calibration_name1_3 As String = "r274" & vbCr
    Public Const cW1024_Calibration_name1_3 As String = "w274" & vbCr
    Public Const cR1025_Calibration_name4_6 As String = "w275" & vbCr
    Public Const cW1025_Calibration_name4_6 As String = "w275" & vbCr
    Public Const cR1026_Calibration_name1_3 As String = "r276" & vbCr
    Public Const cW1026_Calibration_name1_3 As String = "w276" & vbCr
    Public Const cR1027_Calibration_name1_3 As String = "r277" & vbCr
    Public Const cW1027_Calibration_name1_3 As String = "w277" & vbCr
    Public Const cR1028_Calibration_name1_3 As String = "r278" & vbCr
    Public Const cW1028_Calibration_name1_3 As String = "w278" & vbCr
    Public Const cR1029_Calibration_name1_3 As String = "r279" & vbCr
    Public Const cW1029_Calibration_name1_3 As String = "w279" & vbCr
    Public Const cR1030_Calibration_name1_3 As String = "r280" & vbCr
    Public Const cW1030_Calibration_name1_3 As String = "w280" & vbCr
    Public Const cR1031_Calibration_name1_3 As String = "r281" & vbCr
    Public Const cW1031_Calibration_name1_3 As String = "w281" & vbCr
    Public Const cR1032_Calibration_name1_3 As String = "r282" & vbCr
    Public Const cW1032_Calibration_name1_3 As String = "w282" & vbCr
    Public Const cR1033_Calibration_name1_3 As String = "r283" & vbCr
    Public Const cW1033_Calibration_name1_3 As String = "w233" & vbCr
    Public Const cR1034_Calibration_name1_3 As String = "r284" & vbCr
    Public Const cW1034_Calibration_name1_3 As String = "w274" & vbCr
    Public Const cR1035_Calibration_name1_3 As String = "r275" & vbCr
    Public Const cW1035_Calibration_name1_3 As String = "w275" & vbCr

#End Region ' " Calibration Name data:   "

#Region " Serial Number data:   "
    Public Const cSerialNumberPassWord2 As String = "SERIAL_NUMBER_PASSWORD"
    ''' <summary>
    ''' Serial number commands: one write at 265, then read and write commands numbered 266 to 270.
    ''' </summary>
    Public Const cW1065_SerialNumberPassWord As String = "w265" & vbCr
    Public Const cR1066_SerialNumber1_3 As String = "R266" & vbCr
    Public Const cR1067_SerialNumber1_3 As String = "R267" & vbCr
    Public Const cR1068_SerialNumber1_3 As String = "R268" & vbCr
    Public Const cR1069_SerialNumber1_3 As String = "R269" & vbCr
    Public Const cR1070_SerialNumber1_3 As String = "R270" & vbCr
    Public Const cW1066_SerialNumber1_3 As String = "w266" & vbCr
    Public Const cW1067_SerialNumber1_3 As String = "w267" & vbCr
    Public Const cW1068_SerialNumber1_3 As String = "w268" & vbCr
    Public Const cW1069_SerialNumber1_3 As String = "w269" & vbCr
    Public Const cW1070_SerialNumber1_3 As String = "w270" & vbCr

#End Region ' " Serial Number data:   "

#Region " High Speed Transmission address in BAT to start and Stop "

    ''' <summary>
    ''' Values written to start (1) or stop (0) high speed transmission.
    ''' </summary>
    Public Const cStart_high_speed_transmission = "1"
    Public Const cStot_high_speed_transmission = "0"
#End Region

#Region " Read Commands: "
    Public Const cGet_gross_weight As String = "g"
    Public Const cGet_A2D_unfiltered As String = "h"
    Public Const cGet_A2D_reading_after_Filter1 As String = "i"
    Public Const cGet_A2D_reading_after_Filter2 As String = "j"

#End Region ' " Read Commands: "

    ''' <summary>
    ''' Fills all twelve slots of iCalib_NameR, 0 to 11, in a fixed order; icn starts at -1, so each
    ''' increment-then-assign lands on the next index. GetCalibrationName reads slot 0 for the
    ''' simulation lookup and sends slots 0 to 10 in turn. This routine must therefore run first,
    ''' and its order decides the order of the name chunks.
    ''' </summary>
    Public Sub Init_Calib_Name_R_Command()
        Dim icn As Integer = -1

        icn += 1
        iCalib_NameR(icn) = cR1024_Calibration_name1_3

        icn += 1
        iCalib_NameR(icn) = cW1025_Calibration_name4_6

        icn += 1
        iCalib_NameR(icn) = cR1026_Calibration_name1_3

        icn += 1
        iCalib_NameR(icn) = cR1027_Calibration_name1_3

        icn += 1
        iCalib_NameR(icn) = cR1028_Calibration_name1_3

        icn += 1
        iCalib_NameR(icn) = cR1029_Calibration_name1_3

        icn += 1
        iCalib_NameR(icn) = cR1030_Calibration_name1_3

        icn += 1
        iCalib_NameR(icn) = cR1031_Calibration_name1_3

        icn += 1
        iCalib_NameR(icn) = cR1032_Calibration_name1_3

        icn += 1
        iCalib_NameR(icn) = cR1033_Calibration_name1_3

        icn += 1
        iCalib_NameR(icn) = cR1034_Calibration_name1_3

        icn += 1
        iCalib_NameR(icn) = cR1035_Calibration_name1_3
    End Sub

#Region " Library Checksum "

    Public sLibraryCheckSum As String
    Public Calib_From_Library_Flag As Boolean

#End Region ' " Library Checksum "

    Public gfCalibration_Check_Sum As Single

    Public Save_Calibration_Flag As Boolean

    Public Library_Zero_A2D As Integer
    Public Library_Gain As String

#Region " Error Messages "

    ''' <summary>
    ''' 23 is the length of both em_Input_Past_End and em_process_cnt_access, so the first em_Len
    ''' characters of a message can be compared with either one.
    ''' </summary>
    Public Const em_Len = 23
    Public Const em_Input_Past_End = "Input past end of file."
    Public Const em_process_cnt_access = "The process cannot acce"
    Public Const cExErrMsgIndexOutsde = "Index was outside the bounds of the array"
    Public Const cExErrorOverflowSingle = "Value was either too large or too small for a Single."

#End Region ' " Error Messages "


#Region " Global Constants "

#Region " Error Log "

    ''' <summary>
    ''' Main overwrites this file in the application folder at each start, writing one line with its
    ''' path and the start time.
    ''' </summary>
    Public Const csErrorLogFile As String = "ErrorLogFilePORT.txt"

#End Region ' " Error Log "


#End Region ' " Global Constants "



#End Region ' " LOAD CELL calibration data "

#Region "  mT and Gross Weight Read Limits "

    ''' <summary>
    ''' Accepted range for a raw A/D sample weight is -7,500,000 to 7,500,000, inside the ±8,388,608
    ''' span given by cMaxA2D.
    ''' </summary>
    Public Const Min_Sample_Weight_A2D As Integer = -7500000
    Public Const Max_Sample_Weight_A2D As Integer = 7500000

#End Region ' "  mT and Gross Weight Read Limits "

#Region " Calibration Constants: "

#Region " Resolution Limits "
    Public Const cR1 As String = "R001" & vbCr
    Public Const cR2 As String = "R002" & vbCr
    Public Const cR3 As String = "R003" & vbCr

    Public Const cW1 As String = "W001" & vbCr
    Public Const cW2 As String = "W002" & vbCr
    Public Const cW3 As String = "W003" & vbCr

    Public Const Resolution_Index_max As Integer = 17

    ''' <summary>
    ''' cMaxA2D is 2^23, and cMaxA2D_1_0 is one tenth of it with the fraction dropped.
    ''' </summary>
    Public Const cMaxA2D As Integer = 8388608
    Public Const cMaxA2D_1_0 As Integer = 838860
    Public Const MaxA2D4 As Integer = 4000000
    Public Const MaxVoltage As Single = 10.6
    ''' <summary>
    ''' Resolution limits are 1000 to 50000. MinResolution also serves as the 1000 ms threshold in
    ''' DelayWithDoEvents.
    ''' </summary>
    Public Const MaxResolution As Integer = 50000
    Public Const MinResolution As Integer = 1000

#End Region ' " Resolution Limits "


#Region "  Constants: Continuing or  Terminating Calibration if No Load Cell Output Change "

    Public Const cdMinProcentWeight As Double = 0.3
    Public Const cWorkWithVirtualELRELIO As String = "Do you want to continue in Demo mode?"
    Public Const cItIsPossiblyCardInUse As String = vbCrLf & "Possibly card in use by another application or none is connected."

    Public Const cUnable2commWithLCICinStart As String = "No free ELRELIO detected." & cItIsPossiblyCardInUse

    ''' <summary>
    ''' Each visible line ends with c_CRLF followed by cCR, so lines are separated by CR, LF, CR.
    ''' gsFirst_Warning repeats the same text.
    ''' </summary>
    Public Const csFirst_Warning2 As String = _
        "Please note:" & cCR & c_CRLF & _
        c_CRLF & cCR & _
        "* The current calibration (= the calibration that  resides on" & c_CRLF & cCR & _
        "  the board) remains in effect  as  long  as  you don't  save" & c_CRLF & cCR & _
        "   a  new calibration by clicking the 'Save to Board' button." & c_CRLF & cCR & _
        c_CRLF & cCR & _
        "* Once  you  save  a  new  calibration,  the  previous" & c_CRLF & cCR & _
        "  calibration  is  overwritten  and  no  longer  exists. "

    Public Const cError_Still_Zero_OLD2 As String = _
                "Error: " & vbCrLf & _
                "The reading is the same (or almost the same) as it was  " & vbCrLf & _
                "at the zero stage in step 2. Please check load cell's  " & vbCrLf & _
                "connection, or make sure that you really apply the weight " & vbCrLf & _
                "on the scale."
#End Region ' "  Constants: Continuing or  Terminating Calibration if No Load Cell Output Change "

#End Region ' " Calibration Constants: "

#Region " Files Extentions See also: ELRELIO_BAT_COMMON (XML_ext) in constants & variables "

    ''' <summary>
    ''' Library files use the .Lbr extension, and cL_exts is the matching wildcard for file
    ''' searches.
    ''' </summary>
    Public Const cL_ext As String = ".Lbr"
    Public Const cL_exts As String = "*.Lbr"

#End Region ' " Files Extentions See also: ELRELIO_BAT_COMMON (XML_ext) in constants & variables "

#Region " Setting Resolution using Library File "
    Public Const cNew_Calibration As Integer = 1
    Public Const cLibrary_Calibration As Integer = 2

    ''' <summary>
    ''' Initialized with the module, so it takes the working directory current at that moment and
    ''' does not follow later directory changes.
    ''' </summary>
    Public Full_Library_Dir_name As String = Directory.GetCurrentDirectory() & "\ELRELIO_WIM_C_Lib"
#End Region ' " Setting Resolution using Library File "


    ''' <summary>
    ''' Twelve slots each, indices 0 to 11. iCalib_Name holds the integers read by
    ''' GetCalibrationName, and iCalib_NameR holds the command strings set by
    ''' Init_Calib_Name_R_Command.
    ''' </summary>
    Public iCalib_Name(11) As Integer
    Public iCalib_NameR(11) As String
    Public iCalib_NameW(11) As String
    Public ProgressCounter As Integer

#Region " Error Log "

    ''' <summary>
    ''' Starts with the same file name as csErrorLogFile.
    ''' </summary>
    Public sErrorLogFile As String = "ErrorLogFilePORT.txt"
    Public iErrLogFileCounter As Integer = 0
    ''' <summary>
    ''' Shows a plain OK box with an empty caption.
    ''' </summary>
    Public Sub StopMsg2(ByVal msg As String)
        MessageBox.Show(msg, "", MessageBoxButtons.OK)
    End Sub


#End Region ' " Error Log "

#Region " Speical X11 and X42 Flags "

    Public Is_GeneralMode_Flag As Boolean = True

#End Region ' " Speical X11 and X42 Flags "

#Region " Calibration Steps Text (Titles) "

#Region " Group Box "

    Private sMaster_M_Form_ControlsDefine_txt As String = "Master_M_Form_ControlsDefine.txt"
    Private sMaster_M_Form_Controls_txt As String = "Master_M_Form_Controls.txt"

#End Region ' " Group Box "

#Region " Step  "
    ''' <summary>
    ''' Titles for the two calibration flows, a two-step one and a five-step one.
    ''' </summary>
    Public GrSteps_Text1_of_2 As String = " Step 1 of 2 (Show Data)"
    Public GrSteps_Text1_of_5 As String = " Step 1 of 5 (Show Data)"

    Public GrSteps_Text2_of_2 As String = " Step 2 of 2 (Fast Digital Calibration / Parameters)"
    Public GrSteps_Text2_of_5 As String = " Step 2 of 5 (Parameters)"

    Public GrSteps_Text3_of_5 As String = " Step 3 of 5 (Zero)"
    Public GrSteps_Text4_of_5 As String = " Step 4 of 5 (Weight)"
    Public GrSteps_Text5_of_5 As String = " Step 5 of 5 (Save or Quit)"

#End Region ' " Step  "

#Region "  Check Box Save into Library "

    Public ChkSave2Library_Text As String = "Save to Library"

#End Region ' "  Check Box Save into Library "

#Region " Button "

#Region " Skip "
    Public btnSkip_Text As String = "Skip"

#End Region ' " Skip "

#Region " Back "
    Public btnBack_Text As String = "Back"

#End Region ' " Back "

#Region " Zero "
    Public btnZero_Text As String = "Zero"

#End Region ' " Zero "

#Region " Ready "
    Public btnReady_Text As String = "Ready"

#End Region ' " Ready "

#Region " Library "
    Public btnLibrary_Text As String = "Library"

#End Region ' " Library "

#Region " Quit "
    Public btnCancel_Text As String = "Exit"

#End Region ' " Quit "

#Region " Next "
    Public btnNext_Text As String = "Next"

#End Region ' " Next "

#Region " Next or Save to Board "
    Public btnNextSave2Board_Text As String = "Save to Board"

#End Region ' " Next or Save to Board "

#End Region ' " Button "

#Region " Calibration Parameters "

    Public GrBoxParameters_Text As String = "Parameters"

#Region " Label"

    Public LbLZeroBalance_Text As String = "Zero Balance.................."

    Public ChkFast_digital_calibration_Text As String = "Fast Digital Calibration"

    Public LbLCalibName_Text As String = "Name"

    Public LbLResolution_Text As String = "Display Resolution............"

    ' Calibrtion Parameters of ELRELIO Board
    Public LbLMaximumLoad_Text As String = "Maximum Applied Capacity"

    Public LbLLoadCellsCapacity_Text As String = "Full Load Cell(s) Capacity"
    Public LbL_Unit_Text As String = "Unit.................................."
    Public LbLLoadCellmV_V_Text As String = "Load Cell Output.............."

#End Region ' " Label"

#End Region ' " Calibration Parameters "

    Public cClick_Skip_Weight As String = "Click 'Skip' to use the previous weight adjustments"
    Public cClick_Next_Weight As String = "Click 'Next' to confirm the new weight"

    ''' <summary>
    ''' Built once at module start from the two sentences, joined by " or " and closed with a full
    ''' stop; LbLNext_Text starts as this text.
    ''' </summary>
    Public cClick_Skip_or_Next_Weight As String = cClick_Skip_Weight & " or " & cClick_Next_Weight & "."
    Public LbLNext_Text As String = cClick_Skip_or_Next_Weight

    Public cNext1 As String = "Click 'Next'  to start  a new calibration procedure"

    Public cNext1_1Card_is_Locked_Forever As String = "This card is LOCKED FOREVER."
    Public cNext1_2Card_is_Locked_Forever As String = "You can only VIEW the calibration."

    ''' <summary>
    ''' Two lines joined by a CR LF pair.
    ''' </summary>
    Public cNext1_Card_is_Locked_Forever As String = cNext1_1Card_is_Locked_Forever & vbCrLf & cNext1_2Card_is_Locked_Forever
    Public cNext1_NO_PW As String = "Click 'Next'  to show  a new calibration procedure (view only!)"

    Public cNext2 As String = "Click 'Next'  to confirm these parameters"

    Public cNext2_XXXXX As String = "Specify the parameters on the left, then click 'XXXXX' to confirm."
    Public cNext2_Specify2 As String = "Specify the parameters for new calibration"
    Public cNext2_NO_PW As String = "'Next' will be available only after you key Ctrl + 'P' and type the password."

    Public cNext3 As String = "Click 'Next'  to confirm New Zero"
    ''' <summary>
    ''' Steps 3 and 4 reuse the step 2 password text.
    ''' </summary>
    Public cNext3_NO_PW As String = cNext2_NO_PW

    Public cNext4 As String = "Click 'Next'  to confirm this weight"
    Public cNext4_NO_PW As String = cNext2_NO_PW

    Public csYouDidNotType_NO_PW As String = " because you did not type the correct password (key Ctrl + 'P' to specify the password)."

    ''' <summary>
    ''' Both texts end with csYouDidNotType_NO_PW, which begins with a space and "because".
    ''' </summary>
    Public csLbLClickZero_Text_NO_PW As String = "Zero button is disabled" & csYouDidNotType_NO_PW
    Public csLbLClickReady_Text_NO_PW As String = "You can't specify weight value and activate 'Ready'" & csYouDidNotType_NO_PW

    Public cNext5 As String = "Click 'Save to Board' to validate the new calibration, overwriting the previous one"
    Public cNext5_NO_PW As String = "You can’t validate the new calibration because" & csYouDidNotType_NO_PW

    Public Lib_Me_Text As String = ""

    Public GrBoxLibraryParameters_Text As String = "Library Parameters"
    Public GrLibraryFiles_Text As String = "Library Files"

    Public RB_Name_Text As String = "Name"
    Public RB_Date_Text As String = "Date"

    Public GrSort_Text As String = "Sort"

    Public btnDelete_Text As String = "Delete"

    Public sClick As String = "Click"
    Public ToConfirm As String = "to confirm the"

#End Region ' " Calibration Steps Text (Titles) "

#Region " Non_Linear_Scale_Adjustment "
    Public frmNLC_Adjustment As String = "Non-Linear Scale Adjustment"

    Public sNow As String = "now"

    Public LbLTableSize_txt As String = "Table Size"
    Public txtWGTpointBase_txt As String = "Real"
    Public txtWGTcardBase_txt As String = "Card"
    Public LbLResolution_txt As String = "Resolution"
    Public LbLGainPointBase_Txt As String = "Gain"
    Public LbLA2DpointBase_Txt As String = "A2D"

    ''' <summary>
    ''' gsErrorString1 carries the token XXXXX, and gsMustBeAtLeast carries the tokens XXXXX and
    ''' YYYYY, where values belong; nothing here fills them.
    ''' </summary>
    Public gsErrorString1 As String = "Value must be <= XXXXX"
    Public gsValueNotNumeric As String = " - Value not numeric "
    Public gsMustBeAtLeast As String = "XXXXX must be at least YYYYY"

    Public sNLSACalibWasChanged1 As String = "Calibration was changed."
    Public sNLSACalibWasChanged2 As String = "So, in order to apply the 'Non-Linear Scale Adjustment',"
    Public sNLSACalibWasChanged3 As String = "please close this application and run it again."

#End Region ' " Non_Linear_Scale_Adjustment "

#Region " Info Display "

#Region " General Info: "


    Public LBLCalib_SerialNumber As String = "Card Serial Number"

    Public LbLCalibrationName As String = "Calibration  Name"


    Public LbLCalibDate As String = "Calibration Date..."
    Public LbLCalibTime As String = "Calibration Time..."
    Public LbLCounter As String = "Calibration Counter . . . "

#End Region ' " General Info: "

#Region "   Step 1 Info: "

    Public LbLGainStep1Cap_Text As String = "Gain . . . . . . . . . . ."

    Public LbLLoadCellsCapacity_S1 As String = "Full Load Cell(s) Capacity"
    Public LbLLoadCellmV_V_S1 As String = "Load Cell Output  . . . ."

    Public LbLCalibEfficiencyOld As String = "Calibration Efficiency"

    Public LbLMaximumLoad_S1 As String = "Maximum Applied Capacity"
    Public LbLResolution_S1 As String = "Display Resolution"

    Public sLbLZeroA2D_C_LC As String = "Zero A / D  . . . . . . "

#End Region ' "   Step 1 Info: "

#End Region ' " Info Display "

#Region " Text "

    ''' <summary>
    ''' Both weight messages carry the token XXXXX where the resolution or capacity value belongs.
    ''' </summary>
    Public sBad_Resolution As String = "Weight should correspond the Display Resolution (XXXXX)"

    Public sWgtIsTooLarge As String = "Weight can't be more than Maximum Applied Capacity = XXXXX"

    Public gsUndo As String = "Undo"

#Region " error messages string value disabled, while integer code value enabled values "

    ''' <summary>
    ''' Seven lines of an unexpected-stop message; the fourth carries the token XXXXX where an error
    ''' number belongs.
    ''' </summary>
    Public UnexpStopMsg1 As String = "Some unexpected condition occurred."
    Public UnexpStopMsg2 As String = "If you get this message consistently by the same sequence of operations,"
    Public UnexpStopMsg3 As String = "please send to engineer1@vendor.example and engineer2@vendor.example the following:"
    Public UnexpStopMsg4 As String = "* Error number: XXXXX."
    Public UnexpStopMsg5 As String = "* Description of the sequence of operations that causes this message."
    Public UnexpStopMsg6 As String = "* The zipped file of 'ErrorLogFile.txt', placed in the application folder."
    Public UnexpStopMsg7 As String = "Click ‘OK’ to continue or ‘Cancel’ to terminate application."
#End Region ' " error messages disabled, while integer code vale enabled error values "

#End Region ' " Text "

#Region " Fast Tare "
    ''' <summary>
    ''' Tare states numbered 0 to 3; CurrTareStatus2 starts at Start_Tare.
    ''' </summary>
    Public Enum TS
        Start_Tare = 0
        No_Tare_Action = 1
        On_Tare_On = 2
        FFo_Tare_Off = 3
    End Enum
    Public CurrTareStatus2 As TS = TS.Start_Tare
    Public sTT_Auto_PortSelection As String = "Uncheck to Use Auto Port Selection (for USB ports only)."
    Public sTT_Manual_PortSelection As String = "Check to Use Manual Port Selection."

    Public sTTFast_start_param As String = "(No 'Start' will be required)"
#End Region

#Region "Wireless communication Error File"

    ''' <summary>
    ''' Count of wireless communication errors. CreateWirelessCommErrLogFile sets it to -1, and each
    ''' AddNewWirelessCommErrLogFile call adds one and shows the result, so the first entry after a
    ''' new log shows 0.
    ''' </summary>
    Public CommError As Integer = 0
    ''' <summary>
    ''' Counts the answers given in ShowMsg_FileIsBeingUsedByAtherAppl. At 0 that routine shows a
    ''' plain warning, at 1 a Retry/Cancel box, and from 2 on nothing.
    ''' </summary>
    Public Flag_FileIsBeingUsedByAtherAppl As Integer = 0
    ''' <summary>
    ''' Base name with the token PORT. Once a port is open, sWirelessCommErrLogFile becomes this
    ''' name with PORT replaced by the port number, e.g. port 7 gives wirelessCommErrLogFile7.txt.
    ''' </summary>
    Private csWirelessCommErrLogFile As String = "wirelessCommErrLogFilePORT.txt"
    Private sWirelessCommErrLogFile As String = csWirelessCommErrLogFile

#End Region ' "Wireless communication Error File"

#Region " Timer Main Loop Config  "

    ''' <summary>
    ''' Main loop interval in milliseconds, 200 by default, which Do_TimerMainLoopInterval may
    ''' replace from a file. Flag_Read_Wgt_Only starts True here, but that routine resets it to
    ''' False unless the file asks for True.
    ''' </summary>
    Public ciTimerMainLoopInterval As Integer = 200
    Public TimerMainLoopInterval As Integer = ciTimerMainLoopInterval
    Public Flag_Read_Wgt_Only As Boolean = True

#End Region ' " Timer Main Loop Configuration "

    ''' <summary>
    ''' Builds hour:minute:second from the current time. Adding 100 and dropping the first digit
    ''' pads minutes and seconds to two digits, e.g. minute 5 becomes 105 and then 05. The hour is
    ''' not padded, so 9:05:03 comes out as 9:05:03 and 14:30:00 as 14:30:00.
    ''' </summary>
    Public Function Get_Time_string() As String
        Dim Hour As String
        Dim Minut As String
        Dim Secont As String
        Hour = DateTime.Now.Hour.ToString()
        Minut = (100 + DateTime.Now.Minute).ToString()
        Minut = Minut.Substring(1)
        Secont = (100 + DateTime.Now.Second).ToString()
        Secont = Secont.Substring(1)
        Get_Time_string = Hour & ":" & Minut & ":" & Secont

    End Function

    ''' <summary>
    ''' Fills ResolutionCalib(0) to (17) with the 1-2-5 sequence from 0.0001 to 50, three values per
    ''' decade. It sets LastResolutionIndex to the last index written, 17, which equals
    ''' Resolution_Index_max. It then names board parameters 1, 2, 3, 4, 5, 8, 9 and 11 in
    ''' Board_Param_Name. Adding a step also needs a larger ResolutionCalib bound, or the extra
    ''' assignment goes past index 17 and throws.
    ''' </summary>
    Public Sub Init_Resolution()

        Dim i As Integer = -1

        i += 1
        ResolutionCalib(i) = "0.0001" ' "10^-4"

        i += 1
        ResolutionCalib(i) = "0.0002" ' "2* 10^-4"

        i += 1
        ResolutionCalib(i) = "0.0005"

        i += 1
        ResolutionCalib(i) = "0.001"

        i += 1
        ResolutionCalib(i) = "0.002"

        i += 1
        ResolutionCalib(i) = "0.005"

        i += 1
        ResolutionCalib(i) = "0.01"

        i += 1
        ResolutionCalib(i) = "0.02"

        i += 1
        ResolutionCalib(i) = "0.05"

        i += 1
        ResolutionCalib(i) = "0.1"

        i += 1
        ResolutionCalib(i) = "0.2"

        i += 1
        ResolutionCalib(i) = "0.5"

        i += 1
        ResolutionCalib(i) = "1"

        i += 1
        ResolutionCalib(i) = "2"

        i += 1
        ResolutionCalib(i) = "5"

        i += 1
        ResolutionCalib(i) = "10"

        i += 1
        ResolutionCalib(i) = "20"

        i += 1
        ResolutionCalib(i) = "50"

        LastResolutionIndex = i

        Board_Param_Name(cN1_LoadCell_mV_V) = cM1_LoadCell_mV_V
        Board_Param_Name(cN2_Unit) = cM2_Unit
        Board_Param_Name(cN3_TotalLoadCellCapacity) = cM3_TotalLoadCellCapacity
        Board_Param_Name(cN4_MaximumLoad) = cM4_MaximumLoad
        Board_Param_Name(cN5_Resolution) = cM5_Resolution
        Board_Param_Name(cN8_Date) = cM8_Date
        Board_Param_Name(cN9_CalibrationNnumber) = cM9_CalibrationNnumber
        Board_Param_Name(cN11_Time) = cM11_Time

    End Sub

    Public ContinueMode As Boolean = False
    Public SpecifyWeight_counter As Integer = 0

#Region " clb_Tip_CalibrationEfficiency Tips"

    Public clbLCalib_Efficiency1_Tip As String = "The potential range of A/D points is between 0 and"

    Public clbLCalib_Efficiency2_Tip As String = "+/- near 8,400,000. The 'Calibration Efficiency'"

    Public clbLCalib_Efficiency3_Tip As String = "specifies what portion of this potential range is "
    Public clbLCalib_Efficiency4_Tip As String = "in use. The closer it is to 100%, the better "
    Public clbLCalib_Efficiency5_Tip As String = "accuracy / stability you have. However, in practice "
    Public clbLCalib_Efficiency6_Tip As String = "100% is a theoretical number and almost not reachable "

    Public clbLCalib_Efficiency7_Tip As String = "unless the full range of the load cells is being used."
    Public clbLCalib_Efficiency8_Tip As String = "The accuracy and stability will still be excellent "
    Public clbLCalib_Efficiency9_Tip As String = "even if 'Calibration Efficiency' is far lower than 100%."

    ''' <summary>
    ''' cLfCr is the same constant as cLFCR, since Visual Basic names are not case-sensitive. Each
    ''' tip line, the last included, is followed by LF then CR.
    ''' </summary>
    Public clbLCalib_Efficiency_Tip As String = clbLCalib_Efficiency1_Tip & cLfCr & clbLCalib_Efficiency2_Tip & cLfCr & _
                 clbLCalib_Efficiency3_Tip & cLfCr & clbLCalib_Efficiency4_Tip & cLfCr & clbLCalib_Efficiency5_Tip & cLfCr & clbLCalib_Efficiency6_Tip & cLfCr & clbLCalib_Efficiency7_Tip & cLfCr & clbLCalib_Efficiency8_Tip & cLfCr & clbLCalib_Efficiency9_Tip & cLfCr
#End Region ' " clb_Tip_CalibrationEfficiency Tips"

    Public gsFirst_WarningMaxStr As String = ""
    Public gsFirst_Warning As String = _
        "Please note:" & cCR & c_CRLF & _
        c_CRLF & cCR & _
        "* The current calibration (= the calibration that  resides on" & c_CRLF & cCR & _
        "  the board) remains in effect  as  long  as  you don't  save" & c_CRLF & cCR & _
        "   a  new calibration by clicking the 'Save to Board' button." & c_CRLF & cCR & _
        c_CRLF & cCR & _
        "* Once  you  save  a  new  calibration,  the  previous" & c_CRLF & cCR & _
        "  calibration  is  overwritten  and  no  longer  exists. "

    Public IfYouSaveNewCalibration As String = "Please note: If you save the new calibration,"
    Public BoardsPreviousCalibration As String = " board's previous calibration will be overwritten."
    Public AreUwant2saveNewCalib As String = "Are you sure you want to save the new calibration?"

    ''' <summary>
    ''' Joined from three sentences, with a blank line before the question.
    ''' </summary>
    Public cAreUsureUwant2Calibrate As String = IfYouSaveNewCalibration & vbCrLf & BoardsPreviousCalibration & vbCrLf & vbCrLf & AreUwant2saveNewCalib


#Region " Cloud"

    Public sApplName As String = ""

#End Region

#Region " USB & COM Port Configuration "

    Public Driver_TYPE As String = ""

#End Region ' " USB & COM Port Configuration "

    Public Virtual_ELRELIO_Flag2 As Boolean = False

#Region " Title & Welcome Texts "

    Public WL_SUFFIX_Name As String = "-TOTAL"
    Public WLWelcomeTo_Text As String = "Welcome to"
    Public WL_PREFIX_Name As String = "ELRELIO-BAT"
    ''' <summary>
    ''' Built once at module start, so it includes whatever Cloud.sUse_CLOUD holds at that moment.
    ''' </summary>
    Public WLApplicationName As String = "BASIC-DISPLAY" & Cloud.sUse_CLOUD

#End Region ' " Title & Welcome Texts "

#Region " Settling Filtering "

    Public DT As Single = 1.0

#End Region ' " Settling Filtering "

    Public iBaudRateCur As Integer = cBaudRateComm ' 9600
    ''' <summary>
    ''' 21 slots, indices 0 to 20. Init_Resolution fills only 1, 2, 3, 4, 5, 8, 9 and 11, each at
    ''' its cN constant, and the rest stay Nothing.
    ''' </summary>
    Public Board_Param_Name(20) As String

    Public sCurrentStopMessage As String = ""

#Region " SerialComm Internal internalLogCommand Files "

    Public sShortPortNameLeftPart As String = ""
    Public sShortPortName As String = cShort_SCI_PortName
    Public sShortPortName_defined_Flag As Boolean = False

    ''' <summary>
    ''' Base name of the internal log. Add_to_LogFile replaces PORT with the open port number, e.g.
    ''' port 3 gives FileNameIntern3.Log, and writes to that name from then on.
    ''' </summary>
    Public csFileNameInternLog As String = "FileNameInternPORT.Log"
    Public sFileNameInternLog As String = csFileNameInternLog
    Public sFileNameUserActionsLog As String = "CalibrationUserActions.Log"

#End Region ' " SerialComm Internal internalLogCommand Files "

    Public Zast_Close_Flag As Boolean = False
    Public Caption_defined_Flag As Boolean = False

    Public Flag_StartOKcounter As Boolean = False


#Region " IsNumericX & Delay "

    ''' <summary>
    ''' A stricter IsNumeric check. Strings of two or more characters that IsNumeric accepts are
    ''' still rejected when they end in + or -, so "12-" fails while "-12" passes. A single
    ''' character passes whenever IsNumeric accepts it. Non-numeric input, including empty text,
    ''' gives False.
    ''' </summary>
    Public Function IsNumeric2(ByVal NumberStr As String) As Boolean
        If IsNumeric(NumberStr) Then
            Dim iLen As Integer = NumberStr.Length
            If iLen > 1 Then
                'caution: -12345 or 1234- IsNumeric - TRUE
                Dim LastChar As String = Right(NumberStr, 1)
                If LastChar = "-" Or LastChar = "+" Then
                    Return False
                Else
                    Return True
                End If
            Else
                Return True
            End If
        Else
            IsNumeric2 = False
        End If
    End Function

    ''' <summary>
    ''' Startup sequence. Each DLL check ends the application at once through Do_End_Application if
    ''' the file is missing from the working directory. PortList.ApplicationFolder is set before
    ''' Create_DefaultBDdataFullFolderName, which changes into it. Frm_SingleELRELIO_BAT exists
    ''' before the main form runs, so the log helpers can write to its label.
    ''' </summary>
    Public Sub Main()
        If Not File.Exists(sSDMan_dll) Then
            MessageBox.Show(sFile_SDMan_dll_not_exist, CommonMessages.cAttention, MessageBoxButtons.OK)
            Call Do_End_Application()
        End If
        If Not File.Exists(sNineRays_dll) Then
            MessageBox.Show(sFile_sNineRays_dll_not_exist, CommonMessages.cAttention, MessageBoxButtons.OK)
            Call Do_End_Application()
        End If
        ' Loads the main loop interval and the weight-only flag from TimerMainLoopInterval.txt
        ' before any form is constructed.
        Do_TimerMainLoopInterval()
        FastFilter.Read_FastFilterConfig()
        ' Stable mode is on exactly when the file named by UseStableModeByApplication_txt exists;
        ' its contents are not read.
        FastFilter.Flag_UseStableModeByApplication = System.IO.File.Exists(FastFilter.UseStableModeByApplication_txt)

        Call do_Debug()
        SimulatingBoards.Sim_Read_SimulatingBoards()
        TwoOrMoreAddresses.Read_simulateInvalidRS485addrFile()

        zast = New frmWelcome()
        zast.Text = zast.Text & "-" & cAppVersionNumber

        Master_M_Form = New frm_ELRELIO_BAT_BASIC_DISPLAY()

        F_SEL_PRT = New frmInitELRELIOPort()

        Dim s As String = System.Windows.Forms.Application.ExecutablePath.TrimStart
        Dim Newdirectory As DirectoryInfo = Directory.GetParent(s)
        ' ApplDir comes from the working directory at startup, and the last-port file path points
        ' into its parent folder.
        ApplDir = Directory.GetCurrentDirectory
        ApplDirParent = Directory.GetParent(ApplDir).FullName
        PortList.qLastPortConfig_fileFull = ApplDirParent & "\" & cLastPortConfig_txt

        ' Opening for output empties any earlier run's error log, which then gets a single start
        ' line with the date and time; iErrLogFileCounter is reset at the same point.
        Dim FileNum As Integer = FreeFile()
        iErrLogFileCounter = 0
        FileOpen(FileNum, ApplDir & "\" & csErrorLogFile, OpenMode.Output)
        PrintLine(FileNum, ApplDir & "\" & csErrorLogFile & " Start Date Time:  " & _
            Now.ToShortDateString & "  " & Now.ToShortTimeString)
        FileClose(FileNum)
        ' The welcome form is shown modelessly and repainted, then Delay keeps it up for 3333 ms.
        ' Delay sleeps before pumping messages, so the window does not respond during that time.
        zast.Show()
        ApplDir = Directory.GetCurrentDirectory()
        ' Create_DefaultBDdataFullFolderName and AddNewWirelessCommErrLogFile switch the working
        ' directory to this folder, so it must be set before either runs.
        PortList.ApplicationFolder = ApplDir
        zast.Refresh()
        Delay(3333)

        Frm_SingleELRELIO_BAT = New ELRELIO_BAT_RS485ADDR()

        Create_DefaultBDdataFullFolderName()
        ' Blocks until the main form closes; Main then returns.
        Master_M_Form.ShowDialog()

        Dim K As Integer
        K = 0
    End Sub


    ''' <summary>
    ''' Sleeps the calling thread for the whole interval and only then processes pending window
    ''' messages once. On the UI thread the window therefore stays frozen for the full delay.
    ''' </summary>
    Public Sub Delay(ByVal iTime_ms As Integer)
        System.Threading.Thread.Sleep(iTime_ms)            ' holds everything
        Application.DoEvents()                  'still processes windows messages, at least.
    End Sub

    ''' <summary>
    ''' Processes pending messages first, then sleeps, so messages arriving during the sleep wait
    ''' until the next pump.
    ''' </summary>
    Public Sub DoEventsAndDelay(ByVal iTime As Integer)
        Application.DoEvents()
        System.Threading.Thread.Sleep(iTime)
        Return
    End Sub
    ''' <summary>
    ''' Waits above 1000 ms (MinResolution) are split into ten sleeps of a tenth each, with a
    ''' message pump before each, so the UI reacts at least every tenth of the wait. E.g. 2500 gives
    ''' ten sleeps of 250 ms. Waits of 1000 ms or less get one pump and one sleep.
    ''' </summary>
    Public Sub DelayWithDoEvents(ByVal iTime As Integer)
        If iTime > MinResolution Then
            Dim iCounter As Integer = CInt(0.1 * iTime)

            For i As Integer = 1 To 10
                Application.DoEvents()
                System.Threading.Thread.Sleep(iCounter)
            Next
        Else
            Application.DoEvents()
            System.Threading.Thread.Sleep(iTime)
        End If

        Return
    End Sub

    ''' <summary>
    ''' Breaks into the debugger only when cStop is True.
    ''' </summary>
    Public Sub DoStop()
        If cStop Then Debugger.Break()
    End Sub

    ''' <summary>
    ''' Returns the trimmed text after the first occurrence of the separator, or an empty string
    ''' when the separator is absent; e.g. ("Unit: kg ", ": ") gives "kg". An empty separator
    ''' matches at position 0, so the whole string comes back trimmed.
    ''' </summary>
    Public Function Get_RightPart(ByVal sFull_String As String, ByVal sSeporator As String) As String
        Dim iPos As Integer = sFull_String.IndexOf(sSeporator)
        Dim iLen As Integer = sSeporator.Length

        If iPos >= 0 Then
            Dim sRight_of_Separator As String = sFull_String.Substring(iPos + iLen)
            Return sRight_of_Separator.Trim()
        Else
            Return ""
        End If

    End Function

    ''' <summary>
    ''' Appends one line to the internal log, opening and closing the file on each call. Before a
    ''' port is open, the base name containing PORT is used. Once m_ELRELIOPort is positive, the
    ''' name switches to the port-specific one. If the base file still exists, it is copied over the
    ''' port file, replacing any older one, and then deleted, so lines logged before the port opened
    ''' carry over. The name is relative and follows the working directory.
    ''' </summary>
    Public Sub Add_to_LogFile(ByVal LogString As String)

        If ELRELIO_BAT_COMMON.m_ELRELIOPort > 0 Then
            sFileNameInternLog = csFileNameInternLog.Replace("PORT", CStr(ELRELIO_BAT_COMMON.m_ELRELIOPort))

            If System.IO.File.Exists(csFileNameInternLog) Then
                System.IO.File.Copy(csFileNameInternLog, sFileNameInternLog, True) ' rewrite if existed
                System.IO.File.Delete(csFileNameInternLog)
            End If
        End If

        iFnumLog = FreeFile()
        FileOpen(iFnumLog, sFileNameInternLog, OpenMode.Append)
        PrintLine(iFnumLog, LogString)
        FileClose(iFnumLog)
    End Sub

    ''' <summary>
    ''' The End statement stops the process immediately, so no code after the call runs, including
    ''' the rest of Main.
    ''' </summary>
    Public Sub Do_End_Application()
        End
    End Sub


    ''' <summary>
    ''' Maps the platform and version numbers to a short label. Under Win32NT, major 5 with a minor
    ''' outside 0 to 2 matches no case and reaches Return Nothing, as does any unlisted platform.
    ''' Major 6 gives one label for every minor, and any other major gives Unknown.
    ''' </summary>
    Public Function GetOSVersion() As String
        Select Case Environment.OSVersion.Platform
            Case System.PlatformID.Win32S
                Return "Win 3.1"
            Case System.PlatformID.Win32Windows
                Select Case Environment.OSVersion.Version.Minor
                    Case 0
                        Return "Win95"
                    Case 10
                        Return "Win98"
                    Case 90
                        Return "WinME"
                    Case Else
                        Return "Unknown"
                End Select
            Case System.PlatformID.Win32NT
                Select Case Environment.OSVersion.Version.Major
                    Case 3
                        Return "NT 3.51"
                    Case 4
                        Return "NT 4.0"
                    Case 5
                        Select Case Environment.OSVersion.Version.Minor
                            Case 0
                                Return "Win2000"
                            Case 1
                                Return "WinXP"
                            Case 2
                                Return "Win2003"
                        End Select
                    Case 6
                        Return "Vista/Win2008Server"
                    Case Else
                        Return "Unknown"
                End Select
            Case System.PlatformID.WinCE
                Return "Win CE"
        End Select
        Return Nothing
    End Function

    ''' <summary>
    ''' Formats as year/month/day hour:minute:second, with every part after the year padded to two
    ''' digits and a trailing space. E.g. month 3, day 7 at 9:05:03 gives the year, then /03/07
    ''' 09:05:03 and a space. The hour uses the 24-hour clock.
    ''' </summary>
    Public Function Get_DateTime(ByVal dt As Date) As String
        Dim sDateTime As String = ""
        sDateTime += dt.Year & "/"
        Dim i As Integer = dt.Month
        If i < 10 Then sDateTime += "0"
        sDateTime += i & "/"
        i = dt.Day
        If i < 10 Then sDateTime += "0"
        sDateTime += i & " "

        i = dt.Hour
        If i < 10 Then sDateTime += "0"
        sDateTime += i & ":"
        i = dt.Minute
        If i < 10 Then sDateTime += "0"
        sDateTime += i & ":"
        i = dt.Second
        If i < 10 Then sDateTime += "0"
        sDateTime += i & " "
        Return sDateTime
    End Function
    ''' <summary>
    ''' Writes each top-level control of Master_M_Form as a line Name.Text = "text" into
    ''' Master_M_Form_Controls.txt, replacing the file. A control whose name starts with Gr also
    ''' gets its direct children listed between &lt;&lt;== and ==&gt;&gt;, indented by three spaces;
    ''' deeper nesting is not walked. Master_M_Form must already exist.
    ''' </summary>
    Public Sub Controls_Text_Out()
        Dim snn As String = ""
        Dim ctl As Control
        Dim ct As Control

        Dim ifile As Integer = FreeFile()
        FileOpen(ifile, sMaster_M_Form_Controls_txt, OpenMode.Output)

        For Each ctl In Master_M_Form.Controls
            snn = ctl.Name & ".Text = " & """" & ctl.Text & """"
            PrintLine(ifile, snn)
            If snn.Substring(0, 2) = "Gr" Then
                PrintLine(ifile, "<<==")
                For Each ct In ctl.Controls
                    snn = "   " & ct.Name & ".Text = " & """" & ct.Text & """"
                    PrintLine(ifile, snn)
                Next
                PrintLine(ifile, "==>>")
            End If
        Next

        FileClose(ifile)

    End Sub

#Region " String Manipulations "

    Public Sub do_Debug()
        Dim ff As Single = 1.0

    End Sub

    ''' <summary>
    ''' Rounds the weight to the nearest multiple of the resolution, with halves going up, and
    ''' returns it as text in the current culture. E.g. 12.37 with 0.05: 247.4 + 0.5 = 247.9, floor
    ''' 247, times 0.05 gives 12.35. -12.37 gives -247.4 + 0.5 = -246.9, floor -247, so -12.35. A
    ''' zero resolution makes the quotient infinite, and CInt throws an overflow.
    ''' </summary>
    Public Function Get_Wgt_with_Resolution(ByVal fWgt As Single, ByVal fResolution As Single) As String
        Dim WgtFixed As Single = 0
        Dim Wgt As String = ""
        Dim WgtDivideByRes As Single = fWgt / fResolution
        Dim WgtDivideByResIncByHalf As Single = WgtDivideByRes + 0.5F
        Dim WgtDivideByResIncByHalfFloor As Double = Math.Floor(WgtDivideByResIncByHalf)
        Dim WgtDivideByResIncByHalfFloorInt As Integer = CInt(WgtDivideByResIncByHalfFloor)
        WgtFixed = WgtDivideByResIncByHalfFloorInt * fResolution
        Wgt = WgtFixed.ToString
        Return Wgt
    End Function


    ''' <summary>
    ''' Pads a label's text with dots until it reaches the label's width minus 10 pixels, measuring
    ''' with a hidden auto-sized scratch label. Text already wider is first cut from the end until
    ''' it fits, then padded. LbL keeps its own width; only its text changes. Text too long to be
    ''' cut far enough makes Substring throw outside the Try.
    ''' </summary>
    Public Sub AddDots2end(ByRef LbL As Label)
        Dim lb As New Label
        lb.AutoSize = True
        Dim WidthLbL As Integer = LbL.Width
        Dim LessWidth As Integer = 10

        Dim NewWidth As Integer = WidthLbL - LessWidth

        lb.Text = LbL.Text

        Dim sText As String = LbL.Text
        Dim iTextLen As Integer = sText.Length
        Dim iCharLess As Integer = 0
        lb.Visible = False

        If lb.Width > NewWidth Then
            ' iCharLess is raised before the first Substring, so the first cut already drops two
            ' characters.
            iCharLess = 1
            While (lb.Width > NewWidth)
                iCharLess += 1
                lb.Text = sText.Substring(0, iTextLen - iCharLess)
            End While
        Else
        End If

        Try
            If Not (lb.Width > NewWidth) Then
                ' Dots are added one at a time until the scratch label reaches the target width,
                ' so the result can pass it by part of a dot.
                While (lb.Width < NewWidth)
                    lb.Text = lb.Text + "."
                End While
                LbL.Text = lb.Text
            End If
        Catch ex As Exception
            MessageBox.Show("3")
        End Try

    End Sub

#End Region ' " String Manipulations "

#End Region ' " IsNumericX & Delay "

#Region " File Manipulations: "

    ''' <summary>
    ''' Builds a name from day, month abbreviation, year, hour, minute and second. With three or
    ''' more separator characters, the first goes between day, month and year, the second between
    ''' date and time, and the third between time parts; fewer keeps dashes everywhere. E.g.
    ''' separators "_ ." with day 7, month 3, 09:05:03 give 7_Mar_, the year, then " 09.05.03".
    ''' Months(0) is a placeholder so month numbers index directly.
    ''' </summary>
    Public Function GetAutoDateTimeName(ByVal TodayDate As Date, Optional ByVal seporators As String = "") As String

        Dim sToday As String
        Dim sTime As String
        Dim oq As String = "-"
        Dim sl As String = "-"
        Dim nn As String = "-"


        If seporators.Length >= 3 Then

            oq = seporators.Substring(0, 1)
            sl = seporators.Substring(1, 1)
            nn = seporators.Substring(2, 1)
        End If
        Dim Months() As String = {"_", "Jan", "Feb", "Mar", "Apr", "May", "Jun", "Jul", _
                                   "Aug", "Sep", "Oct", "Nov", "Dec", "Jun"}

        sToday = TodayDate.ToLongDateString   ' " April 20, 1997"
        sToday = CStr(TodayDate.Day) & oq & Months(TodayDate.Month) & oq & CStr(TodayDate.Year)

        sTime = Format(TodayDate.Hour, "00") & nn
        sTime = sTime & Format(TodayDate.Minute, "00") & nn
        sTime = sTime & Format(TodayDate.Second, "00")
        Return sToday & sl & sTime

    End Function

    ''' <summary>
    ''' First asks the simulated boards, using the three digits of the first command, e.g. 274 from
    ''' r274, and returns any non-empty answer. Otherwise it reads name chunks from the board in
    ''' command order until a reply is zero or slots 0 to 10 have been sent. Non-numeric replies,
    ''' and replies above 16777215 in magnitude, are stored as 6250335. Init_Calib_Name_R_Command
    ''' must have run first.
    ''' </summary>
    Public Function GetCalibrationName() As String
        GetCalibrationName = ""
        Dim [csng] As String = ""
        Dim icmdNr As Integer = 0
        Dim sVal As String

        Dim sSDcalibName As String = SimulatingBoards.Sim_Get_Serial_Number_OR_CN(iCalib_NameR(icmdNr).Substring(1, 3))
        If sSDcalibName <> "" Then Return sSDcalibName

        ' Seeds a non-zero value so the While test passes on the first pass; the test compares the
        ' text numerically with 0.
        sVal = "1" ' to start loop

        While sVal <> 0 And icmdNr <= cN11_Time - 1
            ' Sends the command without its first character, e.g. 274 followed by the carriage
            ' return.
            [csng] = ELRELIO_BAT_COMMON.ReadELRELIO_BAT_Param(iCalib_NameR(icmdNr).Substring(1))

            sVal = [csng]
            Dim value1 As Double

            If IsNumeric2([csng]) Then
                value1 = CDbl([csng])
            Else
                value1 = 6250335
            End If

            ' 16777215 is 2^24 - 1, the largest magnitude kept; a reply of 20000000, for example,
            ' is replaced.
            If Math.Abs(value1) > 16777215 Then
                iCalib_Name(icmdNr) = 6250335
            Else
                If IsNumeric2(sVal) Then
                    sVal = CStr(value1)
                Else
                    sVal = CStr(6250335)
                End If

                ' CInt rounds a fractional reply to the nearest integer, with halves going to
                ' even.
                iCalib_Name(icmdNr) = CInt(sVal)
            End If
            icmdNr += 1

        End While

        Return Get_Clib_Name_From_Int32_Array()

    End Function

    ''' <summary>
    ''' Concatenates the text that Get_3_Chars_From_Int32 returns for each entry of iCalib_Name,
    ''' from index 0 up to and including 11 (cN11_Time), and stops before the first zero entry. A
    ''' zero in slot 0 gives an empty name.
    ''' </summary>
    Private Function Get_Clib_Name_From_Int32_Array() As String
        Dim sCLibName As String = ""
        Dim i As Integer = 0
        Do
            If iCalib_Name(i) = 0 Then
                Return sCLibName
            End If

            sCLibName += ELRELIO_BAT_COMMON.Get_3_Chars_From_Int32(iCalib_Name(i))
            i += 1
        Loop While i <= cN11_Time

        Return sCLibName
    End Function

    ''' <summary>
    ''' Returns the path up to and including its last backslash, e.g. C:\Data\run.txt gives
    ''' C:\Data\. A path with no backslash gives an empty string.
    ''' </summary>
    Public Function GetFullFolderOfFile(ByVal fullFilePath As String) As String
        Dim iFolderEndChar As Integer = -1
        Dim sFolder As String = ""
        iFolderEndChar = fullFilePath.LastIndexOf("\")
        If iFolderEndChar >= 0 Then
            sFolder = fullFilePath.Substring(0, iFolderEndChar + 1)
        End If
        Return sFolder
    End Function

    ''' <summary>
    ''' Shows a warning with the place text and the exception message, if any; a Nothing exception
    ''' leaves that line empty. OK returns to the caller, and Cancel ends the application through
    ''' Do_End_Application.
    ''' </summary>
    Public Sub StopMessageBox(ByVal place As String, Optional ByVal ex As Exception = Nothing)
        Dim s As String = ""
        Dim exMessage As String = ""
        If Not ex Is Nothing Then
            exMessage = ex.Message
        End If

        s += "        Oops," & vbCrLf
        s += "Some unexpected condition occurred:" & vbCrLf & c_CRLF
        s += "Probably communication error.," & vbCrLf
        s += "Please check USB & cable connections.," & vbCrLf & c_CRLF
        s += place & vbCrLf & exMessage & c_CRLF
        s += c_CRLF
        s += c_CRLF
        s += "Click 'OK' to continue, ignoring this condition." & vbCrLf
        s += "or" & vbCrLf
        s += "or Click 'Cancel' to terminate application." & vbCrLf & c_CRLF

        s += "If this message persists, please send to:" & vbCrLf
        s += "* engineer1@vendor.example" & vbCrLf
        s += "* engineer2@vendor.example" & vbCrLf
        s += "   The following: " & vbCrLf
        s += "* Screenshot of this message" & vbCrLf
        s += "* Description of the scenario that led up to this message" & vbCrLf
        Dim answ As DialogResult = MessageBox.Show(s, CommonMessages.cAttention, MessageBoxButtons.OKCancel, _
                MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
        If answ = DialogResult.Cancel Then Do_End_Application()
    End Sub
    ''' <summary>
    ''' Returns the local time as year-month-day / hour:minute:second with two-digit parts, e.g.
    ''' month 3, day 7 at 9:05:03 gives the year, then -03-07 / 09:05:03. One DateTime.Now read
    ''' keeps all parts from the same instant.
    ''' </summary>
    Public Function getNowDateTime_as_YYYY_MO_DD_HH_MI_SS() As String
        Dim ndt As DateTime = DateTime.Now
        Dim YY As Integer
        Dim MO, DD, HH, MI, SS As String
        YY = ndt.Year
        MO = ndt.Month.ToString("00")
        DD = ndt.Day.ToString("00")
        HH = ndt.Hour.ToString("00")
        MI = ndt.Minute.ToString("00")
        SS = ndt.Second.ToString("00")

        getNowDateTime_as_YYYY_MO_DD_HH_MI_SS = YY & "-" & MO & "-" & DD & " / " & HH & ":" & MI & ":" & SS
    End Function
    ''' <summary>
    ''' Starts a fresh wireless error log by overwriting it with one start line, then sets CommError
    ''' to -1 so the first logged error displays as 0. Any failure, such as the file being held
    ''' elsewhere, goes to ShowMsg_FileIsBeingUsedByAtherAppl and leaves CommError as it was.
    ''' </summary>
    Public Sub CreateWirelessCommErrLogFile()
        Dim iFile As Integer = FreeFile()
        Try
            FileOpen(iFile, sWirelessCommErrLogFile, OpenMode.Output)

            PrintLine(iFile, sApplName & " started on " & getNowDateTime_as_YYYY_MO_DD_HH_MI_SS)
            FileClose(iFile)
            CommError = -1

        Catch ex As Exception
            ShowMsg_FileIsBeingUsedByAtherAppl()
        End Try

    End Sub

    ''' <summary>
    ''' Appends one timestamped line with the place and the text, increments CommError, and shows
    ''' the count in the label of Frm_SingleELRELIO_BAT. When a port is open, it first switches the
    ''' working directory to the application folder, where it then stays. It also moves to the
    ''' port-specific name, copying over and deleting any base-name file. Every exception in the
    ''' block, not just file errors, leads to the file-in-use message.
    ''' </summary>
    Public Sub AddNewWirelessCommErrLogFile(ByVal Place As String, ByVal text As String)
        Try
            Dim iFile As Integer = FreeFile()

            If ELRELIO_BAT_COMMON.m_ELRELIOPort > 0 Then
                System.IO.Directory.SetCurrentDirectory(PortList.ApplicationFolder)
                sWirelessCommErrLogFile = csWirelessCommErrLogFile.Replace("PORT", CStr(ELRELIO_BAT_COMMON.m_ELRELIOPort))
                If System.IO.File.Exists(csWirelessCommErrLogFile) Then
                    System.IO.File.Copy(csWirelessCommErrLogFile, sWirelessCommErrLogFile, True) ' rewrite if existed
                    System.IO.File.Delete(csWirelessCommErrLogFile)
                End If
            End If

            FileOpen(iFile, sWirelessCommErrLogFile, OpenMode.Append)
            PrintLine(iFile, getNowDateTime_as_YYYY_MO_DD_HH_MI_SS & " Place: " & Place & " " & text)
            FileClose(iFile)
            CommError += 1
            Frm_SingleELRELIO_BAT.LbLDateTime.Text = CStr(CommError)

        Catch ex As Exception
            ShowMsg_FileIsBeingUsedByAtherAppl()
        End Try
    End Sub
    ''' <summary>
    ''' Sets ELRELIO_BAT_COMMON.DeltaDelayWiless first, then returns what
    ''' Frm_SingleELRELIO_BAT.GetDeltaDelayWireless gives. Without wireless the value is 0. With
    ''' wireless it is read from the first line of DeltaDelayWireLess.txt in the working directory,
    ''' and the file is created holding 221 if missing. A non-numeric or empty first line makes CInt
    ''' or LineInput throw to the caller.
    ''' </summary>
    Public Function GetDeltaDelayWirelesParam() As Integer
        Dim iDeltaDelayWiless As Integer = 0

        If Not ELRELIO_BAT_COMMON.bWirelessComm Then
            ELRELIO_BAT_COMMON.DeltaDelayWiless = iDeltaDelayWiless
            GetDeltaDelayWirelesParam = Frm_SingleELRELIO_BAT.GetDeltaDelayWireless()
            Return GetDeltaDelayWirelesParam
        Else
            Dim iFile As Integer = FreeFile()
            If Not System.IO.File.Exists("DeltaDelayWireLess.txt") Then
                FileOpen(iFile, "DeltaDelayWireLess.txt", OpenMode.Output)
                PrintLine(iFile, "221")
                FileClose(iFile)

            End If
            iFile = FreeFile()
            FileOpen(iFile, "DeltaDelayWireLess.txt", OpenMode.Input)
            iDeltaDelayWiless = CInt(LineInput(iFile))
            FileClose(iFile)
            ELRELIO_BAT_COMMON.DeltaDelayWiless = iDeltaDelayWiless
            GetDeltaDelayWirelesParam = Frm_SingleELRELIO_BAT.GetDeltaDelayWireless()
            Return GetDeltaDelayWirelesParam

        End If

    End Function
    ''' <summary>
    ''' Escalates over repeated file failures. The first call shows an OK warning, the second a
    ''' Retry/Cancel box, and later calls return silently, so the user is asked at most twice per
    ''' run. Cancel ends the application; any other answer advances Flag_FileIsBeingUsedByAtherAppl.
    ''' </summary>
    Public Sub ShowMsg_FileIsBeingUsedByAtherAppl()

        If Flag_FileIsBeingUsedByAtherAppl > 1 Then
            Return
        End If
        Dim smsg As String

        smsg = "File '" & sWirelessCommErrLogFile & "' is used by another application." & vbCrLf
        smsg += "Close the application that uses this file." & vbCrLf
        smsg += "Click OK – to continue." & vbCrLf

        Dim smsgP As String = "Still file '" & sWirelessCommErrLogFile & "' is used by another application." & vbCrLf
        smsgP += "Click 'Retry’ to continue anyway (without producing log file)," & vbCrLf
        smsgP += " or ‘Cancel’ to terminate application." & vbCrLf

        Dim answ As DialogResult
        If Flag_FileIsBeingUsedByAtherAppl <= 0 Then
            answ = MessageBox.Show(smsg, CommonMessages.cAttention, MessageBoxButtons.OK, _
                                  MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
        Else
            smsg = smsgP
            answ = MessageBox.Show(smsg, CommonMessages.cAttention, MessageBoxButtons.RetryCancel, _
                                 MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
        End If
        If answ = DialogResult.Cancel Then
            Do_End_Application()
        Else
            Flag_FileIsBeingUsedByAtherAppl += 1
        End If

    End Sub
    Public Sub Do_TimerMainLoopInterval()
        Dim sTimerMainLoopInterval As String = ""
        Dim sFlag_Read_Wgt_Only As String = ""
        Dim sTimerMainLoopIntervalFile As String = "TimerMainLoopInterval.txt"
        Dim iFile As Integer = FreeFile()

        TimerMainLoopInterval = ciTimerMainLoopInterval
        Flag_Read_Wgt_Only = False
        If System.IO.File.Exists(sTimerMainLoopIntervalFile) Then
            Try
                FileOpen(iFile, sTimerMainLoopIntervalFile, OpenMode.Input)
                sTimerMainLoopInterval = LineInput(iFile)
                ' Only text passing IsNumeric2 is converted, so 200- is rejected and the default
                ' stays.
                If IsNumeric2(sTimerMainLoopInterval) Then
                    TimerMainLoopInterval = CInt(sTimerMainLoopInterval)
                    If TimerMainLoopInterval < 10 Then TimerMainLoopInterval = ciTimerMainLoopInterval
                End If
                sFlag_Read_Wgt_Only = LineInput(iFile)
                If sFlag_Read_Wgt_Only = "Flag_Read_Wgt_Only:True" Then
                    Flag_Read_Wgt_Only = True
                End If
            Catch ex As Exception
            End Try

        Else
            TimerMainLoopInterval = ciTimerMainLoopInterval
        End If

        FileClose(iFile)
    End Sub
    ''' <summary>
    ''' Creates the data folder as a sibling of the application folder. For example, C:\Tool\Bin
    ''' gives C:\Tool\ELRELIO-BAT-BASIC-DISPLAY-DATA. The leading backslash in
    ''' csDefaultBasicDisplayDataFolder supplies the separator. Failures, including an application
    ''' folder at a root with no parent, are swallowed. The current directory is restored to the
    ''' application folder either way.
    ''' </summary>
    Public Sub Create_DefaultBDdataFullFolderName()
        Dim defaultBDdataFullFolderName As String = ""

        ' Runs outside the Try, so an unset or missing application folder throws out of this
        ' routine instead of being swallowed.
        IO.Directory.SetCurrentDirectory(PortList.ApplicationFolder)
        Try
            Dim newDirectory As DirectoryInfo = Directory.GetParent(PortList.ApplicationFolder)


            Dim BDdataFolder As String = newDirectory.FullName & csDefaultBasicDisplayDataFolder

            If Not Directory.Exists(BDdataFolder) Then Directory.CreateDirectory(BDdataFolder)
            ' Entering the new folder makes GetCurrentDirectory return its full path; a folder
            ' that cannot be entered also lands in the Catch.
            IO.Directory.SetCurrentDirectory(BDdataFolder)
            defaultBDdataFullFolderName = Directory.GetCurrentDirectory()

        Catch ex As Exception
            Dim sEx As String = ex.Message
        End Try

        IO.Directory.SetCurrentDirectory(PortList.ApplicationFolder)

    End Sub

#End Region ' " File Manipulations: "

End Module
