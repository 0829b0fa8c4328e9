' Gathers, in one part of a partial form, the serial-port handling, the per-board reading and
' reporting steps, and the counters that pace them, for a display of several RS485-addressed
' boards. Reading methods set the shared sRS485addr to ":" plus the board's address before calling
' Do_Send_command2 with a one-character command, and that order must be kept for each board. Click
' handlers and timers mostly set CurrST_DL_Par to a state that other code acts on, rather than
' doing the work themselves. Counters reset by Init_ALL_Counters drive IsShowA2D and its siblings,
' which decide on which loops a reading is taken. SerialPort2 is opened by InitPort, and its
' incoming text reaches the UI through ReceivedText.
Imports System.IO.Ports

Partial Public Class frm_ELRELIO_BAT_BASIC_DISPLAY
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Places Left directly against the left edge of Right with no gap; Right does not move. With
    ''' Right.Left = 300 and Left.Width = 80, Left.Left becomes 220. Both controls are repainted at
    ''' once instead of on the next paint cycle.
    ''' </summary>
    Public Sub Left_To_Right(Left As Control, Right As Control)
        Left.Left = Right.Left - Left.Width
        Right.Refresh()
        Left.Refresh()

    End Sub

    ''' <summary>
    ''' Makes ctrl blink by switching between red "READING" on even counters and grey "reading" on
    ''' odd ones; a counter of 0 leaves ctrl untouched.
    ''' </summary>
    Public Sub Do_Readings(counter As Integer, ctrl As Control)
        If counter = 0 Then Exit Sub
        If counter Mod 2 = 0 Then
            ctrl.Text = "READING"
            ctrl.ForeColor = Color.Red
        Else
            ctrl.Text = "reading"
            ctrl.ForeColor = Color.Gray
        End If
        ' This check runs after the blink text is set, so a communication-error message on the
        ' master form replaces it with "reading failed", which Delay keeps for 222 ms before the
        ' repaint.
        If Master_M_Form.lblErrMessage.Text.IndexOf("Communication problem") >= 0 Then
            ctrl.Text = "reading failed"
            Delay(222)
            ctrl.Refresh()

        Else
        End If
    End Sub
    ''' <summary>
    ''' Starts a retry. The port is closed and the OK, Retry and port-selection controls are
    ''' disabled before TimerAfterRetry is enabled. The OK countdown used by TimerStartOK_Tick
    ''' restarts from ciStartOK_counter.
    ''' </summary>
    Private Sub btnRetry_Click(sender As Object, e As EventArgs) Handles btnRetry.Click
        CurrST_DL_Par = ST_DL_Par.ClickRetry
        SerialPort2.Close()
        Do_EnabledOkRetrySelectPort(False)
        TimerAfterRetry.Enabled = True
        StartOK_counter = ciStartOK_counter
    End Sub
    ''' <summary>
    ''' Handles the ClickRetry state. The maximum-load-cell file is removed so that it is not
    ''' reused. Only when Is_ELRELIO_Port accepts m_ELRELIOPort does the method take the board count
    ''' from RS485addr_Arr, save the port as the last configuration, stop the retry timer and start
    ''' the run; otherwise the state stays ClickRetry.
    ''' </summary>
    Public Sub Do_ClickRetry()
        BtnSelectAnotherPort.Enabled = False
        If IO.File.Exists("MaximalExpectedNumberOfLoadCells.txt") Then IO.File.Delete("MaximalExpectedNumberOfLoadCells.txt")
        If Is_ELRELIO_Port(m_ELRELIOPort) Then
            TotalBoards = RS485addr_Arr.Length
            F_SEL_PRT.Save_LastPort_Config(m_ELRELIOPort)
            TimerAfterRetry.Enabled = False
            CurrST_DL_Par = ST_DL_Par.StartRun
        End If
    End Sub

    ''' <summary>
    ''' Reads one A2D value from the selected load cell with the "g" command and shows it as a
    ''' voltage on the single-board form. It does nothing in weight-only mode, shows "N / A" when
    ''' the cell's table-A flag is not "85", and reads only on loops that IsShowA2D allows.
    ''' </summary>
    Public Sub Read_and_Show_OneLC_Voltage()
        Dim sMyName As String = "Read_and_Show_OneLC_Voltage()"
        Dim sResp As String = ""
        Dim A2Dcounter As Integer = 0
        Dim iDelayBetweenReadings As Integer = 10

        Try
            If Flag_Read_Wgt_Only Then Exit Sub

            If Voltage.sTableA_Flag(selected_loadCell) <> "85" Then
                Frm_SingleELRELIO_BAT.LbLVoltage_mvV.Text = "N / A"
                Exit Sub
            End If

            If Not IsShowA2D() Then Exit Sub
            ' RS485addr_Arr is 0-based while selected_loadCell counts from 1, hence the - 1;
            ' GrBoardParams_Arr and iDelay12Param are indexed by selected_loadCell directly.
            sRS485addr = ":" & RS485addr_Arr(selected_loadCell - 1)

            If GrBoardParams_Arr(selected_loadCell).Visible Then
                sResp = Do_Send_command2("g", iDelay12Param(selected_loadCell))

                If GlobalCommand <> "g" Then AddNewWirelessCommErrLogFile("Read_and_Show_OneLC_Voltage: <>", " GlobalCommand <> g " + GlobalCommand)
                ' DeltaDelayWiless is added to the 10 ms base pause after the send.
                Delay(iDelayBetweenReadings + DeltaDelayWiless)
                If IsNumeric2(sResp) Then
                    ' CInt rounds a fractional response to a whole counter, so "123.6" gives 124.
                    ' A response of -99 is still shown but does not count in lR_A2D_Counter.
                    A2Dcounter = CInt(sResp)
                    If A2Dcounter <> CInt("-99.0") Then lR_A2D_Counter += 1
                    If IsNumeric2(sResp) Then
                        Frm_SingleELRELIO_BAT.LbLVoltage_mvV.Text = Voltage.GetVoltage(selected_loadCell, A2Dcounter).ToString("0.0000")
                    End If
                Else
                    AddNewWirelessCommErrLogFile("Read_and_Show_OneLC_Voltage: If IsNumeric2(sResp) Then Else", " sResp = " + sResp)
                End If
            End If
        Catch ex As Exception
            ' Any exception, including an index outside the address arrays, is reported in a stop
            ' message instead of reaching the caller.
            StopMessageBox(sMyName + "Err 2:" & ex.Message, Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' Sends "&lt;" to each board from 1 to TotalBoards and returns their temperatures as one line,
    ''' each value with one decimal and a trailing space, e.g. "21.4 22.0 ". A non-numeric response
    ''' is dropped without a placeholder, so the line can hold fewer values than there are boards,
    ''' and Get_Total_report then fails on it.
    ''' </summary>
    Public Function Get_ALL_Temperatures() As String
        Dim sMyName As String = "Get_ALL_Temperatures()"
        Dim sResp As String = ""
        Dim iT_C As Single = 0
        Dim iDelayBetweenReadings As Integer = 10

        Dim Bx As Integer = 0
        Dim sT_OneLine As String = ""
        Try
            For Bx = 1 To TotalBoards
                sRS485addr = ":" & RS485addr_Arr(Bx - 1)
                sResp = Do_Send_command2("<", iDelay12Param(Bx))
                If GlobalCommand <> "<" Then AddNewWirelessCommErrLogFile("Get_ALL_Temperatures : ", " GlobalCommand <> < " + GlobalCommand)
                Delay(iDelayBetweenReadings)
                If IsNumeric2(sResp) Then
                    iT_C = CSng(sResp.Trim)
                    sT_OneLine += iT_C.ToString("0.0") & " "
                End If

            Next Bx

        Catch ex As Exception
            ' After an exception, the values gathered up to that point are still returned.
            StopMessageBox(sMyName + "Err 2:" & ex.Message, Nothing)
        End Try
        Return sT_OneLine
    End Function

    ''' <summary>
    ''' Builds the text report: one row per board with name, weight, unit and temperature, each
    ''' field followed by TabOrNone, then a total row. Weights_line and Temp_line are split on
    ''' whitespace, so each must hold one value per board, and the weight line needs one more value
    ''' after the last board for the total.
    ''' </summary>
    Public Function Get_Total_report(TabOrNone As String, Weights_line As String, Temp_line As String) As String
        Get_Total_report = ""
        Dim i As Integer
        Dim sLine As String = ""
        Dim iNumeric_Unit As Integer = 1
        Dim sWgt_Arr() As String = Weights_line.Trim.Split()
        Dim sTemp_Arr() As String = Temp_line.Trim.Split()
        ' Two steps per board on top of a start value of 1. With 3 boards the maximum is 10 and
        ' the loop ends at 7, leaving room for the final fill in Do_ShowPathSavedData.
        ProgressBarSaveAll.Maximum = 2 + 2 * (TotalBoards + 1)
        Dim iStep As Integer = 2
        Try
            ProgressBarSaveAll.Value = 1
            For i = 1 To TotalBoards
                ProgressBarSaveAll.Value += iStep
                ' txtName_Arr and Unit_Arr are 1-based, while the split weight and temperature
                ' arrays are 0-based, hence i - 1. Too few items raise an exception, which the
                ' Catch passes on, so that the save fails instead of writing part of the report.
                sLine = String.Format(ProductIdFormat, txtName_Arr(i).Text & TabOrNone)
                sLine = sLine & String.Format(Wgt_Frc_Format, sWgt_Arr(i - 1) & "   " & TabOrNone)
                sLine = sLine & String.Format(WgtUnit_Format, "  " & Unit_Arr(i) & TabOrNone)
                sLine = sLine & String.Format("{0, 15}", sTemp_Arr(i - 1) & "  " & TabOrNone)
                sLine = sLine & vbCrLf
                Get_Total_report += sLine
                ' iNumeric_Unit starts at 1 for board 1 and counts each later board with the same
                ' unit, so it equals TotalBoards only when every unit matches. With units kg, kg,
                ' lb it ends at 2 of 3, and the total becomes "N / A".
                If i > 1 Then
                    If Unit_Arr(i) = Unit_Arr(1) Then
                        iNumeric_Unit += 1
                    End If
                End If
            Next
            ' When Save All is shown but disabled, the report ends with a blank row and no total.
            If btnSaveAll.Enabled = False And btnSaveAll.Visible Then
                sLine = String.Format(ProductIdFormat, " " & TabOrNone)
                sLine = sLine & String.Format(Wgt_Frc_Format, " ") & TabOrNone & vbCrLf
                Get_Total_report += sLine
                Exit Function
            End If

            sLine = String.Format(ProductIdFormat, " " & TabOrNone)
            sLine = sLine & String.Format(Wgt_Frc_Format, "         ") & TabOrNone & vbCrLf
            sLine = sLine & String.Format(ProductIdFormat, "Total:    " & TabOrNone)
            If iNumeric_Unit = TotalBoards Then
                ' After the For loop, i is TotalBoards + 1, so sWgt_Arr(i - 1) is the value after
                ' the last board weight, which is the total; its unit is board 1's, since all
                ' units match.
                sLine = sLine & String.Format(Wgt_Frc_Format, sWgt_Arr(i - 1) & "   " & TabOrNone)
                sLine = sLine & String.Format(WgtUnit_Format, "  " & Unit_Arr(1) & TabOrNone)
                Get_Total_report += sLine
            Else
                sLine = sLine & String.Format(Wgt_Frc_Format, "N / A" & TabOrNone)
                Get_Total_report += sLine
            End If
        Catch ex As Exception
            ' Wraps any failure, most often a split array shorter than the board count, so the
            ' caller gets a message naming the board count with the original exception inside.
            Throw New Exception("The readings of the " & TotalBoards & " load cell(s) are incomplete.", ex)
        End Try
    End Function

    Public Sub Do__Delete(from As String)
        If IO.File.Exists(from) Then IO.File.Delete(from)
    End Sub
    ''' <summary>
    ''' Copies with overwrite; a missing source file is silently skipped.
    ''' </summary>
    Public Sub Do__Copy(from As String, _to As String)
        If IsFileExsist(from) Then System.IO.File.Copy(from, _to, True)
    End Sub
    Public Function IsFileExsist(filename As String) As Boolean
        If System.IO.File.Exists(filename) Then
            Return True
        Else
            Return False
        End If

    End Function


    ''' <summary>
    ''' Each call restores the saved button, or for Save All fills and hides the progress bar.
    ''' Start_ShowPathSavedData holds the GetTickCount of the save, and 0 means nothing is pending.
    ''' Once 8000 ms have passed, the message label is reset and the state returns to general mode,
    ''' or to the total-weight view when all boards were saved.
    ''' </summary>
    Public Sub Do_ShowPathSavedData()
        Try
            If Start_ShowPathSavedData <> 0 Then
                If selectedBoard > 0 Then
                    btnSave_Arr(selectedBoard).BackColor = SystemColors.Control
                Else
                    ProgressBarSaveAll.Value = ProgressBarSaveAll.Maximum
                    Delay(555)
                    btnSaveAll.BackColor = SystemColors.Control
                    btnSaveAll.Enabled = True
                    ProgressBarSaveAll.Visible = False

                End If
                If GetTickCount - Start_ShowPathSavedData > 8000 Then
                    lblErrMessage.ForeColor = Color.Black
                    Start_ShowPathSavedData = 0
                    lblErrMessage.Left = lblErrMessage_StartLeft
                    CurrST_DL_Par = ST_DL_Par.GeneralMode
                    If selectedBoard = 0 Then
                        Frm_SingleELRELIO_BAT.ShowAllBoards(True)
                        CurrST_DL_Par = ST_DL_Par.ShowTotalWeight2
                    End If
                End If
            End If
            ' Moves the label one pixel right from an even position and back left from an odd one,
            ' switching between black and red, so successive calls make it shake without drifting.
            If lblErrMessage.Left Mod 2 = 0 Then
                lblErrMessage.ForeColor = Color.Black
                lblErrMessage.Left += 1
            Else
                lblErrMessage.Left -= 1
                lblErrMessage.ForeColor = Color.Red
            End If

            lblErrMessage.Text = "Last files saved as " & g_saveFilePath
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Saves all boards. A selectedBoard and selected_loadCell of 0 mark the all-boards case that
    ''' Do_ShowPathSavedData checks. The state changes only when SelectFileName returns True;
    ''' otherwise nothing is saved and the button keeps its colour.
    ''' </summary>
    Public Sub Save_All()
        OneSpaceSeporatorOnly(CStr(BD_Total.Flag_Show_Total_Option))
        selectedBoard = 0
        selected_loadCell = selectedBoard
        ProductID = ""
        If SelectFileName() Then
            CurrST_DL_Par = ST_DL_Par.ClickSaveOkAll
            btnSaveAll.BackColor = Color.Green
        End If
    End Sub

    ''' <summary>
    ''' Counts StartOK_counter down on LbLOkCounter, one step per tick. At 0 the timer and label are
    ''' turned off and OK is clicked in code, so OK happens automatically unless something else
    ''' stops the timer first.
    ''' </summary>
    Private Sub TimerStartOK_Tick(sender As Object, e As EventArgs) Handles TimerStartOK.Tick
        If StartOK_counter > 0 Then
            LbLOkCounter.Text = StartOK_counter
            StartOK_counter -= 1
        Else
            TimerStartOK.Enabled = False
            LbLOkCounter.Visible = False
            Do_btnOk_Click()
        End If
    End Sub

    Private Sub frm_ELRELIO_BAT_BASIC_DISPLAY_Click(sender As Object, e As EventArgs) Handles Me.Click
        Dim ii = 1
    End Sub

    Private Sub frm_ELRELIO_BAT_BASIC_DISPLAY_MinimumSizeChanged(sender As Object, e As EventArgs) Handles Me.MinimumSizeChanged
        Dim ii = 0
    End Sub

    Private Sub frm_ELRELIO_BAT_BASIC_DISPLAY_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        Dim ii = 0

        If Frm_SingleELRELIO_BAT IsNot Nothing Then
            If Frm_SingleELRELIO_BAT.Visible Then
            End If
        End If

    End Sub


    ''' <summary>
    ''' Overwrites the file at mLastFullFileNameBDdata with the folder as its only line;
    ''' GetLastFullBDdataFolder reads it back.
    ''' </summary>
    Public Sub CreateLastFullFileNameBDdata(UserSelectedFolder As String)

        Dim FileNumber As Integer = FreeFile()
        FileOpen(FileNumber, mLastFullFileNameBDdata, OpenMode.Output)
        PrintLine(FileNumber, UserSelectedFolder)
        FileClose(FileNumber)
    End Sub
    ''' <summary>
    ''' Returns the first line of that file, or an empty string when the file is missing or cannot
    ''' be read, since every error is swallowed.
    ''' </summary>
    Public Function GetLastFullBDdataFolder()
        Dim sLineRead As String = ""
        Try
            Dim FileNum As Integer = FreeFile()
            FileOpen(FileNum, mLastFullFileNameBDdata, OpenMode.Input)
            sLineRead = LineInput(FileNum)
            FileClose(FileNum)
        Catch ex As Exception
        End Try
        Return sLineRead
    End Function
    ''' <summary>
    ''' Resets all loop, write and read counters. When sShow_All_CountersFile exists, the counter
    ''' label is shown and the three limits come from the first three whitespace-separated tokens of
    ''' its first line after 2, 4 and 2 leading characters are removed, so "W:5 A2D:3 T:10" gives
    ''' limits 5, 3 and 10. Without the file every limit is 1, so every loop reads.
    ''' </summary>
    Public Sub Init_ALL_Counters()
        Flag_Simulate_OverflowWgt = False
        Flag_show_AllWeightsCounter2 = IO.File.Exists(sShow_All_CountersFile)
        lLoop_Counter = 0
        lW_Wgt_Counter = 0
        lR_Wgt_Counter = 0

        lW_A2D_Counter = 0
        lR_A2D_Counter = 0

        lW_Temper_Counter = 0
        lR_Temper_Counter = 0

        Frm_SingleELRELIO_BAT.LbLCounters.Visible = Flag_show_AllWeightsCounter2
        If Flag_show_AllWeightsCounter2 Then
            Dim fnum As Integer = FreeFile()
            FileOpen(fnum, sShow_All_CountersFile, OpenMode.Input)
            Dim sLimitsArr() As String = LineInput(fnum).Split()
            FileClose(fnum)
            ' Fewer than three tokens, or a non-numeric remainder, raises here because nothing in
            ' this method catches it.
            lLoops_Wgt_Limit = sLimitsArr(0).Substring(2)
            lLoops_A2D_Limit = sLimitsArr(1).Substring(4)
            lLoops_Temper_Limit = sLimitsArr(2).Substring(2)
            ReadTemperatureAfterX_wgtReadings = 1
        Else
            lLoops_Wgt_Limit = 1
            lLoops_A2D_Limit = 1
            lLoops_Temper_Limit = 1

            ReadTemperatureAfterX_wgtReadings = 2

        End If
    End Sub

    ''' <summary>
    ''' Builds the counter line as L, then for weight, A2D and temperature the write counter
    ''' followed by the read counter.
    ''' </summary>
    Public Sub Show_ALL_Counters()
        If Flag_show_AllWeightsCounter2 Then
            Frm_SingleELRELIO_BAT.LbLCounters.Text = "L:"
            Frm_SingleELRELIO_BAT.LbLCounters.Text &= lLoop_Counter
            Frm_SingleELRELIO_BAT.LbLCounters.Text += "      W: "
            Frm_SingleELRELIO_BAT.LbLCounters.Text &= lW_Wgt_Counter
            Frm_SingleELRELIO_BAT.LbLCounters.Text += "  " & lR_Wgt_Counter
            Frm_SingleELRELIO_BAT.LbLCounters.Text += "        A2D: "
            Frm_SingleELRELIO_BAT.LbLCounters.Text &= lW_A2D_Counter
            Frm_SingleELRELIO_BAT.LbLCounters.Text += "  " & lR_A2D_Counter
            Frm_SingleELRELIO_BAT.LbLCounters.Text += "        T: "
            Frm_SingleELRELIO_BAT.LbLCounters.Text &= lW_Temper_Counter
            Frm_SingleELRELIO_BAT.LbLCounters.Text += "  " & lR_Temper_Counter

            ' The line also overwrites sLast_All_CountersFile whenever the temperature write
            ' counter is even, including 0, which halves the number of file writes.
            If lW_Temper_Counter Mod 2 = 0 Then
                Dim fnum As Integer = FreeFile()
                FileOpen(fnum, sLast_All_CountersFile, OpenMode.Output)
                PrintLine(fnum, Frm_SingleELRELIO_BAT.LbLCounters.Text)
                FileClose(fnum)
            End If
        End If
    End Sub




    ''' <summary>
    ''' Returns True on every lLoops_Temper_Limit-th loop and counts it in lW_Temper_Counter; with a
    ''' limit of 3, loops 0, 3 and 6 read. A limit of 0 or less turns reading off and shows "---".
    ''' </summary>
    Public Function IsShowTemperarture() As Boolean
        Rest_Temper_Counter = 0
        If lLoops_Temper_Limit > 0 Then
            Rest_Temper_Counter = lLoop_Counter Mod lLoops_Temper_Limit
        Else
            Frm_SingleELRELIO_BAT.LbLTemperature.Text = "---"
            Return False
        End If
        If Rest_Temper_Counter = 0 Then
            lW_Temper_Counter += 1
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Paces weight readings the same way with lLoops_Wgt_Limit; a limit of 0 or less shows
    ''' "-88888" on the weight display and returns False.
    ''' </summary>
    Public Function IsShowWgt() As Boolean
        Rest_Wgt_Counter = 0
        If lLoops_Wgt_Limit > 0 Then
            Rest_A2D_Counter = lLoop_Counter Mod lLoops_Wgt_Limit
        Else
            Frm_SingleELRELIO_BAT.DLED_Weight.Text = "-88888"
            Return False
        End If
        If Rest_A2D_Counter = 0 Then
            lW_Wgt_Counter += 1
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Paces A2D readings the same way with lLoops_A2D_Limit; a limit of 0 or less returns False
    ''' without changing the display.
    ''' </summary>
    Public Function IsShowA2D() As Boolean
        Rest_A2D_Counter = 0
        If lLoops_A2D_Limit > 0 Then
            Rest_A2D_Counter = lLoop_Counter Mod lLoops_A2D_Limit
        Else
            Return False
        End If
        If Rest_A2D_Counter = 0 Then
            lW_A2D_Counter += 1
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Advances the suspend state one step per call. downTOpause settles in pausedFreeze and shows
    ''' "Pause". upTOkeeRunningOrContinueRunning and keepUpImmediateRestart alternate on each call,
    ''' and the first of them also colours the counter label yellow. autoRestarted resets the form
    ''' colour and ends in free; the case above sets it and replaces it at once, so it is reached
    ''' only when set elsewhere.
    ''' </summary>
    Public Sub Do_status_Suspend()
        Select Case Status_Suspend_Current
            Case ST_StatusSuspend.downTOpause
                Status_Suspend_Current = ST_StatusSuspend.pausedFreeze
                Frm_SingleELRELIO_BAT.LbLCycleCounter.Text = "Pause"
            Case ST_StatusSuspend.upTOkeeRunningOrContinueRunning
                Status_Suspend_Current = ST_StatusSuspend.autoRestarted
                Frm_SingleELRELIO_BAT.LbLCounters.BackColor = Color.Yellow
                Status_Suspend_Current = ST_StatusSuspend.keepUpImmediateRestart
            Case ST_StatusSuspend.keepUpImmediateRestart
                Status_Suspend_Current = ST_StatusSuspend.upTOkeeRunningOrContinueRunning
            Case ST_StatusSuspend.pausedFreeze
            Case ST_StatusSuspend.autoRestarted
                Frm_SingleELRELIO_BAT.BackColor = SystemColors.Control
                Status_Suspend_Current = ST_StatusSuspend.free
            Case ST_StatusSuspend.free
        End Select
    End Sub

    ''' <summary>
    ''' Lists the port names known to the system, hides the manual serial controls, and keeps Write
    ''' disabled until a port is opened.
    ''' </summary>
    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        myPort = System.IO.Ports.SerialPort.GetPortNames()
        ComboBox1.Items.AddRange(myPort)
        Do_SerialControlsInvisible()
        BtnWrite.Enabled = False
    End Sub

    Private Sub ComboBox1_Click(sender As Object, e As EventArgs) Handles ComboBox1.Click
    End Sub

    ''' <summary>
    ''' Strips "COM" from the combo text, so "COM3" gives 3; any other text that is not a number
    ''' raises in CInt.
    ''' </summary>
    Private Sub BtnInit_Click(sender As Object, e As EventArgs) Handles BtnInit.Click
        ' Init SerialPort
        InitPort(CInt(ComboBox1.Text.Replace("COM", "")))
    End Sub

    ''' <summary>
    ''' Opens SerialPort2 as "COM" plus portNr at 9600 baud, and returns True at once if it is
    ''' already open. On failure the user chooses: Yes loops and tries again, No deletes the saved
    ''' port file and returns False, and Cancel ends the application, after which the call still
    ''' returns False.
    ''' </summary>
    Public Function InitPort(portNr As Integer) As Boolean
        InitPort = False
        If SerialPort2.IsOpen Then Return True
        While Not SerialPort2.IsOpen
            Try
                If Not SerialPort2.IsOpen Then
                    SerialPort2.PortName = "COM" & portNr
                    SerialPort2.BaudRate = 9600
                    SerialPort2.Open()
                    ' Mono never raises DataReceived: there a reader thread hands each chunk that
                    ' arrives to its handler while the port is open.
                    If Type.GetType("Mono.Runtime") IsNot Nothing Then
                        Call New Threading.Thread(Sub()
                                                      Try
                                                          While SerialPort2.IsOpen
                                                              ' Polls every 1 ms and stops when the port closes;
                                                              ' any exception ends the thread silently.
                                                              If SerialPort2.BytesToRead > 0 Then SerialPort1_DataReceived(SerialPort2, Nothing) Else Threading.Thread.Sleep(1)
                                                          End While
                                                      Catch
                                                      End Try
                                                  End Sub) With {.IsBackground = True}.Start()
                    End If
                    ' Write and Close are enabled only after the port has opened.
                    BtnInit.Enabled = False
                    BtnWrite.Enabled = True
                    BtnClose.Enabled = True
                End If
                Return True
            Catch ex As Exception
                Dim iRet As DialogResult = ShowMsgWhenPortIsBusy(portNr)
                If iRet = DialogResult.Yes Then
                Else
                    Return False
                End If
            End Try
        End While
    End Function
    ''' <summary>
    ''' Loops until the port opens and shows the busy dialog after each failure; the answer does not
    ''' affect the loop.
    ''' </summary>
    Public Sub InitPortOld(portNr As Integer)
        While Not SerialPort2.IsOpen
            Try
                If Not SerialPort2.IsOpen Then
                    SerialPort2.PortName = "COM" & portNr
                    SerialPort2.BaudRate = 9600
                    SerialPort2.Open()
                    BtnInit.Enabled = False
                    BtnWrite.Enabled = True
                    BtnClose.Enabled = True
                    Exit While
                End If
            Catch ex As Exception
                ShowMsgWhenPortIsBusy(portNr)
            End Try
        End While
    End Sub
    ''' <summary>
    ''' Sends the terminal text, followed by a carriage return.
    ''' </summary>
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles BtnWrite.Click
        ' Writing to the port
        SerialPort2.Write(RichTextBox1.Text & vbCr)
    End Sub

    ''' <summary>
    ''' Each command is terminated with a carriage return.
    ''' </summary>
    Public Sub SerialPort1_Write(cmd As String)
        ' Writing to the port
        SerialPort2.Write(cmd & vbCr)
    End Sub
    ''' <summary>
    ''' Returns the buttons to the closed-port state so that Init can open the port again.
    ''' </summary>
    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles BtnClose.Click
        ' Close the port
        SerialPort2.Close()
        BtnInit.Enabled = True
        BtnWrite.Enabled = False
        BtnClose.Enabled = False
    End Sub
    ''' <summary>
    ''' Takes whatever text is buffered, which may be only part of a reply. On Mono the polling
    ''' thread calls this with e as Nothing, which the handler does not use.
    ''' </summary>
    Private Sub SerialPort1_DataReceived(sender As Object, e As SerialDataReceivedEventArgs) Handles SerialPort2.DataReceived
        ReceivedText(SerialPort2.ReadExisting())
    End Sub

    ''' <summary>
    ''' Runs first on the calling thread and queues itself again on the UI thread, so
    ''' receivedDataCounter rises once per call, which means twice for a chunk delivered off the UI
    ''' thread. RichTextBox2 shows only the latest chunk, while receivedData appends every chunk.
    ''' Errors are swallowed.
    ''' </summary>
    Private Sub ReceivedText(text As String)
        Try
            receivedDataCounter += 1
            If Me.RichTextBox2.InvokeRequired Then
                Dim x As New SetTextCallback(AddressOf ReceivedText)
                ' BeginInvoke queues the text for the UI thread without waiting, so the serial
                ' event thread never blocks on a UI thread that is closing the port.
                Me.BeginInvoke(x, New Object() {(text)})
            Else
                Me.RichTextBox2.Text = text
                receivedData += text
            End If
        Catch ex As Exception
            Dim s = ex.Message
        End Try
    End Sub

    Public Sub Do_SerialControlsInvisible()
        ComboBox1.Visible = False
        ComboBox2.Visible = False
        Label1.Visible = False
        Label2.Visible = False
        RichTextBox1.Visible = False
        RichTextBox2.Visible = False
        BtnInit.Visible = False
        BtnInit.Visible = False
        BtnWrite.Visible = False
        BtnClose.Visible = False
    End Sub
    ''' <summary>
    ''' Reads the port number from the second line of the last-port file: the text after the last
    ''' "(COM", with ")" removed, so "... (COM7)" gives 7. A ")" must appear somewhere in the line.
    ''' If the file is missing, holds no port, or cannot be read, a message is shown, the
    ''' application is ended and 0 is returned.
    ''' </summary>
    Public Function Get_Port_NumberFromLastPortConfig_file() As Integer
        Dim fnum As Integer = 0
        Dim portNr As Integer = 0
        Dim LineRead As String = ""
        Dim sErMsg As String = "File: " & qLastPortConfig_fileFull & " does not exist!"
        Try
            If Not IO.File.Exists(qLastPortConfig_fileFull) Then
            Else
                fnum = FreeFile()
                FileOpen(fnum, qLastPortConfig_fileFull, OpenMode.Input)
                LineRead = LineInput(fnum) ' This line should contain 'Selected board:
                LineRead = LineInput(fnum)

                FileClose(fnum)
                Dim iPort_start As Integer = LineRead.LastIndexOf("(COM")
                Dim iPort_end As Integer = -2
                If iPort_start >= 0 Then
                    iPort_end = LineRead.IndexOf(")")
                    If iPort_end > 0 Then
                        Dim s As String = LineRead.Substring(iPort_start + 4)
                        s = s.Replace(")", "")
                        portNr = CInt(s)
                        Return portNr
                    End If
                End If
                sErMsg = "File: " & qLastPortConfig_fileFull & " is corrupt!"

            End If
        Catch ex As Exception
            sErMsg = "File: " & qLastPortConfig_fileFull & " is corrupt!!!"
        End Try
        MessageBox.Show(sErMsg)
        Do_End_Application()
        Return portNr
    End Function

    ''' <summary>
    ''' Shows the busy-port dialog for InitPort and returns the choice. No deletes
    ''' "..\LastPortConfigBAT.txt", relative to the current directory, so a port has to be selected
    ''' again; Cancel ends the application before returning.
    ''' </summary>
    Public Function ShowMsgWhenPortIsBusy(portNr As Integer) As DialogResult
        Dim sMsg As String = "Could not open XXXXX port" & vbCrLf
        sMsg = sMsg.Replace("XXXXX", portNr.ToString)
        sMsg += "Possible problem: the board is in use by another application." & vbCrLf
        sMsg += "Options:" & vbCrLf
        sMsg += "Click 'Yes' to retry." & vbCrLf
        sMsg += "Click 'No' to select another port." & vbCrLf
        sMsg += "Click 'Cancel' to terminate program." & vbCrLf
        Dim ret_Yes_No_Caancel As DialogResult = MessageBox.Show(sMsg, CommonMessages.cAttention,
        MessageBoxButtons.YesNoCancel, MessageBoxIcon.Error,
        MessageBoxDefaultButton.Button1)
        Select Case ret_Yes_No_Caancel
            Case DialogResult.No
                IO.File.Delete("..\LastPortConfigBAT.txt")
            Case DialogResult.Cancel
                Do_End_Application()
        End Select
        Return ret_Yes_No_Caancel
    End Function

    ''' <summary>
    ''' Yes returns to the caller so it can retry; No ends the application.
    ''' </summary>
    Public Sub ShowMsgWhenPortIsBusyOLD(portNr As Integer)

        Dim sMsg As String = "Could not open XXXXX port" & vbCrLf
        sMsg = sMsg.Replace("XXXXX", portNr.ToString)

        sMsg += "Possible problem: the board is in use by another application." & vbCrLf
        sMsg += "Click 'Yes' to retry or 'No' to terminate program." & vbCrLf
        Dim ret_Yes_No_Caancel As DialogResult = MessageBox.Show(sMsg, CommonMessages.cAttention,
        MessageBoxButtons.YesNo, MessageBoxIcon.Error,
        MessageBoxDefaultButton.Button1)
        If ret_Yes_No_Caancel = DialogResult.Yes Then
        Else
            Do_End_Application()
        End If

    End Sub
End Class
