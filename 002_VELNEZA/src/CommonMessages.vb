''' <summary>
''' Message and caption texts shared by the forms and modules. XXXXX marks where a caller puts a
''' port number, an address or another text.
''' </summary>
Module CommonMessages

    Public Const cAttention As String = "Attention"
    Public Const PleaseNote As String = "Please note:"
    Public Const crChar2 As String = vbCr

    ''' <summary>
    ''' Errors.CommunicationProblems puts this after the error detail, between blank lines, and
    ''' before its 'No' to retry or 'Yes' to go on prompt.
    ''' </summary>
    Public Card_not_connected As String = "The card is not connected." & vbCrLf & "Please check the USB and RS485 cable connections."
    ''' <summary>
    ''' The Activated handler shows this and ends the application when Get_DecSymbol does not return
    ''' ".", because Val and CSng would then read numbers differently.
    ''' </summary>
    Public TheDecimalSymbol As String = "The decimal symbol of this computer is not a point (""."")." & vbCrLf &
        "Please set the decimal symbol to ""."" in the regional settings, then run this application again."
    ''' <summary>
    ''' WarningBeforeExit shows this with 'No' as the default button. Only 'Yes' lets the Closing
    ''' handler call End_Application; any other answer cancels the close.
    ''' </summary>
    Public cAreUsureUwant2ExitFromAPP_no_changes As String = "Are you sure that you want to exit the program NOW?"
    ''' <summary>
    ''' Show_tipPreview sets this as the LbLWeight tooltip only in step 5 with numeric text, and
    ''' clears the tooltip otherwise.
    ''' </summary>
    Public gTipPreview As String = "Preview of the weight with the new calibration"

#Region " Port selection "
    Public DisconnectTheUSBcable As String = "Disconnect the USB cable of the load cells"
    ''' <summary>
    ''' The Activated loop puts this on F_SEL_PRT.btnUserAction, with Start disabled, when the saved
    ''' port does not answer as an ELRELIO port.
    ''' </summary>
    Public cClick_when_Disconnected As String = "Click when disconnected"
    Public cPleaseConnect_card As String = "Now connect the USB cable of the load cells."
    Public cClickWhenConnected As String = "Click when connected"
    Public sAutoPortSelection As String = "Auto port selection:"
    Public sOnly4USBconnection As String = "(only for load cells connected through USB)"
    Public cELRELIO_WIM_boardDetectedInPort As String = "Load cells were detected in port XXXXX."
    Public cCardWasDetected_in_port As String = "A card was detected in port XXXXX"
    ''' <summary>
    ''' cCardWasDetected_in_port has no closing period, so this text reads as its second half.
    ''' </summary>
    Public cButThePortDoesNotResponse_AsELRELIO_WIM As String = "but the port does not respond as an ELRELIO-BAT port."
    Public cNoUSBportDetectedPls As String = "No new USB port was detected. Please check the cable and try again."
    Public LastPortNotExists As String = "The last port used (COMXXXXX) does not exist any more." & vbCrLf & "Please select a port."
    Public csSelect_Port_byClicking As String = "Select the port by clicking it."
    Public csSelect_Port_and_Click_Start As String = "Select the port, then click 'Start'."
    Public cBoardCntBeDetectedAuto_ly1 As String = "The load cells cannot be detected automatically."
    Public cBoardCntBeDetectedAuto_ly2 As String = "Please select the port manually."
    Public PS_ChkFast_Start_Selected_Port_Text As String = "Fast start"
    Public sPortExstNtRespnds01 As String = "Port COMXXXXX exists but does not respond."
    Public sPortExstNtRespnds02 As String = "Please check that:"
    Public sPortExstNtRespnds03 As String = "* the load cells are powered and connected to RS485,"
    Public sPortExstNtRespnds04 As String = "* port COMXXXXX is not used by another application."
    Public sPortExstNtRespnds05 As String = "Otherwise: XXXXX"
    Public sPortExstNtRespnds06 As String = "and connect it again."
    Public sPortExstNtRespnds07 As String = "Then click:"
    Public sPortExstNtRespnds08 As String = "'Yes' to select another port,"
    Public sPortExstNtRespnds09 As String = "'No' to try port COMXXXXX again,"
    Public sPortExstNtRespnds10 As String = "'Cancel' to exit."
#End Region

#Region " Port errors "
    Public CouldNotOpenXport As String = "Could not open port COMXXXXX"
    Public WithAddress As String = " with RS485 address XXXXX: "
    ''' <summary>
    ''' The buttons mean something different here than in the sPortExstNtRespnds prompt: here 'Yes'
    ''' retries and 'Cancel' selects another port.
    ''' </summary>
    Public BoardIsInUseByaAnAppL1 As String = "The port may be in use by another application."
    Public BoardIsInUseByaAnAppL2 As String = "Close that application, then click 'Yes' to try again."
    Public BoardIsInUseByaAnAppL3 As String = "Click 'No' to exit, or 'Cancel' to select another port."
    ' Compared with the messages of the exceptions that SerialPort throws.
    Public csexc_PortIsClosed As String = "The port is closed."
    ''' <summary>
    ''' This matches a SerialPort message only after XXXXX is replaced by the port number.
    ''' </summary>
    Public csexc_AcceToPortIsDenied As String = "Access to the port 'COMXXXXX' is denied."
    ''' <summary>
    ''' Do_Suspend_Resune compares the button text with this. While they are equal, the main loop
    ''' skips its work.
    ''' </summary>
    Public csResume As String = "Resume"
    ''' <summary>
    ''' Do_Suspend_Resune joins this and the next line with vbCr into the button tooltip when
    ''' reconnecting throws.
    ''' </summary>
    Public csClickResume2reconnectThisAppL1 As String = "The port is used by another application."
    Public csClickResume2reconnectThisAppL2 As String = "Click 'Resume' to reconnect this application."
#End Region

End Module
