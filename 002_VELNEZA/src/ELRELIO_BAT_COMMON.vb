' Shared state and helpers for a program that talks to load-cell boards over a serial RS485 link.
' It holds serial-number register commands, a ten-sample moving-average weight filter, hex and
' address validation, packing of up to three characters into an Int32, and error logging with
' message boxes. The filter keeps its samples, running sum and next index in private fields, so
' init_Wgt_Filter must seed them before Get_Wgt_AfterFilter2 is fed readings. Board queries go
' through Do_Send_command and Do_Send_command2, and CommunicationTest decides from an exception's
' message whether to carry on or end the application. Several helpers write straight to controls
' on zast, F_SEL_PRT, Master_M_Form and Frm_SingleELRELIO_BAT.
Imports System.IO

Partial Module ELRELIO_BAT_COMMON

    Public ErrorControl As Control 'Control where error was occured

    Public Flag_Msg_NO As Boolean = False
    Public iStartTimeCurrentPassword As Integer = 0 'time GetTickCount when password is activated, 0-if never set, other - tickCount

    Public txtSerialNumber_Text As String = ""
    Public LbLSerialNumberD_Text As String = ""

    ''' <summary>
    ''' Each of these three arrays has five slots, 0 to 4, matching the five register commands
    ''' filled in by Init_SerialNumber_R_Command and Init_SerialNumber_W_Command.
    ''' </summary>
    Public iCalib_SerialNumber(4) As Int64 'ST48-ST52
    Public iCalib_SerialNumberR(4) As String
    Public iCalib_SerialNumberW(4) As String

    Public InvalidCalibParams1 As String = "Load cell’s calibration is corrupt."
    Public InvalidCalibParams2 As String = "Please apply a FULL calibration procedure,"
    Public InvalidCalibParams3 As String = "that is, define the ‘zero’ level and at least one weight."

    ''' <summary>
    ''' The text holds the placeholder XXXXX for the port.
    ''' </summary>
    Public sNoBoardDetected0 As String = "No load cell detected in port XXXXX."
    Public sNoBoardDetected1 As String = "Check your system."
    Public sNoBoardDetected2 As String = "This application will terminate."
    Public Flag_InvalidCalibParams As Boolean = False    'When board declares that calibration parameters are invalid

    ''' <summary>
    ''' CompareReal_and_Last_weights puts this prefix in front of the "#LW" command it sends.
    ''' </summary>
    Public sRS485addr As String = ":ax"   'all RS485 addresses of Load cells in the system
    'when adress = 1 a = 0110 0001, x = 120, when adress = 2, ax = 0110 0001 0111 1000
    Public m_ELRELIOPort As Integer = 0
    Public sUnitTempC As String = "°C"
    Public CurrRS485Address As Integer = 1

    Public RS485address_Flag As Boolean = False

    Public Const cmdCurrWgt As String = "!"   '33 Current Weight
    Public Const cmdLastWgt As String = "#LW" 'Last weight of the Current Weight
    Public Const cmdStabWgt As String = "_"   '95 Current Stable Weight (until the next stable)

    ''' <summary>
    ''' Upper bound 255 gives 256 entries, indices 0 to 255.
    ''' </summary>
    Public Serial_Number(255) As String

    Friend Const RS485MAX_SIZE As Integer = 64

    ''' <summary>
    ''' A DateTime tick is 100 ns, so 10,000,000 ticks make one second, the unit of the values
    ''' returned by Get_TicksFromBoardDateTime.
    ''' </summary>
    Public Const Ticks2Sec As Long = 10000000

    ''' <summary>
    ''' Upper bound RS485MAX_SIZE gives slots 0 to 64. IsRS485addressesValid turns anything above 64
    ''' into -2, so every address it accepts can index this array.
    ''' </summary>
    Friend iDelay12Param(RS485MAX_SIZE) As Integer

    Public bWirelessComm As Boolean = False
    Public ciDeltaDelayWiless As Integer = 200
    ''' <summary>
    ''' Starts at the 200 held in ciDeltaDelayWiless.
    ''' </summary>
    Public DeltaDelayWiless As Integer = ciDeltaDelayWiless

    ''' <summary>
    ''' GetCommErrValue returns this text in place of a reading after a communication failure.
    ''' </summary>
    Public Const CommErrValue As String = "-99.0"

    Public RS485addr_Arr As String()

    Private Const WGT_buffer_size As Integer = 10
    ''' <summary>
    ''' Upper bound 10 allocates 11 slots, but the filter only reads and writes slots 0 to 9.
    ''' </summary>
    Private WGT_samples(WGT_buffer_size) As Single
    Private Wgt_youngest_index As Integer = 0
    Public Const csELRELIO_WIM_Default_Value As String = "-1.797693e+308"

    ''' <summary>
    ''' Running sum of the ten used slots. It is updated with each sample so the average needs no
    ''' loop.
    ''' </summary>
    Private WGT_SUM_samples As Single

    Public sCard_version As String  ' if card version >= 3 then do not use INIT after manual change


    Public Const csWirelessComm As String = "ELTIMA" '"DIGI-PB"  "DIGI-PB"=Bluetooth, "ELTIMA"= Wireless

    Private successCounter As Integer = 0
    Public GlobalCommand As String = ""
    Public iMainLoopCounter As Long = 0
    Public StartErrorTime As Integer = 0

    ''' <summary>
    ''' Trims the ends and then repeats Replace until no double space is left. Each pass roughly
    ''' halves a run: five spaces become three, then two, then one. Only the space character is
    ''' collapsed; tabs are kept.
    ''' </summary>
    Public Function OneSpaceSeporatorOnly(ByVal LineWithSpaces As String) As String
        Dim Result As String = LineWithSpaces.Trim.Replace("  ", " ")
        Do Until Result.IndexOf("  ") < 0
            Result = Result.Replace("  ", " ")
        Loop
        Return Result
    End Function 'OneSpaceSeporatorOnly

    ''' <summary>
    ''' Fills slots 0 to 9 with CurWgt and sets the sum to 10 × CurWgt, so the first filtered value
    ''' equals CurWgt. Index 9 makes the next sample overwrite slot 9 first and then wrap to 0.
    ''' </summary>
    Public Sub init_Wgt_Filter(ByVal CurWgt As Single)
        Dim i As Integer
        WGT_SUM_samples = CurWgt * WGT_buffer_size
        Wgt_youngest_index = WGT_buffer_size - 1
        For i = 0 To WGT_buffer_size - 1
            WGT_samples(i) = CurWgt
        Next
    End Sub 'init_Wgt_Filter

    ''' <summary>
    ''' Swaps the sample at the current index out of the sum and the new one in, then averages over
    ''' ten. Seeded at 10.0, a reading of 20.0 gives (100 − 10 + 20) / 10 = 11.0. Without seeding,
    ''' the sum and slots start at zero, so the output ramps up from 0.
    ''' </summary>
    Public Function Get_Wgt_AfterFilter2(ByVal CurWgt As Single) As Single
        Dim Result As Single
        WGT_SUM_samples -= WGT_samples(Wgt_youngest_index)
        WGT_samples(Wgt_youngest_index) = CurWgt
        WGT_SUM_samples += WGT_samples(Wgt_youngest_index)
        Wgt_youngest_index += 1
        ' The wrap keeps the index in 0..9, so it always points at the oldest sample.
        If Wgt_youngest_index >= WGT_buffer_size Then
            Wgt_youngest_index = 0
        End If
        Result = WGT_SUM_samples / WGT_buffer_size
        Return Result
    End Function 'Get_Wgt_AfterFilter2

    ''' <summary>
    ''' Right-aligns value: pads spaces on the left up to size, then appends one trailing space,
    ''' giving size + 1 characters. For example, size 6 and "12.5" give "  12.5 ". A value already
    ''' at least size long is returned unchanged, with no trailing space.
    ''' </summary>
    Public Function GetFormatedValue(ByVal size As Integer, ByVal value As String) As String
        Dim Result, sStringOfSpaces As String, tmpLen As Integer
        Result = value
        sStringOfSpaces = ""

        tmpLen = Result.Length
        If tmpLen < size Then
            sStringOfSpaces = New String(Convert.ToChar(" "), size - tmpLen)
            Result = sStringOfSpaces + Result + " "
        End If

        Return Result
    End Function

    Public sUnits_Arr As String() = New String() {"g", "kg", "ton", "oz", "lb", "N", "kN", "other"}

    ''' <summary>
    ''' Builds the read commands R266 to R270 in slots 0 to 4, each ended by a carriage return.
    ''' </summary>
    Public Sub Init_SerialNumber_R_Command()
        Dim i As Integer = -1
        i += 1 : iCalib_SerialNumberR(i) = "R266" + Chr(13)
        i += 1 : iCalib_SerialNumberR(i) = "R267" + Chr(13)
        i += 1 : iCalib_SerialNumberR(i) = "R268" + Chr(13)
        i += 1 : iCalib_SerialNumberR(i) = "R269" + Chr(13)
        i += 1 : iCalib_SerialNumberR(i) = "R270" + Chr(13)
    End Sub

    ''' <summary>
    ''' Write counterparts, w266 to w270, in the same slot order, each ended by a carriage return.
    ''' </summary>
    Public Sub Init_SerialNumber_W_Command()
        Dim i As Integer = -1
        i += 1 : iCalib_SerialNumberW(i) = "w266" + Chr(13)
        i += 1 : iCalib_SerialNumberW(i) = "w267" + Chr(13)
        i += 1 : iCalib_SerialNumberW(i) = "w268" + Chr(13)
        i += 1 : iCalib_SerialNumberW(i) = "w269" + Chr(13)
        i += 1 : iCalib_SerialNumberW(i) = "w270" + Chr(13)
    End Sub

#Region "Maintenance TimeOut General Purposes"
    ''' <summary>
    ''' Dispatches on the form's name; forms other than zast and Master_M_Form are ignored. Each bar
    ''' is clamped at Maximum, because a ProgressBar throws when Value goes above Maximum. A step on
    ''' zast also advances F_SEL_PRT's bar, and zast's bar is hidden once it saturates.
    ''' </summary>
    Public Sub Add_Step_Show_ProgrBar(ByVal frm As Form, ByVal add_x As Integer)
        Dim CurFormName As String = frm.Name
        Select Case (CurFormName)
            Case zast.Name
                If zast.ProgressBar1.Value + add_x > zast.ProgressBar1.Maximum Then
                    zast.ProgressBar1.Value = zast.ProgressBar1.Maximum
                    zast.ProgressBar1.Visible = False
                Else
                    zast.ProgressBar1.Value += add_x
                End If

                If F_SEL_PRT.ProgressBar1.Value + add_x > F_SEL_PRT.ProgressBar1.Maximum Then
                    F_SEL_PRT.ProgressBar1.Value = F_SEL_PRT.ProgressBar1.Maximum
                Else
                    F_SEL_PRT.ProgressBar1.Value += add_x
                End If
            Case Master_M_Form.Name
                Master_M_Form.ProgressBar1.Visible = True
                If Master_M_Form.ProgressBar1.Value + add_x > Master_M_Form.ProgressBar1.Maximum Then
                    Master_M_Form.ProgressBar1.Value = Master_M_Form.ProgressBar1.Maximum
                Else
                    Master_M_Form.ProgressBar1.Value += add_x
                End If
        End Select
    End Sub
