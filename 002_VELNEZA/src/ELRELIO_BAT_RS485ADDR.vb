' Shows one load cell's weight on a large digit display and scales the form and its controls to
' fill the primary screen. On load, each group box, button and label is scaled by the ratio of
' screen size to the size the form had at load time, and inner labels are centred. MeResize then
' rescales the digit display, and the form is set to the full screen. Closing only hides the form,
' and the Save and Close buttons only set Friend flags. Ctrl and Ctrl+Shift keys toggle
' stable-mode flags and test displays, start a weight monitor that writes a text file, and show
' timed messages driven by the Timer.
Imports System.IO
Public Class ELRELIO_BAT_RS485ADDR
    ''' <summary>
    ''' Overwritten in the Load handler before any scaling, so Do_resizeCondrol and
    ''' Do_resizeCondrols divide the screen size by the size the form had when it loaded.
    ''' </summary>
    Private meStart_w As Single = Me.Width  'Initial width of the form
    Private meStart_h As Single = Me.Height 'Initial height of the form
    ''' <summary>
    ''' Set True by SaveAll_data once a file name has been chosen.
    ''' </summary>
    Friend Flag_Save_OneBoard As Boolean = False 'FALSE = From All Boards; TRUE = From a single board
    ''' <summary>
    ''' Set True by SaveAll_data when SelectFileName returns False.
    ''' </summary>
    Friend Flag_Save_OneCansel As Boolean = False
    Friend Flag_Close_From_OneBoard As Boolean = False
    Friend Flag_OpenSaveDialog As Boolean = False 'To avoid doubling of dialog window for Init Load File
    Private DL_ErrMsgInvalidBrdClock As String = "No synchronization between Date/Time of PC and of board"
    ''' <summary>
    ''' Zero means no message countdown is running, and ShowTheMessageForXXXsecomds ignores timer
    ''' ticks while it stays zero.
    ''' </summary>
    Private StartTimeMsgInMs As Integer = 0
    ''' <summary>
    ''' Replaced by 1000 times the requested seconds in InitTheMessageForXXXsecomds.
    ''' </summary>
    Private LimitTimeMsgInMs As Integer = 1111
    ' Data necessary for...
    ' ...MONITOR:
    Friend Flag_Do_Monitor As Boolean = False
    ''' <summary>
    ''' Index of the next free slot in Monitor_Wgts; zero marks the start of a new monitor run.
    ''' </summary>
    Friend Monitor_Counter As Integer = 0
    ''' <summary>
    ''' Holds Now.Ticks (100 ns units), so the saved elapsed time divides the difference by 10000 to
    ''' get milliseconds.
    ''' </summary>
    Friend Monitor_Start_TimeMS As Long = 0
    Friend Monitor_End_TimeMS As Long = 0
    ''' <summary>
    ''' Reread at the start of each run by Get_MonitorConterMax.
    ''' </summary>
    Friend Monitor_CounterMax As Integer = 10
    Private Const csMonitor_CounterMax_txt As String = "Monitor_CounterMax.txt"
    ''' <summary>
    ''' Resized at the start of each run to Monitor_CounterMax + 1 elements, because VB ReDim takes
    ''' an upper bound.
    ''' </summary>
    Friend Monitor_Wgts() As String

    Private Sub ELRELIO_BAT_RS485ADDR_Closing(sender As Object, e As ComponentModel.CancelEventArgs) Handles Me.Closing
        ' Cancelling the close keeps this instance and its control state alive, so the form can be
        ' shown again instead of rebuilt.
        e.Cancel = True
        Me.Hide()
    End Sub

    ''' <summary>
    ''' Scales the digit display and two labels by the ratio of screen size to the form's current
    ''' size. Heights and tops use the vertical ratio, and widths and lefts use the horizontal
    ''' ratio. Digit width, spacing and segment metrics get 90% of the horizontal ratio. Example:
    ''' screen 1920 wide, form 960 gives ratio 2 and k 1.8, so a digit width of 20 becomes 36. Load
    ''' calls this before enlarging the form; once the form fills the screen the ratios are about 1.
    ''' </summary>
    Public Sub MeResize()
        Dim Win_W_Max As Integer = Screen.PrimaryScreen.Bounds.Width 'Real Width
        Dim Win_H_Max As Integer = Screen.PrimaryScreen.Bounds.Height ' Real Height
        Dim Win_W As Single = Me.Width 'Old width property of the form.
        Dim Win_H As Single = Me.Height 'Old height property of the form.
        Dim LUn_W As Single = LbLUnit.Width
        Dim LUn_H As Single = LbLUnit.Height
        Dim LUn_L As Single = LbLUnit.Left
        Dim LUn_T As Single = LbLUnit.Top
        Dim DLed_W As Single = DLED_Weight.Width
        Dim DLed_H As Single = DLED_Weight.Height
        Dim DLed_L As Single = DLED_Weight.Left
        Dim DLed_T As Single = DLED_Weight.Top

        Dim LbLR_W As Single = LbLRS485.Width
        Dim LbLR_H As Single = LbLRS485.Height
        Dim LbLR_L As Single = LbLRS485.Left
        Dim LbLR_T As Single = LbLRS485.Top

        ' All digit metrics are captured before any change, so each one is scaled from its
        ' original value.
        Dim DigitWidth As Single = DLED_Weight.Digits.DigitWidth
        Dim DigitHeight As Single = DLED_Weight.Digits.DigitHeight
        Dim DigitSpace As Single = DLED_Weight.Digits.DigitSpace
        Dim SegmentSpace As Single = DLED_Weight.Digits.SegmentSpace
        Dim SegmentThickness As Single = DLED_Weight.Digits.SegmentThickness

        Dim ratio As Single = 0
        DLED_Weight.Digits.ActiveColor = System.Drawing.Color.GreenYellow

        ratio = Win_H_Max / Win_H
        DLED_Weight.Height = ratio * DLed_H
        DLED_Weight.Top = ratio * DLed_T
        DLED_Weight.Digits.DigitHeight = ratio * DigitHeight
        LbLUnit.Height = ratio * LUn_H
        LbLUnit.Top = ratio * LUn_T
        LbLRS485.Top = ratio * LbLR_T
        LbLRS485.Height = ratio * LbLR_H

        ratio = Win_W_Max / Win_W
        DLED_Weight.Width = ratio * DLed_W
        DLED_Weight.Left = ratio * DLed_L
        Dim k As Single = ratio * 0.9
        DLED_Weight.Digits.DigitWidth = k * DigitWidth
        DLED_Weight.Digits.DigitSpace = k * DigitSpace
        DLED_Weight.Digits.SegmentSpace = k * SegmentSpace
        DLED_Weight.Digits.SegmentThickness = k * SegmentThickness
        LbLUnit.Left = ratio * LUn_L
        LbLUnit.Width = ratio * LUn_W

        LbLRS485.Left = ratio * LbLR_L
        LbLRS485.Width = ratio * LbLR_W

    End Sub

    Public Sub Do_sizesForDLED()
    End Sub

    Private Sub ELRELIO_BAT_RS485ADDR_Resize(sender As Object, e As EventArgs) Handles MyBase.Resize
    End Sub

    ''' <summary>
    ''' meStart_w and meStart_h must be set first, because every Do_resizeCondrol call below divides
    ''' by them.
    ''' </summary>
    Private Sub ELRELIO_BAT_RS485ADDR_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        meStart_w = Me.Width  'Initial width of the form
        meStart_h = Me.Height 'Initial height of the form
        Do_resizeCondrol(GrSN, LbLSN)
        Do_resizeCondrol(GrName, LbLName)
        ' Replaces the centring done by Do_resizeCondrol: the name label gets 90% of the group
        ' width with 5% margins, and half the group height starting a quarter down.
        LbLName.Width = 0.9 * GrName.Width
        LbLName.Left = 0.05 * GrName.Width
        LbLName.Top = 0.25 * GrName.Height
        LbLName.Height = 0.5 * GrName.Height
        Do_resizeCondrol(GrTemperature, LbLTemperature)
        Do_resizeCondrol(GrCycleCounter, LbLCycleCounter)
        Do_resizeCondrol(GrDateTime, LbLDateTime)
        Do_resizeCondrol(GrVoltage_mvV, LbLVoltage_mvV)
        Do_resizeCondrol(GrTesting, LbLTesting)

        ' Passing Nothing scales only the control itself, with no child to centre.
        Do_resizeCondrol(btnShowAllBoards, Nothing)
        Do_resizeCondrol(btnSave, Nothing)
        Do_resizeCondrol(btnClose, Nothing)
        Do_resizeCondrol(LbLErrMessage, Nothing)

        ' Upper bound 2 gives three slots, one per tare control.
        Dim childs(2) As Control
        childs(0) = btnTareOn
        childs(1) = LightOnOff
        childs(2) = btnTareOff
        Do_resizeCondrols(GrTare, childs)
        ' After the even spread, the light is re-centred horizontally only and keeps the top set
        ' by Do_resizeCondrols.
        PutChildOnParentCenter2(GrTare, childs(1))

        Create_FastFilterTest_txt()
        ' Runs before the form is set to screen size below, so its ratios still use the load-time
        ' size.
        MeResize()

        Dim Win_W_Max As Integer = Screen.PrimaryScreen.Bounds.Width 'Real Width
        Dim Win_H_Max As Integer = Screen.PrimaryScreen.Bounds.Height ' Real Height
        Me.Width = Win_W_Max
        Me.Height = Win_H_Max
        Me.Top = 0
        Me.Left = 0

        ToolTip1.SetToolTip(DLED_Weight, "Weight/Force")
        ToolTip1.SetToolTip(LbLUnit, "Weighing unit")
        btnShowAllBoards.Text = "Show" & vbCrLf & "All Load Cells"

        Master_M_Form.Do_Start_Tare() ' 16.01.2018
        Show_N_A()
        show_stableModeStatus()
    End Sub
    ''' <summary>
    ''' If unit slot 0 is "?", the N/A label is laid exactly over the digit display and the unit
    ''' text and tooltip are cleared. Otherwise slot 0 is refreshed from slot 1 and the N/A label is
    ''' hidden.
    ''' </summary>
    Public Sub Show_N_A()
        If Master_M_Form.Unit_Arr(0) = "?" Then 'No unit -> No weight. Instead of Voltage which displays a number
            LbLTotalWgtN_A.Location = DLED_Weight.Location
            LbLTotalWgtN_A.Size = DLED_Weight.Size
            LbLTotalWgtN_A.Visible = True
            LbLUnit.Text = ""
            ToolTip1.SetToolTip(LbLUnit, "")
        Else
            Master_M_Form.Unit_Arr(0) = Master_M_Form.Unit_Arr(1)
            LbLTotalWgtN_A.Visible = False
        End If
    End Sub
    ''' <summary>
    ''' Scales CTRL by screen size over the load-time form size, not the current size. Example:
    ''' load-time 800x600 on a 1600x900 screen gives a height ratio of 1.5 and a width ratio of 2,
    ''' so a 100x40 control at (10,20) becomes 200x60 at (20,30). The child is only centred, not
    ''' resized. Each call multiplies the current size, so repeated calls compound.
    ''' </summary>
    Public Sub Do_resizeCondrol(ByVal CTRL As Control, ByVal child As Control)
        Dim Win_W_Max As Integer = Screen.PrimaryScreen.Bounds.Width 'Real Width
        Dim Win_H_Max As Integer = Screen.PrimaryScreen.Bounds.Height ' Real Height
        Dim Win_W As Single = CTRL.Width 'Old width property of the CTRL.
        Dim Win_H As Single = CTRL.Height 'Old height property of the CTRL.
        Dim T_H As Single = CTRL.Top
        Dim T_L As Single = CTRL.Left

        Dim ratio As Single = 1
        ratio = Win_H_Max / meStart_h
        CTRL.Height = ratio * Win_H
        CTRL.Top = ratio * T_H
        ratio = Win_W_Max / meStart_w
        CTRL.Width = ratio * Win_W
        CTRL.Left = ratio * T_L
        If child Is Nothing Then Exit Sub
        child.Top = (CTRL.Height - child.Height) / 2
        child.Left = (CTRL.Width - child.Width) / 2
    End Sub

    ''' <summary>
    ''' Passing False also hides this form. Slot 1 of the unit and version arrays is copied into
    ''' slot 0 before the master form is brought to front.
    ''' </summary>
    Sub ShowAllBoards(ShowHide As Boolean)

        If ShowHide = False Then
            Me.Hide()
        End If
        Master_M_Form.ProgressBarSaveAll.Visible = False
        Master_M_Form.lblErrMessage.Text = ""
        Master_M_Form.Unit_Arr(0) = Master_M_Form.Unit_Arr(1)
        Master_M_Form.Versions_Arr(0) = Master_M_Form.Versions_Arr(1)

        Master_M_Form.BringToFront()
        ' Save All is re-enabled only when the total option is off.
        If Not (Flag_Show_Total_Option) Then
            Master_M_Form.btnSaveAll.Enabled = True
        End If
    End Sub
    Private Sub btnShowAllBoards_Click(sender As Object, e As EventArgs) Handles btnShowAllBoards.Click
        ShowAllBoards(False)
    End Sub

    Private Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click
        ' Only records the request; this class opens no dialog here.
        Flag_OpenSaveDialog = True
    End Sub

    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Flag_Close_From_OneBoard = True
    End Sub

    ''' <summary>
    ''' Scales the parent like Do_resizeCondrol, then spreads the children with equal gaps of
    ''' (parent width − total child width) / (count + 1). Example: parent 300 wide with three
    ''' children 40 wide gives total 120 and gap 45, so lefts are 45, 130 and 215. Each child's top
    ''' is 1.3 times half the height left over by the first child, so the row sits a bit below
    ''' centre.
    ''' </summary>
    Public Sub Do_resizeCondrols(ByVal CTRLparent As Control, ByVal childs As Control())
        Dim MBo_txt As String = "Do_resizeCondrols()"
        Dim Win_W_Max As Integer = Screen.PrimaryScreen.Bounds.Width 'Real Width
        Dim Win_H_Max As Integer = Screen.PrimaryScreen.Bounds.Height ' Real Height
        Dim Win_W As Single = CTRLparent.Width 'Old width property of the CTRL.
        Dim Win_H As Single = CTRLparent.Height 'Old height property of the CTRLparent.
        Dim T_H As Single = CTRLparent.Top
        Dim T_L As Single = CTRLparent.Left

        Dim ratio As Single = 1
        Dim childs_num As Integer
        Dim k As Integer

        Try
            ratio = Win_H_Max / meStart_h
            CTRLparent.Height = ratio * Win_H
            CTRLparent.Top = ratio * T_H
            ratio = Win_W_Max / meStart_w
            CTRLparent.Width = ratio * Win_W
            CTRLparent.Left = ratio * T_L

            If childs Is Nothing Then Exit Sub
            childs_num = childs.Length

            ' child_L(k) collects the summed widths of the children before k, which offsets each
            ' child past its predecessors.
            Dim child_L(childs_num) As Integer
            Dim c_w As Integer = 0  'sum of the children's widths
            For k = 0 To childs_num - 1
                child_L(k) = c_w
                c_w += childs(k).Width
            Next k
            Dim i As Integer = 0
            Dim space As Integer = 0 'between children
            ' When the children are wider than the parent, space turns negative and the children
            ' overlap.
            space = (CTRLparent.Width - c_w) / (childs_num + 1)
            For k = 0 To childs_num - 1
                childs(k).Top = 1.3 * (CTRLparent.Height - childs(0).Height) / 2
                childs(k).Left = (k + 1) * space + child_L(k)
            Next k

        Catch ex As Exception
            ' Any exception in the layout is reported with the method name as a prefix instead of
            ' propagating to Load.
            StopMessageBox(MBo_txt + "Err 1:" + ex.Message, Nothing)
        End Try

    End Sub
    ''' <summary>
    ''' Moves the child only horizontally; its top is left unchanged.
    ''' </summary>
    Public Sub PutChildOnParentCenter2(ByVal Parent As Control, ByVal child As Control)
        child.Left = (Parent.Width - child.Width) / 2
    End Sub

    Private Sub btnTareOn_Click(sender As Object, e As EventArgs) Handles btnTareOn.Click
        CurrTareStatus2 = TS.On_Tare_On
        ' The light stays hidden until its BackColor changes, and LightOnOff_BackColorChanged then
        ' makes it visible again.
        LightOnOff.Visible = False
        ' Ticks act only while a message countdown has set StartTimeMsgInMs.
        Timer.Enabled = True
    End Sub

    Private Sub btnTareOff_Click(sender As Object, e As EventArgs) Handles btnTareOff.Click
        CurrTareStatus2 = TS.FFo_Tare_Off
        LightOnOff.Visible = False
        Timer.Enabled = True
    End Sub

    Private Sub Timer_Tick(sender As Object, e As EventArgs) Handles Timer.Tick
        Dim i As Integer = 0
        ShowTheMessageForXXXsecomds()
    End Sub

    Private Sub LightOnOff_BackColorChanged(sender As Object, e As EventArgs) Handles LightOnOff.BackColorChanged
        LightOnOff.Visible = True
    End Sub

    ''' <summary>
    ''' Copies the name label into ProductID, then asks the master form for a file name. On success
    ''' it shows progress, disables both save buttons and sets Flag_Save_OneBoard. On cancel it sets
    ''' Flag_Save_OneCansel. Afterwards the master window is restored or minimised depending on Save
    ''' All visibility and the total option.
    ''' </summary>
    Sub SaveAll_data()
        Dim RS485 As frm_ELRELIO_BAT_BASIC_DISPLAY = Master_M_Form
        RS485.ProductID = LbLName.Text
        If (RS485.btnSaveAll.Visible And Flag_Show_Total_Option = True) Then '20.03.2020
            RS485.WindowState = FormWindowState.Normal
        End If
        If RS485.SelectFileName() Then
            RS485.ProgressBarSaveAll.Value = 2
            RS485.ProgressBarSaveAll.Visible = True
            RS485.lblErrMessage.Text = "Saving All..."
            RS485.btnSaveAll.BackColor = Color.LightGreen
            RS485.btnSaveAll.Enabled = False
            btnSave.Enabled = False
            Flag_Save_OneBoard = True 'indicates that SaveAll procedure to be continued
            AppendToFileBug_hunterSaveAll("ELRELIO-BAT-RS485ADDR.vb->SaveAll_data()")
            LbLErrMessage.Text = ""
        Else
            Flag_Save_OneCansel = True
        End If
        If (RS485.btnSaveAll.Visible And Flag_Show_Total_Option = True) Then '20.03.2020
            RS485.WindowState = FormWindowState.Normal
        Else
            RS485.MinimizeUnderTheSingleView()
        End If
        ' Clears only the local reference; the master form itself is untouched.
        RS485 = Nothing
    End Sub

#Region "ControlXXX..."
    ''' <summary>
    ''' Ctrl+Shift keys act only while the file named by UseStableModeByApplication_txt exists, and
    ''' every Ctrl+Shift key refreshes the stable-mode text. Ctrl-only keys show the communication
    ''' error count, decrement CommError down to a floor of zero, suspend (status 1, grey colours)
    ''' or resume (status 4), start the monitor, reset slowBufferCounter or toggle fast-filter
    ''' logging.
    ''' </summary>
    Private Sub Control_KeyDown(ByVal e As System.Windows.Forms.KeyEventArgs)
        If e.Control And e.Shift Then
            Dim Flag_UseStableModeFileExists As Boolean = File.Exists(UseStableModeByApplication_txt)
            Select Case e.KeyCode
                Case Keys.U  'For Stable Mode - Software.
                    If Flag_UseStableModeFileExists Then
                        Flag_UseStableModeByApplication = Not (Flag_UseStableModeByApplication)
                    End If

                Case Keys.B
                    If Flag_UseStableModeFileExists Then
                        ' BOARD
                        If Not Master_M_Form.Versions_Arr(Master_M_Form.selected_loadCell).Contains("-HR") Then
                            LbLErrMessage.Text = "The board does not support this command."
                            InitTheMessageForXXXsecomds(5)
                            Exit Sub
                        End If
                        Flag_UseStableModeByBoard = Not (Flag_UseStableModeByBoard)
                    End If

                Case Keys.T
                    If Flag_UseStableModeFileExists Then
                        GrTesting.Visible = Not (GrTesting.Visible)
                    End If

            End Select
            show_stableModeStatus()
        ElseIf e.Control Then
            Select Case e.KeyCode
                Case Keys.E  ' Show Errors
                    GrDateTime.Text = "Communication Errors"
                    GrDateTime.Visible = Not (GrDateTime.Visible)
                    LbLDateTime.Text = CommError
                Case Keys.D  ' Decrease DLL
                    DeltaDelayWiless = GetDeltaDelayWirelesParam() : If CommError > 0 Then CommError -= 1 Else CommError = 0
                Case Keys.P 'SuSPEND
                    Master_M_Form.Status_Suspend_Current = 1
                    LbLCounters.BackColor = Color.Gray
                    Me.BackColor = Color.Gray
                Case Keys.R 'Resume
                    Master_M_Form.Status_Suspend_Current = 4
                Case Keys.M 'MONITOR
                    Do_TimerMainLoopInterval()
                    Flag_Do_Monitor = True
                    ' A counter of zero makes the next Do_MonitorWgts call start a new run.
                    Me.Monitor_Counter = 0
                Case Keys.F
                    slowBufferCounter = 0
                Case Keys.T
                    Flag_Save_Log_FastFilter = Not (Flag_Save_Log_FastFilter)
                    If Flag_Save_Log_FastFilter Then
                        fastFilterStartTimeMs = Now.Ticks
                        LbLSN.ForeColor = Color.Red
                        Create_FastFilterTest_txt()
                    Else
                        LbLSN.ForeColor = Color.Black
                    End If
                Case Keys.Q 'QUIT
                Case Keys.S ' Save
            End Select
        End If
    End Sub
