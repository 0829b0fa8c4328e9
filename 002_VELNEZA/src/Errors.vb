''' <summary>
''' Communication errors with the boards on the port.
''' </summary>
Module Errors

    ''' <summary>
    ''' Tells the user of a failed exchange on port COMport (ex is Nothing when the board did not
    ''' answer). No means: try again; Yes: go on without the reply.
    ''' </summary>
    Public Function CommunicationProblems(ByVal ex As Exception, ByVal port As Integer) As DialogResult
        Dim sMsg As String = "Communication problem in port COM" & port & ":" & vbCrLf
        If ex Is Nothing Then
            sMsg &= "The load cell with RS485 address " & ELRELIO_BAT_COMMON.sRS485addr & " does not respond."
        Else
            sMsg &= ex.Message
        End If
        sMsg &= vbCrLf & vbCrLf & Card_not_connected & vbCrLf & vbCrLf
        sMsg &= "Click 'No' to try again, or 'Yes' to go on."
        Return MessageBox.Show(sMsg, cAttention, MessageBoxButtons.YesNo, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button2)
    End Function

End Module