#End Region

#Region "Flash functions group"
    ''' <summary>
    ''' Takes the low byte up to three times and prepends it as a character, shifting right after
    ''' each nonzero byte. For 0x414243 the steps give "C", then "BC", then "ABC", leaving 0.
    ''' Whatever is still left after the loop adds its low byte as a fourth leading character.
    ''' </summary>
    Public Function Get_3_Chars_From_Int32(ByVal int_32 As Int32) As String
        Dim intChr, intMask, i As Int32
        Dim Result As String
        Dim LocalBytes As Int32

        LocalBytes = int_32
        intMask = 255
        Result = ""
        For i = 0 To 2
            'get next Char
            intChr = LocalBytes And intMask
            If intChr <> 0 Then
                'concatenate
                Result = Chr(intChr) + Result
                LocalBytes = LocalBytes >> 8
            End If
        Next i

        If LocalBytes > 0 Then
            intChr = LocalBytes And intMask
            Result = Chr(intChr) + Result
        End If

        Return (Result)
    End Function 'End Get_3_Chars_From_Int32()

    ''' <summary>
    ''' Packs the characters big-endian: each code is added, then shifted left by 8 except after the
    ''' last one, so "ABC" gives 0x414243. An empty string or one longer than three characters
    ''' returns 0.
    ''' </summary>
    Public Function Get_Int32_From_3_Chars(ByVal s3_Chars As String) As Int32
        Dim intChr, i As Byte
        Dim sLEN As Integer
        Dim Result As Int32

        sLEN = s3_Chars.Length
        If sLEN > 3 OrElse sLEN < 1 Then
            Return 0
        End If

        Result = 0
        For i = 0 To (sLEN - 1)
            intChr = Asc(s3_Chars.Substring(i, 1))
            Result += intChr
            If i < (sLEN - 1) Then
                Result = Result << 8
            End If
        Next i

        Return Result
    End Function 'END Get_Int32_From_3_Chars(ByVal s3_Chars As String) As Int32

