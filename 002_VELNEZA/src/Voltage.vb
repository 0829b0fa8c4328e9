' Loads one calibration table per index from five device parameters (a flag, two voltage points
' and two converter readings) and stores them as formatted strings in shared arrays.
' ReadCalibTableA derives a per-index linear factor from those points, and GetVoltage scales a raw
' converter reading by it. ReadCalibTableA must run for an index before GetVoltage uses it.
Option Explicit On
Imports NineRays.Win

Module Voltage

    Public Const sMvVFormat As String = "0.0000"
    Public Const Addr_CT_A_Flag As Integer = 30
    Public Const Addr_CT_A_mvVLo As Integer = 31
    Public Const Addr_CT_A_mvVHi As Integer = 32
    Public Const Addr_CT_A_A2DLo As Integer = 33
    Public Const Addr_CT_A_A2DHi As Integer = 34

    ''' <summary>
    ''' Each array declared with 64 holds indexes 0 to 64, and an index holds one table's values.
    ''' </summary>
    Public sTableA_Flag(64) As String
    Public sfMvVLo(64) As String
    Public sfMvVHi(64) As String
    Public siA2DLo(64) As String
    Public siA2DHi(64) As String
    ''' <summary>
    ''' Stays 0 for an index until its table is read, so GetVoltage returns 0 for that index.
    ''' </summary>
    Public fVoltA2D_factor(64) As Double
    Public SolsazoTableA_txt As String = "SolsazoTableA.txt"

    Sub ReadCalibTableA(ByVal index As Integer)
        Const sFx As String = "Sub: ReadCalibTableA()"
        Dim sVal As String = ""

        Dim i As Integer = index

        Try
            Dim cntRead As Integer = 0

            sVal = ELRELIO_BAT_COMMON.ReadELRELIO_BAT_Param(Addr_CT_A_Flag) ' 30
            If GlobalConsts.IsNumeric2(sVal) Then
                If CInt(sVal) = &H55 Then cntRead += 1
                sTableA_Flag(i) = CInt(sVal).ToString()
            Else
                ' A non-numeric flag stores 170 and leaves every other entry and the factor for
                ' this index unchanged.
                sTableA_Flag(i) = 170.ToString()  ' 0xAA
                Exit Sub
            End If
            Dim fLo As Double = 0.0
            Dim fHi As Double = 0.0
            sVal = ELRELIO_BAT_COMMON.ReadELRELIO_BAT_Param(Addr_CT_A_mvVLo) ' 31
            If GlobalConsts.IsNumeric2(sVal) Then
                cntRead += 1
            Else
                sVal = 0.ToString
            End If
            fLo = CDbl(sVal)
            sfMvVLo(i) = fLo.ToString(sMvVFormat)

            sVal = ELRELIO_BAT_COMMON.ReadELRELIO_BAT_Param(Addr_CT_A_mvVHi) ' 32
            If GlobalConsts.IsNumeric2(sVal) Then
                cntRead += 1
            Else
                ' A failed high read falls back to 3 against a low of 0, giving a default span of
                ' 3.
                sVal = 3.ToString
            End If
            fHi = CDbl(sVal)
            sfMvVHi(i) = fHi.ToString(sMvVFormat)

            If fHi > fLo Then cntRead += 1

            sVal = ELRELIO_BAT_COMMON.ReadELRELIO_BAT_Param(Addr_CT_A_A2DLo) ' 33
            If GlobalConsts.IsNumeric2(sVal) Then
                cntRead += 1
            Else
                sVal = 0.ToString
            End If
            fLo = CDbl(sVal)
            siA2DLo(i) = CInt(sVal).ToString("0")

            sVal = ELRELIO_BAT_COMMON.ReadELRELIO_BAT_Param(Addr_CT_A_A2DHi) ' 34
            If GlobalConsts.IsNumeric2(sVal) Then
                cntRead += 1
            Else
                sVal = 0.ToString
            End If
            fHi = CDbl(sVal)
            siA2DHi(i) = CInt(sVal).ToString("0")
            If fHi > fLo Then cntRead += 1

            ' Works from the stored strings, so voltages are already rounded to four decimals; for
            ' example (3 - 0) / (1000 - 0) gives 0.003.
            If (CDbl(siA2DHi(i)) - CDbl(siA2DLo(i))) <> 0.0 Then
                fVoltA2D_factor(i) = (CDbl(sfMvVHi(i)) - CDbl(sfMvVLo(i))) / (CDbl(siA2DHi(i)) - CDbl(siA2DLo(i)))
            Else
                ' A zero span, including both converter reads failing, keeps the previous factor.
                GlobalConsts.StopMessageBox(sFx & "Err 1", Nothing)
            End If

        Catch ex As Exception
            GlobalConsts.StopMessageBox(sFx & "Err 2:" & ex.Message, Nothing)
        End Try
    End Sub
    Public Function GetVoltage(ByVal index As Integer, ByVal CurrA2D As Integer) As Single
        ' With factor 0.003 and a reading of 500, this gives 3.3 * 500 * 0.003 = 4.95.
        Return CSng(3.3 * CurrA2D * fVoltA2D_factor(index))
    End Function

End Module
