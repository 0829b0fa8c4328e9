' Finds which serial port the board is attached to and settles the baud rate to use with it. In
' automatic mode the user clicks once with the cable unplugged and once with it plugged in.
' ShowPorts takes a snapshot of the port list each time, Send_Port_Numbers_to_Array splits it by
' port kind, and Get_USB_ELRELIO_WIM_PortNumber picks the USB port found only in the second
' snapshot. In manual mode the user picks an entry in Port_LIST and commits it with Start, or with
' a single click when fast start is on. Get_Port_NumberFromFile first tries the stored last-port
' file, then polls with DoEvents until one of these paths yields a port. Is_USB2COM must classify
' names (during ShowPorts) before the snapshot and diff steps read PC_PortUSB_or_SCI, and results
' leave through globals such as gSelectedPort, sShortPortName and iBaudRateCur.
#Region "Imports"
Imports System.IO
#End Region

Public Class frmInitELRELIOPort

    ''' <summary>
    ''' Working-area size of the primary screen, read in Form1_Load. scrH caps the form height in
    ''' Do_Auto_MeHeight.
    ''' </summary>
    Dim scrW, scrH As Integer
    ''' <summary>
    ''' Height of the form below Port_LIST, measured once at load so Do_Auto_MeHeight can keep that
    ''' part fixed while the list grows or shrinks.
    ''' </summary>
    Dim me_DownPartHeight As Integer
    ''' <summary>
    ''' While false, ManualPortSelection and the fast-start CheckedChanged handler return at once.
    ''' Check-box changes made during load (InitSelect_port, Read_Fast_start_param) therefore
    ''' neither rearrange the form nor rewrite the parameter file.
    ''' </summary>
    Dim Flag_Load_Form_Done As Boolean = False
    ''' <summary>
    ''' Set by btnStart___Click. Once true, ShowPorts returns immediately, so Port_LIST keeps the
    ''' entries the user chose from and the snapshot arrays are not rebuilt.
    ''' </summary>
    Friend Flag_Port_already_selected As Boolean = False
    Private Const cCOMM_Connect_Timeout As Integer = 10000
    ''' <summary>
    ''' Result of the last Show_A_Ports rescan. The polling loop in Get_Port_NumberFromFile reads it
    ''' to decide whether Port_LIST must be rebuilt.
    ''' </summary>
    Private Flag_Port_List_Changed As Boolean = False
    ''' <summary>
    ''' Rescan snapshots indexed by the device's enumeration position, valid indices 0 to 225.
    ''' Show_A_Ports copies Curr into Prev and then refills Curr, so the two can be compared.
    ''' </summary>
    Dim sPort_List_Prev(225) As String
    Dim sPort_List_Curr(225) As String

    ''' <summary>
    ''' Highest enumeration index stored in each snapshot; a different maximum alone counts as a
    ''' changed port list.
    ''' </summary>
    Dim iPort_List_Prev_Max As Integer
    Dim iPort_List_Curr_Max As Integer

    ''' <summary>
    ''' Relative file name, so it resolves against the current directory. It holds one line such as
    ''' "Fast_start_param: True".
    ''' </summary>
    Private Const csFast_start_param As String = "Fast_start_param.txt"

#Region "Constants"
    Const cExit_For = 1
    Const cCaseSerialPortAddr0 = 2
    Const cClose_Port_File = 3
    Const cDo_Select_port_Dialog = 4

    ''' <summary>
    ''' Kind tags stored in PC_PortUSB_or_SCI. They are also searched as substrings of
    ''' sShortPortName, where "USB2SCI port COM" contains both tags, so callers that need plain USB
    ''' exclude "USB2SCI" explicitly.
    ''' </summary>
    Private Const cPC_PortUSB As String = "USB"
    Private Const cPC_PortSCI As String = "SCI"
    ''' <summary>
    ''' Arrays indexed by COM number run from 0 to 255, so only COM1 to COM255 are accepted.
    ''' Is_USB2COM terminates the application on any other number.
    ''' </summary>
    Private Const cMax_PortNumber As Integer = 255 'cMax_PortNumber
#End Region

#Region "Variables"
    Dim Port_LIST_Click1 As Integer = 0
    Dim Port_LIST_Click2 As Integer = 0

    Dim sLast_PortsConfig(cMax_PortNumber) As String
    Dim sLast_LCI_WIM_PortsConfig(cMax_PortNumber) As String

    ''' <summary>
    ''' Compact lists, starting at index 0, of the USB-tagged COM numbers in Port_LIST at the
    ''' unplugged and plugged snapshots. Both are filled by Send_Port_Numbers_to_Array and compared
    ''' by Get_USB_ELRELIO_WIM_PortNumber.
    ''' </summary>
    Dim USB_PortsIn_Disconnected_Mode(cMax_PortNumber) As Integer
    Dim USB_PortsIn_Connected_Mode(cMax_PortNumber) As Integer

    ''' <summary>
    ''' Compact list of the non-USB COM numbers from the latest snapshot; its length is kept in
    ''' Comm_Ports_Number.
    ''' </summary>
    Dim COMM_Ports(cMax_PortNumber) As Integer
    ''' <summary>
    ''' Indexed by COM number. A non-zero entry hides that port from ShowPorts and Show_A_Ports,
    ''' though not from ShowPortsNew.
    ''' </summary>
    Public COMM_PortsNotELRELIO_WIM(cMax_PortNumber) As Integer

    ''' <summary>
    ''' Indexed by COM number and written by Is_USB2COM with cPC_PortUSB or cPC_PortSCI. Entries
    ''' persist across enumerations, so a port that has vanished keeps its last tag.
    ''' </summary>
    Dim PC_PortUSB_or_SCI(cMax_PortNumber) As String
    ''' <summary>
    ''' Short display name per COM number, e.g. "USB port COM5" at index 5.
    ''' Get_USB_ELRELIO_WIM_PortNumber copies it into sShortPortName.
    ''' </summary>
    Public PC_PortName(cMax_PortNumber) As String
    Private Disconnect_Flag As Boolean
    Private toolTip1 As New ToolTip

    ''' <summary>
    ''' Message saved before manual mode replaces LbLMsg, so switching manual mode off can put it
    ''' back.
    ''' </summary>
    Dim LbLMsg_OLD_Text As String
    ''' <summary>
    ''' Port_LIST item counts at the unplugged and plugged snapshots, SCI ports included. Equal
    ''' counts mean no port appeared between the two clicks.
    ''' </summary>
    Dim ALL_Ports_In_Disconneted_Mode As Integer
    Dim ALL_Ports_In_Conneted_Mode As Integer
    ''' <summary>
    ''' Number of non-USB ports in the most recent snapshot. The same value is subtracted from both
    ''' totals, which assumes the SCI count did not change between the two clicks.
    ''' </summary>
    Dim Comm_Ports_Number As Integer
    ''' <summary>
    ''' Tick counter that drives the blinking in Timer1_Tick; it wraps back to 0 after passing
    ''' 10000.
    ''' </summary>
    Dim LbLMsg_counter As Long

    ''' <summary>
    ''' Values passed as Dis_Connect_mode: 0 for the unplugged snapshot and 1 for the plugged one.
    ''' </summary>
    Const Disconnect_mode = 0
    Public Const Connect_mode = 1

    Private Color10 As Drawing.Color = Drawing.Color.Red
    Private Color5 As Drawing.Color = Drawing.Color.Green
    Private Color_Discon1 As Drawing.Color = Drawing.Color.Red
    Private Color_Discon2 As Drawing.Color = Drawing.Color.Green
    Private Color_connect1 As Drawing.Color = Drawing.Color.OrangeRed
    Private Color_connect2 As Drawing.Color = Drawing.Color.Yellow

    Dim Start_CommPort_Test As Boolean = False
    ''' <summary>
    ''' Once the stored port has been reported missing, the message is not shown again, and the
    ''' not-responding dialog is skipped as well.
    ''' </summary>
    Dim Last_ELRELIO_WIM_port_Not_Exists As Boolean = False
    ''' <summary>
    ''' Ensures the two-ports dialog in Get_Port_NumberFromFile runs at most once.
    ''' </summary>
    Dim Two_Selected_Ports_Flag As Boolean = False
    ''' <summary>
    ''' Ends the polling loop in Get_Port_NumberFromFile. It is set by the second click in
    ''' UserAction and while returning a manual choice.
    ''' </summary>
    Friend User_clicked_When_Connect_Flag As Boolean = False

    ''' <summary>
    ''' Both flags must be true for the two-ports dialog. USB_Selected_Port is set by UserAction
    ''' when auto-detection returns a positive port.
    ''' </summary>
    Private COMM_detected_Flag As Boolean = False
    Private USB_detected_Flag As Boolean = False
    Private USB_Selected_Port As Integer
    Private COMM_Selected_Port As Integer

    Private mFirstELRELIO_WIM_response(cMax_PortNumber) As String
    Private CommPort_is_Open(cMax_PortNumber) As Boolean

    ''' <summary>
    ''' Set by btnStart___Click. The polling loop then returns ManualSelectedPort, which
    ''' Port_LIST_SelectedValueChanged parsed from the chosen entry.
    ''' </summary>
    Public ManualSelectedPort_flag As Boolean
    Private ManualSelectedPort As Integer


#End Region

    ''' <summary>
    ''' Selector values for ManualPortSelection. 1 shows the "cannot detect automatically" text and
    ''' locks the check box; 2 shows the selection instructions.
    ''' </summary>
    Const Selector_Board_canot_detect_automatically = 1
    Const Selector_User_detects_manually = 2

    ''' <summary>
    ''' Becomes 2 once the user picks a rate from the baud-rate menu; Save_LastPort_Config then
    ''' reads the rate back from the menu.
    ''' </summary>
    Public Flag_Baudrate_Auto As Integer

    ''' <summary>
    ''' Clears Port_LIST and calls the class enumerator for one hardware class number with fresh
    ''' string builders. The result is compared but not kept, so the lasting effect is the emptied
    ''' list.
    ''' </summary>
    Public Sub GetPorts2() 'GetPorts

        Dim Disconnect_Flag As Boolean = False

        Dim HrdwClass As UInt32 = Convert.ToUInt32(0) ' hardware class number
        Port_LIST.Items.Clear()

        Dim ClassGUID As New System.Text.StringBuilder
        Dim ClassDesc As New System.Text.StringBuilder

        HrdwClass = Convert.ToUInt32(23)  'COMM ports

        Dim Result As Int32 = DevClasses.ClassInfo.EnumerateClasses(HrdwClass, _
                                                                    ClassGUID, _
                                                                    ClassDesc, _
                                                                    Disconnect_Flag)

        If Result = 37 Then
        End If

    End Sub

    ''' <summary>
    ''' Load order matters. InitSelect_port ticks the manual box while Flag_Load_Form_Done is still
    ''' false, so the CheckedChanged handler does nothing. ShowPorts(1) then fills the list and ends
    ''' the application if it is empty, and Read_Fast_start_param restores the fast-start box. Only
    ''' after the flag is raised is ManualPortSelection(2) applied explicitly.
    ''' </summary>
    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load


