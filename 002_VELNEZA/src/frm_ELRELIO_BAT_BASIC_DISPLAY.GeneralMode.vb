' Runs the multi-board "general" mode and the full-screen view of one board or of the total.
' Do_InitGeneralMode first reads every board once and fills the per-board arrays, which are
' indexed from 1, with index 0 kept for total or common values. Each later Do_GeneralMode2 call
' reads one board and advances CurrBoardIndex, switching CurrST_DL_Par to SaveTestData after a set
' number of full passes. Show_Board, reached by clicking a board's address or group box, sets
' CurrST_DL_Par for Do_ShowSelectedBoard, which then reads the selected board or the total on each
' call. Control-key shortcuts choose which error counter the status column shows.
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.IO.Ports
Imports System.Runtime.InteropServices
Imports System.EventArgs

Imports NineRays.Win.Widgets

Imports System.Threading.Thread

Partial Public Class frm_ELRELIO_BAT_BASIC_DISPLAY
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Reads every board once in order. The shared sRS485addr is set before each board's reads,
    ''' since the Get_* and ReadELRELIO_BAT_Param calls below take no address argument. The method
    ''' ends by putting the form in GeneralMode with iLoopCounter at 0.
    ''' </summary>
    Public Sub Do_InitGeneralMode()
        Dim sMethodeName As String = "Do_InitGeneralMode()"
        Dim iBoard As Integer = 0
        Dim TotalLCInitialized As Integer = 0

        LbLTotalBoards.Visible = True
        Call ReadFromFileBasicDisplaySettings()
        Call GlobalConsts.Init_Calib_Name_R_Command()

        PrevBoardIndex = 1
        CurrBoardIndex = 1

        For iBoard = 1 To TotalBoards
            Try
                GrBoardParams_Arr(iBoard).Visible = True
                ' Boards are numbered from 1, but RS485addr_Arr is zero-based, so board 1 uses
                ' element 0, board 2 uses element 1, and so on.
                sRS485addr = ":" & RS485addr_Arr(iBoard - 1)
                Call ReadCalibTableA(iBoard)

                txtSN_Arr(iBoard).Text = Get_Serial_Number("No")
                ' A serial number beginning with "__" marks a board that did not answer. That
                ' board is flagged in Ignore_Arr and gets the invalid-address text, and Continue
                ' For skips its remaining reads, the initialized count and the progress call at
                ' the end of the loop. A serial shorter than two characters throws here and is
                ' reported by the Catch below.
                If txtSN_Arr(iBoard).Text.Substring(0, 2) <> "__" Then
                    txtStatus_Arr(iBoard).Text = "0"
                    txtStatus_Arr(iBoard).ForeColor = Color.Green
                Else
                    Ignore_Arr(iBoard) = True
                    txtRS485_Arr(iBoard).Text = invalid_Hex_RS485Address
                    Call Show_MsgBox_Invalid_RS485Addr(sRS485addr, invalid_Hex_RS485Address)
                    Continue For
                End If
                txtName_Arr(iBoard).Text = GlobalConsts.GetCalibrationName()
                toolTip1.SetToolTip(txtName_Arr(iBoard), txtName_Arr(iBoard).Text)

                'This load cell may initialized, increment:
                TotalLCInitialized = TotalLCInitialized + 1

                txtRS485_Arr(iBoard).Text = "#" & RS485addr_Arr(iBoard - 1)
                toolTip1.SetToolTip(txtRS485_Arr(iBoard), "Index = " & CStr(iBoard))

                Dim ReadValue As String = ""

                ' Each of these reads updates its array only when the reply is not empty, so a
                ' failed read keeps whatever value the slot already held.
                ReadValue = Get_Version("")
                If Not (ReadValue = "") Then
                    Versions_Arr(iBoard) = ReadValue
                    toolTip1.SetToolTip(GrBoardParams_Arr(iBoard), ReadValue)
                End If

                ReadValue = Get_Weight_unit()
                If Not (ReadValue = "") Then
                    Unit_Arr(iBoard) = ReadValue
                End If

                ReadValue = Get_Weight_Resolution()
                If Not (ReadValue = "") Then
                    Resolution_Arr(iBoard) = ReadValue
                    ' CSng throws on a non-numeric, non-empty resolution reply, and the board's
                    ' remaining setup is then dropped through the Catch.
                    Resolution_Format_Arr(iBoard) = FastFilter.Get_Resolution_Format(CSng(ReadValue))
                End If

                Dim iFC As Integer = 0
                ReadValue = ReadELRELIO_BAT_Param("49")
                ' A non-numeric reply becomes -1, so only a parameter "49" reply of exactly 85
                ' clears the delay below.
                If IsNumeric2(ReadValue) Then
                    iFC = CInt(ReadValue)
                Else
                    iFC = -1
                End If

                'We do not need dealy in stable mode
                ReadValue = ReadELRELIO_BAT_Param("12")
                If IsNumeric2(ReadValue) Then
                    ' The delay is the parameter "12" value times 6. For example, a reply of "20"
                    ' gives 120, which Read_and_Show_OneLC_Weight2 adds to 30 and passes to
                    ' Do_Send_command2 as 150. A non-numeric reply falls back to 500.
                    iDelay12Param(iBoard) = CInt(ReadValue) * 6
                Else
                    iDelay12Param(iBoard) = 500
                End If
                If iFC = 85 Then
                    iDelay12Param(iBoard) = 0
                End If

                Call Do_TareStatus(iBoard)
                lblErrMessage_StartLeft = lblErrMessage.Left
            Catch ex As Exception
                ' An exception is reported for this board only, and the loop carries on with the
                ' next board.
                StopMessageBox(sMethodeName & "Err 1:" & ex.Message, Nothing)
            End Try
            ' Updates the initialized count after every board with mode 0. The call after the loop
            ' uses mode 2.
            Call ShowTotalLoadCellsInitialized(0, TotalLCInitialized)
        Next iBoard

        ' Slot 0 of the voltage arrays is reset to "0" in text form.
        Voltage.sfMvVLo(0) = "0"
        Voltage.sfMvVHi(0) = "0"
        Voltage.siA2DLo(0) = "0"
        Voltage.siA2DHi(0) = "0"
        '=========================================
        If AreAllBordsTheSameUnits() Then Unit_Arr(0) = Unit_Arr(1)
        If AreAllBordsTheSameVersions() Then Versions_Arr(0) = Versions_Arr(1)

        '=========================================
        Call ShowTotalLoadCellsInitialized(2, TotalLCInitialized)

        btnShowNextGroup.Enabled = True
        lblErrMessage.Text = "" 'OverwriteString

        CurrST_DL_Par = ST_DL_Par.GeneralMode
        iLoopCounter = 0
        ' Starting with the version flag keeps the status column consistent with the "Version"
        ' header set on the next line, the same state that Ctrl+V gives.
        Flag__Version_Errors = True 'True : first time Do_Init -> show by VERSION, False = show_by_By_Weight
        txtStatus_base.Text = "Version"
    End Sub
    ''' <summary>
    ''' Handles one board per call. It runs Do_Readings, moves CurrBoardIndex forward with
    ''' wrap-around, highlights and reads the new board unless it is checked, and may page to the
    ''' next group. With TotalBoards = 3, successive calls move the index 1→2, 2→3 and 3→1, and the
    ''' last of these raises iLoopCounter.
    ''' </summary>
    Public Sub Do_GeneralMode2()
        Dim sHeader As String = ""
        Dim iReading As Single = 0
        Dim iDelay As Integer = 10

        lblErrMessage.Text = "To show a single load cell on full screen," & vbCrLf
        lblErrMessage.Text += "click on load cell's address (in the 'RS485 addr.' column)."

        GeneralMode_Counter += 1

        Try
            ' iLoopCounter is 0 after init and first becomes 1 when the first full pass wraps,
            ' which is also the earliest point at which Show_Board stops exiting early. With a
            ' single board the full-screen view then opens once, and setting 2 prevents it from
            ' opening again.
            If iLoopCounter = 1 Then
                If Not (TotalBoards > 1) Then
                    Call Show_Board(txtRS485_Arr(1))
                End If
                iLoopCounter = 2
            End If

            Call Do_Readings(GeneralMode_Counter, LbLIterations)
            PrevBoardIndex = CurrBoardIndex
            CurrBoardIndex += 1
            '=================================================
            If GeneralMode_Counter = (TotalBoards + 1) Then
                If BD_Total.Flag_Show_Total_Option Then
                    btnShowTotalWeght.Visible = True
                Else
                    btnSaveAll.Visible = True
                End If
            End If
            '=================================================
            If CurrBoardIndex > TotalBoards Then

                CurrBoardIndex = 1
                iLoopCounter += 1
                ' With a limit of 10, every tenth wrap switches to SaveTestData and returns before
                ' the new board is highlighted or read.
                If iLoopCounter Mod iLoopCounterSaveTestLimit = 0 Then
                    CurrST_DL_Par = ST_DL_Par.SaveTestData
                    Exit Sub
                End If
            End If
            ' An ignored board only clears the previous highlight here. Whether it is read is
            ' still decided by the checkbox test below.
            If Ignore_Arr(CurrBoardIndex) Then
                GrBoardParams_Arr(PrevBoardIndex).BackColor = Me.BackColor()
            End If
            '=================================================

            If Chckbox_Arr(CurrBoardIndex).Checked Then
                GrBoardParams_Arr(PrevBoardIndex).BackColor = Me.BackColor()
                toolTip1.SetToolTip(GrBoardParams_Arr(PrevBoardIndex), Versions_Arr(PrevBoardIndex)) 'dat 1
            Else
                GrBoardParams_Arr(PrevBoardIndex).BackColor = Me.BackColor()
                ' The light-green colour marks the board being read, and the group-paging test
                ' below relies on that colour.
                GrBoardParams_Arr(CurrBoardIndex).BackColor = Color.LightGreen
                txtWeight_base.Text = "Wgt/Frc (" & Unit_Arr(CurrBoardIndex) & ")"
                If Unit_Arr(0) = "?" Then
                    toolTip1.SetToolTip(txtWeight_base, "Weight/Force (" & Unit_Arr(CurrBoardIndex) & ")")
                End If

                '=================================================
                Me.Text() = sApplName & ", Card-Version " & Versions_Arr(CurrBoardIndex) 'This works OK
                Me.Refresh()
                '=================================================
                Call Read_and_Show_Weight()
                ' The "<" reply goes into the temperature column with one decimal, so "23.456"
                ' becomes "23.5". A non-numeric reply raises the board's temperature error count
                ' instead.
                sHeader = Do_Send_command2("<", 111)

                ' A GlobalCommand that no longer holds "<" after the send is only logged, and
                ' processing continues.
                If GlobalCommand <> "<" Then
                    Call AddNewWirelessCommErrLogFile("Do_Ge... : ", " GlobalCommand <> < " & GlobalCommand)
                End If
                Call Delay(iDelay)
                If IsNumeric2(sHeader) Then
                    txtTemp_Arr(CurrBoardIndex).Text = CSng(sHeader).ToString("0.0")
                Else
                    ErrTemp_Arr(CurrBoardIndex) += 1
                End If
                '=================================================
                If Flag__Temperature_Errors Then
                    txtStatus_Arr(CurrBoardIndex).Text = ErrTemp_Arr(CurrBoardIndex)
                End If

                If Flag__Wgt_Errors Then
                    txtStatus_Arr(CurrBoardIndex).Text = ErrWeight_Arr(CurrBoardIndex)
                End If
                If Flag__Version_Errors Then
                    txtStatus_Arr(CurrBoardIndex).Text = ErrVersion_Arr(CurrBoardIndex)
                End If
                '=================================================
                If bFlag_ShowNextGroup Then

                    If GrBoardParams_Arr(CurrBoardIndex).Visible Then
                        If GrBoardParams_Arr(CurrBoardIndex).BackColor.Equals(Color.LightGreen) Then
                            bFlag_ShowNextGroup = False
                        End If
                    End If
                    If bFlag_ShowNextGroup Then
                        Exit Sub
                    End If
                End If
                ' With GroupSizeMax = 8, the next group is shown after boards 8, 16 and so on, and
                ' also after the last board even when it does not fill a group.
                If CurrBoardIndex Mod GroupSizeMax = 0 Then
                    Call ShowNextGroup()
                Else
                    If CurrBoardIndex = TotalBoards Then
                        Call ShowNextGroup()
                    End If
                End If

            End If

        Catch ex As Exception
            ' A communication exception is passed to CommunicationTest, and its result is stored
            ' in A2D_WGT_Flag.
            A2D_WGT_Flag = CommunicationTest(ex)
        End Try
    End Sub

    ''' <summary>
    ''' The sender's Tag holds the board index, where 0 stands for the total view. A total-view
    ''' click is ignored unless the total option is enabled. The tare state is set to Start_Tare
    ''' before Show_Board switches views.
    ''' </summary>
    Public Sub Show_Board_ForFullScreen(sender As Object)
        Dim iSelected As Integer
        Dim CurrST_DL_ParSaved As ST_DL_Par = CurrST_DL_Par

        iSelected = CInt(sender.Tag)
        Frm_SingleELRELIO_BAT.Top = 0 'Prevent some bug when top can be -minim

        If Not BD_Total.Flag_Show_Total_Option Then
            If iSelected = 0 Then
                Exit Sub
            End If
        End If

        CurrTareStatus2 = TS.Start_Tare
        Call Show_Board(sender)
    End Sub
    Private Sub GrBoardParams_base_Click(sender As Object, e As EventArgs) Handles GrBoardParams_base.Click
        Call Show_Board_ForFullScreen(sender)
    End Sub
    Public Sub ShowHideAllBoards(FT As Boolean)
        Dim iB As Integer

        For iB = 1 To TotalBoards
            GrBoardParams_Arr(iB).Visible = FT
        Next iB
    End Sub
    ''' <summary>
    ''' The specific combinations are tested before the plain Control branch. Ctrl+Shift+D without
    ''' Alt therefore falls into that branch, clears all three status flags and matches no case.
    ''' Ctrl+U and Ctrl+O also clear the flags, so afterwards Do_GeneralMode2 stops rewriting the
    ''' status column.
    ''' </summary>
    Private Sub Control_KeyDown(e As System.Windows.Forms.KeyEventArgs)
        Dim vcode As Integer

        ' Called on every key press, including keys that match no shortcut.
        Call Update_PW_Timeout()
        If e.Control And e.Shift And (e.KeyCode = Keys.A) Then
            ' Turning the simulated weight error on or off also resets
            ' Flag_never_show_readingWgt_is_not_theSame to False.
            Flag_Simulate_LastWgtError = Not Flag_Simulate_LastWgtError
            Flag_never_show_readingWgt_is_not_theSame = False
        ElseIf e.Control And e.Shift And (e.KeyCode = Keys.D) And e.Alt Then
            btnRefreshDateTime.Visible = True
            Flag_show_btnRefreshBoardDateTime = True
        ElseIf e.Control Then
            vcode = e.KeyCode
            Flag__Wgt_Errors = False
            Flag__Temperature_Errors = False
            Flag__Version_Errors = False

            Select Case vcode
                Case Keys.W
                    Flag__Wgt_Errors = True
                    Call Show_Wgt_Errors()
                    txtStatus_base.Text = "Weight"
                Case Keys.T
                    Call Show_Temperature_Errors()
                    Flag__Temperature_Errors = True
                    txtStatus_base.Text = "Temp."
                Case Keys.V
                    Call Show_Version_Errors()
                    Flag__Version_Errors = True
                    txtStatus_base.Text = "Version"
                Case Keys.U 'U p d a t e Frm_SingleELRELIO_BAT
                    If Not Frm_SingleELRELIO_BAT.Visible Then Frm_SingleELRELIO_BAT.Show()
                Case Keys.O
                    Flag_Simulate_OverflowWgt = Not Flag_Simulate_OverflowWgt
            End Select
        End If
    End Sub
    Private Sub frm_ELRELIO_BAT_BASIC_DISPLAY_KeyDown(sender As Object, e As KeyEventArgs) Handles MyBase.KeyDown
        Call Control_KeyDown(e)
    End Sub

    ''' <summary>
    ''' These three methods each fill the whole status column once with the chosen error counter.
    ''' After that, Do_GeneralMode2 keeps only the current board's cell up to date through the
    ''' matching flag.
    ''' </summary>
    Public Sub Show_Wgt_Errors()
        Dim iBoard As Integer
        For iBoard = 1 To TotalBoards
            txtStatus_Arr(iBoard).Text = ErrWeight_Arr(iBoard)
        Next iBoard
    End Sub
    Public Sub Show_Version_Errors()
        Dim iBoard As Integer
        For iBoard = 1 To TotalBoards
            txtStatus_Arr(iBoard).Text = ErrVersion_Arr(iBoard)
        Next iBoard
    End Sub
    Public Sub Show_Temperature_Errors()
        Dim iBoard As Integer
        For iBoard = 1 To TotalBoards
            txtStatus_Arr(iBoard).Text = ErrTemp_Arr(iBoard)
        Next iBoard
    End Sub
    Private Sub Ckbx_Base_CheckedChanged(sender As Object, e As EventArgs) Handles Ckbx_Base.CheckedChanged
        Dim iSelected = CInt(sender.Tag)
    End Sub

    ''' <summary>
    ''' The text box's Tag is used as an index into GrBoardParams_Arr. The matching group box is
    ''' passed on, so its own Tag decides which board is shown.
    ''' </summary>
    Private Sub txtRS485_base_Click(sender As Object, e As EventArgs) Handles txtRS485_base.Click
        Dim iSelected = CInt(sender.Tag)
        Show_Board_ForFullScreen(GrBoardParams_Arr(iSelected))
    End Sub
    ''' <summary>
    ''' Opens the full-screen view for the board in the sender's Tag, or for the total when the Tag
    ''' is 0. Counters are reset before the early exit, and the method does nothing while
    ''' iLoopCounter is still 0 or below, that is, before general mode has completed one full pass.
    ''' </summary>
    Public Sub Show_Board(sender As Object)
        Init_ALL_Counters()
        Dim iSelected As Integer = CInt(sender.Tag)
        Dim sHeader As String = ""

        If iLoopCounter <= 0 Then Exit Sub

        selected_loadCell = iSelected
        ' With only one board, the "show all boards" button and board 1's save button are
        ' disabled.
        If TotalBoards = 1 Then
            Frm_SingleELRELIO_BAT.btnShowAllBoards.Enabled = False
            btnSave_Arr(1).Enabled = False
        End If

        If selected_loadCell >= 0 Then

            If selected_loadCell = 0 Then
                AppendToFileBug_hunterSaveAll("Show_Board() If_start(selected_loadCell = 0)")
                ' TOTAL WEIGHT.
                sHeader = "Total"
                CurrST_DL_Par = ST_DL_Par.ShowTotalWeight2
                Frm_SingleELRELIO_BAT.LbLRS485.Text = "T O T A L " & vbCrLf & LbLTotalBoards.Text
                Call showHide_SN_Name_Temperature(False)
                TotalWeightCounter_Arr(selected_loadCell) = 0
                Frm_SingleELRELIO_BAT.LbLUnit.Text = Unit_Arr(1)
                Frm_SingleELRELIO_BAT.GrVoltage_mvV.Visible() = False
                Frm_SingleELRELIO_BAT.GrTare.Visible() = False
                ' Only the first opening of the total view shows the starting total from
                ' GetStartingTotalWeight. Every later opening starts at "0", because the counter
                ' rises on each opening.
                If iFlag_ShowTotalWeight > 0 Then
                    Frm_SingleELRELIO_BAT.DLED_Weight.Text = GetFormatedValue(8, "0")
                Else
                    Frm_SingleELRELIO_BAT.DLED_Weight.Text = GetFormatedValue(8, GetStartingTotalWeight())
                End If

                iFlag_ShowTotalWeight += 1
                Frm_SingleELRELIO_BAT.ToolTip1.SetToolTip(Frm_SingleELRELIO_BAT.LbLRS485, "")
                AppendToFileBug_hunterSaveAll("Show_Board() If_B_else(selected_loadCell = 0)")
            Else
                Frm_SingleELRELIO_BAT.ToolTip1.SetToolTip(Frm_SingleELRELIO_BAT.LbLRS485, "RS485 address")
                WeightCounter_Arr(selected_loadCell) = 0
                CurrST_DL_Par = ST_DL_Par.ShowSelectedBoard
                Frm_SingleELRELIO_BAT.LbLRS485.Text = txtRS485_Arr(selected_loadCell).Text
                Frm_SingleELRELIO_BAT.LbLUnit.Text = Unit_Arr(selected_loadCell)
                Frm_SingleELRELIO_BAT.LbLSN.Text = txtSN_Arr(selected_loadCell).Text

                Frm_SingleELRELIO_BAT.LbLName.Text = txtName_Arr(selected_loadCell).Text()
                Frm_SingleELRELIO_BAT.LbLTemperature.Text = txtTemp_Arr(selected_loadCell).Text
                sHeader = "Board " & Frm_SingleELRELIO_BAT.LbLRS485.Text
                Call showHide_SN_Name_Temperature(True)
                Frm_SingleELRELIO_BAT.DLED_Weight.Text = txtWeight_Arr2(selected_loadCell).Text
                Frm_SingleELRELIO_BAT.LbLVoltage_mvV.Text = "---"
                Frm_SingleELRELIO_BAT.GrVoltage_mvV.Visible() = True
                Frm_SingleELRELIO_BAT.GrTare.Visible() = True
            End If 'If selected_loadCell = 0

            Frm_SingleELRELIO_BAT.GrCycleCounter.Text() = "Reading"
            Frm_SingleELRELIO_BAT.LbLCycleCounter.Text() = "o"
            Frm_SingleELRELIO_BAT.LbLCycleCounter.Text() = "O"

            If Frm_SingleELRELIO_BAT Is Nothing Then
                Frm_SingleELRELIO_BAT = New ELRELIO_BAT_RS485ADDR
            End If
            '=================================================
            Frm_SingleELRELIO_BAT.Text() = Master_M_Form.Text & " " & sHeader
            Frm_SingleELRELIO_BAT.Text() = sApplName & ", Card-Version " & Versions_Arr(selected_loadCell) & " " & sHeader
            '=================================================
            Frm_SingleELRELIO_BAT.Show()
            ' Minimizes the main form so the single view stays in front.
            MinimizeUnderTheSingleView()
        End If
    End Sub
    Friend Sub MinimizeUnderTheSingleView()
        ' Mono: a message box or file dialog shown over this modal form clears its modal context,
        ' and Mono then activates it again as soon as another form is, so it never stays
        ' minimized. A context of its own again lets the single view stay in front.
        If Type.GetType("Mono.Runtime") IsNot Nothing Then
            GetType(Form).GetField("context", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).SetValue(Me, New ApplicationContext())
        End If
        Me.WindowState = System.Windows.Forms.FormWindowState.Minimized
    End Sub
    ''' <summary>
    ''' Handles one cycle of the full-screen view. For a selected board it reads tare, weight and
    ''' voltage, then handles a pending save or cancel from the single view. For the total it reads
    ''' the combined weight. When the single view has been closed, it returns to GeneralMode.
    ''' </summary>
    Public Sub Do_ShowSelectedBoard()
        Dim sMethodeName As String = "Do_ShowSelectedBoard()"
        Dim iErrCalCode As String = "0.0"
        Dim HMS As Date

        Try
            ' A close request from the single view closes this main form as well, and nothing else
            ' runs in this cycle.
            If Frm_SingleELRELIO_BAT.Flag_Close_From_OneBoard Then
                Frm_SingleELRELIO_BAT.Flag_Close_From_OneBoard = False
                Me.Close()
                Exit Sub
            End If

            iErrCalCode = 1.1
            AppendToFileBug_hunterSaveAll("Do_ShowSelectedBoard(0)")
            If selected_loadCell > 0 Then
                Call Read_and_Show_OneLC_TareStatus()
                Call Read_and_Show_OneLC_Weight2()
                Call Read_and_Show_OneLC_Voltage()

                iErrCalCode = 1.2
                If Frm_SingleELRELIO_BAT.Flag_Save_OneBoard Then
                    selectedBoard = selected_loadCell 'This variable , (selected_loadCell) is shared, do not change it. 
                    HMS = TodayNow
                    ' Do_saveData is called twice, first with a tab separator and then with an
                    ' empty one.
                    Call Do_saveData(vbTab, "", "")
                    Call Do_saveData("", "", "")

                    Frm_SingleELRELIO_BAT.LbLErrMessage.Text() = "Last save: " & LastSaveDateTime
                    Frm_SingleELRELIO_BAT.Flag_Save_OneBoard = False
                    Frm_SingleELRELIO_BAT.btnSave.Enabled() = True
                    Frm_SingleELRELIO_BAT.btnSave.BackColor = Frm_SingleELRELIO_BAT.BackColor
                    Master_M_Form.btnSaveAll.BackColor = Master_M_Form.BackColor
                    CurrST_DL_Par = ST_DL_Par.ShowSelectedBoard
                Else
                    iErrCalCode = "1.1.2"
                    If Frm_SingleELRELIO_BAT.Flag_Save_OneCansel Then
                        selectedBoard = selected_loadCell 'This variable , (selected_loadCell) is shared, do not change it. 
                        Frm_SingleELRELIO_BAT.Flag_Save_OneCansel = False
                        Frm_SingleELRELIO_BAT.btnSave.Enabled() = True
                        Frm_SingleELRELIO_BAT.btnSave.BackColor = Frm_SingleELRELIO_BAT.BackColor
                        Master_M_Form.btnSaveAll.BackColor = Master_M_Form.BackColor
                        CurrST_DL_Par = ST_DL_Par.ShowSelectedBoard
                    End If
                End If

                iErrCalCode = "1.1.3"
                WeightCounter_Arr(selected_loadCell) += 1
                ' The weight display is passed to Do_MonitorWgts only when lLoops_Wgt_Limit is
                ' positive.
                If (lLoops_Wgt_Limit > 0) Then
                    Frm_SingleELRELIO_BAT.DLED_Weight.Text = txtWeight_Arr2(selected_loadCell).Text & " "
                    Frm_SingleELRELIO_BAT.Do_MonitorWgts(Frm_SingleELRELIO_BAT.DLED_Weight.Text)
                End If
                iErrCalCode = "1.1.4"
                Call ShowReadings(WeightCounter_Arr(selected_loadCell))

                ' With ReadTemperatureAfterX_wgtReadings = 5, the temperature is read on the 5th,
                ' 10th, 15th and later weight cycles.
                If WeightCounter_Arr(selected_loadCell) Mod ReadTemperatureAfterX_wgtReadings = 0 Then
                    Read_and_Show_OneTemperature()
                End If

                ShowBoardDateTime()

            Else
                iErrCalCode = "1.1.5"
                TotalWeightCounter_Arr(selected_loadCell) += 1
                Dim TotalWeight As String = ""
                Dim ArrTotalWgt() As String
                Dim sAllTemperatures As String

                TotalWeight = Get_TotalWeight()
                ' Split() with no arguments splits on whitespace. The reply is used only when it
                ' has exactly TotalBoards + 1 fields, and the last field is displayed. With 3
                ' boards, for example, 4 fields are expected and element 3 is shown.
                ArrTotalWgt = TotalWeight.Split()
                iErrCalCode = "1.1.6"
                If ArrTotalWgt.Length = TotalBoards + 1 Then
                    Frm_SingleELRELIO_BAT.DLED_Weight.Text = GetFormatedValue(8, ArrTotalWgt(TotalBoards))
                End If
                Call ShowReadings(TotalWeightCounter_Arr(selected_loadCell))

                iErrCalCode = "1.1.7"
                If Frm_SingleELRELIO_BAT.Flag_Save_OneBoard Then
                    selectedBoard = selected_loadCell 'This variable , (selected_loadCell) is shared, do not change it. 
                    sAllTemperatures = Get_ALL_Temperatures()
                    AppendToFileBug_hunterSaveAll("Do_ShowSelectedBoard(1)")
                    Call Do_saveData(vbTab, TotalWeight, sAllTemperatures)
                    Call Do_saveData("", TotalWeight, sAllTemperatures)

                    Frm_SingleELRELIO_BAT.LbLErrMessage.Text() = "Last save: " & LastSaveDateTime
                    Frm_SingleELRELIO_BAT.Flag_Save_OneBoard = False
                    Frm_SingleELRELIO_BAT.btnSave.Enabled() = True
                    Master_M_Form.lblErrMessage.Text = ""
                    Master_M_Form.ProgressBarSaveAll.Value = 0
                    Frm_SingleELRELIO_BAT.btnSave.BackColor = Frm_SingleELRELIO_BAT.BackColor
                    AppendToFileBug_hunterSaveAll("Do_ShowSelectedBoard(1)")
                Else
                    iErrCalCode = "1.1.8"
                    If Frm_SingleELRELIO_BAT.Flag_Save_OneCansel Then
                        Frm_SingleELRELIO_BAT.Flag_Save_OneCansel = False
                        Frm_SingleELRELIO_BAT.btnSave.Enabled() = True
                        ' A cancel in the total view stays in the single view when the save-all
                        ' button is enabled or hidden. When the button is visible but disabled,
                        ' the method instead returns to general mode, hides the single view,
                        ' clears the total option, and fills then hides the progress bar after two
                        ' 1111 delays.
                        If btnSaveAll.Enabled Or Not btnSaveAll.Visible Then
                            CurrST_DL_Par = ST_DL_Par.ShowSelectedBoard
                        Else
                            CurrST_DL_Par = ST_DL_Par.GeneralMode
                            btnSaveAll.Enabled = True
                            btnSaveAll.BackColor = Me.BackColor
                            Frm_SingleELRELIO_BAT.Top = 0
                            Frm_SingleELRELIO_BAT.Hide()
                            BD_Total.Flag_Show_Total_Option = False
                            lblErrMessage.Text = "Saving All...finished"
                            Call Delay(1111)
                            ProgressBarSaveAll.Value = ProgressBarSaveAll.Maximum
                            Call Delay(1111)
                            ProgressBarSaveAll.Visible = False
                        End If
                    End If
                End If
            End If
            iErrCalCode = "1.1.9"
            Frm_SingleELRELIO_BAT.DLED_Weight.Refresh()
            ' Once the single view is no longer visible, the main window is restored and the next
            ' cycle runs in general mode.
            If Not Frm_SingleELRELIO_BAT.Visible Then
                Me.WindowState = System.Windows.Forms.FormWindowState.Normal
                CurrST_DL_Par = ST_DL_Par.GeneralMode
            End If

        Catch ex As Exception
            StopMessageBox(sMethodeName & "Err 1:" & ex.Message, Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' Reads the selected board's weight once. Hidden boards and cycles rejected by IsShowWgt are
    ''' skipped. The command is "_" in stable mode and "!" otherwise, with a second argument of 30
    ''' plus the delay derived from parameter "12" at init. A non-numeric reply only raises the
    ''' board's weight error count.
    ''' </summary>
    Public Sub Read_and_Show_OneLC_Weight2()
        Dim sHeader As String = ""
        Dim iReading As Single = 0
        Dim iDelay As Integer = 10

        sRS485addr = ":" & RS485addr_Arr(selected_loadCell - 1)
        If Not GrBoardParams_Arr(selected_loadCell).Visible Then
            Exit Sub
        End If

        Call Show_ALL_Counters()

        lLoop_Counter += 1
        If Not IsShowWgt() Then
            Exit Sub
        End If

        If Flag_UseStableModeByBoard Then
            sHeader = Do_Send_command2("_", 30 + iDelay12Param(selected_loadCell))
        Else
            sHeader = Do_Send_command2("!", 30 + iDelay12Param(selected_loadCell))
        End If

        ' The expected command is chosen by the same flag as the send above, so a mismatch is only
        ' logged.
        If GlobalCommand <> If(Flag_UseStableModeByBoard, "_", "!") Then
            Call AddNewWirelessCommErrLogFile("Read_and_Show_OneLC_Weight : ", " GlobalCommand <> !" & GlobalCommand)
        End If
        Call Delay(iDelay)

        '* Set as necessary *
        If Flag_Simulate_OverflowWgt Then
            ' While overflow simulation is on, the real reply is replaced with "-99999" before
            ' parsing.
            sHeader = "-99999"
        End If
        Dim sDisplayWeight As String = "0"
        Dim LastDisplayReading As Single = 0
        If IsNumeric2(sHeader) Then
            iReading = CSng(sHeader)
            CompareReal_and_Last_weights(sHeader)
            ' The displayed value comes from ShowStableWeightOnDisplay, not from the raw reading,
            ' and it is then rounded to the board's resolution for the weight column.
            DisplayWeight = ShowStableWeightOnDisplay(iReading)
            LastDisplayReading = DisplayWeight

            sDisplayWeight = Get_Weight_with_Resolution(LastDisplayReading, Resolution_Arr(selected_loadCell))
            '===============================================================
            If CInt(iReading) = CInt("-99.0") Then
            Else
                lR_Wgt_Counter += 1
            End If
            Dim myFormat As String = Get_Resolution_Format(CSng(Resolution_Arr(selected_loadCell)))
            ' LbLTesting receives the raw reading formatted to the board's resolution, while
            ' txtWeight_Arr2 receives the display value.
            sHeader = iReading.ToString(myFormat)
            sHeader = GetFormatedValue(8, sHeader)

            Frm_SingleELRELIO_BAT.LbLTesting.Text = sHeader

            txtWeight_Arr2(selected_loadCell).Text = GetFormatedValue(8, sDisplayWeight)
        Else
            ErrWeight_Arr(selected_loadCell) += 1
        End If
    End Sub
End Class
