' Smooths a stream of weight readings for display using two moving averages: a long slow buffer
' and a short fast one. While the average stays inside a tolerance band, the shown value is held
' steady. Read_FastFilterConfig loads the buffer sizes and factors. Create_FastFilterTest_txt then
' sizes both arrays and derives the stability band and the jump threshold from
' gfResolutionFastFilter, so both must run before ShowStableWeightOnDisplay. Each reading passed
' to ShowStableWeightOnDisplay first fills the slow buffer, then drives the state machine in
' CurrWgtStatus, which decides whether DisplayWeight follows the slow average or the fast average,
' or whether both buffers are reset to the reading. All state lives in module-level fields shared
' by these routines, and Add_to_FastFilterTest_txt can append each step to a log file.
Imports System.IO
Module FastFilter
    Public fastFilterCurrTimeMs As Long
    Public fastFilterStartTimeMs As Long
    Public fastFilterDeltaTimeMs As Long
    Public Const TEN000 As Long = 10000
    ''' <summary>
    ''' When False, ShowStableWeightOnDisplay bypasses all filtering and returns each reading
    ''' unchanged.
    ''' </summary>
    Public Flag_UseStableModeByApplication As Boolean = False
    Public Flag_UseStableModeByBoard As Boolean = False
    Public UseStableModeByApplication_txt As String = "UseStableModeByApplication.txt"

    ''' <summary>
    ''' Gates Add_to_FastFilterTest_txt; while False nothing is appended to the log.
    ''' </summary>
    Public Flag_Save_Log_FastFilter As Boolean = False
    Private LastA2dDefault As Single = 71234567
    Private sFastFilterTest_txt As String = "FastFilterTest.txt"

    ''' <summary>
    ''' Weight step that scales both thresholds: with the default factors of 10, the band
    ''' fslowDeltaStable is 10 × 0.01 = 0.1 and the jump threshold ffastDeltaChangedWgt is 10 × 0.1
    ''' = 1.0.
    ''' </summary>
    Public gfResolutionFastFilter As Single = 0.01


    Public fastBufferSize As Integer = fastBufferSizeDEFALT

    Private Const fastBufferSizeDEFALT As Integer = 4
    Private fastBufferIndex As Integer = 0
    Public fastBufferCounter As Integer = 0

    ''' <summary>
    ''' Ring buffer of the most recent readings; it has no storage until Create_FastFilterTest_txt
    ''' redimensions it.
    ''' </summary>
    Private FastBuffer() As Single
    Private fastBufferSum As Single = 0.0
    Private fastBufferAver As Single
    ''' <summary>
    ''' Half-width of the band in which the slow average counts as unchanged; recomputed in
    ''' Create_FastFilterTest_txt and init_slowBuffer.
    ''' </summary>
    Private fslowDeltaStable As Single = 0.05
    ''' <summary>
    ''' Deviation beyond which a reading counts as a new load; set only in Create_FastFilterTest_txt
    ''' as a multiple of fslowDeltaStable.
    ''' </summary>
    Private ffastDeltaChangedWgt As Single = 0.05

    Public slowBufferSize As Integer = slowBufferSizeDEFALT

    Private Const slowBufferSizeDEFALT As Integer = 10

    ''' <summary>
    ''' Share of slow-buffer samples that must lie on one side of DisplayWeight before
    ''' Correct_Display_Weight moves it.
    ''' </summary>
    Public fMostWeightIsMore As Single = cfMostWeightIsMoreDEFAULT
    Private Const cfMostWeightIsMoreDEFAULT As Single = 0.7


    ''' <summary>
    ''' Value shown to the user; starts at the sentinel startDisplayWeight until the first reading
    ''' arrives.
    ''' </summary>
    Public DisplayWeight As Single = startDisplayWeight
    Public Const startDisplayWeight As Single = -77777
    Private slowBufferIndex As Integer = 0

    ''' <summary>
    ''' Counts readings taken during the initial fill; once it reaches slowBufferSize the
    ''' ring-buffer path takes over and it stops increasing.
    ''' </summary>
    Public slowBufferCounter As Integer = 0

    Private SlowBuffer() As Single
    Private slowBufferSum As Single = 0.0
    Private slowBufferAver As Single = startDisplayWeight
    Private islowDeltaStableFactor As Integer = ciDeltaStableFactorDEFALT
    Private Const ciDeltaStableFactorDEFALT As Integer = 10
    Private ifastDeltaChangedWgtFactor As Integer = ciDeltaChangedWgtFactorDEFALT
    Private Const ciDeltaChangedWgtFactorDEFALT As Integer = 10
    Private CurrWgtStatus As WgtStatus = WgtStatus.Wgt_Init
    Private InitTimeChangeWgt As System.DateTime = New System.DateTime(12, 12, 12)
    Private StartTimeChangeWgt As System.DateTime = InitTimeChangeWgt
    Private EndTimeChangeWgt As System.DateTime = InitTimeChangeWgt

    ''' <summary>
    ''' Fills every slot with one reading, so the fast average equals that reading at once and the
    ''' next reading overwrites slot 0.
    ''' </summary>
    Public Sub init_fastBuffer(ByVal LastA2D As Single)
        fastBufferSum = 0
        Dim k As Integer = 0
        For k = 0 To fastBufferSize - 1
            FastBuffer(k) = LastA2D
            fastBufferSum = fastBufferSum + LastA2D
            fastBufferIndex = 0
        Next
        fastBufferAver = fastBufferSum / (fastBufferSize)
    End Sub
    ''' <summary>
    ''' Same refill for the slow buffer, which also pins DisplayWeight to the reading and re-derives
    ''' the band from the current factor.
    ''' </summary>
    Public Sub init_slowBuffer(ByVal LastA2D As Single)
        slowBufferSum = 0
        Dim k As Integer = 0
        fslowDeltaStable = islowDeltaStableFactor * gfResolutionFastFilter
        For k = 0 To slowBufferSize - 1
            SlowBuffer(k) = LastA2D
            slowBufferSum = slowBufferSum + LastA2D
            slowBufferIndex = 0
        Next
        slowBufferAver = slowBufferSum / slowBufferSize
        DisplayWeight = slowBufferAver
        Call Add_to_FastFilterTest_txt(LastA2D)
    End Sub


    ''' <summary>
    ''' Start-up fill: places the reading at position slowBufferCounter and keeps a running average
    ''' over the readings so far. For example, readings 10, 12, 14 give sums 10, 22, 36 and averages
    ''' 10, 11, 12.
    ''' </summary>
    Public Sub init_slowBuffer_Aver(ByVal LastA2D As Single)

        Dim k As Integer = 0
        ' The first reading clears the sum and index and primes the fast buffer, so both buffers
        ' start in step.
        If slowBufferCounter = 0 Then

            slowBufferSum = 0
            slowBufferIndex = 0
            Call init_fastBuffer(LastA2D)

        End If
        ' slowBufferCounter runs from 0 to slowBufferSize - 1 here, so after the fill the sum
        ' covers exactly the buffer and index 0 holds the oldest reading for the ring update.
        SlowBuffer(slowBufferCounter) = LastA2D
        slowBufferSum = slowBufferSum + LastA2D

        If slowBufferCounter > 0 Then
            slowBufferAver = slowBufferSum / (slowBufferCounter + 1)

        Else
            slowBufferAver = LastA2D
        End If

        Call Add_to_FastFilterTest_txt(LastA2D)

    End Sub


    'input: new value of WGT Added to fast buffer
    'output: NEW average of fast buffer
    '
    Public Function Get_A2DAfterFastBuffer(ByVal NewA2Dvalue As Single) As Single
        Get_A2DAfterFastBuffer = 0.0
        ' Keeps the sum in O(1) by subtracting the value leaving the slot and adding the new one.
        ' With size 4, slots 10,10,10,10 (sum 40) and a new 14, the sum becomes 44 and the average
        ' 11.
        fastBufferSum += -FastBuffer(fastBufferIndex) + NewA2Dvalue
        FastBuffer(fastBufferIndex) = NewA2Dvalue
        fastBufferIndex += 1
        If fastBufferIndex >= fastBufferSize Then
            fastBufferIndex = 0
        End If
        Get_A2DAfterFastBuffer = fastBufferSum / fastBufferSize

    End Function

    '
    'input: new value of WGT Added to slow buffer
    'output: NEW average of slow buffer
    '
    Public Function Get_A2DAfterSlowBuffer(ByVal NewA2Dvalue As Single) As Single
        Get_A2DAfterSlowBuffer = 0.0
        ' Same running-sum update as the fast buffer; it relies on the sum having been built over
        ' exactly slowBufferSize slots.
        slowBufferSum += -SlowBuffer(slowBufferIndex) + NewA2Dvalue
        SlowBuffer(slowBufferIndex) = NewA2Dvalue
        slowBufferIndex += 1
        If slowBufferIndex >= slowBufferSize Then
            slowBufferIndex = 0
        End If
        Get_A2DAfterSlowBuffer = slowBufferSum / (slowBufferSize)

    End Function

    ''' <summary>
    ''' Returns the weight to show as a string; the Single values returned are converted implicitly.
    ''' </summary>
    Public Function ShowStableWeightOnDisplay(ByVal newWgt As Single) As String
        Dim SComment = ""

        If Not Flag_UseStableModeByApplication Then

            ShowStableWeightOnDisplay = newWgt

            Exit Function

        End If
        Try


            ' The first slowBufferSize readings only build the slow average and display it,
            ' keeping the state at Wgt_Init.
            If slowBufferCounter < slowBufferSize Then
                init_slowBuffer_Aver(newWgt)
                slowBufferCounter += 1
                DisplayWeight = slowBufferAver
                SComment = slowBufferAver.ToString()
                CurrWgtStatus = WgtStatus.Wgt_Init
                Return SComment
            End If


            ' Both averages advance on every reading after the fill, whichever state follows.
            slowBufferAver = Get_A2DAfterSlowBuffer(newWgt)
            fastBufferAver = Get_A2DAfterFastBuffer(newWgt)

            Select Case CurrWgtStatus
                Case WgtStatus.Wgt_Init
                    ' Right after the fill, DisplayWeight is the start-up average; with band 0.1,
                    ' a new slow average within 0.1 of it is accepted as in range.
                    If Math.Abs(DisplayWeight - slowBufferAver) < fslowDeltaStable Then
                        CurrWgtStatus = WgtStatus.Wgt_InRange
                    Else
                        CurrWgtStatus = WgtStatus.Wgt_OutOfRange
                        DisplayWeight = slowBufferAver
                    End If

                Case WgtStatus.Wgt_InRange
                    ' While in range the display is held; a move of the slow average beyond the
                    ' band snaps the display to the new average and marks it out of range.
                    If Math.Abs(DisplayWeight - slowBufferAver) > fslowDeltaStable Then
                        CurrWgtStatus = WgtStatus.Wgt_OutOfRange
                        DisplayWeight = slowBufferAver
                    Else
                        ' Within the band, the display may still step to the slow average if most
                        ' samples sit on one side of it.
                        Call Correct_Display_Weight()
                    End If

                ' Out of range, the display tracks the load until the slow average returns inside
                ' the band. With band 0.1 and threshold 1.0, a gap of 0.05 settles on the slow
                ' average, a gap of 0.5 shows the fast average, and a gap of 2.0 resets both
                ' buffers.
                Case WgtStatus.Wgt_OutOfRange
                    If Math.Abs(DisplayWeight - slowBufferAver) > fslowDeltaStable Then
                        ' A departure beyond ffastDeltaChangedWgt (ifastDeltaChangedWgtFactor times
                        ' the band) counts as a new load. Both buffers are refilled with this
                        ' reading, so the display jumps at once instead of lagging over a full buffer.
                        If Math.Abs(DisplayWeight - slowBufferAver) > ffastDeltaChangedWgt Then
                            Call init_slowBuffer(newWgt)
                            Call init_fastBuffer(newWgt)
                            DisplayWeight = newWgt
                        Else
                            DisplayWeight = fastBufferAver
                        End If

                    Else
                        ' Back inside the band, the display shows the slow average and holding
                        ' resumes.
                        DisplayWeight = slowBufferAver
                        CurrWgtStatus = WgtStatus.Wgt_InRange
                    End If

            End Select

            Call Add_to_FastFilterTest_txt(newWgt)
            Return DisplayWeight

        Catch ex As Exception
            Stop

        End Try


        Return DisplayWeight

    End Function

    ''' <summary>
    ''' Chooses a format with as many decimals as the listed step values; any other value falls to
    ''' "0", which shows no decimals.
    ''' </summary>
    Public Function Get_Resolution_Format(ByVal res As Single) As String
        Select Case (res)
            Case 0.0001, 0.0002, 0.0005
                Return "0.0000"
            Case 0.001, 0.002, 0.005
                Return "0.000"
            Case 0.01, 0.02, 0.05
                Return "0.00"
            Case 0.1, 0.2, 0.5
                Return "0.0"
            Case Else
                Return "0"
        End Select

    End Function

    ''' <summary>
    ''' Rounds the weight to a whole number of resolution steps. For 123.456 at step 0.005, 123.456
    ''' / 0.005 ≈ 24691.2 becomes 24691 on conversion to Integer, and 24691 × 0.005 ≈ 123.455 is
    ''' then formatted.
    ''' </summary>
    Public Function Get_Weight_with_Resolution(ByVal fWgt As Single, ByVal fResolution As Single) As String

        ' A zero step would divide by zero, so it yields an empty string instead.
        If (fResolution = 0) Then
            Return ""
        End If
        Dim IntWgt As Integer = fWgt / fResolution

        Get_Weight_with_Resolution = (fResolution * IntWgt).ToString(Get_Resolution_Format(fResolution))

    End Function


    ''' <summary>
    ''' Writes sample roundings of one weight at many step sizes to resolutionText.txt, one line per
    ''' step, for checking the formatting by eye.
    ''' </summary>
    Public Sub Resolution_test()
        Dim f As Integer = FreeFile()
        FileOpen(f, "resolutionText.txt", OpenMode.Output)
        PrintLine(f, "W = " & "123.456" & ", " & "RW = " & Get_Weight_with_Resolution(123.456, 0.005))
        PrintLine(f, Get_Weight_Line_for_test(123.456, 0.005))
        PrintLine(f, Get_Weight_Line_for_test(123.456, 0.001))
        PrintLine(f, Get_Weight_Line_for_test(123.456, 0.002))
        PrintLine(f, Get_Weight_Line_for_test(123.4561, 0.01))
        PrintLine(f, Get_Weight_Line_for_test(123.4561, 0.02))
        PrintLine(f, Get_Weight_Line_for_test(123.4561, 0.05))
        PrintLine(f, Get_Weight_Line_for_test(123.4561, 0.0001))
        PrintLine(f, Get_Weight_Line_for_test(123.4561, 0.0002))
        PrintLine(f, Get_Weight_Line_for_test(123.4561, 0.0005))
        PrintLine(f, Get_Weight_Line_for_test(123.4561, 1))
        PrintLine(f, Get_Weight_Line_for_test(123.4561, 2))
        PrintLine(f, Get_Weight_Line_for_test(123.4561, 5))
        PrintLine(f, Get_Weight_Line_for_test(123.4561, 0.1))
        PrintLine(f, Get_Weight_Line_for_test(123.4561, 0.2))
        PrintLine(f, Get_Weight_Line_for_test(123.4561, 0.5))
        FileClose(f)


    End Sub
    ''' <summary>
    ''' Builds one test line with the raw weight, the step and the rounded weight.
    ''' </summary>
    Public Function Get_Weight_Line_for_test(ByVal fWgt As Single, ByVal fResolution As Single)

        Return "W = " & fWgt.ToString & ",  R = " & fResolution & ",  RW = " & Get_Weight_with_Resolution(fWgt, fResolution)

    End Function
    Public Function Get_stable_weight(ByVal wgt As Single) As String

    End Function
    '*****************
    '[FastFilter]
    'slowBufferSize:3
    'fastBufferSize:1
    'islowDeltaStableFactor: 10
    'ifastDeltaChangedWgtFactor: 10
    '*****************
    Public Sub Read_FastFilterConfig()

        Dim s As String = "FastFilterConfig.txt"
        Dim S1 As String = ""

        Dim f As Integer = FreeFile()
        ' Resets the four integer parameters to their defaults before reading, so a missing or
        ' unreadable file leaves the defaults in place; fMostWeightIsMore is not reset and keeps
        ' its current value.
        fastBufferSize = fastBufferSizeDEFALT

        slowBufferSize = slowBufferSizeDEFALT

        islowDeltaStableFactor = ciDeltaStableFactorDEFALT

        fastBufferSize = fastBufferSizeDEFALT

        ifastDeltaChangedWgtFactor = ciDeltaChangedWgtFactorDEFALT

        If (File.Exists(s)) Then
            Try
                FileOpen(f, s, OpenMode.Input)

                ' Each call reads the next line and only strips the name without checking it, so
                ' the file must list these five values in exactly this order. A value the file
                ' lacks keeps its default.
                slowBufferSize = Get_iParamFromFastFilterCongig(f, "slowBufferSize", slowBufferSize)
                fastBufferSize = Get_iParamFromFastFilterCongig(f, "fastBufferSize", fastBufferSize)
                islowDeltaStableFactor = Get_iParamFromFastFilterCongig(f, "islowDeltaStableFactor", islowDeltaStableFactor)
                ifastDeltaChangedWgtFactor = Get_iParamFromFastFilterCongig(f, "ifastDeltaChangedWgtFactor", ifastDeltaChangedWgtFactor)
                fMostWeightIsMore = Get_fParamFromFastFilterCongig(f, "fMostWeightIsMore", fMostWeightIsMore)
            Catch ex As Exception
            End Try
        End If

        ' Reached whether or not the file exists or opened.
        FileClose(f)
    End Sub
    ''' <summary>
    ''' Reads the next line from the open file number and strips "paramName:" and surrounding
    ''' spaces; if reading fails, for example at end of file, it returns an empty string.
    ''' </summary>
    Public Function Get_sParamFromFastFilterCongig(ByVal iFL As Integer, ByVal paramName As String) As String
        Dim S1 As String = ""
        Dim S2 As String = ""
        Try

            S1 = LineInput(iFL)
            S2 = S1.Replace(paramName + ":", "").Trim
        Catch ex As Exception
            Return S2
        End Try

        Return S2
    End Function


    ''' <summary>
    ''' The string is converted to Integer implicitly on return.
    ''' </summary>
    Public Function Get_iParamFromFastFilterCongig(ByVal iFL As Integer, ByVal paramName As String, ByVal iDefault As Integer) As Integer
        Dim S1 As String = Get_sParamFromFastFilterCongig(iFL, paramName)
        If IsNumeric2(S1) Then
            Return S1
        Else
            ' A missing line (read as "") or a value IsNumeric2 rejects yields the default.
            Return iDefault
        End If
    End Function

    ''' <summary>
    ''' Single counterpart of the integer reader, used for fMostWeightIsMore.
    ''' </summary>
    Public Function Get_fParamFromFastFilterCongig(ByVal iFL As Integer, ByVal paramName As String, ByVal fDefault As Single) As Single

        Dim S1 As String = Get_sParamFromFastFilterCongig(iFL, paramName)

        If IsNumeric2(S1) Then
            Return S1
        Else
            Return fDefault
        End If

    End Function

    ''' <summary>
    ''' Starts a new log with the current parameters and a column header, then sizes both buffers
    ''' and derives both thresholds; it must follow Read_FastFilterConfig and precede any filtering.
    ''' </summary>
    Public Sub Create_FastFilterTest_txt()
        Dim f As Integer = FreeFile()

        Try
            FileOpen(f, sFastFilterTest_txt, OpenMode.Output)
            PrintLine(f, "Parameters:")
            PrintLine(f, "slowBufferSize:" & slowBufferSize)
            PrintLine(f, "fastBufferSize:" & fastBufferSize)
            PrintLine(f, "islowDeltaStableFactor: " & islowDeltaStableFactor)
            PrintLine(f, "ifastDeltaChangedWgtFactor: " & ifastDeltaChangedWgtFactor)
            PrintLine(f, "fMostWeightIsMore: " & fMostWeightIsMore)

            PrintLine(f, "fslowDeltaStable:" & fslowDeltaStable)

            PrintLine(f, "CurrWgtStatus NewWgt slowBufferAver, fastBufferAver, DisplayWeight")
        Catch ex As Exception
            Stop
        End Try
        FileClose(f)
        ' Both arrays get indices 0 to the configured size, and ReDim Preserve keeps existing
        ' samples in the slots that remain.
        ReDim Preserve SlowBuffer(0 To slowBufferSize)
        ReDim Preserve FastBuffer(0 To fastBufferSize)

        fslowDeltaStable = islowDeltaStableFactor * gfResolutionFastFilter
        ' ffastDeltaChangedWgt is set only here and builds on the band computed just above, so
        ' these two lines must stay in this order.
        ffastDeltaChangedWgt = ifastDeltaChangedWgtFactor * fslowDeltaStable

    End Sub

    ''' <summary>
    ''' Appends one line with the state number, the reading, the slow, fast and display values
    ''' rounded to gfResolutionFastFilter, and the elapsed time.
    ''' </summary>
    Public Sub Add_to_FastFilterTest_txt(ByVal NewWgt As Single)
        Dim f As Integer = FreeFile()
        Dim S As String = ""
        '"CurrWgtStatus NewWgt slowBufferAver, fastBufferAver, DisplayWeight"
        If Flag_Save_Log_FastFilter Then
            Try
                FileOpen(f, sFastFilterTest_txt, OpenMode.Append)
                S = CurrWgtStatus
                S &= "  NW= " & Get_Weight_with_Resolution(NewWgt, gfResolutionFastFilter)
                S &= "  SW= " & Get_Weight_with_Resolution(slowBufferAver, gfResolutionFastFilter)
                S &= "  FW= " & Get_Weight_with_Resolution(fastBufferAver, gfResolutionFastFilter)
                S &= "  DW= " & Get_Weight_with_Resolution(DisplayWeight, gfResolutionFastFilter)

                ' DateTime ticks are 100 ns, so dividing a tick difference by TEN000 gives
                ' milliseconds; fastFilterStartTimeMs is used here as a tick count.
                fastFilterDeltaTimeMs = (Now.Ticks - fastFilterStartTimeMs) / TEN000
                S &= "  MS = " & fastFilterDeltaTimeMs

                PrintLine(f, S)
                FileClose(f)
            Catch ex As Exception
                Stop

            End Try
            FileClose(f)
        End If

    End Sub

    '''''one more way to correct DisplayWeight to be stable
    Public Sub Correct_Display_Weight()
        ' Counts buffer samples below DisplayWeight and the rest (equal or above), so the two
        ' counts always add up to slowBufferSize.
        Dim LessMuch As Single = 0
        Dim MoreMuch As Single = 0
        For i = 0 To slowBufferSize - 1
            If SlowBuffer(i) < DisplayWeight Then
                LessMuch += 1
            Else
                MoreMuch += 1
            End If
        Next

        Dim DepLessMuch As Single = LessMuch / slowBufferSize
        Dim DepMoreMuch As Single = MoreMuch / slowBufferSize

        ' With slowBufferSize 10 and fMostWeightIsMore 0.7, 8 samples on one side (0.8) move the
        ' display, while 7 (exactly 0.7) do not, since the test is strict.
        If (DepLessMuch > fMostWeightIsMore) Or (DepMoreMuch > fMostWeightIsMore) Then
            DisplayWeight = slowBufferAver

        End If
    End Sub

    ''' <summary>
    ''' Numeric states of the display filter; the log writes them as numbers.
    ''' </summary>
    Public Enum WgtStatus
        Wgt_Init = 0
        Wgt_InRange = 1
        Wgt_OutOfRange = 2
        Wgt_Changed = 3

    End Enum

End Module
