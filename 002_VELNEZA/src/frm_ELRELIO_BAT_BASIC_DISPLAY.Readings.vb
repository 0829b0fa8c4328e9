' Polls load-cell boards on an RS485 line, turns their numeric replies into weight, temperature
' and tare displays, and counts every unreadable reply in a per-board error array. Each reading
' routine first sets the shared sRS485addr prefix (":" plus an entry of RS485addr_Arr), because
' the send calls take only the command text and no address. RS485addr_Arr is zero-based while the
' board arrays (text boxes, formats, error counters) are one-based, hence the recurring "- 1". The
' same class checks that all boards share one version and one weighing unit, shows board panels
' one group at a time, and moves CurrST_DL_Par through the date/time refresh states. It also picks
' the data file name, remembering the chosen folder in LastPath.txt.
Imports System.IO
Imports VELNEZA.GlobalConsts
Imports System.ComponentModel.ByteConverter

Partial Public Class frm_ELRELIO_BAT_BASIC_DISPLAY
    Inherits Form


#Region "Tare & Weight functions"

    ''' <summary>
    ''' Reads one weight from board CurrBoardIndex and writes it, formatted with that board's
    ''' resolution format, into its weight text box. A non-numeric reply leaves the box unchanged
    ''' and adds one to ErrWeight_Arr for that board. In ShowSelectedBoard mode it then also reads
    ''' that board's voltage. Any exception is shown in a stop message box rather than passed to the
    ''' caller.
    ''' </summary>
    Public Sub Read_and_Show_Weight()

        Dim SubName As String = "Read_and_Show_Weight()"
        Dim sResp As String = ""
        Dim nResp As Single = 0
        Dim MyDelay As Integer = 10         'old 20


        Try

            ' The address index is CurrBoardIndex - 1 because RS485addr_Arr starts at 0 while
            ' board 1 is the first panel.
            sRS485addr = ":" + RS485addr_Arr(CurrBoardIndex - 1)

            ' A board whose panel is hidden by the current group is not polled at all.
            If (GrBoardParams_Arr(CurrBoardIndex).Visible = False) Then Exit Sub


            If (CurrST_DL_Par = ST_DL_Par.ShowSelectedBoard) Then

            End If

            'gets the weight of the addressed board
            sResp = TwoOrMoreAddresses.GetLineFromSerialPortByCMD(sRS485addr + "!")

            GlobalCommand = "!"

            'Since GlobalCommand has just been set to "!" this never shows
            If (GlobalCommand <> "!") Then AddNewWirelessCommErrLogFile("Read_and_Show_Weight : ", " GlobalCommand <> !" + GlobalCommand)

            GlobalConsts.Delay(MyDelay)
            ' Each numeric reply goes to CompareReal_and_Last_weights before it is displayed.
            If (GlobalConsts.IsNumeric2(sResp) = True) Then
                nResp = CSng(sResp)

                CompareReal_and_Last_weights(sResp)

                Dim ggs As String
                ggs = Resolution_Arr(CurrBoardIndex)
                ggs = Resolution_Format_Arr(CurrBoardIndex)

                ' The per-board format string sets the decimals. For example, a reply of "12.3456"
                ' with format "0.00" becomes "12.35" before GetFormatedValue(8, ...) is applied.
                sResp = nResp.ToString(Resolution_Format_Arr(CurrBoardIndex))
                sResp = GetFormatedValue(8, sResp)

                txtWeight_Arr2(CurrBoardIndex).Text = sResp

            Else
                ErrWeight_Arr(CurrBoardIndex) += 1
            End If

            If (CurrST_DL_Par = ST_DL_Par.ShowSelectedBoard) Then
                Read_and_Show_OneLC_Voltage()
            End If

        Catch ex As Exception
            GlobalConsts.StopMessageBox(SubName + "Err 2:" + ex.Message, Nothing)
        End Try


    End Sub


    ''' <summary>
    ''' Reads the temperature of selected_loadCell and shows it both on the main form and on the
    ''' single-board form. It does nothing when only weights are being read or when temperature
    ''' display is off. The address comes from selected_loadCell, but the visibility test uses
    ''' CurrBoardIndex.
    ''' </summary>
    Public Sub Read_and_Show_OneTemperature()
        Dim sResp As String = ""
        Dim nResp As Single = 0
        Dim MyDelay As Integer = 10         'old 20

        If (Flag_Read_Wgt_Only) Then
            Exit Sub
        End If

        If (IsShowTemperarture() = False) Then
            Exit Sub
        End If

        sRS485addr = ":" + RS485addr_Arr(selected_loadCell - 1)


        If (GrBoardParams_Arr(CurrBoardIndex).Visible = False) Then Exit Sub

        sResp = Do_Send_command2("<", 111)
        If (GlobalCommand <> "<") Then AddNewWirelessCommErrLogFile("Read_and_Show_OneTemp... : ", " GlobalCommand <> !" + GlobalCommand)


        GlobalConsts.Delay(MyDelay)
        If (GlobalConsts.IsNumeric2(sResp) = True) Then

            nResp = CSng(sResp)

            ' Only readings above -99.0 increase lR_Temper_Counter, so a reply of exactly -99.0 or
            ' lower is parsed but not counted.
            If (nResp > CSng("-99.0")) Then
                lR_Temper_Counter += 1
            End If

            ' Values above 59 are logged and not displayed; the previous text stays. For example,
            ' "60.2" is logged, while "25.37" is shown as "25.4".
            If (nResp > 59) Then
                AddNewWirelessCommErrLogFile("Read_and_Show_OneTemperature:" + " If fResp > 59 Then ", " sResp = " + sResp)
            Else
                sResp = nResp.ToString("0.0")
                sResp = GetFormatedValue(8, sResp)
                txtTemp_Arr(selected_loadCell).Text = sResp

                ' The trailing space is added only to the single-board label copy.
                Frm_SingleELRELIO_BAT.LbLTemperature.Text = txtTemp_Arr(selected_loadCell).Text + " "

            End If

        Else
            ' A non-numeric reply is both counted in ErrTemp_Arr and written to the wireless error
            ' log.
            ErrTemp_Arr(selected_loadCell) += 1
            AddNewWirelessCommErrLogFile("Read_and_Show_OneTemperature:" + " If IsNumeric2(sResp) Then Else ", " sResp = " + sResp)

        End If

    End Sub


    ''' <summary>
    ''' A simpler temperature read for selected_loadCell, without the weight-only and
    ''' show-temperature checks, without the 59 limit and without updating the single-board form.
    ''' Non-numeric replies are counted in ErrTemp_Arr but not logged.
    ''' </summary>
    Public Sub Read_and_Show_Temperature()
        Dim sResp As String = ""
        Dim nResp As Single = 0
        Dim MyDelay As Integer = 10         'old 20

        sRS485addr = ":" + RS485addr_Arr(selected_loadCell - 1)


        If (GrBoardParams_Arr(CurrBoardIndex).Visible = False) Then Exit Sub

        sResp = Do_Send_command2("<", 11)
        If (GlobalCommand <> "<") Then AddNewWirelessCommErrLogFile("Read_and_Show_Temp... : ", " GlobalCommand <> < " + GlobalCommand)

        GlobalConsts.Delay(MyDelay)
        If (GlobalConsts.IsNumeric2(sResp) = True) Then
            nResp = CSng(sResp)
            sResp = nResp.ToString("0.0")
            sResp = GetFormatedValue(8, sResp)
            txtTemp_Arr(selected_loadCell).Text = sResp
        Else
            ErrTemp_Arr(selected_loadCell) += 1
        End If
    End Sub


    ''' <summary>
    ''' Polls every board in turn, updates and repaints each weight box, and returns one
    ''' space-separated string. The string holds each board's formatted reading followed by their
    ''' sum. For example, two boards reading 1.5 and 2.25 with format "0.00" give "1.50 2.25 3.75".
    ''' A board with a non-numeric reply is left out of both the string and the sum, so the number
    ''' of fields can vary.
    ''' </summary>
    Public Function Get_TotalWeight() As String

        Dim SubName As String = "Get_TotalWeight()"
        Dim sResp As String = ""
        Dim nResp As Single = 0
        Dim MyDelay As Integer = 10         'old 20


        Dim i As Integer = 0
        Dim TotalWeightSum As Single = 0
        Dim strTotalWeight As String = ""

        Try

            For i = 1 To TotalBoards

                sRS485addr = ":" + RS485addr_Arr(i - 1)
                ' The second argument comes from iDelay12Param for board i, so each board can use
                ' its own value.
                sResp = Do_Send_command2("!", iDelay12Param(i))
                If (GlobalCommand <> "!") Then AddNewWirelessCommErrLogFile("Get_TotalWeight : ", " GlobalCommand <> !" + GlobalCommand)

                GlobalConsts.Delay(MyDelay)
                If (GlobalConsts.IsNumeric2(sResp) = True) Then


                    nResp = CSng(sResp)

                    CompareReal_and_Last_weights(sResp)


                    TotalWeightSum += nResp
                    sResp = nResp.ToString(Resolution_Format_Arr(i))
                    strTotalWeight += sResp + " "

                    sResp = GetFormatedValue(8, sResp)
                    txtWeight_Arr2(i).Text = sResp
                    ' Refresh repaints each box inside the loop, so values appear one by one
                    ' instead of after the whole poll.
                    txtWeight_Arr2(i).Refresh()

                Else
                    ErrWeight_Arr(i) += 1
                End If

            Next

        Catch ex As Exception
            ' An exception ends the loop early, but the partial list and sum gathered so far are
            ' still returned below.
            GlobalConsts.StopMessageBox(SubName + "Err 2:" + ex.Message, Nothing)
        End Try

        ' The sum uses the format of entry 0, not that of any single board.
        sResp = TotalWeightSum.ToString(Resolution_Format_Arr(0))
        strTotalWeight += sResp
        sResp = GetFormatedValue(8, sResp)

        Return strTotalWeight

    End Function

#End Region

#Region "AreAllBordsTheSame...()"

    ''' <summary>
    ''' Compares the version of every non-ignored board from 2 up with board 1's version and returns
    ''' False on any difference. On a difference it shows an information box listing each
    ''' non-ignored board's RS485 address and version. Board 1 is always the reference and is not
    ''' checked against Ignore_Arr. Versions_Arr(0) is set to board 1's version in both outcomes.
    ''' </summary>
    Public Function AreAllBordsTheSameVersions() As Boolean

        Dim i As Integer
        Dim res As Boolean = True
        Dim preversion As String = Versions_Arr(1)

        Dim myMsg As String = txtRS485_Arr(1).Text + csAddrToInfo + Versions_Arr(1)

        Dim title1 As String = ""

        title1 = "Versions note:" + vbCrLf + vbCrLf
        title1 += "As detailed below, the board versions are not the same " + vbCrLf
        title1 += "for all load cells." + vbCrLf + vbCrLf
        title1 += "This situation is not a problem, this note is just to keep you aware about it." + vbCrLf + vbCrLf
        title1 += "The board version in the title " + vbCrLf
        title1 += " refers to the CURRENT (highlighted) load cell." + vbCrLf + vbCrLf

        title1 += "Here are the details of all board versions, preceded by the RS485 address of each load cell:" + vbCrLf + vbCrLf


        For i = 2 To TotalBoards
            If (Ignore_Arr(i) = True) Then
                Continue For
            End If
            If (preversion <> Versions_Arr(i)) Then res = False
            ' The list grows even when versions match, but it is shown only when at least one
            ' differs.
            myMsg = myMsg + vbCrLf + txtRS485_Arr(i).Text + csAddrToInfo + Versions_Arr(i)
        Next


        If (res = False) Then
            MessageBox.Show(title1 + myMsg, CommonMessages.cAttention, MessageBoxButtons.OK, MessageBoxIcon.Information)
            Versions_Arr(0) = Versions_Arr(1)
        Else

            Versions_Arr(0) = Versions_Arr(1)

        End If

        Return res

    End Function

    ''' <summary>
    ''' Same comparison as for versions but on Unit_Arr, and it also sets Flag_TheSameWgtUnit. When
    ''' the Total option is on, a mismatch is shown as an error and the application is ended after
    ''' the message box is closed. In the other modes the mismatch is shown as information only.
    ''' Unit_Arr(0) is updated only when all units agree.
    ''' </summary>
    Public Function AreAllBordsTheSameUnits() As Boolean

        Dim i As Integer
        Dim res As Boolean = True
        Dim preUnit As String = Unit_Arr(1)

        Dim title_ As String = " weighing units are not the same "
        Dim title2 As String = "for all load cells."


        Dim myMsg As String = txtRS485_Arr(1).Text + csAddrToInfo + Unit_Arr(1)

        Dim title1 As String = ""
        Dim ss As String = vbCrLf


        title1 = "Weighing Units note:" + vbCrLf + vbCrLf

        If (BD_Total.Flag_Show_Total_Option = True) Then
            'In this case (TOTAL), you cannot continue
            title1 += "The" + title_ + title2
        Else
            'In all other cases (SbS or SBB), you can continue
            title1 += "As detailed below, the" + title_ + title2
        End If

        title1 += vbCrLf


        If (BD_Total.Flag_Show_Total_Option = True) Then
            title1 += "This application will terminate." + vbCrLf
            title1 += "In this situation, you can still run ELRELIO-BAT-BASIC-DISPLAY (without TOTAL)." + vbCrLf
        End If

        If (BD_Total.Flag_Show_Total_Option = False) Then
            'new 2020-03-02
            title1 += "The weighing unit in the title – e.g. 'Wgt/Frc (kg)'" + vbCrLf
            title1 += "– refers to the CURRENT (highlighted) load cell." + vbCrLf + vbCrLf
        End If


        title1 += vbCrLf


        title1 += "Here are the details of all weighing units, preceded by the RS485 address of each load cell:" + vbCrLf + vbCrLf
        ss = vbCrLf
        ' With more than 10 boards the entries are joined by ", " instead of new lines, which
        ' keeps the message box from growing taller than the screen. For example, 12 boards give
        ' one long line.
        If (TotalBoards > 10) Then ss = ", "

        For i = 2 To TotalBoards
            If (Ignore_Arr(i) = True) Then
                Continue For
            End If
            If (preUnit <> Unit_Arr(i)) Then res = False
            myMsg = myMsg + ss + txtRS485_Arr(i).Text + csAddrToInfo + Unit_Arr(i)
        Next


        If (res = False) Then
            Dim title_str As String = "Weighing units information"
            Dim msgIcon As MessageBoxIcon = MessageBoxIcon.Information

            If (BD_Total.Flag_Show_Total_Option = True) Then
                title_str = "Weighing units error"
                msgIcon = MessageBoxIcon.Exclamation
            Else

            End If
            Flag_TheSameWgtUnit = False
            MessageBox.Show(title1 + myMsg, title_str, MessageBoxButtons.OK, msgIcon)
            ' Do_End_Application is reached only after the user closes the box, so the message is
            ' always seen first.
            If (BD_Total.Flag_Show_Total_Option = True) Then
                Do_End_Application()
            End If
        Else
            Unit_Arr(0) = Unit_Arr(1)
            Flag_TheSameWgtUnit = True
        End If

        Return res

    End Function

    ''' <summary>
    ''' Shows or hides the serial-number, name and temperature groups of the single-board form
    ''' together.
    ''' </summary>
    Public Sub showHide_SN_Name_Temperature(ByVal FT As Boolean)
        Frm_SingleELRELIO_BAT.GrSN.Visible = FT
        Frm_SingleELRELIO_BAT.GrName.Visible = FT
        Frm_SingleELRELIO_BAT.GrTemperature.Visible = FT
    End Sub

#End Region

#Region "Settings file"

    ' Reads "BasicDisplaySettings.txt"
    ' 1. IMPORTANT: if you change this file, please do not remove these comment lines.
    ' 2. If the file does not exist, it will use the default values (see end of function)
    ' 3. You can change "100" to any integer number (positive or negative)
    Public Sub ReadFromFileBasicDisplaySettings()
        ' The file name is relative, so it is looked up in the current directory. SelectFileName
        ' changes that directory, so the result depends on whether it ran first.
        Dim subName As String = "()"
        Dim fileName As String = "BasicDisplaySettings.txt"
        Dim iFile As Integer = FreeFile()

        Dim mytxt As String = ""

        If (System.IO.File.Exists(fileName)) Then

            FileOpen(iFile, fileName, OpenMode.Input)
            Try
                ' The first line is read and discarded; the value must be on the second line.
                mytxt = LineInput(iFile)

                mytxt = LineInput(iFile)

                ' The value is everything after ": ", including the space, and is converted by the
                ' assignment. For example, "Limit: 250" gives IndexOf = 5 and Substring(6) = "
                ' 250". A ": " at position 0 fails the > 0 test.
                If (mytxt.IndexOf(": ") > 0) Then
                    iLoopCounterSaveTestLimit = mytxt.Substring(mytxt.IndexOf(": ") + 1)
                Else
                    StopMessageBox(subName + "Err 2:", Nothing)
                End If
            Catch ex As Exception
                ' A missing line or a value that is not a number is told like a missing ": ".
                StopMessageBox(subName + "Err 2:", ex)
            End Try

            ' FileClose is outside the Try, so the file is closed even after a read or conversion
            ' error.
            FileClose(iFile)
        Else
            iLoopCounterSaveTestLimit = 100
        End If

    End Sub

#End Region

#Region "Handles btnShowTotalWeght.Click, btnSaveAll.Click, btnShowNextGroup.Click, LbLCurrentGroup.Click, btnRefreshDateTime.Click"
    ''' <summary>
    ''' Marks the single-board values as not available, then shows the base board panel.
    ''' </summary>
    Private Sub btnShowTotalWeght_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnShowTotalWeght.Click

        Frm_SingleELRELIO_BAT.Show_N_A()

        Show_Board(GrBoardParams_base)
    End Sub

    Private Sub btnSaveAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSaveAll.Click

        CurrST_DL_Par = CurrST_DL_Par

        SimulatingBoards.AppendToFileBug_hunterSaveAll("Before: Show_Board(GrBoardParams_base) CurrST_DL_Par = " + CurrST_DL_Par.ToString)

        lblErrMessage.Text = ""


        ' The Total option is set before Show_Board, so the board display is built in Total mode.
        ' That flag also decides, in AreAllBordsTheSameUnits, whether a unit mismatch ends the
        ' application.
        BD_Total.Flag_Show_Total_Option = True

        Show_Board(GrBoardParams_base)

        SimulatingBoards.AppendToFileBug_hunterSaveAll("After: Show_Board(GrBoardParams_base) CurrST_DL_Par = " + CurrST_DL_Par.ToString)

        '2020-07-29 new
        Frm_SingleELRELIO_BAT.Top = 1111

        Master_M_Form.BringToFront()
        ' Only the flag is set here; the save dialog itself is not opened by this handler. The
        ' master form is brought to the front on both sides of the flag change.
        Frm_SingleELRELIO_BAT.Flag_OpenSaveDialog = True
        Master_M_Form.BringToFront()

    End Sub


    Private Sub btnShowNextGroup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnShowNextGroup.Click
        bFlag_ShowNextGroup = True
        ShowNextGroup()
    End Sub
    ''' <summary>
    ''' Moves to the next group and wraps past GroupSize back to 1. For example, with GroupSize 3
    ''' the counter goes 3 to 1.
    ''' </summary>
    Public Sub ShowNextGroup()

        GroupCounter += 1
        If (GroupCounter > GroupSize) Then
            GroupCounter = 1
        End If

        ShowSelectedGroup(GroupCounter)

        LbLCurrentGroup.Text = "Current Group #" + CStr(GroupCounter)

    End Sub

    ''' <summary>
    ''' Shows only the panels of group iGroup and records 1 (shown) or -1 (hidden) in
    ''' GrBoardParams_Int. VisIndex equals i only for boards GroupSizeMax*(iGroup-1)+1 through
    ''' GroupSizeMax*iGroup. For example, with GroupSizeMax 4 and iGroup 2, board 5 gives 1+4+0 = 5
    ''' and is shown, while board 1 also gives 5 and is hidden.
    ''' </summary>
    Public Sub ShowSelectedGroup(ByVal iGroup As Integer)
        Dim i As Integer

        Dim VisIndex As Integer

        For i = 1 To TotalBoards

            VisIndex = 1 + GroupSizeMax * (iGroup - 1) + (i - 1) Mod GroupSizeMax

            If (i = VisIndex) Then
                GrBoardParams_Arr(i).Visible = True
                GrBoardParams_Int(i) = 1
            Else
                GrBoardParams_Arr(i).Visible = False
                GrBoardParams_Int(i) = -1
            End If

        Next

    End Sub

    ''' <summary>
    ''' Clicking the label only clears the next-group flag that the button sets; it does not change
    ''' the group.
    ''' </summary>
    Private Sub LbLCurrentGroup_Click(sender As Object, e As EventArgs) Handles LbLCurrentGroup.Click
        bFlag_ShowNextGroup = False

    End Sub

