' Simulates a set of load-cell boards from a text file so that parameter, serial-number, weight
' and temperature queries can be answered without hardware. Sim_Read_SimulatingBoards fills
' parallel arrays, one slot per board, and sets Flag_SimulationLotOfBoards. The other Sim_
' functions check that flag first, so they return empty results until a successful read. Lookups
' use the shared sRS485addr without its first character, matched against the first column of the
' file. The same flag also chooses which log file name Get_FileBug_hunterSaveAll2 returns.
Imports System.IO
Module SimulatingBoards
    Public Const csBug_hunterSaveAll2 = "Bug_HunterSaveAll.txt"
    Public Const csSimulatingBoardsFile = "SimulatingBoards.txt"
    Public Flag_SimulationLotOfBoards As Boolean = False
    Private SimulatingFileHeader As String = ""

    ''' <summary>
    ''' Each array is declared with upper bound 63, giving 64 slots, which caps the number of
    ''' simulated boards.
    ''' </summary>
    Public Const SIM_SIZE_MAX = 63
    ''' <summary>
    ''' Count of boards loaded; Sim_Get_IndeBy_RS485Addr and Do_SimulatingRS485Addr scan only this
    ''' many entries.
    ''' </summary>
    Public iSim_size_curr As Integer = SIM_SIZE_MAX
    Public Sim_RS485_Arr(SIM_SIZE_MAX) As String
    Public Sim_SrNr_Arr(SIM_SIZE_MAX) As String
    Public Sim_CN_Arr(SIM_SIZE_MAX) As String
    Public Sim_Unit_Arr(SIM_SIZE_MAX) As String
    Public Sim_Reso_Arr(SIM_SIZE_MAX) As String
    Public Sim_MaxCap_Arr(SIM_SIZE_MAX) As String
    Public Sim_Wgt_Arr(SIM_SIZE_MAX) As String
    Public Sim_Temp_Arr(SIM_SIZE_MAX) As String
    Public Sim_Real_Arr(SIM_SIZE_MAX) As String

    ''' <summary>
    ''' The first line is a header and is kept but not parsed. After it, data rows are read until a
    ''' line equal to "End" or the end of the file. Any exception, such as a row with fewer than
    ''' nine fields, closes the file and leaves simulation off.
    ''' </summary>
    Public Function Sim_Read_SimulatingBoards() As Boolean
        If (Not File.Exists(csSimulatingBoardsFile)) Then
            Flag_SimulationLotOfBoards = False
            Return (Flag_SimulationLotOfBoards)
        End If
        Dim Nfile = FreeFile()
        Try
            FileOpen(Nfile, csSimulatingBoardsFile, OpenMode.Input)
            SimulatingFileHeader = LineInput(Nfile)
            Dim aLine() As String

            Dim Line As String
            Dim k As Integer
            Dim N = 0
            ' Reads at most 164 lines after the header, comment lines included, so a file with no
            ' "End" line stops there.
            For k = 0 To 163
                Line = LineInput(Nfile).Trim
                If (Line = "End") Or EOF(Nfile) Then
                    iSim_size_curr = N
                    Exit For
                End If
                ' Any line containing "//" is skipped and does not use a board slot.
                If (Line.IndexOf("//") < 0) Then
                    ' Columns in order are address, serial number, CN, unit, resolution, max
                    ' capacity, weight, temperature, and a marker where "(R)" means the board is
                    ' not simulated.
                    aLine = Line.Split(Convert.ToChar(","))
                    Sim_RS485_Arr(N) = aLine(0).Trim
                    Sim_SrNr_Arr(N) = aLine(1).Trim
                    Sim_CN_Arr(N) = aLine(2).Trim
                    Sim_Unit_Arr(N) = aLine(3).Trim
                    Sim_Reso_Arr(N) = aLine(4).Trim
                    Sim_MaxCap_Arr(N) = aLine(5).Trim
                    Sim_Wgt_Arr(N) = aLine(6).Trim
                    Sim_Temp_Arr(N) = aLine(7).Trim
                    Sim_Real_Arr(N) = aLine(8).Trim
                    N += 1
                    ' After the 64th board (N = 64) reading stops, so later rows are ignored.
                    If (N > SIM_SIZE_MAX) Then
                        iSim_size_curr = N
                        Exit For
                    End If
                End If
            Next k
            FileClose(Nfile)
            Flag_SimulationLotOfBoards = True
            MessageBox.Show("Simulation Mode", "Info",
                            MessageBoxButtons.OK)
        Catch ex As Exception
            FileClose(Nfile)
            Dim Msg As String = ex.Message
            Flag_SimulationLotOfBoards = False
        End Try
        Return (Flag_SimulationLotOfBoards)
    End Function

    ''' <summary>
    ''' Builds sRS485addr as the simulated addresses joined by carriage returns with no trailing
    ''' one. For example, boards A, B and C give "A" &amp; vbCr &amp; "B" &amp; vbCr &amp; "C".
    ''' </summary>
    Public Sub Do_SimulatingRS485Addr()
        If (Not Flag_SimulationLotOfBoards) Then Exit Sub
        sRS485addr = ""
        Dim K As Integer
        For K = 0 To (iSim_size_curr - 2)
            sRS485addr += Sim_RS485_Arr(K) + vbCr
        Next K
        ' After the For loop, K is one past its last value (2 for three boards), so this appends
        ' the final address. With one board the loop body never runs and K stays 0.
        sRS485addr += Sim_RS485_Arr(K)
    End Sub

    ''' <summary>
    ''' Answers a parameter read for the board at sRS485addr from the loaded arrays.
    ''' </summary>
    Public Function Sim_ReadELRELIO_BAT_Param(ByVal cmd As String) As String
        Dim s As String = ""
        Dim qCmd As String =
            sRS485addr + "R" + cmd + vbCr

        ' The first character is dropped, so ":05" is looked up as "05" in the address column.
        Dim iNdeBoard As Integer = Sim_Get_IndeBy_RS485Addr(sRS485addr.Substring(1))

        If Not Flag_SimulationLotOfBoards Then
            Sim_ReadELRELIO_BAT_Param = ""
            Exit Function
        End If

        ' A board flagged "(R)", or one the file does not list, echoes "(R)" instead of simulated
        ' values.
        If iNdeBoard < 0 OrElse (Sim_Real_Arr(iNdeBoard) = "(R)") Then
            Sim_ReadELRELIO_BAT_Param = "(R)"
            Exit Function
        End If
        ' Commands "12" and 30 to 34 return fixed values whatever the board. Any other command
        ' assigns nothing, so the function returns Nothing.
        Select Case cmd
            Case "02"
                'Unit
                Sim_ReadELRELIO_BAT_Param = Sim_Unit_Arr(iNdeBoard)
                Exit Function
            Case "04"
                'MaxCap
                Sim_ReadELRELIO_BAT_Param = Sim_MaxCap_Arr(iNdeBoard)
                Exit Function
            Case "05"
                'Reso
                Sim_ReadELRELIO_BAT_Param = Sim_Reso_Arr(iNdeBoard)
                Exit Function
            Case "12"
                'Target 50
                Sim_ReadELRELIO_BAT_Param = "50"
                Exit Function
            Case "266"
                '<0,SrNr,><0,SrNr,>
                Sim_ReadELRELIO_BAT_Param = Sim_SrNr_Arr(iNdeBoard)
                Exit Function
            Case "274"
                '<0,CN,><0,CN,>
                Sim_ReadELRELIO_BAT_Param = Sim_CN_Arr(iNdeBoard)
                Exit Function
            Case 30
                Sim_ReadELRELIO_BAT_Param = "170"
                Exit Function
            Case 31
                Sim_ReadELRELIO_BAT_Param = "17"
                Exit Function
            Case 32
                Sim_ReadELRELIO_BAT_Param = "170"
                Exit Function
            Case 33
                Sim_ReadELRELIO_BAT_Param = "17"
                Exit Function
            Case 34
                Sim_ReadELRELIO_BAT_Param = "170"
                Exit Function
            Case Else
        End Select
    End Function

    ''' <summary>
    ''' Linear search over the loaded entries; the first matching address wins when addresses
    ''' repeat, and -1 means no match.
    ''' </summary>
    Public Function Sim_Get_IndeBy_RS485Addr(ByVal RS485Addr As String) As Integer
        Dim Ndx = -1
        Dim I As Integer = -1
        For I = 0 To (iSim_size_curr - 1)
            If (RS485Addr = Sim_RS485_Arr(I)) Then
                Ndx = I
                Exit For
            End If
        Next I
        Sim_Get_IndeBy_RS485Addr = Ndx
    End Function

    ''' <summary>
    ''' Returns the simulated serial number for command "266" or the CN for "274", and an empty
    ''' string for any other command.
    ''' </summary>
    Public Function Sim_Get_Serial_Number_OR_CN(ByVal cmd As String) As String
        If Not Flag_SimulationLotOfBoards Then
            Sim_Get_Serial_Number_OR_CN = ""
            Exit Function
        End If
        Dim qCmd As String =
            sRS485addr + "R" + cmd + vbCr
        Dim iNdeBoard As Integer = Sim_Get_IndeBy_RS485Addr(sRS485addr.Substring(1))

        ' Here a "(R)" board, or one the file does not list, yields an empty string rather than "(R)".
        If iNdeBoard < 0 OrElse (Sim_Real_Arr(iNdeBoard) = "(R)") Then
            Sim_Get_Serial_Number_OR_CN = ""
            Exit Function
        End If

        If (cmd = "266") Then
            '<0,SrNr,><0,SrNr,>
            Sim_Get_Serial_Number_OR_CN = Sim_SrNr_Arr(iNdeBoard)
            Exit Function
        End If
        If (cmd = "274") Then
            '<0,CN,><0,CN,>
            Sim_Get_Serial_Number_OR_CN = Sim_CN_Arr(iNdeBoard)
            Exit Function
        End If
        Sim_Get_Serial_Number_OR_CN = ""
    End Function

    ''' <summary>
    ''' Serves weight ("!") and temperature ("&lt;") strings exactly as stored in the file, plus
    ''' fixed replies for "#ZF" and "z".
    ''' </summary>
    Public Function Sim_Get_Weight_OR_Temp(ByVal cmd As String) As String
        If Not Flag_SimulationLotOfBoards Then
            Sim_Get_Weight_OR_Temp = ""
            Exit Function
        End If
        Dim qCmd As String =
            sRS485addr + "R" + cmd + vbCr
        Dim iNdeBoard As Integer = Sim_Get_IndeBy_RS485Addr(sRS485addr.Substring(1))

        If iNdeBoard < 0 OrElse (Sim_Real_Arr(iNdeBoard) = "(R)") Then
            Sim_Get_Weight_OR_Temp = ""
            Exit Function
        End If

        ' An unlisted command assigns no value, so the function returns Nothing rather than an
        ' empty string.
        Select Case cmd
            Case "!"
                Sim_Get_Weight_OR_Temp = Sim_Wgt_Arr(iNdeBoard) 'with CR end
                Exit Function
            Case "<"
                Sim_Get_Weight_OR_Temp = Sim_Temp_Arr(iNdeBoard) 'with CR end
                Exit Function
            Case "#ZF"
                '170ZF<cr>10ms
                Sim_Get_Weight_OR_Temp = "170ZF" + vbCr
                Exit Function
            Case "z"
                Sim_Get_Weight_OR_Temp = "z" + vbCr '2 bytes
                Exit Function
            Case Else
        End Select
    End Function

    ''' <summary>
    ''' Appends one line, with the date and time, to the Save All log of Get_FileBug_hunterSaveAll2.
    ''' </summary>
    Public Sub AppendToFileBug_hunterSaveAll(ByVal text As String)
        File.AppendAllText(Get_FileBug_hunterSaveAll2(), Get_DateTime(Now) & text & vbCrLf)
    End Sub

    ''' <summary>
    ''' Builds the log path in the executable's folder rather than the working directory.
    ''' </summary>
    Public Function Get_FileBug_hunterSaveAll2() As String
        Get_FileBug_hunterSaveAll2 = csBug_hunterSaveAll2
        Dim FolderApplication = Application.ExecutablePath
        FolderApplication = Path.GetDirectoryName(FolderApplication)
        Get_FileBug_hunterSaveAll2 = FolderApplication + "\Bug_HunterSaveAll.txt"
        ' In simulation mode the name gets a "Sim_" prefix, so simulated runs log to a separate
        ' file from real ones.
        If (Flag_SimulationLotOfBoards) Then
            Get_FileBug_hunterSaveAll2 =
                FolderApplication + "\Sim_Bug_HunterSaveAll.txt"
        End If
    End Function

End Module