#End Region

#Region "Time Out Security - General purposes"

    ''' <summary>
    ''' A set Flag_Msg_NO is consumed without touching the timer. Otherwise the password start time
    ''' is restarted from GetTickCount, but only when it is already nonzero, so 0 keeps meaning
    ''' "never set".
    ''' </summary>
    Public Sub Update_PW_Timeout()
        If Flag_Msg_NO Then
            Flag_Msg_NO = False
        Else
            If iStartTimeCurrentPassword Then
                iStartTimeCurrentPassword = GetTickCount()
            End If
        End If
    End Sub 'End Sub Update_PW_Timeout()
#End Region

#Region "Do_Parkenson(Optional ByVal ctrl1 As Control"
    ''' <summary>
    ''' Moves both controls by dx pixels. Positive dx colours them red; zero or negative dx colours
    ''' them black. Refresh repaints at once, without waiting for the message loop.
    ''' </summary>
    Public Sub Do_Parkenson(ByRef LbL As Control, ByRef ctrl As Control, ByVal dx As Integer)
        Dim NewColor As System.Drawing.Color = Drawing.Color.Red

        If dx <= 0 Then 'back to black !!!!!!!!!!!!
            NewColor = Drawing.Color.Black
        End If

        LbL.Left += dx
        ctrl.Left += dx
        LbL.ForeColor = NewColor
        ctrl.ForeColor = NewColor
        ctrl.Refresh()
        LbL.Refresh()
    End Sub 'Do_Parkenson

    Private TimerParkensonCounter As Long = 0

    ''' <summary>
    ''' The private counter alternates −2 and +2 on each call, starting with −2, so the pair jitters
    ''' between two positions and ends in place after every even number of calls.
    ''' </summary>
    Public Sub Do_DoubleParkensonByTimer(ByRef LbL As Control, ByRef ctrl As Control)
        Dim dx As Integer = 2
        TimerParkensonCounter += 1
        If TimerParkensonCounter Mod 2 = 0 Then
            Do_Parkenson(LbL, ctrl, dx)
        Else
            Do_Parkenson(LbL, ctrl, -dx)
        End If
    End Sub

    ''' <summary>
    ''' Direction follows the parity of iMainLoopCounter, so the controls only swing back if that
    ''' counter changes between calls.
    ''' </summary>
    Public Sub Do_DoubleParkenson(ByRef LbL As Control, ByRef ctrl As Control)
        Dim dx As Integer = 2
        If iMainLoopCounter Mod 2 = 0 Then
            Do_Parkenson(LbL, ctrl, dx)
        Else
            Do_Parkenson(LbL, ctrl, -dx)
        End If
    End Sub

    ''' <summary>
    ''' Same jitter, with the parity taken from the caller's counter.
    ''' </summary>
    Public Sub Do_DoubleParkenson(ByRef LbL As Control, ByRef ctrl As Control, ByVal LocalCounter As Integer)
        Dim dx As Integer = 2
        If LocalCounter Mod 2 = 0 Then
            Do_Parkenson(LbL, ctrl, dx)
        Else
            Do_Parkenson(LbL, ctrl, -dx)
        End If
    End Sub

