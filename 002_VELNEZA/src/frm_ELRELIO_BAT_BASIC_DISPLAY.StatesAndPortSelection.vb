' Port selection and status messages for the load-cell display form. The port button deletes the
' saved port file, sets m_ELRELIOPort to -1 and puts CurrST_DL_Par in SelectAnotherPort.
' Do_SelectAnotherPort then reads the port back from file and, once F_SEL_PRT reports a user
' click, moves to AnotherPortSelected. That state's handler hides F_SEL_PRT, retries and
' re-enables OK and Retry. Other members build the detection message, enable buttons with matching
' cursors, and compare a shown weight with the board's last-weight reply.
Imports System.IO

Partial Public Class frm_ELRELIO_BAT_BASIC_DISPLAY
    Inherits System.Windows.Forms.Form

#Region "More enums"
    ''' <summary>
    ''' States held in CurrST_DL_Par. The shown code sets SelectAnotherPort and AnotherPortSelected.
    ''' </summary>
    Public Enum ST_DL_Par
        SelectAnotherPort
        AnotherPortSelected

        StartRun
        ClickOk
        ClickRetry
        InitGeneralMode
        GeneralMode
        ClickSaveOk
        ClickSaveOkAll
        ClickSaveCansel
        ClickSaveCanselAll
        ShowPathSavedData
        SaveTestData
        SaveToBoard
        ShowSelectedBoard
        ShowTotalWeight2
        RefreshDateTime
        ShowDateTimeRefreshed
    End Enum

    ''' <summary>
    ''' Values of Status_Suspend_Current: Ctrl+P writes 1 (downTOpause), Ctrl+R writes 4
    ''' (autoRestarted), and free (0) lets the main loop run.
    ''' </summary>
    Public Enum ST_StatusSuspend
        free = 0
        downTOpause = 1
        pausedFreeze = 2
        upTOkeeRunningOrContinueRunning = 3
        autoRestarted = 4
        keepUpImmediateRestart = 5
    End Enum

#End Region

    Private Sub BtnSelectAnotherPort_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnSelectAnotherPort.Click
        ' Deletes until the file is gone, pumping messages between attempts, so
        ' Get_Port_NumberFromFile cannot pick up the old port.
        Do While File.Exists(LastPortConfig_file)
            File.Delete(LastPortConfig_file)
            Application.DoEvents()
        Loop
        ' Sets m_ELRELIOPort to -1, which makes Do_SelectAnotherPort read the port again.
        InitBeforeSelectionPort()

        btnOk.Enabled = False
        btnRetry.Enabled = False
        MasterForm_Flag = False
        SerialPort2.Close()
        F_SEL_PRT.Flag_Port_already_selected = False
        CurrST_DL_Par = ST_DL_Par.SelectAnotherPort
        StartSizeForlblErrMessage()
        lblErrMessage.Text = "Select port."
    End Sub 'BtnSelectAnotherPort_Click

    Public Sub Do_SelectAnotherPort()
        ' The state switch and the port read can both happen in the same call.
        If F_SEL_PRT.User_clicked_When_Connect_Flag Then
            CurrST_DL_Par = ST_DL_Par.AnotherPortSelected
        End If
        ' Reads the port only while the -1 set by InitBeforeSelectionPort is in place; a port that
        ' is already known is kept.
        If m_ELRELIOPort < 0 Then
            m_ELRELIOPort = F_SEL_PRT.Get_Port_NumberFromFile()
            ShowPOrtNumber(m_ELRELIOPort)
            lblErrMessage.Text = msWaitPleaseInitLoadCells
        End If

    End Sub 'Do_SelectAnotherPort

    Public Sub Do_AnotherPortSelected()
        F_SEL_PRT.Hide()
        Do_ClickRetry()
        btnOk.Enabled = True
        btnRetry.Enabled = True
    End Sub

    Public Sub InitBeforeSelectionPort()
        F_SEL_PRT.User_clicked_When_Connect_Flag = False
        F_SEL_PRT.ManualSelectedPort_flag = False
        m_ELRELIOPort = -1
    End Sub 'InitBeforeSelectionPort

    Public Sub ShowPOrtNumber(ByVal PortNr As Integer)
        LbLShortPortName.Text = "COM" & PortNr
    End Sub 'ShowPOrtNumber

    ''' <summary>
    ''' True enables the three buttons with a hand cursor; False disables them with the No cursor.
    ''' </summary>
    Public Sub Do_EnabledOkRetrySelectPort(ByVal FT As Boolean)
        SetCursor(btnOk, FT)
        SetCursor(btnRetry, FT)
        SetCursor(BtnSelectAnotherPort, FT)
    End Sub 'Do_EnabledOkRetrySelectPort

    Public Sub SetCursor(ByVal ctrl As Control, ByVal FT As Boolean)
        ctrl.Enabled = FT
        If FT Then
            ctrl.Cursor = Cursors.Hand
        Else
            ctrl.Cursor = Cursors.No
        End If
    End Sub 'SetCursor

    ''' <summary>
    ''' XXXXX and YYYYY are replaced by the count and the port. The count "..." means detection is
    ''' still running, so only a short wait text is shown. If RS485addr_Arr is Nothing, reading
    ''' Length throws and the label is left as it was.
    ''' </summary>
    Public Sub InitFirstMessage(ByVal Nunber_Of_LoadCells As String)
        Try
            Dim Cnt As Integer = RS485addr_Arr.Length
            Dim MsgDetected As String = "XXXXX load cell(s) were detected in port #YYYYY."
            Dim MsgNumOfLoadCells = "Click 'ZZZZZ' to choose another port"
            MsgDetected = MsgDetected.Replace("XXXXX", Nunber_Of_LoadCells)
            MsgDetected = MsgDetected.Replace("YYYYY", m_ELRELIOPort.ToString)
            MsgNumOfLoadCells = MsgNumOfLoadCells.Replace("ZZZZZ", BtnSelectAnotherPort.Text)

            Dim StrMsg As String = vbCrLf + MsgDetected + vbCrLf + vbCrLf
            StrMsg += "Click 'OK’ if it meets your expectation." + vbCrLf + vbCrLf
            StrMsg += "Otherwise: Make sure that all load cells are well-connected To RS485," + vbCrLf
            StrMsg += "And that each of them has a unique RS485 address. Then, click 'Retry’." + vbCrLf + vbCrLf

            StrMsg += MsgNumOfLoadCells + vbCrLf + vbCrLf


            If Nunber_Of_LoadCells = "..." Then
                StartSizeForlblErrMessage()
                lblErrMessage.Text = "Please, wait..." + vbCrLf + MsgDetected
            Else
                lblErrMessage.Text = StrMsg
            End If

        Catch ex As Exception
        End Try
    End Sub 'InitFirstMessage 

    Private Sub TimerAfterRetry_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimerAfterRetry.Tick
    End Sub 'TimerAfterRetry_Tick

    ''' <summary>
    ''' Simulation appends "a" so the two texts always differ. The board is asked with the same
    ''' "#LW" as cmdLastWgt, and both sides are trimmed before comparing. Retry keeps the red
    ''' highlight, Ignore turns the check off for good and restores the colours, and Abort ends the
    ''' application.
    ''' </summary>
    Public Sub CompareReal_and_Last_weights(ByVal real_LastWgt As String)
        Dim tmp As String = ""
        Dim sRes As String = ""

        If Flag_never_show_readingWgt_is_not_theSame Then
            Exit Sub
        End If

        If Flag_Simulate_LastWgtError Then
            Simulate_LastWgtError = "a"
        Else
            Simulate_LastWgtError = ""
        End If
        tmp = GetLineFromSerialPortByCMD(ELRELIO_BAT_COMMON.sRS485addr + "#LW") + Simulate_LastWgtError
        tmp = tmp.Trim
        sRes = real_LastWgt.Trim
        If sRes <> tmp Then
            txtWeight_Arr2(CurrBoardIndex).ForeColor = Color.Red
            txtWeight_Arr2(CurrBoardIndex).BackColor = Color.LightYellow
            Dim sss As String = ""
            sss += "Reading weight = " + sRes + " and the last weight = " + tmp + " are different" + vbCrLf
            sss += "Click 'Retry' to continue." + vbCrLf
            sss += "Click 'Ignore' to never show this message." + vbCrLf
            sss += "Click 'Abort' to terminate the application." + vbCrLf
            sss += vbCrLf
            Dim iRes = MessageBox.Show(sss, CommonMessages.cAttention, MessageBoxButtons.AbortRetryIgnore, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button2)
            Select Case iRes
                Case Windows.Forms.DialogResult.Retry
                Case Windows.Forms.DialogResult.Ignore
                    Flag_never_show_readingWgt_is_not_theSame = True
                    txtWeight_Arr2(CurrBoardIndex).ForeColor = Color.Blue
                    txtWeight_Arr2(CurrBoardIndex).BackColor = Color.White
                Case Else
                    Do_End_Application()
            End Select
        Else
            txtWeight_Arr2(CurrBoardIndex).ForeColor = Color.Blue
            txtWeight_Arr2(CurrBoardIndex).BackColor = Color.White
        End If
    End Sub 'CompareReal_and_Last_weights

    Private Sub TimerParkenson_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimerParkenson.Tick
        ' Each tick shifts lblErrMessage and btnOk by 2 pixels in alternating directions.
        Do_DoubleParkensonByTimer(lblErrMessage, btnOk)
    End Sub 'TimerParkenson_Tick


    Delegate Sub SetTextCallback(ByVal [text] As String)

End Class 'frm_ELRELIO_BAT_BASIC_DISPLAY
