' Runs a step-driven display for a set of boards. Button handlers mostly store a step in
' CurrST_DL_Par, and Do_Show_BasicDisplay performs that step the next time it is called. Many
' steps then store the step that follows. CreateAllBoards2 clones a row of base controls for each
' board, indexed from 1 to TotalBoards. Each clone's Tag holds its index, and shared handlers use
' it to find the board. Saving writes a report as both UTF-8 and ANSI text and can convert it to a
' spreadsheet with an external program. Do_SaveToBoard writes the logging window as board
' parameters 101 to 105.
Imports System.ComponentModel
Imports System.Drawing.Drawing2D
Imports System.IO
Imports System.Runtime.CompilerServices
Imports System.Runtime.InteropServices
Imports NineRays.Win.Widgets

Partial Public Class frm_ELRELIO_BAT_BASIC_DISPLAY
    Inherits Form

    ''' <summary>
    ''' Acts only while CurStep is at most 1. tmr ends up equal to k, so the progress bar is made
    ''' visible only on the call where k is 2.
    ''' </summary>
    Private Sub ChangeFormSize(frm As frmWelcome, k As Integer)
        Dim sBase As String = "ChangeFormSize()"
        Dim fMultiplyChar As Single = 1.02
        If CurStep > 1 Then
            Return
        End If
        Dim tmr As Integer = CInt(k / 25)
        tmr = k
        Try
            If tmr = 2 Then
                frm.ProgressBar1.Visible = True
            End If
            frm.LbLAutoSize0.Font = New Font("Microsoft Sans Serif", 11, FontStyle.Bold, _
            GraphicsUnit.Point, CType(177, Byte))
            frm.LbLAutoSize0.Text = "* The current calibration (= the calibration that  resides on"
            ' The label gets whichever is longer: the fixed sentence or gsFirst_WarningMaxStr.
            If gsFirst_WarningMaxStr.Length > frm.LbLAutoSize0.Text.Length Then
                frm.LbLAutoSize0.Text = gsFirst_WarningMaxStr
            End If
        Catch ex As Exception
            ' Errors are reported with the method name as a prefix.
            StopMessageBox(sBase & "Err 2:" & ex.Message, Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' Reads parameter "05" from the board as an index into ResolutionCalib. It then shares the
    ''' chosen resolution and its display format, and takes the weight unit if the board reports
    ''' one.
    ''' </summary>
    Public Sub Read_ELRELIO_BAT_All_Calib_Parameters2(Start_End_mode As Integer)
        Dim chFrm As Form

        If Start_End_mode = 1 Then
            chFrm = zast
        Else
            chFrm = Master_M_Form
        End If
        Dim half As Single = (F_SEL_PRT.ProgressBar1.Maximum / 16)
        Init_Resolution()
        Dim l As Integer
        Dim sVal As String
        Dim i As Single = 0
        l += 1
        ' l is 1 here, so ChangeFormSize does not show the progress bar on this call.
        ChangeFormSize(zast, l)
        sVal = ReadELRELIO_BAT_Param("05")
        ' Any value outside 0 to 17 falls back to index 7: "12" gives 12, "20" gives 7 and "abc"
        ' gives 7. A non-numeric reply also calls StopApplicationTheSameRS485Addresses with "5".
        If IsNumeric2(sVal) Then
            Try
                i = Convert.ToSingle(sVal)
                If 0 <= i And i <= 17 Then
                Else
                    i = 7
                End If
            Catch ex As Exception
                i = 7
            End Try
        Else
            i = 7
            StopApplicationTheSameRS485Addresses("5")
        End If
        ' CInt rounds half to even, so "2.5" picks index 2 and "3.5" picks 4. "17.4" passes the
        ' range test and picks 17.
        Dim resol As Single = ResolutionCalib(CInt(i))
        ' The same resolution is handed to FastFilter, so both use one value.
        FastFilter.gfResolutionFastFilter = resol


        ' --- In general , must to be 0
        Dim N_ckb As Integer = 0
        N_ckb = CInt(i)
        ' Slot 0 of Resolution_Format_Arr holds the display format derived from this resolution.
        Resolution_Format_Arr(0) = Get_Resolution_Format(resol)

        sVal = TwoOrMoreAddresses.Get_Weight_unit()
        ' An empty unit leaves sUnitWgt and the column heading as they were.
        If sVal = "" Then
        Else
            sUnitWgt = sVal
            txtWeight_base.Text = "Wgt/Frc (Unit)"
        End If
    End Sub
    ''' <summary>
    ''' "..." is the retry marker: the buttons are not re-enabled and "..." is passed on as the
    ''' board count. Any other R is replaced by TotalBoards.
    ''' </summary>
    Public Sub Do_StartRun(R As String)
        If R = "..." Then
        Else
            Do_EnabledOkRetrySelectPort(True)
            R = TotalBoards
        End If
        ' Only the last pair of assignments takes effect, so the label ends at top 330 with height
        ' 200.
        lblErrMessage.Top = 380
        lblErrMessage.Height = 150
        lblErrMessage.Top = 330
        lblErrMessage.Height = 200
        InitFirstMessage(R)
        ' TimerParkenson stays on until btnOk_Click turns it off.
        TimerParkenson.Enabled = True
    End Sub
    Public Sub Do_StartRunOlD(R As String)
        If R = "..." Then
            ' StartDisplay0 carries the placeholder "XXXXX". It is replaced by "..." or by the
            ' board count.
            lblErrMessage.Text = StartDisplay0.Replace("XXXXX", "...") & vbCrLf & StartDisplay1 & " " & StartDisplay2
        Else
            lblErrMessage.Text = StartDisplay0.Replace("XXXXX", TotalBoards) & vbCrLf & StartDisplay1 & " " & StartDisplay2
            Do_EnabledOkRetrySelectPort(True)
        End If
        TimerParkenson.Enabled = True
    End Sub
    ''' <summary>
    ''' Writes the start date, start time, end date, end time and interval as parameters 101 to 105.
    ''' Each write is followed by Delay(111). Afterwards the step returns to StartRun.
    ''' </summary>
    Public Sub Do_SaveToBoard()
        Dim st As String = Start_YearMMDD.ToString()
        ' Substring(2) drops the century digits, so an eight-digit yyyymmdd value becomes a
        ' six-digit yymmdd number. Six digits fit exactly in a Single.
        SaveELRELIO_BAT_Param("101", CSng(st.Substring(2)))

        Delay(111)
        SaveELRELIO_BAT_Param("102", Start_HHmmSS)
        Delay(111)
        st = End_YearMMDD.ToString()
        SaveELRELIO_BAT_Param("103", CSng(st.Substring(2)))

        Delay(111)
        SaveELRELIO_BAT_Param("104", End_HHmmSS)
        Delay(111)
        SaveELRELIO_BAT_Param("105", TimeInterval)
        Delay(111)

        ' The next dispatch runs Do_StartRun(""). That call does not change the step itself.
        CurrST_DL_Par = ST_DL_Par.StartRun

        Delay(111)

        lblErrMessage.Text = "Please confirm your selected parameters"



    End Sub
    ''' <summary>
    ''' Dispatches the step stored in CurrST_DL_Par. Do_ClickOk moves it to InitGeneralMode,
    ''' Do_SaveToBoard moves it to StartRun, Do_saveData to ShowPathSavedData and Do_saveTestData2
    ''' to GeneralMode.
    ''' </summary>
    Public Sub Do_Show_BasicDisplay()

        Select Case CurrST_DL_Par

            Case ST_DL_Par.StartRun
                Do_StartRun("")
            Case ST_DL_Par.SelectAnotherPort
                Do_SelectAnotherPort()
            Case ST_DL_Par.AnotherPortSelected
                Do_AnotherPortSelected()
            Case ST_DL_Par.ClickOk
                Do_ClickOk()
            ' Do_StartRun("...") shows the placeholder count without re-enabling the buttons,
            ' before the retry itself runs.
            Case ST_DL_Par.ClickRetry
                Do_StartRun("...")
                Do_ClickRetry()
            ' Both files are written. The tab-separated call produces the UTF-8 file and may
            ' produce a spreadsheet, then the untabbed call produces the ANSI file. An empty
            ' Weight_line means a single-board row, or only the header when no board is selected.
            Case ST_DL_Par.ClickSaveOk
                Do_saveData(vbTab, "")
                Do_saveData("", "")
            ' Cancel does nothing here, and the step is not changed.
            Case ST_DL_Par.ClickSaveCansel
            Case ST_DL_Par.ClickSaveOkAll
                Do_saveData(vbTab, "")
                Do_saveData("", "")
            Case ST_DL_Par.ShowPathSavedData
                Do_ShowPathSavedData()
            Case ST_DL_Par.SaveTestData
                Do_saveTestData2()
            Case ST_DL_Par.RefreshDateTime
                Do_RefreshDateTime()
            Case ST_DL_Par.ShowDateTimeRefreshed
                Do_ShowDateTimeRefreshed()
            Case ST_DL_Par.SaveToBoard
                Do_SaveToBoard()

            Case ST_DL_Par.InitGeneralMode
                Do_InitGeneralMode()
            Case ST_DL_Par.GeneralMode
                Do_GeneralMode2()
            Case ST_DL_Par.ShowSelectedBoard
                Do_ShowSelectedBoard()
            ' Refreshes the selected board's display and then runs the general mode, in that
            ' order.
            Case ST_DL_Par.ShowTotalWeight2
                Do_ShowSelectedBoard()
                Do_GeneralMode2()
            ' Unlisted steps are ignored.
            Case Else

        End Select

    End Sub
    ''' <summary>
    ''' Only records the request; the board is written on the next dispatch.
    ''' </summary>
    Private Sub btnSaveToBoard_Click(sender As Object, e As EventArgs) Handles btnSaveToBoard.Click
        CurrST_DL_Par = ST_DL_Par.SaveToBoard
    End Sub
    ''' <summary>
    ''' Packs a date into yyyymmdd digits. Month 7, day 4 adds 704 to year × 10000.
    ''' </summary>
    Public Function Get_YYYYMMDD_from_Date(dt As Date) As Integer
        Return (dt.Year * 10000) + (dt.Month * 100) + (dt.Day)
    End Function
    ''' <summary>
    ''' Packs a time into HHmmss digits, so 13:04:09 gives 130409.
    ''' </summary>
    Public Function Get_HHmmSS_from_Date(dt As Date) As Integer
        Return (dt.Hour * 10000) + (dt.Minute * 100) + (dt.Second)
    End Function
    ''' <summary>
    ''' Builds one hidden row of controls per board by cloning the base controls into a new group
    ''' box.
    ''' </summary>
    Public Sub CreateAllBoards2()
        Dim sBase As String = "CreateAllBoards()"
        Dim i As Integer = 0
        ' More than 64 boards is reported, but creation still goes on.
        Dim bCond As Boolean = TotalBoards > 64
        If bCond Then
            StopMessageBox(sBase & "Err 1", Nothing)
        End If

        ' GroupSize is the number of groups, rounded up. For example, 20 boards with GroupSizeMax
        ' 8 gives Floor(2.5) = 2, and the remainder 4 adds one, making 3.
        GroupSize = CInt(Math.Floor(TotalBoards / GroupSizeMax))
        If TotalBoards Mod GroupSizeMax > 0 Then
            GroupSize += 1
        End If
        GroupCounter = 1

        For i = 1 To TotalBoards

            Try
                ' All arrays are indexed from 1, so slot 0 is never filled here.
                GrBoardParams_Arr(i) = New GroupBox()
                txtRS485_Arr(i) = New TextBox()
                txtStatus_Arr(i) = New TextBox()
                txtSN_Arr(i) = New TextBox()
                txtName_Arr(i) = New TextBox()
                txtWeight_Arr2(i) = New TextBox()
                txtTemp_Arr(i) = New TextBox()
                btnSave_Arr(i) = New Button()
                Chckbox_Arr(i) = New CheckBox()

                GrBoardParams_Arr(i).Font = New Font("Tahoma", 10.2!, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
                GrBoardParams_Arr(i).Size = GrBoardParams_base.Size
                ' Each box sits one base height minus 5 pixels below the previous one, so
                ' neighbouring boxes overlap by 5 pixels.
                GrBoardParams_Arr(i).Location = New Point(GrBoardParams_base.Location.X, GrBoardParams_base.Location.Y + (i * (GrBoardParams_base.Height - 5)))
                ' The Tag holds the board index. The shared handlers, such as Do_selectFileName,
                ' read it to find the board.
                GrBoardParams_Arr(i).Tag = i.ToString()
                Me.Controls.Add(GrBoardParams_Arr(i))
                GrBoardParams_Arr(i).Text = ""
                GrBoardParams_Arr(i).Visible = False
                CreateControlByBase(i, txtRS485_Arr(i), txtRS485_base)
                CreateControlByBase(i, txtStatus_Arr(i), txtStatus_base)
                CreateControlByBase(i, txtSN_Arr(i), txtSN_base)
                CreateControlByBase(i, txtName_Arr(i), txtName_base)
                CreateControlByBase(i, txtWeight_Arr2(i), txtWeight_base)
                CreateControlByBase(i, txtTemp_Arr(i), txtTemp_base)
                CreateControlByBase(i, btnSave_Arr(i), btnSave_base)
                CreateControlByBase(i, Chckbox_Arr(i), Ckbx_Base)

                Chckbox_Arr(i).Visible = False

                ' Every board shares the same handlers, and the index comes only from the sender's
                ' Tag.
                AddHandler btnSave_Arr(i).Click, AddressOf btnSave_base_Click
                AddHandler txtRS485_Arr(i).Click, AddressOf txtRS485_base_Click
                AddHandler GrBoardParams_Arr(i).Click, AddressOf GrBoardParams_base_Click
                AddHandler Chckbox_Arr(i).CheckedChanged, AddressOf Ckbx_Base_CheckedChanged
                Dim sBoard As String
                ' Any ".." in the folder name is removed for the tooltip text.
                sBoard = ApplDirParent & saveFolderName.Replace("..", "")
                toolTip1.SetToolTip(btnSave_Arr(i), savedFolder & " " & sBoard)
                GrBoardParams_Arr(i).ResumeLayout(False)

                btnSave_Arr(i).Cursor = Cursors.Hand

                Me.ResumeLayout(False)

                txtRS485_Arr(i).Text = "#" & i
                txtTemp_Arr(i).Width = 70
                txtRS485_Arr(i).Width = 50
                TareStatus_Arr(i) = 0
                Ignore_Arr(i) = False
                ' Board 1 gets sample values, such as serial "LCB-10001" and name "LC-B-B11"
                ' (Chr(&H42) is "B"). Every other board starts with status 10 in red and dashes.
                If i = 1 Then
                    ' The number is converted implicitly to the text "0".
                    txtStatus_Arr(i).Text = 0
                    txtStatus_Arr(i).ForeColor = Color.Green
                    txtSN_Arr(i).Text = "LCB-1000" & i
                    txtName_Arr(i).Text = "LC-B-" & Chr((&H41 + i)) & i & i
                    txtWeight_Arr2(i).Text = "-----"
                    txtTemp_Arr(i).Text = "-----"
                Else
                    txtStatus_Arr(i).Text = 10
                    txtStatus_Arr(i).ForeColor = Color.Red
                    txtSN_Arr(i).Text = "-----"
                    txtName_Arr(i).Text = "-----"
                    txtWeight_Arr2(i).Text = "-----"
                    txtTemp_Arr(i).Text = "-----"
                End If
                ErrVersion_Arr(i) = 0
                ErrWeight_Arr(i) = 0
                ErrTemp_Arr(i) = 0
                txtRS485_Arr(i).ReadOnly = True
                txtStatus_Arr(i).ReadOnly = True
                txtSN_Arr(i).ReadOnly = True
                txtName_Arr(i).ReadOnly = True
                txtWeight_Arr2(i).ReadOnly = True
                txtTemp_Arr(i).ReadOnly = True
                Dim ii As Integer = 0
                ' Boards past the first group reuse the Top of the matching board in group one.
                ' For example, with GroupSizeMax 8, board 11 maps to 1 + 10 Mod 8 = 3, so it
                ' stacks on board 3. Boards past 16 are gray instead of white.
                If i > GroupSizeMax Then
                    ii = 1 + (i - 1) Mod GroupSizeMax
                    GrBoardParams_Arr(i).Top = GrBoardParams_Arr(ii).Top
                    GrBoardParams_Arr(i).BackColor = Color.White
                    If i > 16 Then
                        GrBoardParams_Arr(i).BackColor = Color.Gray
                    End If
                End If
                ' Runs on every pass, so the current-group label stays empty and hidden after
                ' creation.
                LbLCurrentGroup.Text = ""
                ShowHideCurrentGroup(False)
            Catch ex As Exception
                StopMessageBox(sBase & "Err 1:" & ex.Message, Nothing)
            End Try

        Next

    End Sub
    ''' <summary>
    ''' Adds ctrl into the group box of board ind and copies size, text and location from ctrlBase.
    ''' Because of this, the clone's position inside the box equals the base's position inside its
    ''' own parent.
    ''' </summary>
    Public Sub CreateControlByBase(ind As Integer, ByRef ctrl As Control, ctrlBase As Control)
        GrBoardParams_Arr(ind).Controls.Add(ctrl)
        ctrl.Font = New Font("Tahoma", 10.2!, FontStyle.Bold, GraphicsUnit.Point, CByte(0))
        ctrl.Size = ctrlBase.Size
        ctrl.Text = ctrlBase.Text
        ctrl.Tag = ind.ToString
        ctrl.BringToFront()
        ctrl.Location = ctrlBase.Location

    End Sub
    ''' <summary>
    ''' Handles the base button and every cloned save button. It records the sender and raises the
    ''' flag; Do_selectFileName later reads the index from that sender.
    ''' </summary>
    Private Sub btnSave_base_Click(sender As Object, e As EventArgs) Handles btnSave_base.Click
        LastSender = sender
        Flag_Do_selectFileName = True

    End Sub
    Public Sub Do_selectFileName(sender As Object)
        ' The Tag string converts implicitly to the board index. This late-bound access needs
        ' Option Strict Off.
        selectedBoard = sender.Tag
        selected_loadCell = selectedBoard
        ProductID = txtName_Arr(selectedBoard).Text
        ' If SelectFileName returns false, the step and the button colour stay as they were.
        If SelectFileName() Then
            CurrST_DL_Par = ST_DL_Par.ClickSaveOk
            btnSave_Arr(selectedBoard).BackColor = Color.Green
        End If


    End Sub

    Public Sub Do_ClickOk()
        btnOk.Enabled = False
        btnRetry.Enabled = False
        lblErrMessage.Text = msWaitPleaseInitLoadCells

        CurrST_DL_Par = ST_DL_Par.InitGeneralMode
        Return
    End Sub
    ''' <summary>
    ''' The step is set first, then the board rows are created, then the OK counter and buttons are
    ''' turned off.
    ''' </summary>
    Public Sub Do_btnOk_Click()
        CurrST_DL_Par = ST_DL_Par.ClickOk

        CreateAllBoards2()

        LbLOkCounter.Visible = False
        Do_EnabledOkRetrySelectPort(False)

        TimerMainLoop.Interval = TimerMainLoopInterval
    End Sub
    Public Sub StartSizeForlblErrMessage()
        lblErrMessage.Top = 417
        lblErrMessage.Height = 72
    End Sub
    ''' <summary>
    ''' After the OK handling, saves the expected maximum number of load cells. It then restores the
    ''' label's starting size, shows the port list and stops the timer that Do_StartRun started.
    ''' </summary>
    Private Sub btnOk_Click(sender As Object, e As EventArgs) Handles btnOk.Click
        Do_btnOk_Click()
        PortList.Save_MaximalExpectedNumberOfLoadCells()

        StartSizeForlblErrMessage()
        F_SEL_PRT.ShowPortsNew()
        TimerParkenson.Enabled = False


    End Sub
    Public Sub Do_ClickSaveCansel()


    End Sub
    Public Sub Do_ClickSaveCanselAll()

    End Sub
    ''' <summary>
    ''' TabOrNone selects the output: vbTab writes a UTF-8 file through a StreamWriter, and ""
    ''' writes an ANSI file through a VB file number. The previous save time and path are kept so
    ''' they can be restored on failure.
    ''' </summary>
    Public Sub Do_saveData(TabOrNone As String, Weight_line As String, Optional TemP_line As String = "")
        Dim writer1 As StreamWriter = Nothing
        Dim previousSaveDateTime As String = LastSaveDateTime, previousSaveFilePath As String = g_saveFilePath
        Try
            Dim iClicked_loadCell As Integer = selectedBoard
            Dim sSel As String = ApplDir & "\" & saveFolderName
            If FolderSelectedByUser <> "" Then
                sSel = FolderSelectedByUser
            End If
            Dim fn As Integer = FreeFile()
            Dim sDateTime As String = GetAutoDateTimeName(TodayNow, "- :")
            LastSaveDateTime = sDateTime
            Dim sBoard As String = ""
            Dim sline As String = ""
            Dim selectedDataLoggerFileName2 As String = ""
            ' A selected board produces one row of that board's values. Board 0 produces only a
            ' header that covers all boards.
            If iClicked_loadCell > 0 Then
                sBoard = String.Format(ProductIdFormat, txtName_Arr(iClicked_loadCell).Text) & TabOrNone
                sBoard += String.Format(DateTimeFormat, sDateTime) & TabOrNone
                sBoard += String.Format(Wgt_Frc_Format, (txtWeight_Arr2(iClicked_loadCell).Text & "   ")) & TabOrNone
                sBoard += String.Format(WgtUnit_Format, ("  " & Unit_Arr(iClicked_loadCell))) & TabOrNone
                sBoard += String.Format("{0, 15}", txtTemp_Arr(iClicked_loadCell).Text & "  ") & TabOrNone

                sline = "Load cell info" & TabOrNone & vbCrLf
                sline += String.Format(ProductIdFormat, "Product ID " & TabOrNone)
                sline += String.Format(DateTimeFormat, "Date/Time " & TabOrNone)
                sline += String.Format(Wgt_Frc_Format, "Weight/Force " & TabOrNone)
                sline += String.Format(WgtUnit_Format, "Unit" & TabOrNone)
                sline += String.Format("{0, 15}", "Temperature (" & sUnitTempC & ")" & TabOrNone)

            Else
                Dim toTxt As String = "Total of "
                ' The heading says "All" when btnSaveAll is visible, and "Total of" otherwise.
                If btnSaveAll.Visible Then
                    toTxt = "All "
                End If
                sline = toTxt & TotalBoards & " load cell(s) info" & TabOrNone & vbCrLf
                sline += "Date/Time:  " & sDateTime & TabOrNone & vbCrLf


                Dim s As String = ""
                s = String.Format(ProductIdFormat, "Product ID " & TabOrNone)
                s += String.Format(Wgt_Frc_Format, "Weight/Force" & TabOrNone)
                s += String.Format(WgtUnit_Format, "  Unit " & TabOrNone)
                s += String.Format("{0, 15}", " Temperature (" & sUnitTempC & ")" & TabOrNone)
                s += vbCrLf
                sline += s

            End If
            If TabOrNone = "" Then
                ' Every ".txt" in the path is replaced, so "log.txt" becomes "log-ANSI.txt". A
                ' name without ".txt" is used unchanged.
                selectedDataLoggerFileName2 = SelectedDataLoggerFileName.Replace(".txt", "-ANSI.txt")
                FileOpen(fn, selectedDataLoggerFileName2, OpenMode.Output)
            Else
                selectedDataLoggerFileName2 = SelectedDataLoggerFileName.Replace(".txt", "-UTF8.txt")
                writer1 = File.CreateText(selectedDataLoggerFileName2)
            End If
            ' In the ANSI pass, "log-ANSI.txt" becomes "log*.*"; the UTF-8 path is left as it is.
            ' Since ClickSaveOk writes UTF-8 first and ANSI second, the wildcard form is what
            ' remains.
            g_saveFilePath = selectedDataLoggerFileName2.Replace("-ANSI.txt", "*.*")


            If TabOrNone = "" Then
                PrintLine(fn, sline)
                ' With no Weight_line, the board row is written, which is empty for board 0.
                ' Otherwise Get_Total_report builds the body.
                If Weight_line = "" Then
                    PrintLine(fn, sBoard)
                Else
                    sBoard = Get_Total_report(TabOrNone, Weight_line, TemP_line)
                    PrintLine(fn, sBoard)
                End If

            Else

                writer1.WriteLine(sline)
                If Weight_line = "" Then
                    writer1.WriteLine(sBoard)
                Else
                    sBoard = Get_Total_report(TabOrNone, Weight_line, TemP_line)
                    writer1.WriteLine(sBoard)
                End If

            End If
            Dim P001 = "Create-Excel-File.exe"
            Dim P002 = "EPPlus.dll"
            Dim P003 = "xslFile.txt"
            Dim P004 = "xslFile.xlsx"
            If TabOrNone = "" Then
                FileClose()
            Else

                writer1.Close()

' Retry in the dialog below jumps back here to check for the files again.
M01:


                ' Conversion runs only when both helper files are in ApplDir, and only in the
                ' UTF-8 pass.
                If File.Exists(ApplDir & "\" & P001) And
                File.Exists(ApplDir & "\" & P002) Then
                    ' The UTF-8 report is copied to a fixed input name, and the converter runs
                    ' hidden. Shell with Wait True and timeout -1 waits until it exits. The
                    ' produced workbook is then copied next to the report with an .xlsx extension,
                    ' and both temporary files are deleted.
                    Do__Copy(selectedDataLoggerFileName2, P003)
                    ' Mono's Shell finds no program by its bare name: there it is named by its folder.
                    If Type.GetType("Mono.Runtime") IsNot Nothing Then P001 = Path.Combine(ApplDir, P001)
                    Shell(P001 & " " & P003, vbHide, True, -1)

                    Delay(1222)
                    Do__Copy(P004, selectedDataLoggerFileName2.Replace("-UTF8.txt", ".xlsx"))
                    Do__Delete(P004)
                    Do__Delete(P003)
                Else
                    ' A Static local keeps its value across calls on this form instance. Once
                    ' Ignore is chosen, the warning stays silent until the application restarts.
                    Static ShowNotExists As Boolean = True

                    If ShowNotExists Then
                        Dim sAtt As String = "Can't find the file(s) " & P001 & " or/and " & P002 & "." & vbCrLf
                        sAtt &= "Those files are essential in order to produce the reports also in Excel files." & vbCrLf
                        sAtt &= "Currently the reports will be produced only in text files." & vbCrLf
                        sAtt &= vbCrLf
                        sAtt &= "Click 'Ignore' to continue (this message will not be shown again as long as you do not close this application)." & vbCrLf
                        Dim DIAG As DialogResult = MessageBox.Show(sAtt,
                                                                CommonMessages.cAttention,
                                                                MessageBoxButtons.AbortRetryIgnore,
                                                                     MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button2)

                        ' Ignore goes on with text-only reports, Retry checks the files again, and
                        ' any other answer ends the application.
                        If DIAG = Windows.Forms.DialogResult.Ignore Then
                            ShowNotExists = False
                        ElseIf DIAG = Windows.Forms.DialogResult.Retry Then
                            GoTo M01
                        Else
                            Do_End_Application()
                        End If
                    End If


                End If
            End If


        Catch ex As Exception
            ' Closes whichever output was opened. FileClose() with no arguments closes every file
            ' opened with FileOpen.
            If TabOrNone = "" Then
                FileClose()
            ElseIf writer1 IsNot Nothing Then
                writer1.Close()
            End If
            ' A failed save is told, and the time and files of the last save stay on show.
            LastSaveDateTime = previousSaveDateTime
            g_saveFilePath = previousSaveFilePath
            MessageBox.Show("Can't save " & SelectedDataLoggerFileName & ":" & vbCrLf & ex.Message, CommonMessages.cAttention, MessageBoxButtons.OK, MessageBoxIcon.Error)

        End Try


        ' Reached after success or failure, so the step that shows the saved path always follows a
        ' save.
        Start_ShowPathSavedData = GetTickCount()
        CurrST_DL_Par = ST_DL_Par.ShowPathSavedData
    End Sub
    ''' <summary>
    ''' Writes a plain-text snapshot of every board, with its three failure counters, into the test
    ''' folder and then returns to GeneralMode.
    ''' </summary>
    Public Sub Do_saveTestData2()
        Try
            Dim sDir As String = ApplDir & "\" & saveFolderNameForTest
            ' The test folder is created if it is missing.
            If Not Directory.Exists(sDir) Then
                Directory.CreateDirectory(sDir)
            End If
            Dim fn As Integer = FreeFile()
            Dim sDateTime As String = GetAutoDateTimeName(Now, "")
            Dim selectedDataLoggerFileName2 As String = ""
            Dim k As Integer = 0
            Dim s As String = "Test-" & sDateTime
            selectedDataLoggerFileName2 = sDir & s & "-.txt"
            FileOpen(fn, selectedDataLoggerFileName2, OpenMode.Output)
            PrintLine(fn, s)
            PrintLine(fn, LbLIterations.Text)
            PrintLine(fn, "RS485Addr   S/N   Name   Wgt  Temp  Failures(V   W   T)")
            ' One space-separated line per board: address, serial, name, weight, temperature, then
            ' the version, weight and temperature failure counts.
            For k = 1 To TotalBoards
                s = ""
                s &= txtRS485_Arr(k).Text & " "
                s &= txtSN_Arr(k).Text & " "
                s &= txtName_Arr(k).Text & " "
                s &= txtWeight_Arr2(k).Text & " "
                s &= txtTemp_Arr(k).Text & " "
                s &= ErrVersion_Arr(k) & " "
                s &= ErrWeight_Arr(k) & " "
                s &= ErrTemp_Arr(k) & " "
                PrintLine(fn, s)
            Next

            FileClose()


        Catch ex As Exception
            ' Any error just closes the file. The step still moves to GeneralMode afterwards.
            FileClose()
        End Try

        CurrST_DL_Par = ST_DL_Par.GeneralMode

    End Sub


End Class