#Region "Init form"
        toolTip1.AutoPopDelay = 5000
        toolTip1.InitialDelay = 100
        toolTip1.ReshowDelay = 50
        Me.Top = 0

        Call InitSelect_port()
        Call ShowPorts(1)  'procedure to display all the COMM ports.
        Call Read_Fast_start_param()

        Me.Flag_Load_Form_Done = True

        Call ManualPortSelection(2)


        ChkFast_Start_Selected_Port.Text = PS_ChkFast_Start_Selected_Port_Text
        If ChkFast_Start_Selected_Port.Checked Then
            toolTip1.SetToolTip(ChkFast_Start_Selected_Port, sTTFast_start_param)
        Else
            toolTip1.SetToolTip(ChkFast_Start_Selected_Port, "")
        End If

        ' Measured before Do_Auto_MeHeight resizes the form, so it reflects the designer layout.
        ' Example: Height 400, list Top 80 and list Height 200 give 120.
        me_DownPartHeight = Me.Height - Port_LIST.Top - Port_LIST.Height

        scrW = System.Windows.Forms.Screen.PrimaryScreen.WorkingArea.Width
        scrH = System.Windows.Forms.Screen.PrimaryScreen.WorkingArea.Height

        Call Do_Auto_MeHeight()
#End Region

    End Sub

    ''' <summary>
    ''' Makes LbLMsg and btnUserAction blink. Ticks 10, 20 and so on turn them green with a regular
    ''' font; ticks 5, 15 and so on turn them red and italic; other ticks change nothing.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick

        LbLMsg_counter += 1
        If LbLMsg_counter > 10000 Then LbLMsg_counter = 0

        Dim previousFont As Drawing.Font = btnUserAction.Font
        If LbLMsg_counter Mod 10 = 0 Then

            LbLMsg.ForeColor = Color.Green
            btnUserAction.Font = New Drawing.Font("Microsoft Sans Serif", 12, FontStyle.Regular, GraphicsUnit.Point, CType(204, Byte))
            btnUserAction.ForeColor = Color.Green


        ElseIf LbLMsg_counter Mod 5 = 0 Then

            LbLMsg.ForeColor = Color.Red
            btnUserAction.Font = New Drawing.Font("Microsoft Sans Serif", 12, FontStyle.Italic, GraphicsUnit.Point, CType(204, Byte))
            btnUserAction.ForeColor = Color.OrangeRed



        Else


        End If
        ' The button's font, its own since the designer set it, is released once replaced.
        If btnUserAction.Font IsNot previousFont Then previousFont.Dispose()

    End Sub


#Region "Subroutines"

    ''' <summary>
    ''' Puts the form in its initial automatic layout: the instruction label replaces Port_LIST and
    ''' the button asks for the unplugged click. Each Lf/Cr pair adds a line break in the label.
    ''' Ticking the manual box here is applied later by Form1_Load, so the form opens in manual
    ''' mode.
    ''' </summary>
    Private Sub InitSelect_port()
        LbLMsg.Text = DisconnectTheUSBcable & "."
        btnUserAction.Text = cClick_when_Disconnected
        ' Saving the unplugged prompt here is what brings it back when the user later unticks
        ' manual selection.
        LbLMsg_OLD_Text = LbLMsg.Text
        LbLRelama.Visible = True
        LbLRelama.Text = sAutoPortSelection & ControlChars.Lf & ControlChars.Cr & ControlChars.Lf & ControlChars.Cr & ControlChars.Lf & ControlChars.Cr & sOnly4USBconnection
        Port_LIST.Visible = Not (LbLRelama.Visible)
        chkManualPortSelection.CheckState = CheckState.Checked
    End Sub

    ''' <summary>
    ''' Splits the current Port_LIST by the tag Is_USB2COM stored for each COM number. USB ports go
    ''' to the plugged or unplugged array according to the mode, and all others go to COM_Ports.
    ''' Example: unplugged list COM1 (SCI) and COM3 (USB) gives ALL_Ports_In_Disconneted_Mode 2,
    ''' USB_PortsIn_Disconnected_Mode(0) 3, COMM_Ports(0) 1 and Comm_Ports_Number 1.
    ''' </summary>
    Private Sub Send_Port_Numbers_to_Array(ByVal Dis_Con_nect_Mode As Integer)
        Dim iPort As Integer
        Dim iPortNumber As Integer
        Dim sPortName As String
        Dim Ind_USB As Integer = 0
        Dim Ind_COMM As Integer = 0


        ' Totals include SCI ports. Get_USB_ELRELIO_WIM_PortNumber subtracts Comm_Ports_Number to get
        ' the USB count.
        If Dis_Con_nect_Mode = Connect_mode Then
            ALL_Ports_In_Conneted_Mode = Port_LIST.Items.Count
        Else
            ALL_Ports_In_Disconneted_Mode = Port_LIST.Items.Count
        End If

        For iPort = 0 To Port_LIST.Items.Count - 1
            sPortName = Convert.ToString(Port_LIST.Items(iPort))
            ' Entries that do not parse return -1 and are skipped, so the indices count only valid
            ' ports.
            iPortNumber = GetPortNumber_From_Name(sPortName)
            If iPortNumber >= 1 And iPortNumber <= cMax_PortNumber Then
                If PC_PortUSB_or_SCI(iPortNumber) = cPC_PortUSB Then
                    If Dis_Con_nect_Mode = Connect_mode Then
                        USB_PortsIn_Connected_Mode(Ind_USB) = iPortNumber
                    Else
                        USB_PortsIn_Disconnected_Mode(Ind_USB) = iPortNumber
                    End If
                    Ind_USB += 1
                Else
                    COMM_Ports(Ind_COMM) = iPortNumber
                    Ind_COMM += 1
                End If
            Else
                'Impossible !!!
            End If
        Next
        Comm_Ports_Number = Ind_COMM
    End Sub

    ''' <summary>
    ''' Returns the first USB port present in the plugged snapshot but not in the unplugged one, and
    ''' only if Is_ELRELIO_Port accepts it; otherwise returns -1 with a message in LbLMsg. Example:
    ''' unplugged USB {3}, plugged USB {3, 7}, one SCI port: totals 2 and 3, so i runs over 0 and 1,
    ''' port 3 matches and port 7 is chosen.
    ''' </summary>
    Public Function Get_USB_ELRELIO_WIM_PortNumber() As Integer
        Dim i As Integer, j As Integer
        Dim iUSB_port_in_Con, iUSB_port_in_DisCon As Integer
        Dim iNoMore_USB_Ports As Integer
        Dim Flag_Port_Not_Found As Boolean = False
        Dim USB_LCICWIM_Selected_Port As Integer
        Dim sMsg As String

        ' With equal totals nothing was added, so the call returns -1 without touching LbLMsg.
        If ALL_Ports_In_Conneted_Mode = ALL_Ports_In_Disconneted_Mode Then
            Return -1
        End If

        ' USB count in the unplugged snapshot, i.e. its total minus the non-USB ports.
        iNoMore_USB_Ports = ALL_Ports_In_Disconneted_Mode - Comm_Ports_Number
        USB_LCICWIM_Selected_Port = -1

        For i = 0 To ALL_Ports_In_Conneted_Mode - Comm_Ports_Number - 1
            Flag_Port_Not_Found = False
            For j = 0 To iNoMore_USB_Ports - 1
                iUSB_port_in_Con = USB_PortsIn_Connected_Mode(i)
                iUSB_port_in_DisCon = USB_PortsIn_Disconnected_Mode(j)

                If (USB_PortsIn_Connected_Mode(i) = USB_PortsIn_Disconnected_Mode(j)) Then
                    Flag_Port_Not_Found = True
                    Exit For
                End If
            Next j

            If Flag_Port_Not_Found = False Then
                ' j reaches iNoMore_USB_Ports only when the inner loop ran to the end without a
                ' match.
                If j = iNoMore_USB_Ports Then
                    USB_LCICWIM_Selected_Port = USB_PortsIn_Connected_Mode(i)
                    ' The global short name is set before probing, so it names the candidate even
                    ' if the probe fails.
                    sShortPortName = PC_PortName(USB_LCICWIM_Selected_Port)

                    If Is_ELRELIO_Port(USB_LCICWIM_Selected_Port) Then
                        sMsg = cELRELIO_WIM_boardDetectedInPort
                        ' "XXXXX" in the message text is the placeholder for the port number.
                        sMsg = sMsg.Replace("XXXXX", " " & CStr(USB_LCICWIM_Selected_Port))
                        Me.LbLMsg.Text = sMsg
                        Me.LbLMsg.BringToFront()

                        Return (USB_LCICWIM_Selected_Port)
                    Else
                        sMsg = cCardWasDetected_in_port
                        sMsg = sMsg.Replace("XXXXX", CStr(USB_LCICWIM_Selected_Port))
                        Me.LbLMsg.Text = sMsg & ", " & ControlChars.Lf & ControlChars.Cr & cButThePortDoesNotResponse_AsELRELIO_WIM
                        Me.LbLMsg.BringToFront()
                        Return (-1)
                    End If

                End If
            End If
        Next

        ' Reached when every plugged USB port was already present, e.g. only a non-USB port
        ' appeared.
        Me.LbLMsg.Text = cNoUSBportDetectedPls

        Return -1
    End Function

    ''' <summary>
    ''' Takes the digits between "(COM" and the next ")". The first successful parse also sets the
    ''' global sShortPortName once, through GetPortName, which resets iBaudRateCur as a side effect.
    ''' Any parsing exception gives -1.
    ''' </summary>
    Public Function GetPortNumber_From_Name(ByVal PortName As String) As Integer
        'This fuction for PortNames=   'COMMUNICATIONS PORT(COM1), COMMUNICATIONS PORT (COM1), CommunicationS PORT (COM1),
        'Its form:   Port_name + "(C0M#" + Port_Number + ")" with any spaces
        'COMMUNICATIONS PORT (COM1)
        Dim iPort_Number As Integer
        Try
            ' Example "Communications Port (COM12)": "(COM" starts at 20, so the digits start at
            ' 24; ")" is at 26, giving length 2 and port 12.
            Dim iPortNumber_Index0 As Integer = PortName.IndexOf("(COM") + 4
            Dim iPortNumber_Length As Integer = PortName.IndexOf(")", iPortNumber_Index0) - iPortNumber_Index0
            If iPortNumber_Length > 0 Then
                iPort_Number = Convert.ToInt32(PortName.Substring(iPortNumber_Index0, iPortNumber_Length))
                If sShortPortName_defined_Flag = False Then
                    sShortPortName = GetPortName(PortName)
                    ' Format "0" writes plain digits, e.g. "USB port COM" plus 5 gives "USB port
                    ' COM5".
                    sShortPortName &= iPort_Number.ToString("0")
                    sShortPortName_defined_Flag = True
                End If
                Return iPort_Number
            Else
                Return -1
            End If
        Catch ex As Exception
            Return -1
        End Try

    End Function

    ''' <summary>
    ''' Returns the board's port. It first tries the stored file, whose layout is a header line, the
    ''' full port name, "EndLastPortsNumberConfig", then "RS485StartBaudrate:&lt;rate&gt;". Any
    ''' mismatch deletes the file and restarts the loop; the loop then finds no file and falls
    ''' through to interactive selection. That part shows F_SEL_PRT and polls until a click, Start
    ''' or fast-start click supplies the port.
    ''' </summary>
    Public Function Get_Port_NumberFromFile() As Integer

        Dim iPortNumber As Integer
        Dim sPortName As String
        Dim iDataFile As Integer
        Dim sLine1 As String, sLine2 As String, sLineEnd As String
        Dim iBaudrate_fromFile As Integer
        Dim BaudrateStr As String
        Dim Port_in_System_Num As Integer

        Dim i As Integer
        Dim j As Integer = 1
        Dim iIndex As Integer
        Dim Flag_find_Last_Port As Boolean


        ' Each Continue Do re-checks File.Exists, so after a deletion the loop leaves by Exit Do.
        ' Only the "No" answer in the not-responding dialog repeats with the file still present.
        Do
            'Check if the last port config file exists.

            If System.IO.File.Exists(LastPortConfig_file) = True Then
                Try

                    j = 1
                    ' Refreshes Port_LIST so the stored port is searched among the devices present
                    ' now; an empty list in mode 1 ends the application.
                    Call ShowPorts(1)  'procedure to display all the COMM ports.

                    sShortPortNameLeftPart = sShortPortNameLeftPart

                    ' FreeFile supplies an unused file number for the VB file functions FileOpen,
                    ' LineInput and FileClose.
                    iDataFile = FreeFile()
                    FileOpen(iDataFile, LastPortConfig_file, OpenMode.Input)

                    i = 0
                    Flag_find_Last_Port = False

                    sLine1 = LineInput(iDataFile)
                    If sLine1 <> "LastPortsConfigELRELIO-WIM" Then
                        FileClose(iDataFile)
                        System.IO.File.Delete(LastPortConfig_file)
                        Continue Do
                    Else
                        sLine1 = LineInput(iDataFile)
                        sLine2 = LineInput(iDataFile)
                        If sLine2 <> "EndLastPortsNumberConfig" Then
                            FileClose(iDataFile)
                            System.IO.File.Delete(LastPortConfig_file)
                            Continue Do
                        Else
                            sLineEnd = LineInput(iDataFile)

                            'Setup baudrate.
                            BaudrateStr = sLineEnd
                            ' Example "RS485StartBaudrate:19200": the colon is at 18, so "19200"
                            ' ticks that menu item and sets iBaudRateCur before the key itself is
                            ' checked.
                            Dim iPos0 As Integer = BaudrateStr.IndexOf(":")
                            If iPos0 >= 0 Then
                                BaudrateStr = BaudrateStr.Substring(iPos0 + 1)
                                If IsNumeric2(BaudrateStr) Then
                                    iBaudrate_fromFile = Convert.ToInt32(BaudrateStr)
                                    Call Check_menu_Baudrate0(iBaudrate_fromFile)
                                End If
                            End If


                            If sLineEnd.IndexOf("RS485StartBaudrate:") < 0 Then
                                FileClose(iDataFile)
                                System.IO.File.Delete(LastPortConfig_file)
                                Continue Do
                            Else 'Read:  RS485StartBaudrate:BaudRate
                                FileClose(iDataFile)

                                'CHeck if selected Last Port exists.

                                If chkRememberPort.CheckState = CheckState.Checked Then
                                    iPortNumber = GetPortNumber_From_Name(sLine1)

                                    Return iPortNumber
                                End If

                                ' The stored name is not matched directly; the port searched for
                                ' is the one held in m_ELRELIOPort.
                                Port_in_System_Num = m_ELRELIOPort

                                ' -1 in m_ELRELIOPort means no port is known, so the stored file is
                                ' dropped.
                                If Port_in_System_Num = -1 Then
                                    System.IO.File.Delete(LastPortConfig_file)
                                    Continue Do
                                End If

                                ' On a match it sets gSelectedPort, m_ELRELIOPort, sShortPortName
                                ' and Flag_find_Last_Port; the first match ends the scan.
                                For i = 0 To Port_LIST.Items.Count - 1
                                    sPortName = Convert.ToString(Port_LIST.Items(i))
                                    iIndex = GetPortNumber_From_Name(sPortName)
                                    If iIndex = Port_in_System_Num Then
                                        j = Port_in_System_Num
                                        sShortPortName = GetPortName(sPortName)
                                        sShortPortName &= CStr(j)
                                        gSelectedPort = j
                                        Flag_find_Last_Port = True
                                        m_ELRELIOPort = j

                                        ' A plain USB port gets 921600 and the file is rewritten.
                                        ' USB2SCI names contain "SCI" as well, so they skip this
                                        ' branch and reach the SCI rate handling below.
                                        If sShortPortName.IndexOf(cPC_PortUSB) >= 0 Then

                                            If sShortPortName.IndexOf("USB2SCI") < 0 Then
                                                iBaudRateCur = 921600
                                                F_SEL_PRT.Save_LastPort_Config(iIndex)

                                                Exit For
                                            End If
                                        End If

                                        ' The rate is read from the fourth line and capped at
                                        ' 9600, e.g. 19200 becomes 9600 and 4800 stays 4800. A
                                        ' missing colon or a non-numeric rate gives 9600.
                                        If sShortPortName.IndexOf(cPC_PortSCI) >= 0 Then
                                            Try
                                                If iPos0 > 0 Then
                                                    iBaudRateCur = Convert.ToInt32(sLineEnd.Substring(iPos0 + 1))
                                                    If iBaudRateCur > 9600 Then iBaudRateCur = 9600
                                                Else
                                                    iBaudRateCur = 9600
                                                End If
                                            Catch ex As Exception
                                                iBaudRateCur = 9600
                                            End Try
                                        End If

                                        Exit For
                                    End If
                                Next
                                FileClose(iDataFile)

                            End If
                        End If
                    End If

                Catch EEEE As Exception
                    FileClose(iDataFile)
                    ' A file shorter than four lines makes LineInput raise this error, which is
                    ' matched by its type (its message is in the system's language). The file is
                    ' deleted and the loop re-checks. Any other error goes to DoStop.
                    If TypeOf EEEE Is EndOfStreamException Then

                        iBaudRateCur = iBaudRateCur
                        sShortPortName_defined_Flag = False
                        DeleteFile(LastPortConfig_file)
                        Continue Do
                    Else
                        DoStop()
                    End If
                End Try
            Else
                Exit Do
            End If

            ' A stored port found in the list is probed. If it responds, its number is returned.
            ' If not, names containing "Communications Port" get a Yes/No/Cancel dialog: Yes drops
            ' to interactive selection, No retries the whole check, and anything else closes the
            ' form and ends the process.
            If Flag_find_Last_Port = True Then 'This port was opened at last operation

                If Is_ELRELIO_Port(j) = True Then
                    Me.LbLMsg.Text = ""
                    Return j
                Else
                    If Last_ELRELIO_WIM_port_Not_Exists = False Then
                        ' sPortName here is the Port_LIST entry matched during the scan.
                        If sPortName.IndexOf("Communications Port") < 0 Then
                        Else
                            Select Case ShowsPortExistsButNotResponds(j)
                                Case DialogResult.Yes

                                    User_clicked_When_Connect_Flag = False
                                    ManualSelectedPort_flag = False
                                    Exit Do
                                Case DialogResult.No
                                    'Continue Loop. User wants switch on the board- Do Retry .
                                    Continue Do
                                Case Else
                                    Me.Close()
                                    End
                            End Select
                        End If
                    End If
                End If
            Else

                ' The stored port is absent: the number from line two is reported once, the rate
                ' is set to 9600 and interactive selection follows.
                If Last_ELRELIO_WIM_port_Not_Exists = False Then

                    j = GetPortNumber_From_Name(sLine1)

                    Dim sMsg2 As String = LastPortNotExists
                    sMsg2 = sMsg2.Replace("XXXXX", CStr(j))

                    System.Windows.Forms.MessageBox.Show(sMsg2, cAttention, MessageBoxButtons.OK, MessageBoxIcon.Error)

                    Last_ELRELIO_WIM_port_Not_Exists = True

                    iBaudRateCur = 9600

                End If
            End If

            ' Without a Continue Do the stored-file check runs once.
            Exit Do
        Loop

        ' Reset so the wait loop further down only ends on a new, positive choice.
        gSelectedPort = -1

        F_SEL_PRT.Show()
        ' j now holds a tick-count timestamp for the once-per-second rescan.
        j = GetTickCount()
        Dim k As Integer = 0

        Port_LIST.SelectedIndex = -1

        ' DoEvents keeps the form responsive while waiting. The loop ends when UserAction's
        ' plugged click sets User_clicked_When_Connect_Flag, or returns when Start or a fast-start
        ' click sets ManualSelectedPort_flag.
        While User_clicked_When_Connect_Flag = False
            Dim iCurInd As Integer = Port_LIST.SelectedIndex

            Delay(2)
            System.Windows.Forms.Application.DoEvents()

            If ManualSelectedPort_flag = True Then
                User_clicked_When_Connect_Flag = True
                Return ManualSelectedPort
            End If

            ' With nothing selected the port list is rescanned every second. With a selection it
            ' is rescanned only every sixth second, and a changed list disables Start, because
            ' rebuilding Port_LIST clears the selection.
            If (GetTickCount() - j) > 1000 Then

                j = GetTickCount()

                If iCurInd < 0 Then
                    Call Show_A_Ports(Connect_mode)
                    If Flag_Port_List_Changed Then
                        Call ShowPorts(1)  'procedure to display all the COMM ports.
                        Call Do_Auto_MeHeight()
                    End If
                Else
                    k += 1
                    If k > 5 Then
                        k = 0
                        Call Show_A_Ports(Connect_mode)
                        If Flag_Port_List_Changed Then
                            btnStart.Enabled = False
                            Call ShowPorts(1)  'procedure to display all the COMM ports.
                            Call Do_Auto_MeHeight()
                        End If
                    End If
                End If
            End If

        End While

        If ManualSelectedPort_flag = True Then
            Return ManualSelectedPort
        End If

        ' After the plugged click gSelectedPort may be -1 (nothing detected) or unchanged (manual
        ' mode forced). DoEvents keeps spinning until btnStart___Click or UserAction stores a
        ' positive port.
        Do While gSelectedPort <= 0
            System.Windows.Forms.Application.DoEvents()
        Loop


        ' The board was found on both a COM port and a USB port. The user picks one, and each
        ' inner loop repeats its warning until only the chosen port responds. The choice is then
        ' saved.
        If COMM_detected_Flag And USB_detected_Flag Then
            If Two_Selected_Ports_Flag = False Then
                Dim result As DialogResult = MessageBox.Show("Board connected with 2 ports simultaneously:" & ControlChars.Cr & "Please, Select only one port: Communication Port (COM" & COMM_Selected_Port & ") or USB Serial Port (COM" & USB_Selected_Port & ")" & ControlChars.Cr & "and disconnect the other one 'Yes' - COMM, 'No' - USB ", cAttention, MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button2)
                If result = DialogResult.Yes Then 'Choose COMM port
                    gSelectedPort = COMM_Selected_Port
                    Do
                        If Is_ELRELIO_Port(USB_Selected_Port) Then
                            System.Windows.Forms.MessageBox.Show("You selected Communication Port (COM" & COMM_Selected_Port & ").But USB Serial Port (COM" & USB_Selected_Port & ") is still connected.", cAttention, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Else
                            If Is_ELRELIO_Port(COMM_Selected_Port) Then
                                Exit Do
                            Else
                                System.Windows.Forms.MessageBox.Show("Your board is not connected." & ControlChars.Cr & " But you selected Communication Port (COM" & COMM_Selected_Port & ").Please, Connect this port.", cAttention, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                            End If
                        End If

                    Loop
                Else
                    gSelectedPort = USB_Selected_Port
                    Do
                        If Is_ELRELIO_Port(COMM_Selected_Port) Then
                            System.Windows.Forms.MessageBox.Show("You selected USB serial Port (COM" & USB_Selected_Port & ").But Communication Port (COM" & COMM_Selected_Port & ") is still connected.", cAttention, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Else
                            If Is_ELRELIO_Port(USB_Selected_Port) Then
                                Exit Do
                            Else
                                System.Windows.Forms.MessageBox.Show("Your board is not connected." & ControlChars.Cr & " But you selected USB Serial Port (COM" & USB_Selected_Port & ").Please, Connect this port.", cAttention, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                            End If
                        End If

                    Loop
                End If
                Me.Refresh()
                Call Save_LastPort_Config(gSelectedPort)
                Two_Selected_Ports_Flag = True
            End If
        End If


        iPortNumber = gSelectedPort
        Return iPortNumber
    End Function

    ''' <summary>
    ''' Writes the four-line layout that Get_Port_NumberFromFile expects, unless remember-port is
    ''' unticked. If PortNumber is not in Port_LIST the name line is missing, so a later read finds
    ''' "RS485..." as its third line and deletes the file.
    ''' </summary>
    Public Sub Save_LastPort_Config(ByVal PortNumber As Integer)
        Dim iPortNumber As Integer
        Dim sPortName As String
        Dim i As Integer
        Dim iDataFile As Integer

        iDataFile = FreeFile()
        If chkRememberPort.CheckState = CheckState.Unchecked Then
            Exit Sub
        End If

        FileClose(iDataFile)
        ' Relative path, so it resolves against the parent of the current directory.
        FileOpen(iDataFile, "..\LastPortConfigBAT.txt", OpenMode.Output)

        PrintLine(iDataFile, "LastPortsConfigELRELIO-WIM")
        For i = 0 To Port_LIST.Items.Count - 1
            sPortName = Convert.ToString(Port_LIST.Items(i))
            iPortNumber = GetPortNumber_From_Name(sPortName)
            If iPortNumber = PortNumber Then
                PrintLine(iDataFile, sPortName)
                Exit For
            End If
        Next

        If Me.Flag_Baudrate_Auto = 2 Then
            iBaudRateCur = Get_new_Boudrate_by_menu()
        End If

        ' Both branches below therefore write 9600, and iBaudRateCur is 9600 after the call.
        iBaudRateCur = 9600

        PrintLine(iDataFile, "EndLastPortsNumberConfig")
        If sShortPortName.IndexOf(cPC_PortSCI) >= 0 Then
            PrintLine(iDataFile, "RS485StartBaudrate:" & iBaudRateCur)
        Else
            PrintLine(iDataFile, "RS485StartBaudrate:" & 9600)
        End If
        FileClose(iDataFile)

    End Sub

    ''' <summary>
    ''' Switches between manual and automatic layouts. btnStart is moved onto btnUserAction's spot
    ''' and only one of the two is visible. Manual mode shows Port_LIST with instructions that
    ''' depend on the selector and on fast start; automatic mode restores the saved message and the
    ''' instruction label. Start stays disabled until an entry is selected.
    ''' </summary>
    Private Sub ManualPortSelection(ByVal Selector As Integer)

        If Not Flag_Load_Form_Done Then Exit Sub

        btnStart.Left = btnUserAction.Left
        btnStart.Top = btnUserAction.Top

        If chkManualPortSelection.CheckState = CheckState.Checked Then
            btnUserAction.Visible = False
            LbLMsg_OLD_Text = LbLMsg.Text
            ChkFast_Start_Selected_Port.Visible = True
            If Selector = Selector_User_detects_manually Then
                If ChkFast_Start_Selected_Port.Checked Then
                    LbLMsg.Text = csSelect_Port_byClicking
                Else
                    LbLMsg.Text = csSelect_Port_and_Click_Start
                End If

            Else
                LbLMsg.Text = cBoardCntBeDetectedAuto_ly1 & ControlChars.Lf & ControlChars.Cr & cBoardCntBeDetectedAuto_ly2
                ' Auto-detection has just failed, so the user cannot switch back to automatic
                ' mode.
                chkManualPortSelection.Enabled = False
            End If

            toolTip1.SetToolTip(chkManualPortSelection, sTT_Auto_PortSelection)
            LbLRelama.Visible = False
            Port_LIST.Visible = Not (LbLRelama.Visible)
        Else
            btnUserAction.Visible = True
            ChkFast_Start_Selected_Port.Visible = False
            LbLMsg.Text = LbLMsg_OLD_Text
            LbLRelama.Visible = True
            Port_LIST.Visible = Not (LbLRelama.Visible)
            toolTip1.SetToolTip(chkManualPortSelection, sTT_Manual_PortSelection)
        End If

        btnStart.Visible = Not (btnUserAction.Visible)

        btnStart.Enabled = False

    End Sub

    ''' <summary>
    ''' Parses the chosen entry into ManualSelectedPort and the short name; GetPortName also resets
    ''' iBaudRateCur by name kind. Start is enabled only when fast start is off, because fast start
    ''' commits on the click itself.
    ''' </summary>
    Private Sub Port_LIST_SelectedValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Port_LIST.SelectedValueChanged
        Dim ind As Integer, sPortName As String

        ind = Port_LIST.SelectedIndex
        If ind < 0 Then Exit Sub
        sPortName = Port_LIST.Items(ind).ToString
        ManualSelectedPort = GetPortNumber_From_Name(sPortName)
        sShortPortName = GetPortName(sPortName)
        sShortPortName &= ManualSelectedPort.ToString("0")
        btnStart.Enabled = Not (ChkFast_Start_Selected_Port.Checked)
        If btnStart.Enabled Then btnStart.Focus()  'Setfocus

        toolTip1.SetToolTip(Port_LIST, sPortName)
    End Sub

    Private Sub btnStart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStart.Click
        Call btnStart___Click()
    End Sub

    ''' <summary>
    ''' The button text drives a two-step sequence. First click: take the unplugged snapshot (mode 0
    ''' tolerates an empty list) and ask the user to plug in. Second click: take the plugged
    ''' snapshot, release the polling loop, then either force manual mode when the totals are equal,
    ''' e.g. 3 and 3, or run the diff.
    ''' </summary>
    Private Sub UserAction()
        Dim iBoardPortNumber As Integer

        If btnUserAction.Text = cClick_when_Disconnected Then
            Call ShowPorts(Dis_Connect_mode:=0)  'procedure to display all the COMM ports.
            btnUserAction.BackColor = System.Drawing.SystemColors.ControlLight
            LbLMsg.Text = cPleaseConnect_card
            LbLMsg.BringToFront()
            btnUserAction.Text = cClickWhenConnected

            iBoardPortNumber = -19
        Else
            Call ShowPorts(Dis_Connect_mode:=1)  'procedure to display all the COMM ports.

            btnUserAction.BackColor = System.Drawing.SystemColors.ControlDark
            User_clicked_When_Connect_Flag = True

            If ALL_Ports_In_Disconneted_Mode = ALL_Ports_In_Conneted_Mode Then 'User Error
                chkManualPortSelection.CheckState = CheckState.Checked
                ManualPortSelection(Selector_Board_canot_detect_automatically)
            Else
                iBoardPortNumber = Get_USB_ELRELIO_WIM_PortNumber()
                gSelectedPort = iBoardPortNumber
                ' Only a positive result is recorded as the detected USB port; -1 leaves the flags
                ' unchanged.
                If gSelectedPort > 0 Then
                    USB_Selected_Port = gSelectedPort
                    USB_detected_Flag = True
                End If

            End If
        End If

    End Sub

    Private Sub btnUserAction_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUserAction.Click
        Call UserAction()
    End Sub

    Private Sub chkManualPortSelection_CheckedChanged(ByVal sender As System.Object, _
                                                      ByVal e As System.EventArgs) Handles chkManualPortSelection.CheckedChanged

        ManualPortSelection(Selector_User_detects_manually)
    End Sub

    Private Sub frmInitELRELIOPort_Closed(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Closed
        ' MasterForm_Flag decides whether closing this form shuts the whole application down.
        If MasterForm_Flag = False Then Call Do_End_Application()
    End Sub

#End Region

#Region "Support Subs, functions and types"
    ''' <summary>
    ''' Maps a full device name to a short-name prefix and sets iBaudRateCur as a side effect. The
    ''' two adapter names come first and give "USB2SCI port COM" at 9600. A name whose first three
    ''' characters are "USB" gives "USB port COM" at 921600, e.g. "USB Serial Port (COM5)". Anything
    ''' else, e.g. "Communications Port (COM1)", gives "SCI port COM" at 9600.
    ''' </summary>
    Private Function GetPortName(ByVal PortName_p As String) As String

        Try
            'SCI port detection case
            Dim sUSB2SCI_Name As String = "ADAM-4561/4562 USB TO serial Comm Port (COM"

            If PortName_p.IndexOf(sUSB2SCI_Name) >= 0 Then

                iBaudRateCur = 9600
                Return "USB2SCI port COM"
            End If

            sUSB2SCI_Name = "USB-SERIAL CH340 (COM"
            If PortName_p.IndexOf(sUSB2SCI_Name) >= 0 Then

                iBaudRateCur = 9600
                Return "USB2SCI port COM"
            End If

            'USB port detection case
            If PortName_p.Substring(0, 3) = cPC_PortUSB Then
                iBaudRateCur = 921600
                Return "USB port COM"
            Else
                iBaudRateCur = 9600
                Return "SCI port COM"
            End If


        Catch ex As Exception
            DoStop()
        End Try
    End Function

    ''' <summary>
    ''' Returns False for names matching the excluded device patterns or lacking "(COM". An
    ''' out-of-range port number is logged, reported and ends the process. Otherwise the first
    ''' matching pattern sets the port's tag and short name, and the result is True.
    ''' </summary>
    Private Function Is_USB2COM(ByVal DevMan_PortName As String) As Boolean
        Dim index As Integer
        Dim iPort_number As Integer

        iPort_number = 1

        index = DevMan_PortName.IndexOf("Ericsson H5321gw for TOSHIBA Mobile Broadband Device Management")
        If index >= 0 Then
            Is_USB2COM = False 'This is A phone
            Exit Function
        End If

        index = DevMan_PortName.IndexOf("Ericsson H5321gw for TOSHIBA Mobile Broadband GPS Port")
        If index >= 0 Then
            Is_USB2COM = False 'This is A phone
            Exit Function
        End If
        index = DevMan_PortName.IndexOf("MSP Debug Interface")
        If index >= 0 Then
            Is_USB2COM = False 'This is TI MSP board
            Exit Function
        End If

        index = DevMan_PortName.IndexOf("MSP Application UARTkkk")
        If index >= 0 Then
            Is_USB2COM = False 'This is TI MSP board
            Exit Function
        End If

        index = DevMan_PortName.IndexOf("BT Port")
        If index >= 0 Then
            Is_USB2COM = False ' This is a mobile phone port
            Exit Function
        End If

        index = DevMan_PortName.IndexOf("HUAWEI Mobile Connect")
        If index >= 0 Then
            Is_USB2COM = False ' This is a mobile phone port
            Exit Function
        End If

        index = DevMan_PortName.IndexOf("Nokia")
        If index >= 0 Then
            Is_USB2COM = False ' This is a mobile phone port
            Exit Function
        End If


        index = DevMan_PortName.IndexOf("ECP Printer Port")
        If index >= 0 Then
            Is_USB2COM = False 'This is a printer port
            Exit Function
        End If

        ' Any name containing "LPT" is rejected, wherever the text occurs.
        index = DevMan_PortName.IndexOf("LPT")
        If index >= 0 Then
            Is_USB2COM = False 'This is a printer port
            Exit Function
        End If


        index = DevMan_PortName.IndexOf("Bluetooth")
        If index >= 0 Then
            Is_USB2COM = False 'This is a Bluetooth port
            Exit Function
        End If

        index = DevMan_PortName.IndexOf("(COM")
        If index < 0 Then
            Is_USB2COM = False
            Exit Function
        Else

            ' Parsing here can also set the global sShortPortName on its first success.
            iPort_number = GetPortNumber_From_Name(DevMan_PortName)
            If iPort_number < 1 Or iPort_number > cMax_PortNumber Then
                Call Add_to_LogFile("Unexpected Port Name: " & DevMan_PortName)
                System.Windows.Forms.MessageBox.Show("Unexpected Port Name: " & DevMan_PortName & ControlChars.Lf & ControlChars.Cr & _
                        "Sorry, application will terminate. " & ControlChars.Lf & ControlChars.Cr & _
                        "Please, send to support@vendor.example, service@vendor.example  the file " & _
                        ApplDir & "\" & sFileNameUserActionsLog, _
                                    cAttention, MessageBoxButtons.OK)
                End
            End If

            'USB to COM port
            index = DevMan_PortName.IndexOf("USB TO serial Comm Port")
            ' The first matching name pattern decides the kind. USB_PortsIn arrays and
            ' Get_USB_ELRELIO_WIM_PortNumber only consider ports marked cPC_PortUSB.
            If index >= 0 Then
                'False positive for ARD-USB20-421 board !
                PC_PortUSB_or_SCI(iPort_number) = cPC_PortUSB
                ' sShortPortNameLeftPart is global; the final fallback below reuses whatever
                ' prefix the previous classified name left there.
                sShortPortNameLeftPart = "USB2SCI port COM"
                PC_PortName(iPort_number) = sShortPortNameLeftPart & iPort_number.ToString
                Return True
            Else
                index = DevMan_PortName.IndexOf("USB Serial Port ")
                If index >= 0 Then
                    PC_PortUSB_or_SCI(iPort_number) = cPC_PortUSB
                    sShortPortNameLeftPart = "USB port COM"
                    PC_PortName(iPort_number) = sShortPortNameLeftPart & iPort_number.ToString
                    Return True
                Else
                    ' Only this pattern produces the SCI tag; every other accepted name is tagged
                    ' USB.
                    index = DevMan_PortName.IndexOf("Communications P")
                    If index >= 0 Then
                        PC_PortUSB_or_SCI(iPort_number) = cPC_PortSCI
                        sShortPortNameLeftPart = "SCI port COM"
                        PC_PortName(iPort_number) = sShortPortNameLeftPart & iPort_number.ToString
                        Return True
                    Else
                        index = DevMan_PortName.IndexOf("Prolific USB-to-")
                        If index >= 0 Then
                            PC_PortUSB_or_SCI(iPort_number) = cPC_PortUSB
                            sShortPortNameLeftPart = "USB port COM"
                            PC_PortName(iPort_number) = sShortPortNameLeftPart & iPort_number.ToString
                            Return True
                        Else
                            index = DevMan_PortName.IndexOf("USB232/422/485")
                            If index >= 0 Then
                                PC_PortUSB_or_SCI(iPort_number) = cPC_PortUSB
                                sShortPortNameLeftPart = "USB2SCI port COM"
                                PC_PortName(iPort_number) = sShortPortNameLeftPart & iPort_number.ToString
                                Return True
                            Else
                                index = DevMan_PortName.IndexOf("USB-SERIAL CH")
                                If index >= 0 Then
                                    PC_PortUSB_or_SCI(iPort_number) = cPC_PortUSB
                                    sShortPortNameLeftPart = "USB2SCI port COM"
                                    PC_PortName(iPort_number) = sShortPortNameLeftPart & iPort_number.ToString
                                    Return True
                                Else
                                    ' Unmatched names are tagged USB and named with the prefix
                                    ' left by the previous call, e.g. "SCI port COM" if the
                                    ' previous name was a communications port.
                                    PC_PortUSB_or_SCI(iPort_number) = cPC_PortUSB
                                    PC_PortName(iPort_number) = sShortPortNameLeftPart & iPort_number.ToString
                                    Return True
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        End If

    End Function

