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
        ' The stand-in says how many boards it answers for once its COM7 is there.
        For tries = 1 To 1000
            SyncLock Received
                If Received.Count > 0 Then Exit For
            End SyncLock
            Threading.Thread.Sleep(10)
        Next
        If Received.Count = 0 Then StandIn.Kill()
        Assert.NotEmpty(Received)

        Directory.SetCurrentDirectory(Folder)
        GlobalConsts.zast = New frmWelcome()
        GlobalConsts.Master_M_Form = New frm_ELRELIO_BAT_BASIC_DISPLAY()
        GlobalConsts.F_SEL_PRT = New frmInitELRELIOPort()
        GlobalConsts.Frm_SingleELRELIO_BAT = New ELRELIO_BAT_RS485ADDR()
        GlobalConsts.ApplDir = Folder
        PortList.ApplicationFolder = Folder
        PortList.qLastPortConfig_fileFull = Directory.GetParent(Folder).FullName & "\" & GlobalConsts.cLastPortConfig_txt
        ' The main form shown, its start-up done, as when the program reads the bus: the port's
        ' reader thread hands each reply to the form's thread (BeginInvoke), and the program's waits
        ' count both steps.
        SetField(GlobalConsts.Master_M_Form, "Activated_form_Flag", True)
        GlobalConsts.Master_M_Form.Show()
    End Sub

    ''' <summary>A fresh folder holding the program, built beside the tests, less leaveOut.</summary>
    Public Shared Function CopyOfProgram(Optional leaveOut As String = "") As String
        Dim copy = Path.Combine(Path.GetTempPath(), "velneza-" & Guid.NewGuid().ToString("N"), "app")
        Directory.CreateDirectory(copy)
        ' cp, not File.Copy: Mono's File.Copy was seen looping for good on sendfile, the copy 1 KB short.
        Assert.Equal(0, Run("cp", "-a """ & Path.Combine(AppDomain.CurrentDomain.BaseDirectory, ".") & """ """ & copy & """", Nothing))
        If leaveOut <> "" Then IO.File.Delete(Path.Combine(copy, leaveOut))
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

    ''' <summary>Runs command, for at most 60 s (then it is ended); gives its exit code and output.</summary>
    Public Shared Function Run(command As String, arguments As String, ByRef output As String) As Integer
        Using started = Process.Start(New ProcessStartInfo(command, arguments) With {.UseShellExecute = False, .RedirectStandardOutput = True})
            Dim text = started.StandardOutput.ReadToEndAsync()
            If Not started.WaitForExit(60000) Then started.Kill()
            started.WaitForExit()
            output = text.Result
            Return started.ExitCode
        End Using
    End Function

    Public Shared Function Xdotool(arguments As String) As String
        Dim output As String = Nothing
        ' Once more when it fails: a window closing under its search ends xdotool with an X error.
        Assert.True(Run("xdotool", arguments, output) = 0 OrElse Run("xdotool", arguments, output) = 0, "xdotool " & arguments)
        Return output
    End Function

    ''' <summary>
    ''' Types keys into the shown window whose name matches name, once it is activated, and again
    ''' (for 2 minutes at the most) until done holds within 3 s: by default, until that window is gone.
    ''' </summary>
    Public Shared Sub Press(name As String, keys As String, Optional done As Func(Of Boolean) = Nothing)
        Dim window = "--onlyvisible --name """ & name & """"
        ' Gone when not found twice: a window closing under its search ends xdotool with an X error.
        If done Is Nothing Then done = Function() Run("xdotool", "search " & window, Nothing) <> 0 AndAlso Run("xdotool", "search " & window, Nothing) <> 0
        Dim pressed = False
        Dim watch = Stopwatch.StartNew()
        Do While watch.Elapsed.TotalMinutes < 2
            ' The keys in an xdotool of their own: an X error (the window gone before it was
            ' activated) ends xdotool at once, which would leave a key it pressed held down.
            If Run("xdotool", "search --sync " & window & " windowactivate --sync", Nothing) = 0 Then
                Run("xdotool", "key " & keys, Nothing)
                pressed = True
            End If
            For waits = 1 To 15
                If pressed AndAlso done() Then Return
                Threading.Thread.Sleep(200)
            Next
        Loop
        Assert.True(False, "xdotool could not type " & keys & " into " & name)
    End Sub

    ''' <summary>Opens the port and discovers the boards, as the start-up does.</summary>
    Public Function Discover() As Boolean
        Return TwoOrMoreAddresses.Is_ELRELIO_Port(Port)
    End Function

    ''' <summary>
    ''' Discovers the boards and brings the main form to its general mode, as the start-up and OK
    ''' leave it: boards counted, the boards' rows made and read.
    ''' </summary>
    Public Function StartGeneralMode() As frm_ELRELIO_BAT_BASIC_DISPLAY
        Assert.True(Discover())
        Dim form = GlobalConsts.Master_M_Form
        SetField(form, "TotalBoards", ELRELIO_BAT_COMMON.RS485addr_Arr.Length)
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
        GlobalConsts.Master_M_Form.SerialPort2.Close()
        ' Every window of the runner's own hidden, and the hiding sent to the X server (DoEvents
        ' flushes what Xlib holds back): the runner's main form has the program's title, and the
        ' start tests' keys would go to it while it stays on the display.
        For Each form In Windows.Forms.Application.OpenForms.Cast(Of Windows.Forms.Form)().ToList()
            form.Hide()
        Next
        Windows.Forms.Application.DoEvents()
        StandIn.Kill()
        StandIn.WaitForExit()
    End Sub
End Class
