Partial Module ELRELIO_BAT_COMMON

    ''' <summary>
    ''' Sends cmd to the board at sRS485addr and returns its reply without CR. GlobalCommand keeps
    ''' the command, for the callers to compare after the send. In simulation mode a simulated
    ''' board answers from the file; a board marked "(R)" (Sim_Get_Weight_OR_Temp gives "") is
    ''' asked on the port.
    ''' </summary>
    Public Function Do_Send_command2(ByVal cmd As String, ByVal iDelay As Integer) As String
        GlobalCommand = cmd
        If SimulatingBoards.Flag_SimulationLotOfBoards Then
            Dim sSim As String = SimulatingBoards.Sim_Get_Weight_OR_Temp(cmd)
            If sSim Is Nothing OrElse sSim <> "" Then Return Replace(sSim, vbCr, "")
        End If
        Return Do_Send_command(cmd, iDelay)
    End Function

    ''' <summary>
    ''' Reads parameter param ("05", "266" &amp; vbCr ...) of the board at sRS485addr with "R" &amp;
    ''' param. The board answers the parameter number and its value, e.g. "5 7"; the value is
    ''' returned, or "" when the reply is not for this parameter. In simulation mode the simulated
    ''' board answers from the file, unless it is marked "(R)".
    ''' </summary>
    Public Function ReadELRELIO_BAT_Param(ByVal param As String) As String
        param = param.Replace(vbCr, "")
        If SimulatingBoards.Flag_SimulationLotOfBoards Then
            Dim sSim As String = SimulatingBoards.Sim_ReadELRELIO_BAT_Param(param)
            If sSim <> "(R)" Then Return sSim
        End If
        Dim sParts() As String = OneSpaceSeporatorOnly(Do_Send_command("R" & param, 111)).Split()
        If sParts.Length = 2 AndAlso IsNumeric2(sParts(0)) AndAlso CInt(sParts(0)) = CInt(param) Then
            Return sParts(1)
        End If
        Return ""
    End Function

End Module
