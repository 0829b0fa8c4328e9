''' <summary>
''' A folder with the board stand-in (boards, built beside the tests) answering on its COM7, made
''' the program's folder and current directory, with the forms made as GlobalConsts.Main makes them.
''' </summary>
Friend Class Bus
    Implements IDisposable

    Public Const Port As Integer = 7
    Public ReadOnly Folder As String
    Public ReadOnly Received As New List(Of String)
    Private ReadOnly StandIn As Process

    Public Sub New(ParamArray boards() As String)
        Folder = CopyOfProgram()
        File.WriteAllLines(Path.Combine(Folder, "boards.txt"), boards)
        ' The program's own setting: how many boards answer ":??", so it need not wait 5 s.
        File.WriteAllText(Path.Combine(Folder, PortList.csMaximalExpectedNumberOfLoadCells_txt),
                          PortList.csMaximalExpectedNumberOfLoadCells & boards.Length)
        StandIn = Process.Start(New ProcessStartInfo(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "boards"), "boards.txt COM" & Port) With {
            .WorkingDirectory = Folder, .UseShellExecute = False, .RedirectStandardOutput = True})
        Collect(StandIn, Received)
        Do Until File.Exists(Path.Combine(Folder, "COM" & Port))
            Threading.Thread.Sleep(10)
        Loop

        Directory.SetCurrentDirectory(Folder)
        GlobalConsts.zast = New frmWelcome()
        GlobalConsts.Master_M_Form = New frm_ELRELIO_BAT_BASIC_DISPLAY()
        GlobalConsts.F_SEL_PRT = New frmInitELRELIOPort()
        GlobalConsts.Frm_SingleELRELIO_BAT = New ELRELIO_BAT_RS485ADDR()
        GlobalConsts.ApplDir = Folder
        PortList.ApplicationFolder = Folder
        PortList.qLastPortConfig_fileFull = Directory.GetParent(Folder).FullName & "\" & GlobalConsts.cLastPortConfig_txt
    End Sub

    ''' <summary>A fresh folder holding the program, built beside the tests, less leaveOut.</summary>
    Public Shared Function CopyOfProgram(Optional leaveOut As String = "") As String
        Dim copy = Path.Combine(Path.GetTempPath(), "velneza-" & Guid.NewGuid().ToString("N"), "app")
        Directory.CreateDirectory(copy)
        For Each file In Directory.GetFiles(AppDomain.CurrentDomain.BaseDirectory)
            If Path.GetFileName(file) <> leaveOut Then IO.File.Copy(file, Path.Combine(copy, Path.GetFileName(file)))
        Next
        Return copy
    End Function

    ''' <summary>Adds each line that process prints to lines (the stand-in prints what it receives).</summary>
    Public Shared Sub Collect(process As Process, lines As List(Of String))
        AddHandler process.OutputDataReceived, Sub(s, e)
                                                   SyncLock lines
                                                       lines.Add(e.Data)
                                                   End SyncLock
                                               End Sub
        process.BeginOutputReadLine()
    End Sub

    ''' <summary>Opens the port and discovers the boards, as the start-up does.</summary>
    Public Function Discover() As Boolean
        Return TwoOrMoreAddresses.Is_ELRELIO_Port(Port)
    End Function

    ''' <summary>
    ''' Discovers the boards and brings the main form to its general mode, as the start-up and OK
    ''' leave it: boards counted, the form shown (its start-up done), the boards' rows made and read.
    ''' </summary>
    Public Function StartGeneralMode() As frm_ELRELIO_BAT_BASIC_DISPLAY
        Assert.True(Discover())
        Dim form = GlobalConsts.Master_M_Form
        SetField(form, "TotalBoards", ELRELIO_BAT_COMMON.RS485addr_Arr.Length)
        SetField(form, "Activated_form_Flag", True)
        form.Show()
        form.CreateAllBoards2()
        form.Do_InitGeneralMode()
        Return form
    End Function

    ''' <summary>Sets a field that the form keeps private.</summary>
    Public Shared Sub SetField(form As Object, name As String, value As Object)
        form.GetType().GetField(name, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).SetValue(form, value)
    End Sub

    Public Shared Function GetField(form As Object, name As String) As Object
        Return form.GetType().GetField(name, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(form)
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        GlobalConsts.Master_M_Form.Hide()
        GlobalConsts.zast.Hide()
        GlobalConsts.Master_M_Form.SerialPort2.Close()
        StandIn.Kill()
        StandIn.WaitForExit()
    End Sub
End Class