#End Region

    ''' <summary>
    ''' Logs every enumerated name in the "Ports" class without filtering. InList counts enumeration
    ''' indices from 0; -1 or -2 ends the walk, and other non-zero results skip that index and
    ''' continue.
    ''' </summary>
    Public Sub ShowAllPorts()
        Dim ClassDesc As New System.Text.StringBuilder
        Dim InList As Int64 = 0
        Dim HrdwClass As UInt32 = Convert.ToUInt32(InList) ' hardware class number
        Dim ResultP As Int32 = 0

        Do

            HrdwClass = Convert.ToUInt32(InList) ' hardware class number
            ResultP = DevInfo.DeviceInfo.EnumerateDevices(HrdwClass, "Ports", ClassDesc)

            InList += 1

            If ResultP = -2 Then Exit Sub
            If ResultP = -1 Then Exit Sub
            If ResultP = 0 Then
                Dim aPortName As String = Convert.ToString(ClassDesc)
                Add_to_LogFile(aPortName)
            Else
                '  stop displaying ...
            End If

        Loop
    End Sub

    ''' <summary>
    ''' Rebuilds Port_LIST and Master_M_Form.clstPorts together from the device enumeration. Names
    ''' are filtered through Is_USB2COM, which also refreshes the kind tags, and through
    ''' COMM_PortsNotELRELIO_WIM. The new list is then snapshotted for the given mode by
    ''' Send_Port_Numbers_to_Array.
    ''' </summary>
    Public Sub ShowPorts(ByVal Dis_Connect_mode As Integer)
        'Shows the hardware devices which are the ports.

        If Flag_Port_already_selected Then
            Exit Sub
        End If

        Dim ClassDesc As New System.Text.StringBuilder
        Dim InList As Int64 = 0
        Dim HrdwClass As UInt32 = Convert.ToUInt32(InList) ' hardware class number
        Dim ResultP As Int32 = 0
        Port_LIST.Items.Clear()
        Master_M_Form.clstPorts.Items.Clear()


        Do
            HrdwClass = Convert.ToUInt32(InList) ' hardware class number
            ResultP = DevInfo.DeviceInfo.EnumerateDevices(HrdwClass, "Ports", ClassDesc)

            InList += 1

            If ResultP = -2 Then Exit Do
            If ResultP = -1 Then Exit Do
            If ResultP = 0 Then
                Dim aPortName As String = Convert.ToString(ClassDesc)

                If Is_USB2COM(aPortName) Then
                    Dim iCOM_pos As Integer
                    iCOM_pos = aPortName.IndexOf("(COM")
                    ' Requires "(COM" after the first character, so a name that starts with it is
                    ' not listed.
                    If iCOM_pos > 0 Then
                        Dim iIndex As Integer
                        iIndex = GetPortNumber_From_Name(aPortName)
                        ' Ports with a non-zero flag in COMM_PortsNotELRELIO_WIM are hidden. iIndex
                        ' is within 1 to cMax_PortNumber here, because Is_USB2COM has already
                        ' ended the application for anything else.
                        If COMM_PortsNotELRELIO_WIM(iIndex) = 0 Then
                            Port_LIST.Items.Add(aPortName)

                            Master_M_Form.clstPorts.Items.Add(aPortName)
                            iCOM_pos = iCOM_pos
                        End If
                    End If
                End If
            Else
                '  stop displaying ...
            End If

        Loop

        Dim m As Integer = Port_LIST.Items.Count


        ' In plugged mode an empty list ends the process; in unplugged mode it is accepted, since
        ' the only device may have been unplugged.
        If m = 0 Then
            If Dis_Connect_mode = Connect_mode Then
                MessageBox.Show("Board is not detected.", cAttention, MessageBoxButtons.OK)
                End
            Else
            End If
        Else

        End If

        Port_LIST.Refresh()
        Call Send_Port_Numbers_to_Array(Dis_Connect_mode)

    End Sub

    ''' <summary>
    ''' Radio-style menu: unticks and enables all five rate items, ticks the clicked one through
    ''' late binding on Object, and marks the rate as chosen from the menu.
    ''' </summary>
    Private Sub Check_menu_Baudrate(ByVal sender As Object)
        Me.Refresh()
        MenuBR19200.Checked = False
        MenuBR28800.Checked = False
        MenuBR38400.Checked = False
        MenuBR57600.Checked = False
        MenuBR115200.Checked = False
        MenuBR19200.Enabled = True
        MenuBR28800.Enabled = True
        MenuBR38400.Enabled = True
        MenuBR57600.Enabled = True
        MenuBR115200.Enabled = True

        sender.Checked = True
        Me.Flag_Baudrate_Auto = 2
    End Sub

    Private Sub MenuBR38400_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuBR38400.Click
        Call Check_menu_Baudrate(sender)


    End Sub

    Private Sub MenuBR57600_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuBR57600.Click
        Call Check_menu_Baudrate(sender)
    End Sub

    Private Sub MenuBR115200_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuBR115200.Click
        Call Check_menu_Baudrate(sender)
    End Sub

    Private Sub MenuBR230400_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Call Check_menu_Baudrate(sender)
    End Sub

    ''' <summary>
    ''' Ticks the item matching the rate; an unlisted rate ticks 115200. iBaudRateCur ends as the
    ''' passed value in every case, e.g. 9600 ticks 115200 and leaves iBaudRateCur 9600.
    ''' </summary>
    Public Sub Check_menu_Baudrate0(ByVal iBaudrateMenu As Integer)
        MenuBR19200.Checked = False
        MenuBR28800.Checked = False
        MenuBR38400.Checked = False
        MenuBR57600.Checked = False
        MenuBR115200.Checked = False
        Select Case iBaudrateMenu
            Case 19200
                MenuBR19200.Checked = True
            Case 28800
                MenuBR28800.Checked = True
            Case 38400
                MenuBR38400.Checked = True
            Case 57600
                MenuBR57600.Checked = True
            Case 115200
                MenuBR115200.Checked = True
            Case Else
                MenuBR115200.Checked = True
                iBaudRateCur = 9600
        End Select

        iBaudRateCur = iBaudrateMenu
    End Sub

    Private Sub MenuBR19200_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuBR19200.Click
        Call Check_menu_Baudrate(sender)
    End Sub

    Private Sub MenuBR28800_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuBR28800.Click
        Call Check_menu_Baudrate(sender)
    End Sub

    ''' <summary>
    ''' Returns the first ticked item's text converted implicitly to Integer; the text must be
    ''' numeric or the conversion throws. The For loop repeats the same checks, and with no item
    ''' ticked the result is 0.
    ''' </summary>
    Public Function Get_new_Boudrate_by_menu() As Integer
        Dim j, BRate As Integer
        For j = 1 To 5
            If MenuBR19200.Checked Then
                BRate = MenuBR19200.Text
                Exit For
            End If
            If MenuBR28800.Checked Then
                BRate = MenuBR28800.Text
                Exit For
            End If
            If MenuBR38400.Checked Then
                BRate = MenuBR38400.Text
                Exit For
            End If
            If MenuBR57600.Checked Then
                BRate = MenuBR57600.Text
                Exit For
            End If
            If MenuBR115200.Checked Then
                BRate = MenuBR115200.Text
                Exit For
            End If
        Next

        Return BRate
    End Function

    Public Sub DeleteFile(ByVal FileName As String)
        If (System.IO.File.Exists(FileName)) Then
            System.IO.File.Delete(FileName)
        Else
            ' Do nothing. File is already deleted
        End If

    End Sub