#End Region

#Region "Unit_Test"

    ''' <summary>
    ''' The label and button follow FT only when every board fits in one group. Otherwise the button
    ''' is disabled and their visibility is left as it is.
    ''' </summary>
    Public Sub ShowHideCurrentGroup(ByVal FT As Boolean)

        If (TotalBoards <= GroupSizeMax) Then
            LbLCurrentGroup.Visible = FT
            btnShowNextGroup.Visible = FT
        Else
            btnShowNextGroup.Enabled = False
            Exit Sub
        End If

    End Sub

#End Region


    ''' <summary>
    ''' Adds up the weights already shown in the text boxes without polling the boards. CSng throws
    ''' on any box whose text is not a number, and there is no Try here, so the error reaches the
    ''' caller.
    ''' </summary>
    Public Function GetStartingTotalWeight() As String
        Dim i As Integer = 0
        Dim NewTotal As Single = 0


        For i = 1 To TotalBoards
            NewTotal += CSng(txtWeight_Arr2(i).Text)
        Next i

        Return GetFormatedValue(8, NewTotal.ToString(Resolution_Format_Arr(0)))


    End Function

    ''' <summary>
    ''' When the refresh button is not allowed, it is hidden and nothing else changes. In
    ''' GeneralMode the button is shown; in any other mode the total-weight button is hidden
    ''' instead.
    ''' </summary>
    Public Sub RefreshDateTime2()

        If (Flag_show_btnRefreshBoardDateTime = False) Then
            btnRefreshDateTime.Visible = False
            Exit Sub
        End If

        Dim myNewFile As String = "RefreshDateTime.txt"

        If (CurrST_DL_Par = ST_DL_Par.GeneralMode) Then
            btnRefreshDateTime.Visible = Flag_show_btnRefreshBoardDateTime
        Else
            btnShowTotalWeght.Visible = False
        End If

    End Sub

    ''' <summary>
    ''' Only switches the state to RefreshDateTime; no board is contacted in this handler.
    ''' </summary>
    Private Sub btnRefreshDateTime_Click(sender As Object, e As EventArgs) Handles btnRefreshDateTime.Click
        CurrST_DL_Par = ST_DL_Par.RefreshDateTime
    End Sub
    ''' <summary>
    ''' Sets the clock of every board, one address after another, with a 111 pause between boards.
    ''' The loop runs from 0 because it indexes RS485addr_Arr directly. Whether or not an exception
    ''' stopped the loop, the timer is then reset and the state moves to ShowDateTimeRefreshed.
    ''' </summary>
    Public Sub Do_RefreshDateTime()

        Dim SubName As String = "Do_RefreshDateTime()"

        Dim i As Integer = 0

        Try

            lblErrMessage.Text = "Please wait, refreshing Date/Time of all boards..."

            For i = 0 To TotalBoards - 1

                Do_DoubleParkenson(lblErrMessage, lblErrMessage)
                sRS485addr = ":" + RS485addr_Arr(i)
                ' Set_CurrBoardTime2 takes no address, so sRS485addr must be set on the line
                ' before it.
                Set_CurrBoardTime2()

                '2020-10-27 PARKENSON
                Delay(111)

            Next

        Catch ex As Exception
            StopMessageBox(SubName + "Err 2:" + ex.Message, Nothing)
        End Try

        StartShowRefreshedDateTime = 0
        CurrST_DL_Par = ST_DL_Par.ShowDateTimeRefreshed
    End Sub

    ''' <summary>
    ''' Needs to be called repeatedly. The first call stores the start tick, and a later call made
    ''' more than 5555 ms after it returns the state to GeneralMode. A start value of 0 means "not
    ''' started", which is why Do_RefreshDateTime resets it to 0.
    ''' </summary>
    Public Sub Do_ShowDateTimeRefreshed()

        lblErrMessage.Text = "Date/Time of all boards has been updated."
        lblErrMessage.Refresh()

        Do_DoubleParkenson(lblErrMessage, lblErrMessage)


        If (StartShowRefreshedDateTime = 0) Then
            StartShowRefreshedDateTime = GetTickCount()
        Else
            If (GetTickCount() - StartShowRefreshedDateTime) > 5555 Then
                CurrST_DL_Par = ST_DL_Par.GeneralMode
            End If
        End If

    End Sub

    Public Sub ShowBoardDateTime()
    End Sub

    ''' <summary>
    ''' A start of 0 gives the "initialized" wording; any other value gives the plain count.
    ''' </summary>
    Public Sub ShowTotalLoadCellsInitialized(ByVal start As Integer, ByVal DetectedBoards As Integer)
        If (start = 0) Then
            LbLTotalBoards.Text = "# of load cells initialized: " + CStr(DetectedBoards)
        Else
            LbLTotalBoards.Text = "# of load cells: " + CStr(DetectedBoards)
        End If
    End Sub

    ''' <summary>
    ''' Clears the cycle-counter group text before Do_Readings writes the counter into its label.
    ''' </summary>
    Public Sub ShowReadings(ByVal counter As Integer)
        Frm_SingleELRELIO_BAT.GrCycleCounter.Text = ""
        Do_Readings(counter, Frm_SingleELRELIO_BAT.LbLCycleCounter)
    End Sub


    ''' <summary>
    ''' Opens a save dialog in the last used folder and suggests a timestamped name. It asks before
    ''' replacing an existing file and stores the chosen folder in LastPath.txt. It sets
    ''' SelectedDataLoggerFileName and FolderSelectedByUser and returns True. Cancel, a path without
    ''' a folder part, or any exception sets GeneralMode and returns False.
    ''' </summary>
    Friend Function SelectFileName() As Boolean
        ELRELIO_BAT_COMMON.subName = "SelectFileName()"

        Dim SaveFile1 As New SaveFileDialog()
        Dim i As Integer

        Dim FolderName As String = ""
        Dim F_filter As String = ""

        Dim iFile1 As Integer
        Dim FileName1 As String


        Try

            '2019-11-30
            FolderSelectedByUser = ""

            ' The data folder is reached relative to the application folder. If it does not exist,
            ' SetCurrentDirectory throws and the outer Catch logs the error and returns False.
            Directory.SetCurrentDirectory(PortList.ApplicationFolder)
            Directory.SetCurrentDirectory(".." + DefaultBasicDisplayDataFolder)

            '2018-11-01
            FolderName = Directory.GetCurrentDirectory()

            If (Directory.Exists(FolderName) = False) Then

            End If


            'New 2018-09-03
            mLastFullFileNameBDdata = PortList.ApplicationFolder + "\LastPath.txt"

            If (File.Exists(mLastFullFileNameBDdata) = False) Then
                ' LastPath.txt is created with the data folder on first use, so
                ' GetLastFullBDdataFolder always has a file to read.
                CreateLastFullFileNameBDdata(FolderName)
            End If

            '2019-09-25
            Dim LastFolder As String = GetLastFullBDdataFolder()

            ' A remembered folder that no longer exists falls back to the data folder.
            If (Directory.Exists(LastFolder) = False) Then

                LastFolder = FolderName
            End If


            SaveFile1.InitialDirectory = LastFolder

            ''=============================================================
            ''set the filter 
            Dim dataFiles As String = "Text files (*.txt)|*.txt"

            Dim excelFiles As String = "|Excel files (*.xls*)|*.xls*"

            Dim txtAndExcel As String = "|Text and Excel files (*.txt;*.xls*)|*.txt;*.xls*"

            Dim allFiles As String = "|All files (*.*)|*.*"

            Dim sFilter As String

            sFilter = dataFiles
            sFilter += excelFiles
            sFilter += txtAndExcel
            sFilter += allFiles


            'Sets the current file name filter string, which determines the choices that appear in the "Save as file type" or "Files of type" box in the dialog box.

            '2021-02-02
            SaveFile1.Filter = "Text files (*.txt)|*.txt|Excel files (*.xls*)|*.xls*|All files (*.*)|*.*"
            ' FilterIndex counts from 1. With the four-pair sFilter set next, entry 3 is the
            ' text-and-Excel choice.
            SaveFile1.FilterIndex = 3
            SaveFile1.Filter = sFilter

            F_filter = "ElrelioData_25Cct2005_222324"

            Dim myTodayNow As DateTime = DateTime.Now
            TodayNow = myTodayNow

            LastDownloadSaved = GetAutoDateTimeName(myTodayNow, "")
            If (selected_loadCell > 0) Then
                ' A single selected load cell gives ProductID_<timestamp>. Otherwise a multi-board
                ' prefix is used, and its "XXXXX" is replaced by the board count, e.g. 12.
                F_filter = ProductID + "_" + LastDownloadSaved
            Else

                If (btnSaveAll.Visible = True) Then
                    F_filter = sAll_Of_X_Loadcells2 + LastDownloadSaved
                Else
                    F_filter = sTotal_Of_X_Loadcells + LastDownloadSaved
                End If
                F_filter = F_filter.Replace("XXXXX", CStr(TotalBoards))

            End If

            SaveFile1.FileName = F_filter
            SaveFile1.Title = "Select File Name to save the readings"
            Dim b As Boolean = SaveFile1.OverwritePrompt
            ' The dialog's own overwrite prompt is turned off because the loop below asks instead.
            SaveFile1.OverwritePrompt = False

            Dim s0 As String = SaveFile1.InitialDirectory
            Dim fname As String

            Dim j As Integer

            Dim MyMsg As String

            '2018-12-07 complete review code for FolderName
            Dim result As DialogResult
            Dim answer As MsgBoxResult
            Do
                result = SaveFile1.ShowDialog()

                If (result <> DialogResult.OK) Then
                    CurrST_DL_Par = ST_DL_Par.GeneralMode
                    Return False
                End If

                fname = SaveFile1.FileName

                'new 2018-08-11  -------------------------
                j = fname.LastIndexOf(".")
                ' LastIndexOf looks at the whole path. For example, "C:\data.v1\run" already
                ' contains a dot, so no ".txt" is added.
                If (j < 0) Then fname = fname + ".txt"

                '2019-11-18 BB.xlsm
                SimulatingBoards.AppendToFileBug_hunterSaveAll("SelectFileName(1)")

                If (File.Exists(fname) = False) Then
                    Exit Do
                End If

                MyMsg = fname + " already exists." + vbCr + vbCr + "Do you want replace it?"

                ' The answer defaults to No. On No, the dialog reopens with the same name already
                ' filled in.
                answer = MsgBox(MyMsg, MsgBoxStyle.Exclamation + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, SaveFile1.Title)
                If (answer = MsgBoxResult.Yes) Then
                    Exit Do
                End If

                SaveFile1.FileName = fname

            Loop

            Dim LastSelectedFolder As String = ""

            j = fname.LastIndexOf(Path.DirectorySeparatorChar)
            ' A folder separator ("\" on Windows) is required after the first character. Otherwise the
            ' selection is rejected and the state returns to GeneralMode.
            If (j > 0) Then
                Try
                    F_filter = fname.Substring(j + 1)
                    ' The folder keeps its trailing separator. For example, "C:\Data\run.txt"
                    ' gives j = 7, folder "C:\Data\" and name "run.txt".
                    LastSelectedFolder = fname.Substring(0, j + 1)
                    SelectedDataLoggerFileName = fname + F_filter
                Catch ex As Exception
                    Text = "Error in SelectFileName"
                    CurrST_DL_Par = ST_DL_Par.GeneralMode
                    Return False
                End Try
            Else
                CurrST_DL_Par = ST_DL_Par.GeneralMode
                Return False
            End If
            'New
            iFile1 = FreeFile()
            FileName1 = PortList.ApplicationFolder + "\LastPath.txt"


            '2019-09-25
            FileOpen(iFile1, FileName1, OpenMode.Output)
            ' OpenMode.Output replaces the file, so LastPath.txt holds only the latest folder.
            PrintLine(iFile1, LastSelectedFolder)
            FileClose(iFile1)
            ' The final name comes from the dialog itself, not from fname with its added
            ' extension.
            SelectedDataLoggerFileName = SaveFile1.FileName

            '2016-12-11 new

            i = SelectedDataLoggerFileName.Length
            ' ".txt" is appended to any other extension. For example, "run.xlsx" becomes
            ' "run.xlsx.txt".
            If SelectedDataLoggerFileName.Substring(i - 4) <> ".txt" Then
                SelectedDataLoggerFileName += ".txt"
            End If

            FolderSelectedByUser = GetFullFolderOfFile(SelectedDataLoggerFileName)
            'BB.xlsm
            SimulatingBoards.AppendToFileBug_hunterSaveAll("SelectFileName(Return True)")
            Return True

        Catch ex As Exception
            App_To_ErrorLogFile(ex.Message, 0)
            CurrST_DL_Par = ST_DL_Par.GeneralMode
            'BB.xlsm
            SimulatingBoards.AppendToFileBug_hunterSaveAll("SelectFileName(Return False Last)")
            Return False
        End Try


    End Function

#Region "Tare"

#Region "Tare Status"

    ''' <summary>
    ''' Sends "#ZF" and returns the numeric part of the reply with "ZF" removed. It returns an empty
    ''' string when "ZF" is missing, when it is at the very start of the reply, or when the
    ''' remainder is not numeric.
    ''' </summary>
    Public Function Get_TareStatus() As String
        'get TareStatus from 1 board
        'Return it on NO NEED to save on SAV file
        '('1' on, '0' off)

        Dim SubName As String = "Get_TareStatus()"
        Dim sResp As String = ""
        Dim sRespTemp As String = ""
        Dim MyKeyPressed As String = "ZF"
        Dim i As Integer = -1

        Try

            sRespTemp = Do_Send_command2("#" + MyKeyPressed, 111)   '2020-08-22 changed 22 to 111

            If (GlobalCommand <> "#" + MyKeyPressed) Then AddNewWirelessCommErrLogFile(" Get_Tare...(): ", " #ZF <> GlobalCommand = " + GlobalCommand)


            i = sRespTemp.IndexOf(MyKeyPressed)
            If (i > 0) Then
                sRespTemp = sRespTemp.Replace(MyKeyPressed, "")
                If (GlobalConsts.IsNumeric2(sRespTemp)) Then
                    sResp = sRespTemp
                End If
            End If

        Catch ex As Exception
            StopMessageBox(SubName + "Err 2:" + ex.Message, Nothing)
        End Try

        Return sResp
    End Function

    ''' <summary>
    ''' Runs the tare action chosen in CurrTareStatus2. Each action resets it to No_Tare_Action only
    ''' on success, so a failed step is repeated on the next call. The tare light is made visible
    ''' whether or not the "on" command succeeded.
    ''' </summary>
    Public Sub Do_TareStatus(ByVal Index As Integer)

        Select Case CurrTareStatus2
            Case TS.Start_Tare
                Do_Start_Tare()
            Case TS.On_Tare_On
                Do_Tare_ON()    'then set Tareon <<==
                Frm_SingleELRELIO_BAT.LightOnOff.Visible = True
            Case TS.FFo_Tare_Off
                Do_Tare_OFF()   'then set Tareoff <<==
            Case Else
                'nothing
        End Select

    End Sub


    ''' <summary>
    ''' Sets the address from selected_loadCell and skips the tare step when that board's panel is
    ''' hidden.
    ''' </summary>
    Public Sub Read_and_Show_OneLC_TareStatus()
        Dim sResp As String = ""
        Dim nResp As Single = 0
        Dim MyDelay As Integer = 10         'old 20

        sRS485addr = ":" + RS485addr_Arr(selected_loadCell - 1)

        If (GrBoardParams_Arr(selected_loadCell).Visible = False) Then Exit Sub

        Do_TareStatus(selected_loadCell)

    End Sub


    Public Sub Do_Tare_ON()

        Dim sResp As String = ""

        'new - don't want to see a "?"
        sResp = Do_Send_command2("z", 444)
        If (GlobalCommand <> "z") Then AddNewWirelessCommErrLogFile(" Do_Tare_ON(): ", " z <> GlobalCommand = " + GlobalCommand)

        ' The check is case-sensitive: only a lowercase "z" in the reply counts as success.
        If (sResp.IndexOf("z") >= 0) Then
            showTareOn()
            CurrTareStatus2 = TS.No_Tare_Action
        End If

    End Sub

    Public Sub Do_Tare_OFF()

        Dim sResp As String = ""

        'New - don't want to see a "?"
        sResp = Do_Send_command2("Z", 111)
        If (GlobalCommand <> "Z") Then AddNewWirelessCommErrLogFile(" Do_Tare_OFF(): ", " Z <> GlobalCommand = " + GlobalCommand)
        If (sResp.IndexOf("Z") >= 0) Then
            showTareOff()
            CurrTareStatus2 = TS.No_Tare_Action
        End If

    End Sub

    ''' <summary>
    ''' Reads the tare status of selectedBoard and shows the light for the two known codes: &amp;HAA
    ''' shows tare off and &amp;H55 shows tare on. Any other number is stored but changes no
    ''' display. An unreadable status exits early and leaves CurrTareStatus2 unchanged, so the read
    ''' is tried again.
    ''' </summary>
    Public Sub Do_Start_Tare()

        Dim sResp As String = ""

        'shows information about schedule
        sResp = Get_TareStatus()
        If (IsNumeric2(sResp)) Then
            TareStatus_Arr(selectedBoard) = CInt(sResp)
        Else
            Exit Sub
        End If

        Select Case TareStatus_Arr(selectedBoard)
            Case &HAA
                showTareOff()
            Case &H55
                showTareOn()
        End Select

        CurrTareStatus2 = TS.No_Tare_Action


    End Sub

    ''' <summary>
    ''' Turns the light green, enables both buttons and places the light against btnTareOn.
    ''' </summary>
    Public Sub showTareOn()
        Frm_SingleELRELIO_BAT.LightOnOff.BackColor = Color.Lime
        Frm_SingleELRELIO_BAT.btnTareOn.Enabled = True
        Frm_SingleELRELIO_BAT.btnTareOff.Enabled = True
        Right_To_Left(Frm_SingleELRELIO_BAT.btnTareOn, Frm_SingleELRELIO_BAT.LightOnOff)

    End Sub

    ''' <summary>
    ''' Turns the light black and disables only the tare-off button.
    ''' </summary>
    Public Sub showTareOff()
        Frm_SingleELRELIO_BAT.LightOnOff.BackColor = Color.Black
        Frm_SingleELRELIO_BAT.btnTareOn.Enabled = True
        Frm_SingleELRELIO_BAT.btnTareOff.Enabled = False
        Left_To_Right(Frm_SingleELRELIO_BAT.LightOnOff, Frm_SingleELRELIO_BAT.btnTareOff)
    End Sub

    ''' <summary>
    ''' Moves Right so that its left edge touches Left's right edge. For example, Left at 10 with
    ''' width 50 puts Right at 60. Only the horizontal position changes.
    ''' </summary>
    Public Sub Right_To_Left(ByVal Left As Control, ByVal Right As Control)
        Right.Left = Left.Left + Left.Width
        Right.Refresh()
        Left.Refresh()
    End Sub
#End Region

#End Region


End Class