#End Region
    ''' <summary>
    ''' Stores the start tick and the limit in milliseconds and ticks every 500 ms. For example, 5
    ''' seconds gives 5000 ms, which is about ten ticks.
    ''' </summary>
    Private Sub InitTheMessageForXXXsecomds(ByVal XXX As Integer)
        StartTimeMsgInMs = GetTickCount()
        LimitTimeMsgInMs = 1000 * XXX
        Timer.Interval = 500
        LbLErrMessage.Visible = True
        Timer.Enabled = True
    End Sub
    ''' <summary>
    ''' Once the limit passes, stops the timer and clears the message. Until then, it moves the
    ''' label one pixel right when its left is even and one left when odd, so it jitters between two
    ''' positions.
    ''' </summary>
    Private Sub ShowTheMessageForXXXsecomds()
        Dim EllapsedTime As Integer = GetTickCount() - StartTimeMsgInMs
        If StartTimeMsgInMs <> 0 Then
            If EllapsedTime > LimitTimeMsgInMs Then
                Timer.Enabled = False
                LbLErrMessage.Text = ""
                StartTimeMsgInMs = 0
                LimitTimeMsgInMs = 0
            Else
                If LbLErrMessage.Left Mod 2 = 0 Then
                    LbLErrMessage.Left += 1
                Else
                    LbLErrMessage.Left -= 1
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' All key handling is delegated to Control_KeyDown.
    ''' </summary>
    Private Sub ELRELIO_BAT_RS485ADDR_KeyDown(sender As Object, e As KeyEventArgs) Handles MyBase.KeyDown
        Control_KeyDown(e)
    End Sub

    ''' <summary>
    ''' The Integer converted to text always passes as numeric unless IsNumeric2 rejects it, so the
    ''' current value is kept, shown as a tooltip on the single-view form, logged and returned. 220
    ''' is returned only when IsNumeric2 rejects that text.
    ''' </summary>
    Function GetDeltaDelayWireless() As Integer
        Const MBo_txt As String = "GetDeltaDelayWireles()"
        Dim j As Integer = DeltaDelayWiless
        If IsNumeric2(CStr(j)) Then
            DeltaDelayWiless = j
            Frm_SingleELRELIO_BAT.ToolTip1.SetToolTip(Frm_SingleELRELIO_BAT.LbLDateTime, CStr(j))
            AddNewWirelessCommErrLogFile(MBo_txt + "; ", "DeltaDelayWiless =  " + CStr(DeltaDelayWiless))
            Return j
        Else
            Return 220
        End If
    End Function

    ''' <summary>
    ''' The first call of a run (counter 0) reads the maximum, sizes the array, turns LbLSN green
    ''' and records the start time. Each call then stores one weight. Example with a maximum of 3:
    ''' calls 1–3 fill slots 0–2. Call 4 ends the run, saves slots 0–2, clears the flag, and then
    ''' still writes its weight into slot 0 with the counter at 1.
    ''' </summary>
    Sub Do_MonitorWgts(ByVal wgt As String)
        If Me.Flag_Do_Monitor Then
            If Me.Monitor_Counter > 0 Then
                If Me.Monitor_Counter >= Me.Monitor_CounterMax Then
                    Me.Monitor_End_TimeMS = Now.Ticks
                    Me.Flag_Do_Monitor = False
                    Me.Monitor_Counter = 0
                    Do_MonitorSaveToFile()
                    LbLSN.BackColor = Me.BackColor
                End If
            Else
                Me.Monitor_CounterMax = Get_MonitorConterMax()
                ReDim Preserve Me.Monitor_Wgts(Me.Monitor_CounterMax)
                LbLSN.BackColor = Color.LightGreen
                Me.Monitor_Start_TimeMS = Now.Ticks
            End If
            Me.Monitor_Wgts(Me.Monitor_Counter) = wgt
            Me.Monitor_Counter += 1
        End If
    End Sub

    ''' <summary>
    ''' Overwrites MonitorOutputFile.Txt in the current directory. The header lines are fixed text
    ''' except TimerMainLoopInterval, followed by the numbered weights and the run time. Example:
    ''' 25,000,000 ticks / 10000 = 2500 ms.
    ''' </summary>
    Sub Do_MonitorSaveToFile()
        Dim FileNum As Integer = FreeFile()
        Dim i As Integer = 0
        FileOpen(FileNum, "MonitorOutputFile.Txt", OpenMode.Output)
        PrintLine(FileNum, "Timer2Interval, Start Date Time: 18/09/2016 15:29:33")
        PrintLine(FileNum, "Actual Weight parameters: End Date Time: 18/09/2016 15:29:42")
        PrintLine(FileNum, "m_strMinWgtIN:, 0")
        PrintLine(FileNum, "m_strMinWgtOUT:, 100")
        PrintLine(FileNum, "TimerMainLoopInterval:, " & TimerMainLoopInterval)
        PrintLine(FileNum, "User’s MONITOR notes: No notes")
        PrintLine(FileNum, "Filter1:, 256")
        PrintLine(FileNum, "Decimator:, N/A ")
        PrintLine(FileNum, "Filter2:,  N/A ")
        PrintLine(FileNum, "Resolution_factor: 1")
        PrintLine(FileNum, "Unit: g")
        PrintLine(FileNum, "-999999  0  0  0  0   10000000")
        For i = 0 To Me.Monitor_CounterMax - 1
            PrintLine(FileNum, i & " " & Me.Monitor_Wgts(i))
        Next
        PrintLine(FileNum, "-1, -1")
        PrintLine(FileNum, "StartDateTime:18/09/2016 15:29:33")
        PrintLine(FileNum, " No notes")
        PrintLine(FileNum, "Effective Rate: 0.060 (ms)")
        PrintLine(FileNum, "Scanned: ")
        PrintLine(FileNum, "Versions: Monitor-V2.27/Card: ELRELIO-WIM/V3.12")
        PrintLine(FileNum, "Port: USB port COM53")
        PrintLine(FileNum, "  36   49 0.0002  g      0.234   4.321")
        PrintLine(FileNum, "Average Minimum Maximum Delta1 Delta2 Cnt1 Cnt2")
        PrintLine(FileNum, " 1107  801  1398 -306  291  1  1")
        PrintLine(FileNum, "Samples: 152099")

        PrintLine(FileNum, "Time, ms :," & CLng((Me.Monitor_End_TimeMS - Me.Monitor_Start_TimeMS) / 10000))
        PrintLine(FileNum, "Reading1_ms2:,2")
        PrintLine(FileNum, "IMS")

        FileClose(FileNum)

    End Sub
    ''' <summary>
    ''' Returns 10 when the file is missing or its first line cannot be read or converted to an
    ''' Integer. Otherwise the parsed value is returned as it is, without a range check.
    ''' </summary>
    Function Get_MonitorConterMax() As Integer
        If Not File.Exists(csMonitor_CounterMax_txt) Then Return 10
        Dim FileNum As Integer = FreeFile()
        Dim i_Max As Integer = 20
        Try
            FileOpen(FileNum, csMonitor_CounterMax_txt, OpenMode.Input)
            i_Max = LineInput(FileNum)
            FileClose(FileNum)
            Return i_Max
        Catch ex As Exception
            FileClose(FileNum)
            Return 10
        End Try

    End Function


    ''' <summary>
    ''' Builds text such as "B = T;  A = F;" from the board and application stable-mode flags. The
    ''' first two assignments are replaced by the final one.
    ''' </summary>
    Sub show_stableModeStatus()
        GrTesting.Text = "B = F; A = F; "
        GrTesting.Text = ""
        Dim outstr As String = "B = "
        If Flag_UseStableModeByBoard Then outstr &= "T;" Else outstr &= "F;"
        outstr &= "  A = "
        If Flag_UseStableModeByApplication Then outstr &= "T;" Else outstr &= "F;"
        GrTesting.Text = outstr
    End Sub
End Class
