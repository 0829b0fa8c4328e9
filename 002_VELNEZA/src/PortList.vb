' Queries load cells over the serial port, chooses which serial ports to offer, and keeps the
' expected load-cell count in a small text file. GetLineFromSerialPortBy2Quest sends ":??" and
' polls the shared receive buffer for up to five seconds. It can stop early once the number of
' carriage-return-separated replies matches the count from Get_MaximalExpectedNumberOfLoadCells.
' Save_MaximalExpectedNumberOfLoadCells writes that count from RS485addr_Arr, so a later query can
' return as soon as that many replies arrive. Port names come either from device enumeration
' filtered by IsValid_ELRELIO_BAT_Port, or from a text file written by an external helper program.
Imports System.Text
Imports System.IO
Imports VELNEZA.CommonMessages
Imports VELNEZA.SimulatingBoards
Imports VELNEZA.GlobalConsts

Module PortList

    Public qLastPortConfig_fileFull As String


    Public PortFullNames() As String

    Public Const csMaximalExpectedNumberOfLoadCells_txt = "MaximalExpectedNumberOfLoadCells.txt"
    Public Const csMaximalExpectedNumberOfLoadCells = "MaximalExpectedNumberOfLoadCells:"
    Public Const msTooManyBoardsMain1 As String = "Please note:"
    Public Const gmsTooManyBoardsMain2 As String = "XXXXX load cell(s) were detected in port #YYYYY."
    Public Const msTooManyBoardsMain3 As String = "Click 'OK’ if it meets your expectation."
    Public Const msTooManyBoardsMain4 As String =
        "Otherwise: Make sure that all load cells are well-connected To RS485,"
    Public Const msTooManyBoardsMain6 As String =
        "And that each of them has a unique RS485 address. Then, click 'Retry’."
    Public Const gmsTooManyBoardsMain7 As String =
        "Click 'ZZZZZ' to choose another port"


    Public gsLastRS485SelectedAddress As String = ":00"

    Public PortNameSelectedByUser As String = ""
    Private EstimatedNumberOfLoadCells As Integer = 0
    Private PortFullNames_txt As String = "PortFullNames.txt"
    Public ApplicationFolder As String = ""


    ''' <summary>
    ''' Sends the broadcast query ":??" and collects every reply that arrives within five seconds,
    ''' returning the buffer trimmed. The wait ends early only when a positive expected count is
    ''' known and the buffer splits into exactly that count plus one pieces.
    ''' </summary>
    Public Function GetLineFromSerialPortBy2Quest() As String
        Dim s As String = ""
        Dim qCmd As String = ":??"
        ' A result of 0 (no file, or an unreadable value) turns off the early exit, so the loop
        ' always runs the full five seconds.
        Dim MaxN As Integer = Get_MaximalExpectedNumberOfLoadCells()
        ' The shared buffer and counter are reset before writing, so only text received after this
        ' query is examined.
        receivedData = ""
        receivedDataCounter = 0
        Try
            Master_M_Form.SerialPort1_Write(qCmd)
            Dim datCurrent As DateTime
            Dim Ticks As Long = DateTime.Now.Ticks
            Dim TicksBeg As Long = Ticks
            Dim waitTime As Long = 5 * 1000
            Dim TicksDelta As Long = 0
            ' 5 * 1000 ms times 10000 ticks per millisecond gives 50,000,000 ticks of 100 ns,
            ' which is five seconds.
            waitTime = waitTime * 10000
            datCurrent = DateTime.Now
            Ticks = datCurrent.Ticks

            Dim qCounter As Integer = 0
            Dim nLastFeedEndMark As Integer = -2
            While TicksDelta < waitTime
                datCurrent = DateTime.Now
                ' The loop busy-waits, and DoEvents lets pending window messages run so the form
                ' stays responsive meanwhile.
                Application.DoEvents()
                qCounter += 1
                ' The progress bar updates only on passes that land exactly on a millisecond value
                ' of 0 or 500, so some half-seconds can pass without an update.
                If (datCurrent.Millisecond Mod 500) = 0 Then
                    zast.show_ProgressBar_Value()
                End If
                TicksDelta = datCurrent.Ticks - Ticks
                If (receivedDataCounter >= 2) Then
                    nLastFeedEndMark = receivedData.LastIndexOf(vbCr)
                    ' A carriage return at index 0 alone does not count; the buffer must hold some
                    ' text before its last carriage return.
                    If (nLastFeedEndMark > 0) Then
                        s = receivedData
                        If (MaxN > 0) Then
                            Dim qStr() As String = s.Split(vbCr.ToCharArray)
                            ' For example, with MaxN = 3 the buffer "a" & vbCr & "b" & vbCr & "c"
                            ' & vbCr splits into four pieces, the last one empty, so three
                            ' complete replies end the wait.
                            If (qStr.Length = 1 + MaxN) Then
                                Exit While
                            End If
                        End If
                    End If
                End If
            End While
            GetLineFromSerialPortBy2Quest = s.Trim
        Catch ex As Exception
            Dim msg As String = ex.Message
            GoTo ErrHandl
        End Try
        Exit Function
ErrHandl:
        GetLineFromSerialPortBy2Quest = s
    End Function


    ''' <summary>
    ''' Same query and five-second window, but it never exits early: it always waits the full time
    ''' and returns the latest buffer that contains a carriage return.
    ''' </summary>
    Public Function GetLineFromSerialPortBy2QuestOLD() As String
        Dim s As String = ""
        Dim qCmd As String = ":??"
        Dim MaxN As Integer = Get_MaximalExpectedNumberOfLoadCells()
        receivedData = ""
        receivedDataCounter = 0

        Try
            Master_M_Form.SerialPort1_Write(qCmd)
            Dim Ticks As Long = DateTime.Now.Ticks
            Dim TicksBeg As Long = Ticks
            Dim waitTime As Long = 5 * 1000
            Dim TicksDelta As Long = 0
            waitTime = waitTime * 10000
            Dim datCurrent As DateTime = DateTime.Now
            Ticks = datCurrent.Ticks

            Dim nLastFeedEndMark As Integer = -2
            While TicksDelta < waitTime
                datCurrent = DateTime.Now
                Application.DoEvents()
                If (datCurrent.Millisecond Mod 500) = 0 Then
                    zast.show_ProgressBar_Value()
                End If
                TicksDelta = datCurrent.Ticks - Ticks
                If (receivedDataCounter >= 2) Then
                    nLastFeedEndMark = receivedData.LastIndexOf(vbCr)
                    If (nLastFeedEndMark > 0) Then
                        s = receivedData
                    End If
                End If
            End While
            GetLineFromSerialPortBy2QuestOLD = s.Trim
        Catch ex As Exception
            Dim msg As String = ex.Message
            Dim iPort = m_ELRELIOPort
            GoTo ErrHandl
        End Try
        Exit Function
ErrHandl:
        GetLineFromSerialPortBy2QuestOLD = s
    End Function

    ''' <summary>
    ''' Fills PortFullNames with ports that pass IsValid_ELRELIO_BAT_Port and returns their count.
    ''' ReDim Preserve keeps old contents, so entries past the count may hold names from an earlier
    ''' call.
    ''' </summary>
    Public Function GetAll_Valid_PortsNew() As Integer
        Dim PortFullName As New StringBuilder("")
        Dim curIdx As UInt32 = 0
        Dim idxValidPorts As Integer = 0
        Dim qTry As UInt32 = curIdx
        Dim EnumResult As Integer = 0
        ' The array is resized to indices 0 to 256, which sets the number of valid names a single
        ' pass can store.
        ReDim Preserve PortFullNames(256)
        Do
            qTry =
                2 'Class, Interface, DevicePath from DevInfo_dev_ver2.dll (look at c++ interface description)
            EnumResult = DevInfo.DeviceInfo.EnumerateDevices(qTry, "Ports", PortFullName)
            curIdx += 1

            If (EnumResult = -2) Then
                'ERROR_NO_MORE_ITEMS = -2
                Exit Do
            End If
            If (EnumResult = -1) Then
                'ERROR_KEYVALUE_OR_MEMORY
                Exit Do
            End If
            ' Return codes other than 0, -1 and -2 neither store a name nor stop the loop; only -1
            ' or -2 end it.
            If (EnumResult = 0) Then ' Good Condition
                Dim s = Convert.ToString(PortFullName)
                If (IsValid_ELRELIO_BAT_Port(s) > 0) Then
                    PortFullNames(idxValidPorts) = s
                    idxValidPorts += 1
                End If
            End If
        Loop
        GetAll_Valid_PortsNew = idxValidPorts
    End Function

    'Return value: 0 - red,
    '              2 - green
    Public Function IsValid_ELRELIO_BAT_Port(ByVal fullPortName As String) As Integer

        If (fullPortName.Contains("MSP Debug Interface")) Then
            IsValid_ELRELIO_BAT_Port = 0
            Exit Function
        End If

        If (fullPortName.Contains("MSP Application UART")) Then
            IsValid_ELRELIO_BAT_Port = 0
            Exit Function
        End If

        If (fullPortName.Contains("BT Port")) Then
            IsValid_ELRELIO_BAT_Port = 0
            Exit Function
        End If
        If (fullPortName.Contains("HUAWEI Mobile Connect")) Then
            IsValid_ELRELIO_BAT_Port = 0
            Exit Function
        End If

        If (fullPortName.Contains("Nokia")) Then
            IsValid_ELRELIO_BAT_Port = 0
            Exit Function
        End If


        If (fullPortName.Contains("ECP Printer Port")) Then
            IsValid_ELRELIO_BAT_Port = 0
            Exit Function
        End If
        If (fullPortName.Contains("LPT")) Then
            IsValid_ELRELIO_BAT_Port = 0
            Exit Function
        End If
        If (fullPortName.Contains("Bluetooth")) Then
            IsValid_ELRELIO_BAT_Port = 0
            Exit Function
        End If

        ' Callers such as GetAll_Valid_PortsNew test the result for > 0, so 2 means accepted.
        IsValid_ELRELIO_BAT_Port = 2
    End Function 'IsValid_ELRELIO_BAT_Port


    'See also: GetFullNamesPortList
    Public Sub WritePortListToFile()
        Dim CommandLine As String
        CommandLine = ApplicationFolder + "\SDMan_dll_Test.exe"
        Dim qMsg As String = "File: " + CommandLine + " does not exsist." + vbCrLf
        qMsg += "The application will terminate."
        ' If the helper is missing, the user is told and Do_End_Application is called before any
        ' attempt to run it.
        If Not File.Exists(CommandLine) Then
            MessageBox.Show(qMsg, cAttention)
            Do_End_Application()
        End If

        ' This starts a program that writes PortFullNames to a file PortFullNames.txt
        ' Synchronous call
        Call Shell(CommandLine, AppWinStyle.Hide, True)
    End Sub


    ''' <summary>
    ''' One port name per line comes from the file that the helper writes. PortFullNames_txt is a
    ''' relative path, so it is resolved against the current working directory rather than
    ''' ApplicationFolder.
    ''' </summary>
    Public Function GetFullNamesPortList() As String()
        WritePortListToFile()
        Dim allNames() As String
        allNames = File.ReadAllLines(PortFullNames_txt)
        GetFullNamesPortList = allNames
    End Function

    ''' <summary>
    ''' Just a big figure
    ''' To prevent cycle for infinity
    ''' </summary>
    Public Function Get_MaximalExpectedNumberOfLoadCells() As Integer
        ' Returns 0 whenever no usable number is found: the file is missing, the first line is not
        ' numeric, or the file is empty, in which case allNames(0) throws and the catch returns 0.
        Try
            If (File.Exists(csMaximalExpectedNumberOfLoadCells_txt)) Then
                Dim allNames() As String
                allNames = File.ReadAllLines(csMaximalExpectedNumberOfLoadCells_txt)
                Dim sNum As String = allNames(0)
                ' The label prefix is removed from the first line, for example
                ' "MaximalExpectedNumberOfLoadCells: 12" becomes "12", and Convert.ToInt32 then
                ' gives 12.
                sNum = sNum.Replace(csMaximalExpectedNumberOfLoadCells, "").Trim
                If (GlobalConsts.IsNumeric2(sNum)) Then
                    Get_MaximalExpectedNumberOfLoadCells = Convert.ToInt32(sNum)
                    Exit Function
                Else
                    Get_MaximalExpectedNumberOfLoadCells = 0
                    Exit Function
                End If
            Else
                Get_MaximalExpectedNumberOfLoadCells = 0
                Exit Function
            End If
        Catch ex As Exception
            Dim msg As String = ex.Message
            ' A value that passes IsNumeric2 but does not fit in Int32 also ends here and yields
            ' 0.
            Get_MaximalExpectedNumberOfLoadCells = 0
        End Try
    End Function

    ''' <summary>
    ''' Stores the number of known RS485 addresses as the expected count. For example, three
    ''' addresses give the first line "MaximalExpectedNumberOfLoadCells:3", followed by three blank
    ''' lines that the reader ignores. Write errors are silently ignored.
    ''' </summary>
    Public Sub Save_MaximalExpectedNumberOfLoadCells()
        Dim alllines() As String = {"", "", "", ""}
        alllines(0) = csMaximalExpectedNumberOfLoadCells +
            CStr(RS485addr_Arr.Length)
        alllines(1) = ""
        alllines(2) = ""
        alllines(3) = ""
        Try
            File.WriteAllLines(csMaximalExpectedNumberOfLoadCells_txt, alllines)
        Catch ex As Exception
        End Try
    End Sub


End Module
