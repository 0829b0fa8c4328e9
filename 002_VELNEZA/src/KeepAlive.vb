''' <summary>
''' Handles the RS485 hello exchange with the battery device. InitCloudTexts builds the instruction
''' texts that users read. OpenCloudFormToWait_Hello clears the shared hello flags and then blocks
''' on a modal wait form for the given COM port. GetResponse_CVC_HelloNew sends "#HL" under the
''' master address. All state lives in public module fields that other code shares.
''' </summary>
Module KeepAlive
    ''' <summary>
    ''' This address is sent in place of the current device address during the hello command.
    ''' </summary>
    Public Const RS485ADDR_MASTER As String = ":40"

    Public iFlag_ElrelioBat_is_Hello As Integer = 0
    Public iFlag_ElrelioBat_is_Hello_success As Integer = 0

    Public csStartCloudMessage As String
    Public csNextCloudMessage As String

    Public StartTime_CVC_Hello As Long = 0
    Public LimitTime_CVC_Hello As Long = 500
    Public Flag_CVC_Hello_success As Boolean = False
    Public CVC_Hello_counter As Integer = 0
    Public Flag_got_hello As Boolean = False

    Public Sub InitCloudTexts()
        ' The first line of each message assigns rather than appends, so each call rebuilds both
        ' messages from scratch.
        csStartCloudMessage = "Make sure that battery and the cable with" & vbNewLine
        csStartCloudMessage = csStartCloudMessage & "the trigger switch are connected." & vbNewLine
        csStartCloudMessage = csStartCloudMessage & "In case the battery just was connected, " & vbNewLine
        csStartCloudMessage = csStartCloudMessage & "wait for 5 minutes before clicking 'Start'." & vbNewLine
        csStartCloudMessage = csStartCloudMessage & "Click 'Start' and after a 3-10 seconds " & vbNewLine
        csStartCloudMessage = csStartCloudMessage & "press the trigger switch on the cable " & vbNewLine
        csStartCloudMessage = csStartCloudMessage & "(you should hear a confirmation beep)." & vbNewLine
        csStartCloudMessage = csStartCloudMessage & "The application should start." & vbNewLine

        ' Holds only the last three steps of the start message, for attempts after the first.
        csNextCloudMessage = "press the trigger switch on the cable " & vbNewLine
        csNextCloudMessage = csNextCloudMessage & "(you should hear a confirmation beep)." & vbNewLine
        csNextCloudMessage = csNextCloudMessage & "The application should start." & vbNewLine

    End Sub

    Public Sub OpenCloudFormToWait_Hello(portNr As Integer)

        ' The flags are cleared before the dialog opens, so a result left by an earlier attempt
        ' does not count for this one.
        Flag_got_hello = False
        iFlag_ElrelioBat_is_Hello_success = 0
        iFlag_ElrelioBat_is_Hello = 0
        Dim frmStartCloudMessage = New FormStartCloudNessage

        frmStartCloudMessage.LbLCurrPort.Text = "Current port: (COM" & portNr.ToString & ")"

        ' ShowDialog blocks until the form closes. A modally shown form is not disposed on close,
        ' so it is disposed here.
        frmStartCloudMessage.ShowDialog()
        frmStartCloudMessage.Dispose()

    End Sub

    Public Function GetResponse_CVC_HelloNew() As String
        ' Replace the address with the master address.

        Dim sTempRS485addr As String
        ' Do_Send_command takes no address, so the shared field is swapped here and restored after
        ' the call.
        sTempRS485addr = ELRELIO_BAT_COMMON.sRS485addr
        ELRELIO_BAT_COMMON.sRS485addr = RS485ADDR_MASTER

        Dim sAns As String
        sAns = TwoOrMoreAddresses.Do_Send_command("#HL", 100)

        ' Restore the address.
        ELRELIO_BAT_COMMON.sRS485addr = sTempRS485addr

        Return sAns

    End Function

End Module
