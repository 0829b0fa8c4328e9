' Talks to load-cell boards over a serial RS485 link. It finds the board addresses on a port,
' checks them for format and duplicates, and reads or writes board parameters, version, weight
' unit, resolution and serial number. Is_ELRELIO_Port opens the port and gets the address list
' from getRS485_address into RS485addr_Arr, which IsTheSameAddresses then checks. The first
' address, with a ":" prefix, becomes sRS485addr, and every later command put on the wire by
' GetLineFromSerialPortByCMD starts with it. Each command first clears the shared receivedData and
' receivedDataCounter and then polls them, so only one command may be in flight at a time. Many
' error paths end the whole application, not just the current operation.
Imports System.IO
Imports VELNEZA.GlobalConsts
Imports System.IO.Ports
Imports System.Threading

Module TwoOrMoreAddresses
    ''' <summary>
    ''' Declared with upper bound 255, so it holds 256 entries, indexes 0 to 255.
    ''' </summary>
    Public Serial_PortNumber(255) As String
    ''' <summary>
    ''' Relative path, so it is looked up in the process's current working directory.
    ''' </summary>
    Dim simulateInvalidRS485addrFile As String = "simulateInvalidRS485addrFile.txt"
    Dim valid_Hex_RS485Address As String = "01"   'USE at simulateInvalidRS485address
    ''' <summary>
    ''' Read_simulateInvalidRS485addrFile can overwrite this default. Show_MsgBox_Invalid_RS485Addr
    ''' uses this value both in its text and when it strips the address from the list.
    ''' </summary>
    Public invalid_Hex_RS485Address As String = "3A"  'USE at simulateInvalidRS485address 
    ''' <summary>
    ''' Set only by Read_simulateInvalidRS485addrFile: True when its file exists and both lines were
    ''' read, False otherwise or on any error.
    ''' </summary>
    Dim Flag_simulate_Invalid_RS_485_address As Boolean = False

    ''' <summary>
    ''' Receive buffer shared with the serial reading code. GetLineFromSerialPortByCMD resets it
    ''' before each command and then polls it until a CR-terminated reply arrives.
    ''' </summary>
    Public receivedData As String = "" ' for SerisalPort1
    Public receivedDataCounter As Integer = 0 'for SeialPort1

    Dim successCounter As Integer = 0

    ''' <summary>
    ''' Sends "v" to the current board address and keeps only the first line of the reply. If the
    ''' expected identification text is missing, or there is no line feed at all, it returns "". The
    ''' ShowMsgBox argument does not affect the result.
    ''' </summary>
    Public Function Get_Version(ByVal ShowMsgBox As String) As String
        Dim rateStr2 As String

        Try

            rateStr2 = GetLineFromSerialPortByCMD(sRS485addr & "v")
            Dim iEndLine As Integer = rateStr2.IndexOf(vbLf)        ' vbLF is /n
            Dim m As Integer = -2
            ' If the reply has no line feed, iEndLine is -1 and Substring throws. The Catch below
            ' then turns that into an empty result.
            rateStr2 = rateStr2.Substring(0, iEndLine)
            m = rateStr2.IndexOf("ELRELIO-BAT")

            ' A first line without "ELRELIO-BAT" is treated as no version.
            If (m < 0) Then
                rateStr2 = ""
            End If
        Catch ex As Exception
            Add_to_LogFile("Versin " & ex.Message)
            rateStr2 = ""
        End Try
        Return rateStr2
    End Function

    ''' <summary>
    ''' Reads parameter 02 as a unit index. Indexes 0 to 6 are looked up in sUnits_Arr. Index 7
    ''' triggers a second query for a user-defined unit text. Any other number is returned as the
    ''' raw reply, and a non-numeric reply gives "".
    ''' </summary>
    Public Function Get_Weight_unit() As String

        Dim sUnit As String = ""
        Dim iUnitIndex As Integer = 0
        Try

            sUnit = ReadELRELIO_BAT_Param("02")
            If (IsNumeric2(sUnit)) Then   'kg  lb   klb  g  mg  N  user-defined.

                iUnitIndex = CInt(sUnit)
                If (iUnitIndex >= 0 And iUnitIndex < 7) Then
                    sUnit = sUnits_Arr(iUnitIndex)
                ElseIf (iUnitIndex = 7) Then

                    ' For index 7, parameter 73 is read first. If its reply contains "nan", that
                    ' reply is returned as read. Otherwise the "#GU" command is sent, and the
                    ' echoed "#GU" is stripped from its reply.
                    sUnit = ReadELRELIO_BAT_Param("73")
                    If (Not sUnit.Contains("nan")) Then

                        sUnit = Do_Send_command("#GU", 30)
                        If (sUnit.Contains("#GU")) Then
                            sUnit = sUnit.Replace("#GU", "")
                        End If
                    End If
                End If
            Else
                sUnit = ""
            End If

        Catch ex As Exception
            Add_to_LogFile("Get_Weight_unit " & ex.Message)
        End Try
        Return sUnit
    End Function        'Get_Weight_unit() As String

    ''' <summary>
    ''' Reads parameter 05 and uses it as an index into ResolutionCalib. A non-numeric reply gives
    ''' "". If the lookup throws, the error is logged and the raw reply is returned.
    ''' </summary>
    Public Function Get_Weight_Resolution() As String
        Dim sRes As String

        Try
            sRes = ReadELRELIO_BAT_Param("05")
            If (IsNumeric2(sRes)) Then
                sRes = ResolutionCalib(CInt(sRes))
            Else
                sRes = ""
            End If
        Catch ex As Exception
            Add_to_LogFile("Get_Weight_unit " & ex.Message)
        End Try
        Return sRes
    End Function

    ''' <summary>
    ''' Builds the card serial number from up to four parameter reads, each holding three characters
    ''' packed into one integer. It then publishes the text in LbLSerialNumberD_Text and returns it.
    ''' A warning dialog appears only when ShowMsgBox is exactly "Yes" and the number looks unset.
    ''' </summary>
    Public Function Get_Serial_Number(ByVal ShowMsgBox As String) As String
        ' Called before the simulation lookup and the read loop, because both index
        ' iCalib_SerialNumberR.
        Init_SerialNumber_R_Command()              'Init section ends here

        Dim sCmdBody As String
        Dim sSNumber As String
        Dim iRes As Integer = 0
        Dim iLen As Integer
        Dim dVal As Double
        Dim checkNoSerialN As Boolean

        sSNumber = "1"

        ' A non-empty simulated value short-circuits everything, so no board reads happen and the
        ' label text is left untouched.
        Dim Sim_str As String = SimulatingBoards.Sim_Get_Serial_Number_OR_CN(iCalib_SerialNumberR(0).Substring(1, 3))
        If (Sim_str <> "") Then
            Return Sim_str
        End If
        ' The loop stops after a read yields 0, which marks the end of the number, or after four
        ' reads (iRes 0 to 3). Each pass advances the splash progress bar by 5.
        While (CDbl(sSNumber) <> 0 And iRes <= 3)
            sCmdBody = ReadELRELIO_BAT_Param(iCalib_SerialNumberR(iRes).Substring(1))
            sSNumber = sCmdBody

            'BUG ELRELIO-97 in 2018 starts here 
            'sSNumber : Data displayed : –ffffbc3, -53, 31843, etc :
            dVal = 6250335
            ' A non-numeric reply leaves dVal at 6250335. A reply whose magnitude exceeds 16777215
            ' also stores 6250335. Only in-range numeric replies are stored as read, for example
            ' "31843" stores 31843.
            If (IsNumeric2(sCmdBody)) Then
                dVal = CDbl(sCmdBody)
            End If
            If (Math.Abs(dVal) > 16777215) Then
                iCalib_SerialNumber(iRes) = 6250335
            Else
                If (IsNumeric2(sSNumber)) Then
                    sSNumber = dVal.ToString
                Else
                    sSNumber = "6250335"
                End If
                iCalib_SerialNumber(iRes) = CLng(sSNumber)
            End If
            iRes += 1
            Add_Step_Show_ProgrBar(zast, 5)
        End While

        ' Converts the stored integers back to text. A leading "_____" or an empty result is
        ' treated as "serial number not set".
        sSNumber = Get_SerialNumber_From_Int32_Array()
        LbLSerialNumberD_Text = sSNumber
        checkNoSerialN = False
        iLen = LbLSerialNumberD_Text.Length
        If (iLen > 4) Then
            If (LbLSerialNumberD_Text.Substring(0, 5) = "_____") Then
                checkNoSerialN = True
            End If
        ElseIf iLen <= 0 Then
            checkNoSerialN = True
        End If

        If (checkNoSerialN) Then
            If (ShowMsgBox = "Yes") Then
                Update_PW_Timeout()
                MessageBox.Show("Card Serial Number is not set.", cAttention & " for VELLENO staff!", MessageBoxButtons.OK, MessageBoxIcon.Warning)

                Update_PW_Timeout()
            End If
        End If

        Return LbLSerialNumberD_Text
    End Function        'Get_Serial_Number(byVal ShowMsgBox As string) As String

    ''' <summary>
    ''' Concatenates three characters per entry of iCalib_SerialNumber for entries 0 to 3. It stops
    ''' at the first zero entry, so a 0 in entry 0 gives "".
    ''' </summary>
    Public Function Get_SerialNumber_From_Int32_Array() As String
        Dim sSerNumber As String = ""
        Dim i As Integer = 0

        Do While (i <= 3)
            If (iCalib_SerialNumber(i) = 0) Then
                Return sSerNumber
            End If

            sSerNumber &= Get_3_Chars_From_Int32(iCalib_SerialNumber(i))
            'BUG ELRELIO-97 in 2018 ends here 

            i += 1
        Loop
        Return sSerNumber

    End Function


    ''' <summary>
    ''' Inverse of Get_SerialNumber_From_Int32_Array. Only the first 12 characters are used, in
    ''' groups of three, and a 0 is written after the last group so the reader knows where to stop.
    ''' </summary>
    Public Sub Get_Int32_Array_From_SerialNumber(ByVal SerialNumber As String)

        Dim iSerNumberLen As Integer = SerialNumber.Length
        If (iSerNumberLen > 12) Then
            iSerNumberLen = 12
        End If
        Dim iShortThreeBytes As Integer = iSerNumberLen Mod 3
        Dim iNumberFullThreeBytes As Integer = iSerNumberLen \ 3

        Dim i As Integer
        Dim s3chars As String

        ' Example: "ABCDEFG" has length 7, giving 2 full groups and a remainder of 1. Entries 0
        ' and 1 get "ABC" and "DEF", entry 2 gets "G", and entry 3 gets 0.
        For i = 0 To iNumberFullThreeBytes - 1
            s3chars = SerialNumber.Substring(3 * i, 3)
            iCalib_SerialNumber(i) = Get_Int32_From_3_Chars(s3chars)

        Next i

        i = iNumberFullThreeBytes   'Check short serial number
        If (iShortThreeBytes > 0) Then
            s3chars = SerialNumber.Substring(iSerNumberLen - iShortThreeBytes)
            iCalib_SerialNumber(i) = Get_Int32_From_3_Chars(s3chars)
            ' When the length is an exact multiple of three, the terminator goes straight after
            ' the full groups instead. For 12 characters that is entry 4.
            iCalib_SerialNumber(iNumberFullThreeBytes + 1) = 0 'If Serial Number is a short or not less number
        Else
            iCalib_SerialNumber(iNumberFullThreeBytes) = 0
        End If
    End Sub            'Get_Int32_Array_From_SerialNumber(ByVal SerialNumber As String)

    ''' <summary>
    ''' Delegates to the main form's InitPort and returns its success flag unchanged.
    ''' </summary>
    Public Function SerialPortOpen(ByVal portNr As Integer) As Boolean
        Return Master_M_Form.InitPort(portNr)

    End Function

    ''' <summary>
    ''' Opens the given port at 9600 baud and discovers and checks the board addresses. It selects
    ''' the first address for all later commands, reads the card version into the window title and
    ''' saves the port choice. It returns False if the port cannot be opened or any step after
    ''' opening throws.
    ''' </summary>
    Public Function Is_ELRELIO_Port(ByVal port As Integer) As Boolean
        Dim i As Integer = 0, iNewPort As Integer = 0, iResPortChecked As Integer = 0

        iBaudRateCur = 9600
        iNewPort = 0