#Region "Second form..."


    ''' <summary>
    ''' With fast start on, a click commits at once. This relies on Port_LIST_SelectedValueChanged
    ''' having already stored ManualSelectedPort for the clicked entry.
    ''' </summary>
    Private Sub Port_LIST_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Port_LIST.Click

        If ChkFast_Start_Selected_Port.Checked Then
            Call btnStart___Click()
            btnStart.Enabled = False
        End If


    End Sub


#End Region

    ''' <summary>
    ''' Rescans the ports without touching Port_LIST. Accepted names are stored at their enumeration
    ''' index, and iPort_List_Curr_Max becomes the index of the last accepted device. A different
    ''' maximum or any differing slot up to it sets Flag_Port_List_Changed.
    ''' </summary>
    Public Sub Show_A_Ports(ByVal Dis_Connect_mode As Integer)
        Dim ClassDesc As New System.Text.StringBuilder
        Dim InList As Int64 = 0
        Dim HrdwClass As UInt32 = Convert.ToUInt32(InList) ' hardware class number
        Dim ResultP As Int32 = 0
        Dim i As Integer

        For i = 0 To iPort_List_Curr_Max
            sPort_List_Prev(i) = sPort_List_Curr(i)
        Next
        iPort_List_Prev_Max = iPort_List_Curr_Max
        Flag_Port_List_Changed = False

        Do
            HrdwClass = Convert.ToUInt32(InList) ' hardware class number
            ResultP = DevInfo.DeviceInfo.EnumerateDevices(HrdwClass, "Ports", ClassDesc)

            InList += 1

            If ResultP = -2 Then Exit Do
            If ResultP = -1 Then Exit Do
            If ResultP = 0 Then
                ' Called from the polling loop, so yielding here keeps the form responsive during
                ' a long enumeration.
                System.Windows.Forms.Application.DoEvents()
                Dim aPortName As String = Convert.ToString(ClassDesc)
                If Is_USB2COM(aPortName) Then
                    Dim iCOM_pos As Integer
                    iCOM_pos = aPortName.IndexOf("(COM")
                    If iCOM_pos > 0 Then
                        Dim iIndex As Integer
                        iIndex = GetPortNumber_From_Name(aPortName)
                        If COMM_PortsNotELRELIO_WIM(iIndex) = 0 Then
                            iPort_List_Curr_Max = Convert.ToInt32(HrdwClass)
                            sPort_List_Curr(iPort_List_Curr_Max) = aPortName
                            iCOM_pos = iCOM_pos
                        End If
                    End If
                End If
            End If

        Loop

        If iPort_List_Curr_Max <> iPort_List_Prev_Max Then
            Flag_Port_List_Changed = True
        Else
            For i = 0 To iPort_List_Curr_Max
                If sPort_List_Prev(i) <> sPort_List_Curr(i) Then
                    Flag_Port_List_Changed = True
                    Exit For
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Commits the manual choice: stores gSelectedPort, freezes the list and locks the rate menu. A
    ''' plain USB port already set to 921600 keeps that rate. Otherwise the ticked menu item's text
    ''' gives the rate, e.g. "SCI port COM1" with 38400 ticked gets 38400, and no ticked item goes
    ''' to DoStop.
    ''' </summary>
    Public Sub btnStart___Click()
        ManualSelectedPort_flag = True
        btnStart.Enabled = False
        MenuBaudRate.Enabled = False
        gSelectedPort = ManualSelectedPort
        Flag_Port_already_selected = True
        If sShortPortName.IndexOf("USB port COM") >= 0 Then
            If iBaudRateCur = 921600 Then Exit Sub
        End If

        iBaudRateCur = iBaudRateCur

        If MenuBR19200.Checked Then
            iBaudRateCur = MenuBR19200.Text
        Else
            If MenuBR28800.Checked Then
                iBaudRateCur = MenuBR28800.Text
            Else
                If MenuBR38400.Checked Then
                    iBaudRateCur = MenuBR38400.Text
                Else
                    If MenuBR57600.Checked Then
                        iBaudRateCur = MenuBR57600.Text
                    Else
                        If MenuBR115200.Checked Then
                            iBaudRateCur = MenuBR115200.Text
                        Else
                            DoStop()
                        End If
                    End If
                End If
            End If
        End If

    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Port_LIST.SetSelected(2, True)
        Port_LIST.Refresh()

    End Sub


    ''' <summary>
    ''' Start is enabled only without fast start, since fast start commits on the click; every
    ''' change is written to the parameter file.
    ''' </summary>
    Private Sub ChkFast_Start_Selected_Port_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles ChkFast_Start_Selected_Port.CheckedChanged
        If Not Flag_Load_Form_Done Then Exit Sub

        btnStart.Enabled = Not ChkFast_Start_Selected_Port.Checked
        If ChkFast_Start_Selected_Port.Checked Then
            toolTip1.SetToolTip(ChkFast_Start_Selected_Port, sTTFast_start_param)
            LbLMsg.Text = csSelect_Port_byClicking
        Else
            LbLMsg.Text = csSelect_Port_and_Click_Start
            toolTip1.SetToolTip(ChkFast_Start_Selected_Port, "")
        End If

        Call Save_Fast_start_param(ChkFast_Start_Selected_Port.Checked)
    End Sub

    ''' <summary>
    ''' Overwrites the file with one line; CStr gives "True" or "False".
    ''' </summary>
    Public Sub Save_Fast_start_param(ByVal FT As Boolean)
        Dim iDataFile As Integer

        iDataFile = FreeFile()
        FileOpen(iDataFile, csFast_start_param, OpenMode.Output)
        PrintLine(iDataFile, "Fast_start_param: " & CStr(FT))
        FileClose(iDataFile)

    End Sub

    ''' <summary>
    ''' A line containing "True" ticks fast start, and the file is rewritten in its normal form. A
    ''' missing file, an empty file or any error writes True instead, without ticking the box.
    ''' Setting Checked here raises CheckedChanged, which is ignored during load.
    ''' </summary>
    Public Sub Read_Fast_start_param()
        Dim iDataFile As Integer
        Dim iIndex As Integer
        Dim sLine As String

        Try

            If (File.Exists(csFast_start_param)) Then
                iDataFile = FreeFile()
                FileOpen(iDataFile, csFast_start_param, OpenMode.Input)
                If FileLen(csFast_start_param) > 0 Then
                    sLine = LineInput(iDataFile)
                    iIndex = sLine.IndexOf("True")
                    If iIndex >= 0 Then
                        ChkFast_Start_Selected_Port.Checked = True
                    Else
                        ChkFast_Start_Selected_Port.Checked = False
                    End If
                    FileClose(iDataFile)
                Else
                    FileClose(iDataFile)
                    Call Save_Fast_start_param(True)
                End If

                Call Save_Fast_start_param(ChkFast_Start_Selected_Port.Checked)
            Else
                Call Save_Fast_start_param(True)
            End If

        Catch ex As Exception
            FileClose(iDataFile)
            Call Save_Fast_start_param(True)
        End Try

    End Sub

    ''' <summary>
    ''' Fits the form to the list: fixed part plus 50 plus ItemHeight per entry, capped at the
    ''' screen's working height. Example: me_DownPartHeight 120, Top 80, ItemHeight 13 and four
    ''' ports give 200 + 102 = 302.
    ''' </summary>
    Public Sub Do_Auto_MeHeight()
        Dim iPortCount As Integer
        Dim iPortList_Height As Integer

        Dim un_resizable_HeightPart As Integer
        Dim iRes_Height As Integer

        iPortCount = Port_LIST.Items.Count

        iPortList_Height = 50 + Port_LIST.ItemHeight * iPortCount
        un_resizable_HeightPart = me_DownPartHeight + Port_LIST.Top
        iRes_Height = un_resizable_HeightPart + iPortList_Height

        If iRes_Height < scrH Then
            Me.Height = iRes_Height
        Else
            Me.Height = scrH
        End If
    End Sub

    ''' <summary>
    ''' Builds a multi-part message in which "XXXXX" is replaced by the port number, or once by the
    ''' unplug text, and returns the Yes/No/Cancel answer. Get_Port_NumberFromFile treats Yes as
    ''' giving up, No as retry and anything else as exit.
    ''' </summary>
    Public Function ShowsPortExistsButNotResponds(ByVal iPort As Integer) As System.Windows.Forms.DialogResult

        Dim sMsg1 As String = ""

        Dim sIndent As String = Space(17)
        Dim sCaption As String = cAttention

        sMsg1 &= sPortExstNtRespnds01.Replace("XXXXX", CStr(iPort))

        sMsg1 &= vbCrLf & vbCrLf & sPortExstNtRespnds02

        sMsg1 &= vbCrLf & sIndent & sPortExstNtRespnds03
        sMsg1 &= vbCrLf & sIndent & sPortExstNtRespnds04.Replace("XXXXX", CStr(iPort))
        sMsg1 &= sIndent & sPortExstNtRespnds05.Replace("XXXXX", DisconnectTheUSBcable)
        sMsg1 &= " " & sPortExstNtRespnds06

        sMsg1 &= vbCrLf & vbCrLf & sPortExstNtRespnds07
        sMsg1 &= vbCrLf & sIndent & sPortExstNtRespnds08
        sMsg1 &= vbCrLf & sIndent & sPortExstNtRespnds09.Replace("XXXXX", CStr(iPort))
        sMsg1 &= vbCrLf & sIndent & sPortExstNtRespnds10


        Return MessageBox.Show(sMsg1 & "", sCaption, MessageBoxButtons.YesNoCancel, _
            MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)

    End Function
    ''' <summary>
    ''' Filled by ShowPortsNew with every accepted port name.
    ''' </summary>
    Public PortListNew As List(Of String)


    ''' <summary>
    ''' Unlike ShowPorts, this ignores COMM_PortsNotELRELIO_WIM, leaves Port_LIST alone, and only warns
    ''' when nothing is found.
    ''' </summary>
    Public Sub ShowPortsNew()
        If Flag_Port_already_selected Then
        End If

        Dim ClassDesc As New System.Text.StringBuilder
        Dim InList As Int64 = 0
        Dim HrdwClass As UInt32 = Convert.ToUInt32(InList) ' hardware class number
        Dim ResultP As Int32 = 0

        ' A new list is created on each call, so earlier references keep their old contents.
        PortListNew = New List(Of String)
        PortListNew.Clear()

        Do
            HrdwClass = Convert.ToUInt32(InList) ' hardware class number
            ResultP = DevInfo.DeviceInfo.EnumerateDevices(HrdwClass, "Ports", ClassDesc)

            InList += 1

            If ResultP = -2 Then Exit Do
            If ResultP = -1 Then Exit Do
            If ResultP = 0 Then
                Dim aPortName As String = Convert.ToString(ClassDesc)
                If Is_USB2COM(aPortName) Then
                    Dim iCOM_pos As Integer
                    iCOM_pos = aPortName.IndexOf("(COM")
                    If iCOM_pos > 0 Then
                        Dim iIndex As Integer
                        iIndex = GetPortNumber_From_Name(aPortName)
                        PortListNew.Add(aPortName)
                    End If
                End If
            Else
            End If

        Loop

        Dim m As Integer

        m = PortListNew.Count
        ' Only a warning: unlike ShowPorts in plugged mode, the application continues.
        If m = 0 Then
            MessageBox.Show("Board is not detected.", cAttention, MessageBoxButtons.OK)
        End If

    End Sub

    Private Sub MenuExit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuExit.Click
        Do_End_Application()
    End Sub

End Class