#End Region

    ''' <summary>
    ''' Splits on CR. A single entry may be any length of uppercase hex and returns its value, -1 if
    ''' it is not hex, or -2 if it is above 64. With several entries, each must be exactly two
    ''' characters: the first wrong length gives -3, and the first value above 64 gives -2.
    ''' Otherwise the last valid value is returned; for example, "0A" CR "41" gives -2 because 0x41
    ''' is 65. An exception shows a message and returns the result reached so far.
    ''' </summary>
    Public Function IsRS485addressesValid(ByVal addressesLine As String) As Integer
        Dim sProcName As String = "()"
        Dim AddrArr() As String
        Dim Result As Integer = -1
        Dim i As Integer = 0
        Try
            Dim sAddr As String = ""
            AddrArr = addressesLine.Split(Convert.ToChar(vbCr))
            If AddrArr.Length = 1 Then
                sAddr = AddrArr(i)
                If IsValAsHex(sAddr) Then
                    Result = Convert.ToInt32(sAddr, 16)
                    If Result > RS485MAX_SIZE Then
                        Result = -2
                    End If
                End If
                Return Result
            End If

            For i = 0 To AddrArr.Length - 1
                sAddr = AddrArr(i)
                If AddrArr(i).Length = 2 Then
                    If IsValAsHex(sAddr) Then
                        Result = Convert.ToInt32(sAddr, 16)
                        If Result > RS485MAX_SIZE Then
                            Result = -2
                            Exit For
                        End If
                    End If
                Else
                    Result = -3
                    Exit For
                End If
            Next
        Catch ex As Exception
            StopMessageBox(sProcName + "Err 2:" + ex.Message, Nothing)
        End Try
        Return Result
    End Function 'IsRS485addressesValid

    ''' <summary>
    ''' Accepts only ASCII 48–57 (0–9) and 65–70 (uppercase A–F), so lowercase hex fails. And binds
    ''' tighter than Or, so the test reads as digit Or A–F. An empty string returns False.
    ''' </summary>
    Public Function IsValAsHex(ByVal HexVal As String) As Boolean
        Dim i As Integer
        Dim sChr As String
        Dim Result As Boolean = True
        If HexVal = "" Then
            Return False
        End If

        For i = 0 To HexVal.Length - 1
            sChr = HexVal.Substring(i, 1)
            If Not (Asc(sChr) >= 48 And Asc(sChr) <= 57 Or Asc(sChr) >= 65 And Asc(sChr) <= 70) Then
                Result = False
                Exit For
            End If
        Next
        Return Result
    End Function 'IsValAsHex

    ''' <summary>
    ''' Sends "#FL" and reads the first whitespace-separated token of the reply. A numeric token
    ''' becomes the result, a non-numeric one gives -1, and an exception gives -2. A result of 0
    ''' marks the calibration as invalid: the flag is set and the corrupt-calibration message is
    ''' shown.
    ''' </summary>
    Public Function Get_Check_Calib_Status() As Integer
        Dim sRes As String = ""
        Dim Result As Integer = -10
        Try
            sRes = Do_Send_command2("#FL", 222)
            Dim sArr() As String = sRes.Split()
            If IsNumeric2(sArr(0)) Then
                Result = CInt(sArr(0))
            Else
                Result = -1
            End If
        Catch ex As Exception
            Result = -2
        End Try

        If Result = 0 Then
            Flag_InvalidCalibParams = True
            Show_MsgBoxCalibCorrupt()
        End If
        Return Result
    End Function 'Get_Check_Calib_Status

    Public Sub Show_MsgBoxCalibCorrupt()
        Dim Msg As String = CommonMessages.PleaseNote + vbCrLf + vbCrLf
        Msg += InvalidCalibParams1 + vbCrLf
        Msg += InvalidCalibParams2 + vbCrLf
        Msg += InvalidCalibParams3 + vbCrLf
        MessageBox.Show(Msg, CommonMessages.cAttention, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
    End Sub 'Show_MsgBoxCalibCorrupt

    ''' <summary>
    ''' Messages containing the write-error text after the first character, or the format-error
    ''' message, fall through to ErrHndl: ten Beep calls (first argument 5000/Key, from 5000 down to
    ''' 500), then a not-connected message. A read timeout skips straight to Exit_Try. The
    ''' uninitialized-port message returns True, and any other message returns False.
    ''' </summary>
    Public Function CommunicationTest(ByVal exp As Exception) As Boolean
        Dim Result As Boolean = False
        Dim Key As Integer
        With exp.Message
            If .IndexOf("rite Error - Bytes Written ") > 0 Then

            Else
                If .ToString = "Read Error: Timeout error" Then
                    GoTo Exit_Try
                ElseIf .ToString = "Write Error - Bytes Written 0 of 1" Then
                    GoTo ErrHndl
                ElseIf .ToString = "Input string was not in a correct format." Then
                    GoTo ErrHndl
                ElseIf .ToString = "Please initialize and open port before using this method" Then
                    Result = True
                End If
                Return Result
            End If
        End With

ErrHndl:
        For Key = 1 To WGT_buffer_size
            Beep(5000 / Key, 50)
        Next
        MessageBox.Show(CommonMessages.Card_not_connected,
                        CommonMessages.cAttention, MessageBoxButtons.OK, MessageBoxIcon.Information)
Exit_Try:
        Result = False
        Try
            Result = True
            ' Returns True only while m_ELRELIOPort is still an ELRELIO port; otherwise the application
            ' is ended.
            If Is_ELRELIO_Port(m_ELRELIOPort) = True Then
                Return Result
            End If
            Do_End_Application()
        Catch ex As Exception
            Do_End_Application()
        End Try
        Do_End_Application()
    End Function

    ''' <summary>
    ''' Sends "s" and returns the reply. A GlobalCommand other than "s" is only logged, and the
    ''' reply is still returned. An exception gives an empty string.
    ''' </summary>
    Public Function GetCurrBoardTime() As String
        Dim Result As String = ""
        Try
            Result = Do_Send_command("s", 234)
            If GlobalCommand <> "s" Then
                AddNewWirelessCommErrLogFile("GetCurrBoardTime", " " + GlobalCommand + " <> s")
            End If

        Catch ex As Exception
            Result = ""
        End Try

        Return Result
    End Function

    Public dtRTCYEAR As String = "291"
    Public dtRTCMON As String = "292"
    Public dtRTCDAY As String = "293"
    Public dtRTCDOW As String = "294"
    Public dtRTCHOUR As String = "295"
    Public dtRTCMIN As String = "296"
    Public dtRTCSEC As String = "297" 'ST75 - ST81

    ''' <summary>
    ''' A relative path, resolved against the current directory. BtnSelectAnotherPort_Click deletes
    ''' this file to force a new port choice.
    ''' </summary>
    Public LastPortConfig_file As String = "..\LastPortConfigBAT.txt"

    ''' <summary>
    ''' Put in front of each log line. App_To_ErrorLogFile resets it to "&gt;&gt;" after each
    ''' successful write.
    ''' </summary>
    Public subName As String = "<<"

    ''' <summary>
    ''' Once the port is known, an existing ErrorLogFilePORT.txt is renamed by copy-then-delete to a
    ''' name carrying the port number. sErrorLogFile is only reassigned in that branch. Each call
    ''' appends a line with the time, subName, the message and a running counter. When show_msgbx
    ''' &gt; 0, a dialog shows the counter, and Cancel ends the application.
    ''' </summary>
    Public Sub App_To_ErrorLogFile(ByVal MsgText As String, ByVal show_msgbx As Integer)
        Dim FileID As Integer = FreeFile()
        Dim CurTime As Date = Now
        Try
            If m_ELRELIOPort > 0 Then
                If File.Exists("ErrorLogFilePORT.txt") Then
                    ' Port 3, for example, gives ErrorLogFile3.txt.
                    sErrorLogFile = "ErrorLogFilePORT.txt".Replace("PORT", m_ELRELIOPort)
                    File.Copy("ErrorLogFilePORT.txt", sErrorLogFile, True)
                    File.Delete("ErrorLogFilePORT.txt")
                End If
            End If
            FileOpen(FileID, ApplDir + "\" + sErrorLogFile, OpenMode.Append)
            iErrLogFileCounter += 1

            Dim sCurTime As String = CurTime.ToString
            PrintLine(FileID, sCurTime + " Sub:" + subName + " " + MsgText + "  Err = " & iErrLogFileCounter)

            FileClose(FileID)
            If show_msgbx > 0 Then
                Dim Msg As String = ""
                Msg += UnexpStopMsg1
                Msg += vbCrLf + UnexpStopMsg2
                Msg += vbCrLf + UnexpStopMsg3
                Msg += vbCrLf + UnexpStopMsg4.Replace("XXXXX", iErrLogFileCounter)
                Msg += vbCrLf + UnexpStopMsg5
                Msg += vbCrLf + UnexpStopMsg6
                Msg += vbCrLf + UnexpStopMsg7
                Dim ClickedButton As DialogResult =
                            MessageBox.Show(Msg, CommonMessages.cAttention,
                                    MessageBoxButtons.OKCancel,
                                    MessageBoxIcon.Exclamation,
                                    MessageBoxDefaultButton.Button1)
                If ClickedButton = DialogResult.Cancel Then
                    Master_M_Form.End_Application()
                End If
            End If
            ' Later entries show ">>" unless the caller sets subName again. Every exception here
            ' is swallowed, once the log is closed, so logging never fails the caller.
            subName = ">>"
        Catch ex As Exception
            FileClose(FileID)
        End Try
    End Sub

    ''' <summary>
    ''' Dashes and dots become spaces before splitting on whitespace, giving day, month, year, hour,
    ''' minute, second in that order. Colons are not separators. Fields must be separated by a
    ''' single character, because adjacent separators produce an empty token that CInt rejects. Bad
    ''' values throw to the caller.
    ''' </summary>
    Public Function Get_TicksFromBoardDateTime(ByVal DDMMYYYY_HHmnSS As String) As Int64
        Dim StArr() As String = DDMMYYYY_HHmnSS.Trim.Replace("-", " ").Replace(".", " ").Split()
        Dim iDay As Integer = CInt(StArr(0))
        Dim iMon As Integer = CInt(StArr(1))
        Dim iYear As Integer = CInt(StArr(2))
        Dim iHours As Integer = CInt(StArr(3))
        Dim iMin As Integer = CInt(StArr(4))
        Dim iSec As Integer = CInt(StArr(5))
        Dim RecTime As New DateTime(iYear, iMon, iDay, iHours, iMin, iSec)
        Return RecTime.Ticks
    End Function

    ''' <summary>
    ''' The label steps one pixel on each call: an even Left moves right in red, an odd Left moves
    ''' left in black. The same text goes to both forms' labels. After a 111 pause and a log entry,
    ''' it returns CommErrValue whatever Comments holds.
    ''' </summary>
    Public Function GetCommErrValue(ByVal Comments As String) As String
        Dim Result As String = "Communication problem! " + Comments
        Dim tmpColor As Color = Color.Black
        If Frm_SingleELRELIO_BAT.LbLErrMessage.Left Mod 2 = 0 Then
            Frm_SingleELRELIO_BAT.LbLErrMessage.Left += 1
            tmpColor = Color.Red
        Else
            Frm_SingleELRELIO_BAT.LbLErrMessage.Left -= 1
        End If

        Master_M_Form.lblErrMessage.ForeColor = tmpColor
        Master_M_Form.lblErrMessage.Text = Result

        Frm_SingleELRELIO_BAT.LbLErrMessage.Text = Result
        Frm_SingleELRELIO_BAT.LbLErrMessage.ForeColor = tmpColor
        Delay(111)

        AddNewWirelessCommErrLogFile("SetCommErrValue(): ", "  CommErrValue = " + CommErrValue)

        Return CommErrValue
    End Function

End Module