' Target of the retry when the user answers Yes in the open-failure dialog. m_ELRELIOPort and the
' progress bar are set again on each pass.
WhilePortName:
        m_ELRELIOPort = port
        i = 0
        zast.WindowState = FormWindowState.Normal
        zast.show_ProgressBar_Value()

        Try
            If (Not SerialPortOpen(port)) Then
                Return False
            End If
            zast.show_ProgressBar_Value()

            If (sUse_CLOUD <> "") Then      'os otdavat baud rate v cloud nado
                OpenCloudFormToWait_Hello(port)
            End If
            Try
                Add_to_LogFile("Is_ELRELIO_Port USB_case:")

                ' getRS485_address may itself end the application when no board answers. A
                ' returned list is split on crChar2 before IsTheSameAddresses runs, because that
                ' check reads RS485addr_Arr, not its argument.
                sRS485addr = getRS485_address()
                RS485addr_Arr = sRS485addr.Split(Convert.ToChar(crChar2))
                iResPortChecked = IsTheSameAddresses(sRS485addr)

                ' Only the first remaining address is used from here on. IsTheSameAddresses may
                ' have removed duplicates from the array before this line.
                sRS485addr = ":" & RS485addr_Arr(0)

                sCard_version = GetLineFromSerialPortByCMD(sRS485addr & "v" & crChar2)
                Dim iSln As Integer = sCard_version.Length
                ' Drops the last character of the version reply. An empty reply makes Substring
                ' throw, and the inner Catch then returns False.
                sCard_version = sCard_version.Substring(0, iSln - 1)

                Add_to_LogFile("Is_ELRELIO_Port sCard_version " & sCard_version)
                Master_M_Form.Text = sApplName & ", Card version " & sCard_version

                Add_Step_Show_ProgrBar(zast, 5)

                Save_LastPortName_Config(port)

                Return True

            Catch ex As Exception

                Return False
            End Try

        Catch ex As Exception
            Dim s = ex.Message
            ' List items are zero-based, so the item for port N is at index N - 1. The Count check
            ' avoids unchecking an item that does not exist.
            If (Master_M_Form.clstPorts.Items.Count > port - 1) Then
                Master_M_Form.clstPorts.SetItemChecked(port - 1, False)
            End If

            Dim sMsg1 = CouldNotOpenXport
            Dim sMsg2 = WithAddress
            sMsg1 = CouldNotOpenXport.Replace("XXXXX", port)
            sMsg2 = WithAddress.Replace("XXXXX", CurrRS485Address.ToString)


            If RS485address_Flag Then   'There is no (RS485) address for "Wim", "Open Frame" or "IP Man"
                MsgBox(sMsg1 & sMsg2 & CurrRS485Address.ToString, , Master_M_Form.Text)
            Else
                Select Case MessageBox.Show(sMsg1 _
                                        & "." & vbLf & vbCr & BoardIsInUseByaAnAppL1 _
                                        & vbLf & vbCr & BoardIsInUseByaAnAppL2 & vbCr & vbLf _
                                        & BoardIsInUseByaAnAppL3, cAttention,
                                        MessageBoxButtons.YesNoCancel,
                                        MessageBoxIcon.Warning,
                                        MessageBoxDefaultButton.Button1)
                    ' Yes jumps back and repeats the whole open-and-identify sequence for the same
                    ' port. No ends the application.
                    Case DialogResult.Yes
                        GoTo WhilePortName
                    Case DialogResult.No
                        Do_End_Application()
                    Case DialogResult.Cancel
                        If qLastPortConfig_fileFull <> Nothing Then
                            IO.File.Delete(qLastPortConfig_fileFull) 'To ask user again, after restart 
                        End If
                        Return False
                End Select
            End If

            Return False
        End Try
    End Function   'End Is_ELRELIO_Port

    ''' <summary>
    ''' Asks the boards for their addresses twice, 111 ms apart. If both answers match, it returns
    ''' that answer. If they differ, it still returns the first one. When nothing is received, or
    ''' the query throws, it shows critical error -1, which ends the application.
    ''' </summary>
    Public Function getRS485_address() As String
        Dim sAdr0 As String = ""
        Dim sAdrInit As String = ""
        Dim sAdr1 As String = ""
        Dim sAdr2 As String = ""
        Dim sAdr3 As String = ""
        Dim provNum As Integer = 0
        Dim numPrCMD As Integer = 0

        Dim i As Integer = 0
        Dim iBacNumRes As Integer = 0
        Dim flagCMDnotExec As Boolean = False
        Dim iFirstChar As Integer = 0

        ' In simulation mode the boards of SimulatingBoards.txt, "(R)" ones included, are the list.
        If Flag_SimulationLotOfBoards Then
            Do_SimulatingRS485Addr()
            Return sRS485addr
        End If

        flagCMDnotExec = False
        ' Clears the shared receive buffer so that earlier traffic cannot be mistaken for the
        ' address reply.
        receivedData = ""
        receivedDataCounter = 0
        Dim iTryCounter As Integer = 0

        Try

            '** modified to work with 2 Questin marks time ago

            sAdrInit = GetLineFromSerialPortBy2Quest()
            If (sAdrInit <> "") Then

                Delay(111)
                sAdr1 = GetLineFromSerialPortBy2Quest()

                If (sAdrInit = sAdr1) Then
                    sAdr0 = sAdrInit
                    zast.show_ProgressBar_Value()
                    Return sAdr0
                Else
                    Return sAdrInit
                End If

            Else
                ' sAdr0 is still "" on this path, so this never returns, and execution always
                ' falls through to the no-board error.
                If (sAdr0 <> "") Then
                    Return sAdr0
                End If
            End If
        Catch ex As Exception

        End Try

        Show_No_boardDetected("-1")
        Return sAdr0

    End Function        'getRS485_address() As String

    'Original
    Public Function getRS485_address_OLD() As String
        Dim sAdr0 As String = ""
        Dim sAdrInit As String = ""
        Dim sAdr1 As String = ""
        Dim sAdr2 As String = ""
        Dim sAdr3 As String = ""
        Dim provNum As Integer = 0
        Dim numPrCMD As Integer = 0

        Dim i As Integer = 0
        Dim flagCMDnotExec As Boolean = False
        Dim iBaseNotFound As Integer = 0


' Each round makes up to three attempts. Each attempt accepts the first reply if the second or
' third reply taken 111 ms later matches it. iBaseNotFound is declared above this label, so it
' keeps counting across jumps, allowing three rounds 100 ms apart before the no-board error.
WholeRoutine:
        flagCMDnotExec = False
        receivedData = ""
        receivedDataCounter = 0
        Dim iTryCounter As Integer = 0
        Try
            '** modified to work with 2 Questin marks time ago
            i = 0
            Do
                sAdrInit = GetLineFromSerialPortBy2Quest()
                If (sAdrInit <> "") Then

                    Delay(111)
                    sAdr1 = GetLineFromSerialPortBy2Quest()

                    If (sAdrInit = sAdr1) Then
                        sAdr0 = sAdrInit
                        zast.show_ProgressBar_Value()
                        Return sAdr0
                    Else
                        Delay(111)
                        sAdr3 = GetLineFromSerialPortBy2Quest()

                        If (sAdrInit = sAdr3) Then
                            sAdr0 = sAdrInit
                            zast.show_ProgressBar_Value()
                            Return sAdr0
                        End If
                    End If
                End If
                i += 1
            Loop While (i <= 2)

            If (sAdr0 <> "") Then
                Return sAdr0
            End If

            iBaseNotFound += 1
            If (iBaseNotFound < 3) Then
                Delay(100)

                GoTo WholeRoutine
            End If
        Catch ex As Exception

        End Try

        Show_No_boardDetected("-1")
        Return sAdr0

    End Function        'getRS485_address_OLD() As String

    ''' <summary>
    ''' Shows the invalid-address warning. Cancel ends the application, and OK returns the
    ''' CR-separated address list with the invalid address removed.
    ''' </summary>
    Public Function Show_MsgBox_Invalid_RS485Addr(ByVal sAllRS485addr As String, ByVal InvAddr As String) As String
        Dim strMsg As String = "Communication error:" & vbCrLf
        strMsg &= vbCrLf
        strMsg &= "Some load cell is not accessible as " & vbCrLf
        strMsg &= "it responds a faulty RS485 address: XXXXX." & vbCrLf
        ' The text names invalid_Hex_RS485Address, not the InvAddr argument.
        strMsg = strMsg.Replace("XXXXX", invalid_Hex_RS485Address)

        strMsg &= sAllRS485addr & vbCrLf
        strMsg &= vbCrLf

        strMsg &= "Click 'Cancel' to terminate application." & vbCrLf
        strMsg &= "or" & vbCrLf
        strMsg &= "Click 'OK' to ignore the inaccessible load cell." & vbCrLf

        Dim iRes As DialogResult = MessageBox.Show(strMsg, cAttention,
                                          MessageBoxButtons.OKCancel,
                                          MessageBoxIcon.Stop,
                                          MessageBoxDefaultButton.Button2)

        If (iRes = DialogResult.Cancel) Then
            Do_End_Application()
        End If
        ' Handles the address in any position. "01"+CR+"3A"+CR+"02" becomes "01"+CR+"02" after the
        ' first Replace. "3A"+CR+"01" has no CR in front of the address, so only the third Replace
        ' removes it, leaving "01".
        sAllRS485addr = sAllRS485addr.Replace(vbCr & invalid_Hex_RS485Address, "")
        sAllRS485addr = sAllRS485addr.Replace(vbCr & vbCr, vbCr)
        sAllRS485addr = sAllRS485addr.Replace(invalid_Hex_RS485Address & vbCr, "")
        Return sAllRS485addr

    End Function

    ''' <summary>
    ''' Scans RS485addr_Arr, not the argument. It returns 0 when no problem is found or when the
    ''' user chose to ignore duplicates, and 3 for an out-of-range address. A malformed address ends
    ''' the application with error 6.
    ''' </summary>
    Public Function IsTheSameAddresses(ByVal Rs485_list As String) As Integer
        Dim strMsg As String = ""

        strMsg = "Two or more load cells have the same addresses!!!: XXXXX" & vbCrLf
        strMsg &= Rs485_list.Replace(vbCr, ", ") & vbCrLf
        strMsg &= "The application will terminated." & vbCrLf

        ' The message is rebuilt from scratch here. Only this second text, with XXXXX replaced by
        ' the duplicated address, is ever shown.
        strMsg = "Please note:" & vbCrLf
        strMsg &= vbCrLf
        strMsg &= "Two (or more) load cells have the same RS485 address: XXXXX." & vbCrLf
        strMsg &= "Here is the list of RS485 addresses detected:" & vbCrLf
        strMsg &= Rs485_list.Replace(vbCr, ", ") & vbCrLf
        strMsg &= vbCrLf
        strMsg &= "Click 'OK' to go on IGNORING the load cells with the same RS485 addresses" & vbCrLf
        strMsg &= vbCrLf
        strMsg &= "Or" & vbCrLf
        strMsg &= "Please set each load cell a UNIQUE RS485 address:" & vbCrLf
        strMsg &= vbCrLf
        strMsg &= "* Leave only one load cell connected to the RS485." & vbCrLf
        strMsg &= "* Run the ELRELIO-BAT-SET-RS485-ADDRESS application." & vbCrLf
        strMsg &= "* Set this load cell to an RS485 address that won" & ChrW(8217) & "t be used by any other load cell." & vbCrLf
        strMsg &= vbCrLf
        strMsg &= "Repeat this process for each of the other load cell(s), " & vbCrLf
        strMsg &= "making sure that each one is set to a UNIQUE RS485 address." & vbCrLf
        strMsg &= vbCrLf
        strMsg &= "Click 'Cancel' to terminate application." & vbCrLf

        Dim i As Integer
        Dim messageType As Integer = 0
        ' Duplicates are found by comparing each entry with the one before it. Example:
        ' {"01","01","02"} stops at i = 1 with type 2. A list with one entry skips the loop and
        ' returns 0.
        For i = 1 To RS485addr_Arr.Length - 1
            If (RS485addr_Arr(i - 1).Length <> 2) Then
                messageType = 1
                Exit For
            ElseIf (RS485addr_Arr(i) = RS485addr_Arr(i - 1)) Then
                messageType = 2
                Exit For
            ElseIf (IsRS485addressesValid(RS485addr_Arr(i - 1)) < 0) Then
                messageType = 3
                Exit For
            End If

        Next i
        If (messageType > 0) Then
            Dim sPAR As String = ""
            Select Case messageType
                Case 1
                    strMsg = "Invalid RS485-address: " & RS485addr_Arr(i - 1)
                    sPAR = "6"
                Case 2
                    strMsg = strMsg.Replace("XXXXX", RS485addr_Arr(i))
                    Dim message As DialogResult = MessageBox.Show(strMsg, "Problem with RS485 addressing", MessageBoxButtons.OKCancel, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button2)

                    If (message = DialogResult.Cancel) Then
                        Do_End_Application()
                    Else
                        ' On OK, every copy of the duplicated address is removed, so
                        ' {"01","01","02"} becomes {"02"}.
                        Dim sReminCase As String = RS485addr_Arr(i)
                        RemoveTheSameRS485Adresses(sReminCase)
                    End If

                    Return 0
                ' An address that fails IsRS485addressesValid is reported only through the return
                ' value, and no message is shown.
                Case 3
                    strMsg = "333333"
                    sPAR = "8"
                    Return messageType
                Case Else
                    sPAR = "9"
            End Select
            Call StopApplicationTheSameRS485Addresses(sPAR)
        End If

        Return messageType

    End Function

    ''' <summary>
    ''' Shows a fixed "connect boards one at a time" message whose title carries the error number in
    ''' place, then ends the application.
    ''' </summary>
    Sub StopApplicationTheSameRS485Addresses(place As String)
        Dim strMsg As String = ""
        strMsg &= "Probably two or more load cells have the same RS485 address." & vbCrLf
        strMsg &= " " & vbCrLf
        strMsg &= "Please connect the load cells ONE AT A TIME." & vbCrLf
        strMsg &= "Use the ELRELIO-BAT-SET-RS485-ADDRESS application " & vbCrLf
        strMsg &= "in order to set each load cell " & vbCrLf
        strMsg &= "a UNIQUE RS485 address." & vbCrLf
        strMsg &= " " & vbCrLf
        strMsg &= "Application will terminate." & vbCrLf

        MessageBox.Show(strMsg, "RS485 addresses error#" & place, MessageBoxButtons.OK, MessageBoxIcon.Stop)
        Do_End_Application()

    End Sub
    ''' <summary>
    ''' Inserts the current port number into the first message line in place of XXXXX. It deletes
    ''' the saved port file so the port is chosen again on the next start, then ends the
    ''' application.
    ''' </summary>
    Public Sub Show_No_boardDetected(ByVal text As String)
        Dim csCrErr As String = "Critical Error #" & text & "."
        Dim strMsg As String = csCrErr & vbCrLf & sNoBoardDetected0 & "." & vbCrLf
        strMsg = strMsg.Replace("XXXXX", (m_ELRELIOPort).ToString)
        strMsg &= sNoBoardDetected1 & vbCrLf
        strMsg &= sNoBoardDetected2
        MessageBox.Show(strMsg, csCrErr, MessageBoxButtons.OK, MessageBoxIcon.Stop)
        ' The path is relative to the current working directory.
        IO.File.Delete("..\LastPortConfigBAT.txt")
        Do_End_Application()
    End Sub

    ''' <summary>
    ''' Returns the numeric value of an address from 0 to 63, that is hex 00 to 3F. It returns -1
    ''' for non-hex text or an exception, and -2 for 64 or more, so "3A" gives 58 and "40" gives -2.
    ''' A list split on crChar2 also returns -3 for an entry that is not 2 characters and -4 for
    ''' non-hex text.
    ''' </summary>
    Public Function IsRS485addressesValid(ByVal addressesLine As String) As Integer
        Dim respon As Integer = -1
        Dim i As Integer = 0
        Dim iPrime As Integer = 0
        Try

            Dim curAddrStr As String = ""

            Dim tmp As String() = addressesLine.Split(Convert.ToChar(crChar2))
            ' A single entry is not length-checked, so "3" is accepted as 3.
            If (tmp.Length = 1) Then
                curAddrStr = tmp(i)
                If (IsValAsHex(curAddrStr)) Then
                    respon = Convert.ToInt32(curAddrStr, 16)
                    If (respon >= 64) Then
                        respon = -2
                    End If
                End If
                Return respon
            End If

            ' When every entry is valid, the value of the last entry is returned.
            For i = 0 To tmp.Length - 1
                curAddrStr = tmp(i)
                If (tmp(i).Length = 2) Then
                    If (IsValAsHex(curAddrStr)) Then
                        respon = Convert.ToInt32(curAddrStr, 16)
                        If (respon >= 64) Then
                            respon = -2
                            Exit For
                        End If
                    Else
                        respon = -4
                        Exit For
                    End If
                Else
                    respon = -3
                    Exit For
                End If
            Next

        Catch ex As Exception
            App_To_ErrorLogFile("IsRS485addressesValid() ex =" & ex.Message, 0)
        End Try

        Return respon

    End Function

    ''' <summary>
    ''' Accepts only the characters 0-9 and upper-case A-F, by their ASCII codes. Lower-case "3a"
    ''' and the empty string return False.
    ''' </summary>
    Public Function IsValAsHex(ByVal HexVal As String) As Boolean
        Dim i As Integer

        Dim cCurChar As String
        Dim iChars As Integer
        Dim iCurChar As Integer

        Dim bRes As Boolean = True
        If (HexVal = "") Then
            Return False
        End If
        iChars = HexVal.Length
        For i = 0 To iChars - 1   'go thru all charcters.

            cCurChar = HexVal.Substring(i, 1)

            iCurChar = Asc(cCurChar)


            If ((iCurChar >= 48 And iCurChar <= 57) Or (iCurChar >= 65 And iCurChar <= 70)) Then Continue For
            bRes = False
            Exit For

        Next i

        Return bRes
    End Function

    ''' <summary>
    ''' Sends cmd to the current board address and returns the reply line. The iDelay argument does
    ''' not change the call.
    ''' </summary>
    Public Function Do_Send_command(ByVal cmd As String, ByVal iDelay As Integer) As String
        Dim reStr0 As String

        reStr0 = GetLineFromSerialPortByCMD(sRS485addr & cmd)
        Return reStr0
    End Function

    Public Sub Read_simulateInvalidRS485addrFile()
        Dim i As Integer

        Try
            i = FreeFile()
            If (File.Exists(simulateInvalidRS485addrFile)) Then
                Flag_simulate_Invalid_RS_485_address = True
                FileOpen(i, simulateInvalidRS485addrFile, OpenMode.Input)
                valid_Hex_RS485Address = LineInput(i)
                ' Strips the label and trims, so "invalid_Hex_RS485Address: 3A" becomes "3A". The
                ' same applies to both lines.
                valid_Hex_RS485Address = valid_Hex_RS485Address.Replace("valid_Hex_RS485Address:", "").Trim
                invalid_Hex_RS485Address = LineInput(i)
                invalid_Hex_RS485Address = invalid_Hex_RS485Address.Replace("invalid_Hex_RS485Address:", "").Trim

                FileClose(i)
            Else
                Flag_simulate_Invalid_RS_485_address = False
            End If

        Catch ex As Exception
            FileClose(i)
            Flag_simulate_Invalid_RS_485_address = False

        End Try

    End Sub         'Read_simulateInvalidRS485addrFile()

    ''' <summary>
    ''' Rebuilds RS485addr_Arr without any entry equal to TheSameAddress, so all copies are dropped.
    ''' </summary>
    Public Sub RemoveTheSameRS485Adresses(TheSameAddress As String)
        Dim NewAdressesLine As String = ""
        Dim i As Integer

        For i = 0 To RS485addr_Arr.Length - 1
            If (RS485addr_Arr(i) <> TheSameAddress) Then
                NewAdressesLine &= RS485addr_Arr(i) & " "
            End If
        Next i

        ' The addresses are joined with spaces and split again on whitespace. If every entry was
        ' removed, "".Split() yields a single empty string, not an empty array.
        RS485addr_Arr = NewAdressesLine.Trim.Split()

    End Sub

    ''' <summary>
    ''' Writes cmd plus crChar2 and waits up to one second for a CR-terminated reply. It returns
    ''' that reply with all CRs removed. An empty reply is retried twice with 10 ms and 20 ms
    ''' pauses, then the user is asked. Address ":40" gets no retries or dialog.
    ''' </summary>
    Public Function GetLineFromSerialPortByCMD(ByVal cmd As String) As String
        Dim rateStr As String
        Dim iTryCounter As Integer = 0

LoopRepeat:
        rateStr = ""
        receivedData = ""
        receivedDataCounter = 0

        Try
            Master_M_Form.SerialPort1_Write(cmd & crChar2)

            Dim prevTicks As Long = Date.Now.Ticks
            Dim delayTicks As Long = 1000

            Dim nowTicks As Long = prevTicks
            Dim spendTicks As Long = 0
            ' 1000 × 10000 ticks of 100 ns each is a one-second timeout. DoEvents inside the loop
            ' lets other handlers run and fill receivedData while this method waits.
            delayTicks *= 10000
            Dim iEndLine As Integer = -2


            While (spendTicks < delayTicks)
                Application.DoEvents()
                spendTicks = Date.Now.Ticks - prevTicks

                ' A reply counts only once at least two receive events have been counted and a CR
                ' appears after the first character.
                If (receivedDataCounter < 2) Then
                    Continue While
                End If
                iEndLine = receivedData.LastIndexOf(vbCr)
                If (iEndLine > 0) Then
                    rateStr = receivedData.Replace(vbCr, "")

                    Exit While
                End If

            End While

        Catch ex As Exception
            Dim Err_Message As String = ex.Message
            Dim iRes As DialogResult = DialogResult.No

            ' Only the port-closed and access-denied messages lead to the dialog. Answering No
            ' reopens the port and resends the command, and other exceptions fall through with an
            ' empty result.
            If (Err_Message = csexc_PortIsClosed) Or
                (Err_Message = csexc_AcceToPortIsDenied.Replace("XXXXX", m_ELRELIOPort & "")) Then
                iRes = Errors.CommunicationProblems(ex, m_ELRELIOPort)
                If (iRes = DialogResult.No) Then
                    Master_M_Form.InitPort(m_ELRELIOPort)
                    GoTo LoopRepeat
                End If
            End If

        End Try

        If (rateStr = "") Then
            If (sRS485addr <> ":40") Then                   'rateStr will be empty because of the task "ELRELIO-BAT-443	s_ Flow-switch_BAT: implement 'Error' behaviour"
                iTryCounter += 1
                ' iTryCounter is declared above LoopRepeat, so it is not reset on jumps. After the
                ' dialog, each further No gives only one more attempt before the dialog returns.
                If (iTryCounter < 3) Then                      'This is to avoid delay for :40
                    Delay(10 * iTryCounter)
                    GoTo LoopRepeat
                End If

                If (Errors.CommunicationProblems(Nothing, m_ELRELIOPort) = DialogResult.No) Then
                    GoTo LoopRepeat
                End If
            End If
        End If

        Return rateStr

    End Function        ' GetLineFromSerialPortByCMD() As String

    ''' <summary>
    ''' Writes cmd as given, with no terminator added. It waits up to three seconds, makes no
    ''' retries and swallows all errors, returning "" in those cases.
    ''' </summary>
    Public Function GetLineFromSerialPortByCMD_OLD(ByVal cmd As String) As String
        Dim rateStr As String
        rateStr = ""
        receivedData = ""
        receivedDataCounter = 0
        Try
            Master_M_Form.SerialPort1_Write(cmd)

            Dim prevTicks As Long = Date.Now.Ticks
            Dim delayTicks As Long = 3000
            Dim nowTicks As Long = prevTicks
            Dim spendTicks As Long = 0
            delayTicks *= 10000
            Dim iEndLine As Integer = -2
            While (spendTicks < delayTicks)
                Application.DoEvents()
                spendTicks = Date.Now.Ticks - prevTicks

                If (receivedDataCounter < 2) Then
                    Continue While
                End If
                iEndLine = receivedData.LastIndexOf(vbCr)
                If (iEndLine > 0) Then
                    rateStr = receivedData.Replace(vbCr, "")

                    Exit While
                End If

            End While
            Return rateStr
        Catch

        End Try
        Return rateStr
    End Function        ' GetLineFromSerialPortByCMD_OLD() As String


    ''' <summary>
    ''' Same as SerialPortOpen but discards the result.
    ''' </summary>
    Public Sub SerialPortOpenOLD(ByVal portNr As Integer)
        Master_M_Form.InitPort(portNr)
    End Sub

    ''' <summary>
    ''' Writes a four-line port configuration only if none exists yet and the user has picked a port
    ''' name. An existing file is never overwritten, and write errors are ignored.
    ''' </summary>
    Sub Save_LastPortName_Config(ByVal PortNr As Integer)
        Dim sContent() As String

        If File.Exists(qLastPortConfig_fileFull) = False _
            And PortNameSelectedByUser <> "" Then
            Try
                ReDim Preserve sContent(3)

                ' The lines are, in order: a header, the chosen port name, an end marker and the
                ' start baud rate.
                sContent(0) = "LastPortsConfigELRELIO-WIM"
                sContent(1) = PortNameSelectedByUser
                sContent(2) = "EndLastPortsNumberConfig"
                sContent(3) = "RS485StartBaudrate:" & iBaudRateCur.ToString

                File.WriteAllLines(qLastPortConfig_fileFull, sContent)

            Catch ex As Exception
            End Try
        End If

    End Sub

    ''' <summary>
    ''' Sends a "w" write for parameter addr and returns the echoed value when it matches. Otherwise
    ''' it returns the raw reply. A timeout exception gets one retry, because iTryCounter starts at
    ''' 1, and the second failure is logged.
    ''' </summary>
    Public Function SaveELRELIO_BAT_Param(ByVal addr As String, ByVal paramValue As Single) As String
        Dim sZero As String = ""
        subName = "SaveELRELIO_BAT_Param()"
        ' Single-character addresses are sent zero-padded, so "5" becomes "w05,<value>". The reply
        ' is compared by CInt, so an echoed "05" or "5" both match.
        If (addr.Length = 1) Then
            sZero = "0"
        End If
        Dim iTryCounter As Integer = 1
        addr = addr.Replace(vbCr, "")
        Dim sCmd As String
        Dim sRes As String

RepeatCmd:
        sCmd = sRS485addr & "w" & sZero & addr & "," & paramValue & vbCr
        sRes = GetLineFromSerialPortByCMD(sCmd)
        Try
            ' The reply is expected as "<param> <value>" after spaces are collapsed. A missing
            ' second part throws and is handled below, and the raw reply is kept.
            Dim sParts() As String = OneSpaceSeporatorOnly(sRes).Split()
            If (CInt(sParts(0)) = CInt(addr)) Then
                If (IsNumeric2(sParts(1))) Then
                    If (Math.Abs(paramValue - CSng(sParts(1))) < 0.0000001) Then
                        sRes = sParts(1)
                    End If
                End If
            End If
        Catch ex As Exception
            If (ex.Message.IndexOf("Read Error: Timeout error") >= 0) Then
                iTryCounter += 1
                If (iTryCounter < 3) Then
                    GoTo RepeatCmd
                End If
                App_To_ErrorLogFile(ex.Message, 0)
            End If
        End Try

        Return sRes
    End Function
End Module
