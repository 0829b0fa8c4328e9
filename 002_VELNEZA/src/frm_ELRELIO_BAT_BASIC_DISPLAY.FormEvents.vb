' Runs the main display form's startup, its polling loop and its exit, and formats weights to a
' calibration resolution. Load shows the splash form zast. Activated then runs once: it checks the
' decimal symbol, picks a driver type, and loops until a saved port answers. It then reads the
' calibration parameters, shows the form and calls do_A2D_WGT, which opens the port and starts
' TimerMainLoop. Each tick runs Do_A1mainLoop3 with the timer paused, and button clicks only raise
' flags that this loop acts on. GetFinalResolution, GetDecimals, GetNewFormat and GetFinalStrain
' feed each other through Get_WeightInReosolutionFormat, and closing ends the process through
' End_Application.
Option Explicit On
Option Infer Off
Imports System.Math
Imports System.Threading
Imports System.Globalization
Imports System.ComponentModel
Imports System.Runtime.InteropServices
Imports System.IO
Imports System.IO.Ports
#Region " Information "
' Use to monitor for four load cell meters
#End Region
Partial Public Class frm_ELRELIO_BAT_BASIC_DISPLAY
    Inherits System.Windows.Forms.Form

#Region "Form events"

    ''' <summary>
    ''' Shows the splash form first so it is on screen while the slow startup in the Activated
    ''' handler runs, then sets the start-run state and the multi-line button captions.
    ''' </summary>
    Private Sub frm_ELRELIO_BAT_BASIC_DISPLAY_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        zast.Show()
        CurrST_DL_Par = ST_DL_Par.StartRun
        LbLOkCounter.Text = "11"
        btnShowTotalWeght.Text = "Show" & vbCrLf & "Total Weight/Force" & vbCrLf & "on Full Screen"
        toolTip1.SetToolTip(txtWeight_base, "Weight/Force")
        btnRefreshDateTime.Text = "Update Date/Time " & vbCrLf & " of all boards"
        BtnSelectAnotherPort.Text = "Select Port"
    End Sub

    ''' <summary>
    ''' Activated is raised each time the form gains focus, so nearly all of this body is guarded to
    ''' run only once.
    ''' </summary>
    Private Sub frm_ELRELIO_BAT_BASIC_DISPLAY_Activated(sender As Object, e As EventArgs) Handles Me.Activated
        Dim i As Integer
        i = iBaudRateCur

        ' The flag is set before the first message box and before any splash work, so
        ' re-activations those windows cause while startup is still running return here at once.
        If Activated_form_Flag Then Exit Sub ' OPTIMIZATION Form2_Activated 
        ELRELIO_BAT_COMMON.DeltaDelayWiless = GetDeltaDelayWirelesParam()            ' Read the Delay_Wireless parameter
        CreateWirelessCommErrLogFile()
        iErrLogFileCounter = 0
        Color_Data_Changed = System.Drawing.Color.LightBlue  ' DEFAULT COLOR BACKGROUND
        ContinueMode = True
        ' The form stays hidden for the whole startup and is shown only after the splash is closed
        ' further down.
        Visible = False
        Activated_form_Flag = True ' Optimization
        DecSym = Get_DecSymbol()

        ' Get_DecSymbol gives "." or the culture's separator. The code below compares and splits
        ' resolution strings on ".", for example Mid(FinalResolution, 2, 1) = "." and Case "0.1",
        ' so any other separator ends the application.
        If DecSym <> "." Then
            MessageBox.Show(CommonMessages.TheDecimalSymbol, CommonMessages.cAttention, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Do_End_Application()
        End If

        Visible = False
        Dim OS_Version As String
        OS_Version = GetOSVersion()
        ' The driver file is checked only on XP; GetELRELIO_Driver_Type may return "COM", "NONE"
        ' or Nothing, while every other system gets "COM".
        If (OS_Version = "WinXP") Then
            Driver_TYPE = GetELRELIO_Driver_Type()
        Else
            Driver_TYPE = "COM" ' default for all Windows except WimXP
        End If

        txtA2D_Fast.Text = ""
        txtA2D_Fast.Visible = False

        ' This starting value is replaced on the first pass, before it is tested.
        Dim ReadPort As Integer = 11
        Dim l As Integer

        'START OBJECT STATE LOOP

        While True

            'OBJECT STATE 1 -- GET PORT NUM, ASSIGN ELRELIOPort and MasterForm_Flag
            i = iBaudRateCur

            ReadPort = F_SEL_PRT.Get_Port_NumberFromFile()

            ' The loop ends when the saved port is outside 1 to 255 or when it answers as an ELRELIO
            ' port. Otherwise the port list is shown and the saved port is read again.
            If (ReadPort >= 1 And ReadPort <= 255) Then

                'ProgressBar
                l = 1

                ' Sets the splash bar range to 0..100 before show_ProgressBar_Value advances it.
                zast.ProgressBar1.Maximum = 100
                zast.ProgressBar1.Minimum = (0)
                zast.show_ProgressBar_Value()

                'OBJECT STATE 2 -- CHECK IF PORT IS VALID, IF NOT, MAKE NEW SELECTION DIALOG
                zast.TopMost = True
                F_SEL_PRT.Hide()

                'OBJECT STATE 3 (IS_VALID)
                If (TwoOrMoreAddresses.Is_ELRELIO_Port(ReadPort)) Then

                    ' From here on m_ELRELIOPort is the port that do_A2D_WGT opens and that error
                    ' handling reports.
                    MasterForm_Flag = True
                    m_ELRELIOPort = ReadPort
                    ' The board count is taken from the length of the RS485 address array, not
                    ' from any reply on the port.
                    TotalBoards = ELRELIO_BAT_COMMON.RS485addr_Arr.Length()
                    zast.show_ProgressBar_Value()
                    ShowPOrtNumber(m_ELRELIOPort)
                    ' Saving the port lets Get_Port_NumberFromFile return it on the next run, so
                    ' the list is skipped when the port still answers.
                    F_SEL_PRT.Save_LastPort_Config(m_ELRELIOPort)
                    AddNewWirelessCommErrLogFile("Connected to port:", CStr(m_ELRELIOPort))
                    zast.show_ProgressBar_Value()
                    Exit While ' exit object-state machine loop

                Else
                    ' Shows the port list with the start button disabled and
                    ' ManualSelectedPort_flag cleared; the loop then goes around again and reads
                    ' the saved port afresh.
                    F_SEL_PRT.ShowPorts(0)
                    F_SEL_PRT.btnUserAction.Text = CommonMessages.cClick_when_Disconnected
                    F_SEL_PRT.btnStart.Enabled = False
                    F_SEL_PRT.ManualSelectedPort_flag = False
                End If

            Else
                ' An out-of-range port leaves the loop without setting m_ELRELIOPort or
                ' MasterForm_Flag, so both keep their earlier values.
                Exit While
            End If
        End While

        'END OBJECT STATE LOOP

        zast.show_ProgressBar_Value() ' 3
        Dim k As Integer

        'ProgressBar
        ELRELIO_BAT_COMMON.App_To_ErrorLogFile(Me.Text, 0)
        F_SEL_PRT.Top = 0
        F_SEL_PRT.Left = 580

        iBaudRateCur = iBaudRateCur
        ' Small steps after show_ProgressBar_Value; the loop below then sets the bar value
        ' directly.
        zast.ProgressBar1.Value += 1
        gCaption_origin = Me.Text
        LbLBaudRate.Text = iBaudRateCur
        zast.ProgressBar1.Value += 1

        ' Calibration parameters are read while the form is still hidden and before TimerMainLoop
        ' starts, so the first tick already has them.
        Read_ELRELIO_BAT_All_Calib_Parameters2(1)        ' READ
        k = 0
        zast.TopMost = False
        zast.BringToFront()
        ' Steps the bar through 10, 20 ... 90 with 200 ms pauses, about 1.8 s in all, before it is
        ' set to the maximum.
        For k = 1 To 9
            zast.ProgressBar1.Value = k * 10
            Delay(200)
            zast.Refresh()
        Next

        ' Restores the caption captured above, so any change made to Me.Text after that capture is
        ' undone.
        Me.Text = gCaption_origin

        zast.ProgressBar1.Value = zast.ProgressBar1.Maximum
        Delay(200)
        F_SEL_PRT.Hide()
        zast.ProgressBar1.Value = zast.ProgressBar1.Maximum
        zast.ProgressBar1.Visible = False
        zast.Refresh()
        zast.Hide()

        Me.Visible = True
        Me.Focus()

        ' Beginning of Form INITIALIZATION

        A2D_WGT_Flag = True
        Activated_form_End_Flag = True

        ' Puts a placeholder in the weight display until the first reading replaces it.
        DLED_Weight.Text = "9999999"
        Flag_Ready = True
        btnOk.Focus()

        ' Last step of startup; from here the form is driven by TimerMainLoop ticks.
        do_A2D_WGT()
    End Sub
    '*****************************************************************************
    Private Function WarningBeforeExit() As Boolean
        Dim strMsg As String = ""
        strMsg = CommonMessages.cAreUsureUwant2ExitFromAPP_no_changes '"Are you sure that you want to exit the program NOW?" & dblQt & no changes will be saved!"
        ' Button2 makes No the default, so pressing Enter does not exit.
        Dim intResult As DialogResult = MessageBox.Show(strMsg, CommonMessages.cAttention, MessageBoxButtons.YesNo, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button2)
        ' Repaints the form after the dialog closes, before the caller acts on the answer.
        Me.Refresh()

        If intResult = Windows.Forms.DialogResult.Yes Then
            Return True
        Else ' intResult = Windows.Forms.DialogResult.No
            Return False
        End If

    End Function
    '*****************************************************************************

    Private Sub frm_ELRELIO_BAT_BASIC_DISPLAY_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing
        ' Any answer but Yes cancels the close. On Yes, End_Application ends the process, so the
        ' close never finishes by the normal route.
        If Not WarningBeforeExit() Then
            e.Cancel = True
        Else
            End_Application()
        End If
    End Sub
#End Region

#Region "gets and sets"

    '******************************************************************************************

    '****************************************************************************************

    Private Sub do_A2D_WGT()

        ' The outer Try guards opening the port; the inner one guards starting the timer.
        Dim k As Integer = 0
        Dim Flag_Card_is_Bad As Integer = 0
        Dim sldWgt As Single = 0
        Dim alty As Integer = 0
        Dim sErr_Message As String
        Dim err_Mess As String

        Try

            A2D_WGT_Flag = True
            ' If opening throws, the inner block is skipped, TimerMainLoop is never enabled, and
            ' no polling happens.
            TwoOrMoreAddresses.SerialPortOpen(m_ELRELIOPort)

            'START: funtions from A2D class

            Try
                ' A 200 ms interval sets the polling rate of Do_A1mainLoop3, because the tick
                ' handler runs one pass per tick.
                TimerMainLoop.Interval = 200
                TimerMainLoop.Enabled = True

            Catch exp1 As Exception
                Flag_Card_is_Bad = 30
                sErr_Message = err_Mess

                If exp1.Message.IndexOf("Cast from string") >= 0 Then
                    MessageBox.Show(exp1.Message & "Card not connected!!! // Loop_x =" & k, CommonMessages.cAttention, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    DoStop()
                End If
                ' Both catch blocks set A2D_WGT_Flag from CommunicationTest and log under a
                ' different tag, so the log shows which stage failed.
                A2D_WGT_Flag = ELRELIO_BAT_COMMON.CommunicationTest(exp1)
                Print_Exceptions("do_A2D_WGT -3", exp1.Message)
            End Try

            'END:  functions from A2D code

        Catch exp3 As Exception
            Flag_Card_is_Bad = 4
            A2D_WGT_Flag = ELRELIO_BAT_COMMON.CommunicationTest(exp3)

            ' Only a failure whose message contains "Unable to open COM" is shown to the user; all
            ' others are only logged.
            If exp3.Message.IndexOf("Unable to open COM") >= 0 Then

                MessageBox.Show("Card not connected!!!! ", CommonMessages.cAttention, MessageBoxButtons.OK, MessageBoxIcon.Information)

            End If
            Print_Exceptions("do_A2D_WGT -4", exp3.Message)
        End Try


    End Sub

#End Region

#Region "3000 series SDI485A conversion code"

    ''' <summary>
    ''' Finds the Windows directory, then returns "COM" and adds a note to the caption when
    ''' FTSER2K.SYS is in its drivers folder, or "NONE" when it is not.
    ''' </summary>
    Private Function GetELRELIO_Driver_Type() As String
        Dim WinDirS As String
        Dim bytRC As Integer
        Dim Tmp As Integer
        Dim ind As Integer
        Try
            Dim j As Integer
            For j = 1 To 255
                WinDirS = WinDirS & "0"
            Next

            ' The buffer is prefilled with 255 characters, its size is passed, and the API ends
            ' the path with a null character. A missing null makes Substring throw, which ends in
            ' "Stop 1" and a Nothing result.
            bytRC = WinDirS.Length
            GetWindowsDirectory(WinDirS, bytRC)
            ind = WinDirS.IndexOf(ControlChars.NullChar)
            WinDirS = WinDirS.Substring(0, ind)
            Dim driverLocation As String
            Tmp = WinDirS.Length ' Tmp is dummy variable to avoid warning Operands are evaluated
            driverLocation = WinDirS & "\System32\Drivers\FTSER2K.SYS"
            Dim driverLocation2 As String = WinDirS & "\System32\Drivers\FTD2XX.SYS"

            ' Only the first driver path decides the result.
            If (File.Exists(driverLocation)) = True Then
                Detected_Driver = " (detected: VCP (Virtual COM Port) Driver)"
                Me.Text = Me.Text & Detected_Driver
                Return "COM"
            Else
                Return "NONE"
            End If

        Catch ex As Exception
            ' A failure shows "Stop 1" and leaves the function, so the caller gets Nothing as the
            ' driver type.
            sCurrentStopMessage = "Stop 1"
            MessageBox.Show(sCurrentStopMessage, "Critical error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Function
        End Try
        Return Nothing
    End Function

    ' This routines from old Made for obsolete SDI485 card
    ' GEt new format and resolution for small resolutions....despite on code we may have more decimals then original resolution,..see table below:
    '0.002000    0.001
    '0.000200	   0.0001
    '00.00005    0.0001

    Private Sub GetNewFormat(ByVal StartDecimal As Byte, ByVal StartResolution As String, ByRef FinalDecimal As Byte, ByRef FinalResolution As String, ByRef FinalFormat As String, ByRef lastDigits As String)

        ' Test
        '   GetNewFormat(2, ".0020, TotalDigit, Resolution, Format, lastDigits) ===> 0.0020, 2, 0.002, 0.00
        '   GetNewFormat(4, "0.0002, TotalDigit, Resolution, Format, lastDigits) ===> 0.0002, 4,  .0002, 0.0000
        '   GetNewFormat(5, "0.00010, TotalDigit, Resolution, Format, lastDigits) ===> 0.00010, 5, 0.0001, 0.0000

        Dim Tmp As String

        FinalDecimal = StartDecimal
        FinalResolution = StartResolution

        ' Decimal counts of 0 to 4 are plain places. The larger codes from GetDecimals (11 to 15)
        ' go to the Else branch.
        If StartDecimal <= 4 Then

            lastDigits = Right_VB7(StartResolution, 2)
            If lastDigits = "00" Then
                ' make new resolution, Format and Decimals
                FinalResolution = Left_VB7(StartResolution, 3)
                FinalDecimal = StartDecimal - 2 ' in this case 2 digits was cutted
            Else
                ' With one trailing zero, the first four characters are kept, so only a
                ' five-character string actually gets shorter.
                lastDigits = Right_VB7(StartResolution, 1)
                If lastDigits = "0" Then
                    ' make new resolution, Format and Decimals
                    FinalResolution = Left_VB7(StartResolution, 4)
                    FinalDecimal = StartDecimal - 1  ' In this case 1 digit was cuuted
                Else
                    lastDigits = ""
                End If
            End If
        Else
            ' For codes above 10, the last (StartDecimal - 10) characters are kept as lastDigits
            ' and only the first character stays as the resolution. For example, "50" with code 11
            ' gives lastDigits "0", resolution "5" and format "0".
            lastDigits = Right_VB7(StartResolution, StartDecimal - 10)
            FinalResolution = Left_VB7(StartResolution, 1)
            FinalDecimal = 0

        End If

        ' When the resolution is longer than one character but its second character is not ".",
        ' FinalFormat keeps whatever value the caller passed in.
        If Len(FinalResolution) > 1 Then     ' temporary
            If Mid(FinalResolution, 2, 1) = "." Then
                Tmp = New String("0"c, FinalDecimal)
                FinalFormat = "0." & Tmp          ' In that case we  have to subtract.....!!!!!  by one decimal place!!!
            End If
        Else
            FinalFormat = "0"
        End If

    End Sub
    ' End of old code Made for obsolete SDI485 card

    Private Sub GetFinalResolution(ByVal bytResolutionIndex As Byte, ByRef strFinalResolution As String)

        Dim FinalResolution As String

        'No change... ...Resolution from calibration.....
        If bytResolutionIndex < 0 Then
            MsgBox("Index of Array <0")
        Else

            If bytResolutionIndex <= GlobalConsts.LastResolutionIndex Then
                FinalResolution = GlobalConsts.ResolutionCalib(bytResolutionIndex)
            Else
                If bytResolutionIndex >= &H86 And bytResolutionIndex <= &H8B Then
                    If bytResolutionIndex <= &H88 Then
                        FinalResolution = GlobalConsts.ResolutionCalib(bytResolutionIndex - 128) & "0"
                    Else
                        FinalResolution = GlobalConsts.ResolutionCalib(bytResolutionIndex - 128) & "00"
                    End If
                Else
                    MsgBox("Index of Array out of limits")
                    FinalResolution = "1"
                    ' For test:
                    strFinalResolution = FinalResolution
                End If
            End If

            ' End Resolution set

            strFinalResolution = FinalResolution
        End If
    End Sub

    ''' <summary>
    ''' Chains GetFinalResolution, GetDecimals, GetNewFormat and GetFinalStrain. StartDecimal is a
    ''' String holding the byte from GetDecimals and is converted back to Byte when passed on. The
    ''' result is Nothing when GetFinalStrain matches no resolution case.
    ''' </summary>
    Private Function Get_WeightInReosolutionFormat(Strain As Single, ResolutionIndex As Byte) As String


        Dim Wgt_in_Resol As String
        Dim Resolution As String
        GetFinalResolution(ResolutionIndex, Resolution)

        Dim StartDecimal As String = GetDecimals(ResolutionIndex)
        Dim FinalDecimal As Byte
        Dim FinalResolution As String
        Dim FinalFormat As String
        Dim lastDigits As String

        GetNewFormat(StartDecimal, Resolution, FinalDecimal, FinalResolution, FinalFormat, lastDigits)
        GetFinalStrain(Strain, StartDecimal, FinalDecimal, FinalResolution, lastDigits, FinalFormat, Wgt_in_Resol)

        Return Wgt_in_Resol


    End Function


    ''' <summary>
    ''' Maps an index to a decimal count. Results 11 to 15 are codes that GetNewFormat and
    ''' GetFinalStrain read as (code - 10) trailing digits divided off the strain.
    ''' &amp;H86..&amp;H8B give 3, one more than index 7's 2, in step with the zero that
    ''' GetFinalResolution appends to it.
    ''' </summary>
    Private Function GetDecimals(indexResol As Byte) As Byte

        Select Case indexResol
            Case 0 To 2
                Return 4
            Case 3, 4, 5, &H86 To &H8B
                Return 3
            Case 6 To 8
                Return 2
            Case 9 To 11
                Return 1
            Case 12 To 14
                Return 0
            Case 15 To 17
                Return 11
            Case 18 To 20
                Return 12
            Case 21 To 23
                Return 13
            Case 24 To 26
                Return 14
            Case 27
                Return 15
            Case Else
                ' An unknown index shows a message and falls back to 4 decimals.
                MsgBox("Bad decimal Resolution Index" & indexResol)
                GetDecimals = 4
                indexResol = 0
        End Select

    End Function

    'The input is the integer straing with Strattarting Total digits in StartTotalDigit (TotalDigit == StartDecimal)
    ' Output value is in the format:  FinalTotalDigit .FixSrting
    ' Usually Final digit  equals to 3 or 2, in that case lon value register in PC Visual Basic can have digits up to 10.
    'In this location from call we expect - do all manipulation with strain in strain with float register!!!
    'Becuase PC Registry Long type ha up to 10 digits, but PIC Registry has only signed 24 bits-->8 388 608 - Only 7 digits
    ' FINAL version
    Private Sub GetFinalStrain(sngStrain As Single, StartDecimal As Byte, FinalDecimal As Byte, strFinalResolution As String, lastDigits As String, NewFormat As String, ByRef strFinalStrain As String)
        Dim strDif As String
        Dim bytDif As Byte
        Dim sngDif As Single
        Dim lngStrainShort As Single
        Dim lngStrainLong As Single
        Dim strDif2 As String
        Dim lngRes As Long

        Dim sngDif2 As Single
        Dim tmpFinalDecimal As Byte = FinalDecimal  ' temporary var.....

        Dim decimals As Byte

        If StartDecimal <= 4 Then


        Else ' resolution higher or equal to 0.0005
            ' Large codes divide the strain by 10^(code - 10) so that it matches the trimmed
            ' resolution, and then no decimals are kept.
            decimals = (StartDecimal - 10)

            tmpFinalDecimal = 0
            sngStrain /= 10 ^ decimals


        End If

        'START TEST CODE
        ' ********************************
        Select Case strFinalResolution
            Case "1", "0.1", "0.01", "0.001", "0.0001"
                strFinalStrain = Format(sngStrain, NewFormat) & lastDigits

            ' Example with resolution "0.2" and format "0.0": 1.27 formats to "1.3", whose last
            ' digit 3 is odd. Half the step, 0.1, is then subtracted because 1.3 is above 1.27,
            ' which gives "1.2".
            Case "0.0002", "0.002", "0.2", "2", "0.02"
                strDif = Format(sngStrain, NewFormat)
                sngDif = CSng(strDif)
                strDif = Right_VB7(strDif, 1)
                bytDif = Asc(strDif) - 48
                If bytDif Mod 2 <> 0 Then
                    strDif2 = Val(strFinalResolution) / 2
                    If sngDif < sngStrain Then
                        sngDif += CDbl(strDif2)
                    Else
                        sngDif -= CDbl(strDif2)
                    End If
                End If
                strFinalStrain = Format(sngDif, NewFormat) & lastDigits


            Case "0.0005", "0.005", "0.5", "5", "0.050", "0.500", "0.05"
                sngDif = sngStrain
                ' lngRes is built from the resolution's decimal digits. For "0.05", "105" / 10 =
                ' 10.5, and CInt gives 10 by banker's rounding, so lngStrainShort truncates to 0.1
                ' steps.
                If tmpFinalDecimal <> 0 Then
                    lngRes = CInt(CDbl("1" & Right_VB7(strFinalResolution, tmpFinalDecimal)) / 10)
                    lngStrainShort = (Int(sngDif * lngRes) / lngRes)
                Else
                    lngRes = CInt(Math.Pow(10, (tmpFinalDecimal + 1)))
                    lngStrainShort = (Int(sngDif / lngRes) * lngRes)
                End If
                lngStrainLong = lngStrainShort + Val(strFinalResolution)
                Dim lngStrainLong2 As Single = lngStrainShort + (2 * Val(strFinalResolution))
                ' Picks the nearest of short, short + step and short + 2*step. Example with
                ' "0.05": 1.37 gives short 1.3, long 1.35 and long2 1.40; the difference is -0.02,
                ' and 0.02 is not above 0.03, so the result is "1.35".
                sngDif2 = lngStrainLong - sngDif
                If sngDif2 = 0 Then
                    sngDif = lngStrainLong
                Else
                    If sngDif2 > 0 Then
                        If sngDif2 > (sngDif - lngStrainShort) Then
                            sngDif = lngStrainShort
                        Else
                            sngDif = lngStrainLong
                        End If
                    Else
                        If Math.Abs(sngDif2) > (lngStrainLong2 - sngDif) Then
                            sngDif = lngStrainLong2
                        Else
                            sngDif = lngStrainLong
                        End If
                    End If
                End If
                strDif = Format(sngDif, NewFormat)
                strFinalStrain = strDif & lastDigits

            Case Else


        End Select
        'END TEST CODE
        ' ********************************


        If tmpFinalDecimal = 0 Then
            If Left_VB7(strFinalStrain, 1) = "0" Then
                strFinalStrain = "0"
            End If
        End If

    End Sub

    ''' <summary>
    ''' Returns "" when the string is shorter than i, instead of throwing.
    ''' </summary>
    Private Function Right_VB7(s As String, i As Integer) As String
        Dim Total_Len As Integer
        Total_Len = s.Length
        If Total_Len >= i Then
            Return s.Substring(Total_Len - i)
        Else
            Return ""
        End If
    End Function

    ''' <summary>
    ''' Unlike Right_VB7, this throws when i exceeds the string length, because Substring does.
    ''' </summary>
    Private Function Left_VB7(s As String, i As Integer) As String
        Return s.Substring(0, i)
    End Function

#End Region

#Region "Beginning of form  Initialization"
    '***************************************************************************************************
    '*************************************************************************
    Public Sub Do_ProgressBar1()
        ProgressCounter = ProgressCounter + 10
        If ProgressCounter > ProgressBar1.Maximum Then
            ProgressBar1.Value = ProgressBar1.Maximum
        Else
            ProgressBar1.Value = ProgressCounter
        End If
        Thread.Sleep(500)
    End Sub


    '***************************************************************************
    Private Sub Print_Exceptions(Sub_name As String, Exception_string As String)

        ' Puts the sub name before the message so each log entry shows where the exception was
        ' caught.
        Dim Exception_Str As String = " In Sub : " & Sub_name & vbCrLf & Exception_string
        App_To_ErrorLogFile(Exception_Str, 0)


    End Sub

    ''' <summary>
    ''' Maps a resolution value to a format with the same number of decimals; for example, 0.02F
    ''' gives "0.00". The tests use exact Single equality, so only values equal to these literals
    ''' match, and all other values get "0".
    ''' </summary>
    Function Get_Resolution_Format2(res As Single) As String

        Dim d As Single = res
        If d = 0.0001F OrElse d = 0.0002F OrElse d = 0.0005F Then
            Return "0.0000"
        ElseIf d = 0.001F OrElse d = 0.002F OrElse d = 0.005F Then
            Return "0.000"
        ElseIf d = 0.01F OrElse d = 0.02F OrElse d = 0.05F Then
            Return "0.00"
        ElseIf d = 0.1F OrElse d = 0.2F OrElse d = 0.5F Then
            Return "0.0"
        Else
            Return "0"
        End If

    End Function


#End Region

#Region "Function GetDecSymbol()"

    ''' <summary>
    ''' Formats 2.5 with the current culture; "2.5" means "."; otherwise the character at index 1 is
    ''' the separator, for example "," from "2,5".
    ''' </summary>
    Private Function Get_DecSymbol() As String
        Dim d As Single
        d = 2.5
        Dim s As String

        s = d.ToString
        If s = "2.5" Then
            Return "."
        Else
            Return s.Substring(1, 1)
        End If

    End Function
#End Region

    ''' <summary>
    ''' Returns True when the main loop should skip its work this pass. A Resume caption clears
    ''' Port_Stop_Flag and returns True. Otherwise a set Port_Cont_Flag is cleared together with the
    ''' busy flag, and the result is False.
    ''' </summary>
    Private Function Do_Suspend_Resune() As Boolean
        If btnSuspendResume.Text = csResume Then 'Resume from Stop
            If Port_Stop_Flag Then
                Port_Stop_Flag = False
            End If
            Return True
        Else ' Suspend or Resume
            If Port_Cont_Flag Then
                Try
                    ' Try to connect first!!!!
                    Port_Cont_Flag = False
                    Board_isBuzy_by_another_Application = False
                Catch ex As Exception
                    ' The catch puts the button back to Resume and shows the reconnect hint, so
                    ' the next pass takes the Resume branch again.
                    btnSuspendResume.Text = csResume
                    Port_Cont_Flag = True
                    Port_Stop_Flag = False
                    Board_isBuzy_by_another_Application = True
                    Dim s11 As String = csClickResume2reconnectThisAppL1 & vbCr & csClickResume2reconnectThisAppL2
                    toolTip1.SetToolTip(btnSuspendResume, s11)
                    Return True

                End Try
            End If
            Return False
        End If
    End Function
#Region "toolTips"

#End Region

#Region "ending of program"

    ' ____________________END Application________________________________
    '============================================
    '**************************************************************
    '*************************************************************************************
    Public Sub End_Application()

        ' "No Errors" is written only when the counter, reset to 0 at startup, stands at exactly
        ' 1.
        If iErrLogFileCounter = 1 Then ELRELIO_BAT_COMMON.App_To_ErrorLogFile("No Errors", 0)
        ELRELIO_BAT_COMMON.App_To_ErrorLogFile("End_Application " & Now.ToShortDateString & "  " & Now.ToShortTimeString, 0)

        ' End stops the process at once, so nothing after this call runs, including the rest of
        ' the close.
        AddNewWirelessCommErrLogFile("End_Application()", "")
        End

    End Sub

#End Region

#Region "Show_tipPreview()"

    Public Sub Show_tipPreview()
        Dim StrTipPreview As String = ""
        ' The tip is set only when the preview label is visible, the step is 5 and the text is
        ' numeric. In every other case an empty tip is set, which clears any earlier one.
        If LbLWeight.Visible Then ' LbLWeight is Preview label in Wgt calibration
            If CurStep = 5 Then

                If IsNumeric2(LbLWeight.Text) Then
                    StrTipPreview = gTipPreview
                End If
            End If
        End If
        toolTip1.SetToolTip(LbLWeight, StrTipPreview)

    End Sub
    'End Preview section
#End Region

#Region "Event VisibleChanged & TextChanged"

    Private Sub LbLWeight_VisibleChanged(sender As Object, e As EventArgs) Handles LbLWeight.VisibleChanged
        ' Both handlers refresh the tip, so it follows every change to the label's visibility or
        ' text.
        Show_tipPreview()
    End Sub

    Private Sub LbLWeight_TextChanged(sender As Object, e As EventArgs) Handles LbLWeight.TextChanged
        Show_tipPreview()
    End Sub

#End Region


    '***************************************************************
    Public Sub Do_A1mainLoop3()

        'TRY access batteries by BAT command

        Dim procName As String = "Do_A1mainLoop3()"
        Dim varIndex As Integer = 0

        ' The counter counts every pass. The third pass enables the start counter timer and label,
        ' and the first unsuspended pass initialises the weight filter.
        ELRELIO_BAT_COMMON.iMainLoopCounter += 1
        If ELRELIO_BAT_COMMON.iMainLoopCounter = 3 Then
            Me.TimerStartOK.Enabled = Flag_StartOKcounter
            LbLOkCounter.Visible = Flag_StartOKcounter
            Me.BringToFront()

        End If

        If Status_Suspend_Current > 0 Then

            ' Me.Close raises the confirmation. If the user answers Yes, End_Application ends the
            ' process; if No, the flag is cleared so the request does not repeat on the next pass.
            If (Frm_SingleELRELIO_BAT.Flag_Close_From_OneBoard) Then
                Me.Close()
                Frm_SingleELRELIO_BAT.Flag_Close_From_OneBoard = False
            End If

            ' While suspended, the cycle label is red on two of every five passes, which makes it
            ' blink.
            Dim iMod5 As Integer = ELRELIO_BAT_COMMON.iMainLoopCounter Mod 5

            If iMod5 = 0 Or iMod5 = 1 Then
                Frm_SingleELRELIO_BAT.LbLCycleCounter.ForeColor = Color.Red
            Else
                Frm_SingleELRELIO_BAT.LbLCycleCounter.ForeColor = Color.Gray
            End If

            ' Suspended passes do only this, with no readings, date/time commands or display
            ' refresh.
            Do_status_Suspend()
            Exit Sub
        End If

        If (Frm_SingleELRELIO_BAT.Flag_Close_From_OneBoard) Then
            Me.Close()
            Frm_SingleELRELIO_BAT.Flag_Close_From_OneBoard = False
        End If

        Do_Readings(iLoopCounter, LbLIterations)

        Try

            RefreshDateTime2()          ' read time and date from ELRELIO BAT  every Timer1 interval
            ' Requests from the button handlers are sent here, inside the timer pass, and each
            ' flag is cleared after one send.
            If (Flag_ShowCurrBoardTime) Then
                ShowCurrBoardTime()     ' send High Command 'g' 
                Flag_ShowCurrBoardTime = False
            End If

            If (Flag_Set_CurrBoardTime) Then
                Set_CurrBoardTime2()    ' send High Command 'k' 
                Flag_Set_CurrBoardTime = False
            End If


            If Do_Suspend_Resune() Then
                Delay(100)
            Else
                Dim Wgt As Single = 0
                ' Only the first pass initialises the filter, and only when it is not suspended
                ' and Do_Suspend_Resune returns False.
                If ELRELIO_BAT_COMMON.iMainLoopCounter = 1 Then
                    Dim sFilter As String
                    sFilter = "0"
                    If IsNumeric2(sFilter) Then
                        Wgt = CSng(sFilter)
                    End If
                    ELRELIO_BAT_COMMON.init_Wgt_Filter(Wgt)        ' from ELRELIO_BAT_COMMON class

                End If
            End If

            Do_Show_BasicDisplay()

        Catch excp As Exception

            ' A timeout shows a message and the loop keeps running. Every other error goes to
            ' CommunicationProblems with the current port.
            If excp.Message.IndexOf("Read Error: Timeout error") >= 0 Then
                ' if no answer from the board , just wait!!!!
                StopMessageBox(procName & "Err 1:" & excp.Message, Nothing)
            Else
                Errors.CommunicationProblems(excp, m_ELRELIOPort)
            End If

        End Try

    End Sub

    ' from old version 
    Private Sub TimerMainLoop_Tick(sender As Object, e As EventArgs) Handles TimerMainLoop.Tick

        ' The timer is stopped during the pass because the pass can show message boxes. Those pump
        ' messages, and without the stop another tick could start a pass inside this one.
        TimerMainLoop.Enabled = False
        Do_A1mainLoop3()
        TimerMainLoop.Enabled = True

        ' Each flag is cleared before its action runs, so the file or save dialog opens once per
        ' request.
        If Flag_Do_selectFileName Then  ' in page 1
            Flag_Do_selectFileName = False
            Do_selectFileName(LastSender)
        End If

        If (Frm_SingleELRELIO_BAT.Flag_OpenSaveDialog) Then  ' save data from Frm_SingleELRELIO_BAT
            Frm_SingleELRELIO_BAT.Flag_OpenSaveDialog = False
            Frm_SingleELRELIO_BAT.SaveAll_data()
        End If


    End Sub

#Region "Set and Get Current Board Time and Date"
    ''' <summary>
    ''' Pads the caption with dots until the auto-sized label reaches width - 10. The loop ends only
    ''' when the label's Width grows with its text.
    ''' </summary>
    Function Get_stringWithDots(Caption As String, width As Integer) As String
        LbLAutoSize.Text = Caption
        While LbLAutoSize.Width < width - 10
            LbLAutoSize.Text &= "."
        End While
        Return LbLAutoSize.Text
    End Function

    ' New type code for Set
    Sub Set_CurrBoardTime2()

        Dim DT As DateTime = Now

        Dim L As Long = DT.Ticks   ' Returns the DateTime represented as the number of 100-nanosecond intervals that have elapsed since 12:00:00 midnight, January 1, 0001 in the Gregorian calendar
        TwoOrMoreAddresses.SaveELRELIO_BAT_Param(ELRELIO_BAT_COMMON.dtRTCSEC, DT.Second) 'ELRELIO BAT access
        TwoOrMoreAddresses.SaveELRELIO_BAT_Param(ELRELIO_BAT_COMMON.dtRTCMIN, DT.Minute) 'ELRELIO BAT access
        TwoOrMoreAddresses.SaveELRELIO_BAT_Param(ELRELIO_BAT_COMMON.dtRTCHOUR, DT.Hour)  'ELRELIO BAT access
        TwoOrMoreAddresses.SaveELRELIO_BAT_Param(ELRELIO_BAT_COMMON.dtRTCDAY, DT.Day)  'ELRELIO BAT access
        TwoOrMoreAddresses.SaveELRELIO_BAT_Param(ELRELIO_BAT_COMMON.dtRTCMON, DT.Month)     'ELRELIO BAT access
        TwoOrMoreAddresses.SaveELRELIO_BAT_Param(ELRELIO_BAT_COMMON.dtRTCYEAR, DT.Year)  'ELRELIO BAT access
        TwoOrMoreAddresses.SaveELRELIO_BAT_Param(ELRELIO_BAT_COMMON.dtRTCDOW, DT.DayOfWeek)   'ELRELIO BAT access

        ' Send 'k' command 
        ELRELIO_BAT_COMMON.Do_Send_command2("k", 111)
        ' When GlobalCommand does not hold "k" after the send, the mismatch is written to the
        ' wireless error log.
        If ELRELIO_BAT_COMMON.GlobalCommand <> "k" Then
            Dim s2 As String = " GlobalCommand <> k " & ELRELIO_BAT_COMMON.GlobalCommand
            AddNewWirelessCommErrLogFile("Set_C... : ", s2)
        End If

    End Sub

    Private Sub btnSetCurrentDateTime_Click(sender As Object, e As EventArgs)
        ' Only raises a flag; Do_A1mainLoop3 sends the time on its next pass, so all serial
        ' traffic stays inside the timer loop.
        Flag_Set_CurrBoardTime = True
    End Sub
    Private Sub btnShowCurrentBoardDateTime_Click(sender As Object, e As EventArgs)
        Flag_ShowCurrBoardTime = True
    End Sub

    Sub ShowCurrBoardTime()

    End Sub

#End Region

End Class
