''' <summary>
''' The program started as a user starts it (start.sh), from a copy of its folder, against the
''' board stand-in, and used through its windows.
''' </summary>
Public Class StartTests

    Private Folder As String
    Private ReadOnly Bus As New List(Of String)

    ''' <summary>Starts a copy of the program, less leaveOut, with the settings files given.</summary>
    Private Function StartCopy(leaveOut As String, ParamArray settings() As String) As Process
        Folder = VELNEZA.Tests.Bus.CopyOfProgram(leaveOut)
        ' Boards of one unit, unless a setting says otherwise: with mixed units the program first
        ' tells the user of them.
        File.WriteAllLines(Path.Combine(Folder, "boards.txt"), {"01 LC-1001 Silo-North 1 9 125.4 21.5", "05 LC-1005 Hopper 1 6 12.34 23.5"})
        For Each setting In settings
            Dim nameAndText = setting.Split({"|"c}, 2)
            File.WriteAllText(Path.Combine(Folder, nameAndText(0)), nameAndText(1))
        Next
        Dim root = AppDomain.CurrentDomain.BaseDirectory
        Do Until File.Exists(Path.Combine(root, "start.sh"))
            root = Path.GetDirectoryName(root.TrimEnd("/"c))
        Loop
        ' In a process group of its own (setsid keeps the id), which Stop_ ends whole.
        Dim start As New ProcessStartInfo("setsid", Path.Combine(root, "start.sh")) With {.UseShellExecute = False, .RedirectStandardOutput = True}
        start.EnvironmentVariables("VELNEZA_DIR") = Folder
        start.EnvironmentVariables("BOARDS") = Path.Combine(Folder, "boards.txt")
        Dim program = Process.Start(start)
        VELNEZA.Tests.Bus.Collect(program, Bus)
        Return program
    End Function

    ''' <summary>Starts the program on the remembered port COM7, as after an earlier run.</summary>
    Private Function StartOnRememberedPort(ParamArray settings() As String) As Process
        Dim lastPort = {"LastPortsConfigELRELIO-WIM", "Communications Port (COM7)", "EndLastPortsNumberConfig", "RS485StartBaudrate:9600", ""}
        Return StartCopy("", settings.Concat({"../" & GlobalConsts.cLastPortConfig_txt & "|" & String.Join(vbLf, lastPort)}).ToArray())
    End Function

    ''' <summary>Waits (seconds at the most) for a line of the stand-in's, past its first from lines, that starts with line.</summary>
    Private Function Received(line As String, Optional from As Integer = 0, Optional seconds As Integer = 60) As Boolean
        For tries = 0 To seconds * 100
            SyncLock Bus
                If Bus.Skip(from).Any(Function(heard) heard IsNot Nothing AndAlso heard.StartsWith(line)) Then Return True
            End SyncLock
            Threading.Thread.Sleep(10)
        Next
        Return False
    End Function

    ''' <summary>The count of the stand-in's lines so far.</summary>
    Private Function Heard() As Integer
        SyncLock Bus
            Return Bus.Count
        End SyncLock
    End Function

    Private Const MainWindow As String = "^ELRELIO-BAT-BASIC-DISPLAY-V2.00, Card.version ELRELIO-BAT V3.10$"

    ''' <summary>
    ''' Takes OK (Return, the default button) once the count of load cells is shown: the unit is
    ''' the last reading before it, and the bus is silent until OK is taken and the boards are read.
    ''' </summary>
    Private Sub PressOk()
        Assert.True(Received("< :01R02"))
        Dim before = Heard()
        VELNEZA.Tests.Bus.Press(MainWindow, "Return", Function() Received("< :", before, 0))
    End Sub

    ''' <summary>Ends start.sh's process group: the program, the stand-in and what else runs yet.</summary>
    Private Shared Sub Stop_(program As Process)
        VELNEZA.Tests.Bus.Run("kill", "-TERM -- -" & program.Id, Nothing)
        If Not program.WaitForExit(20000) Then VELNEZA.Tests.Bus.Run("kill", "-KILL -- -" & program.Id, Nothing)
        program.WaitForExit(20000)
    End Sub

    <Fact>
    Public Sub StartShowsTheSplashThenThePortSelection()
        Using program = StartCopy("")
            Try
                VELNEZA.Tests.Bus.Xdotool("search --sync --onlyvisible --name ""^Welcome to ELRELIO-BAT-BASIC-DISPLAY""")
                VELNEZA.Tests.Bus.Xdotool("search --sync --onlyvisible --name ""^Port Selection$""")
                Assert.False(program.HasExited)
            Finally
                Stop_(program)
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub WithoutSDManTheProgramSaysSoAndEnds()
        Using program = StartCopy("SDMan.dll")
            Try
                VELNEZA.Tests.Bus.Press("^Attention$", "Return")
                Assert.True(program.WaitForExit(20000))
            Finally
                Stop_(program)
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub CloudStartWaitsForTheHelloOfTheMaster()
        Using program = StartOnRememberedPort(Cloud.csUseCloud_txt & "|")
            Try
                VELNEZA.Tests.Bus.Xdotool("search --sync --onlyvisible --name ""^BASIC DISPLAY CLOUD START$""")
                SyncLock Bus
                    Assert.DoesNotContain("< :??", Bus)
                End SyncLock
                VELNEZA.Tests.Bus.Press("^BASIC DISPLAY CLOUD START$", "Return")
                Assert.True(Received("< :40#HL"))
                Assert.True(Received("< :??"))
                VELNEZA.Tests.Bus.Xdotool("search --sync --onlyvisible --name ""^ELRELIO-BAT-BASIC-DISPLAY-CLOUD-V2.00, Card version""")
            Finally
                Stop_(program)
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub ExitAsksThenEndsWithTheLogsWritten()
        Using program = StartOnRememberedPort()
            Try
                PressOk()
                Assert.True(Received("< :05!"))
                VELNEZA.Tests.Bus.Press(MainWindow, "alt+F4", Function() VELNEZA.Tests.Bus.Run("xdotool", "search --onlyvisible --name ^Attention$", Nothing) = 0)
                ' A click on Yes: keys typed while the box sets its focus can go to No, the default.
                VELNEZA.Tests.Bus.Xdotool("search --sync --onlyvisible --name ""^Yes$"" mousemove --window %1 10 10 click 1")
                Assert.True(program.WaitForExit(20000))
                Assert.Contains("End_Application", File.ReadAllText(Path.Combine(Folder, "ErrorLogFile7.txt")))
            Finally
                Stop_(program)
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub ABoardsViewOpensInFrontAfterAMessageOverTheMainWindow()
        ' Boards of two units: the program tells of them in a message box over its main window.
        Using program = StartOnRememberedPort("boards.txt|01 LC-1001 Silo-North 1 9 125.4 21.5" & vbLf & "05 LC-1005 Hopper 7 6 12.34 23.5 73=bags" & vbLf)
            Try
                PressOk()
                VELNEZA.Tests.Bus.Press("^Weighing units information$", "Return")
                ' A board opens after the first pass over all boards.
                Assert.True(Received("< :05!"))
                Assert.True(Received("< :01!", Heard()))
                Dim main = VELNEZA.Tests.Bus.Xdotool("search --onlyvisible --name """ & MainWindow & """").Trim()
                ' A click on the first row's address box, 50 pixels wide (CreateAllBoards2).
                Dim tree As String = Nothing
                VELNEZA.Tests.Bus.Run("xwininfo", "-tree -id " & main, tree)
                Dim address = tree.Split({vbLf}, StringSplitOptions.None).Where(Function(line) line.Contains(" 50x23+")) _
                    .Select(Function(line) line.Trim().Split().Last().Split("+"c)).OrderBy(Function(place) CInt(place(2))).First()
                VELNEZA.Tests.Bus.Xdotool("mousemove " & (CInt(address(1)) + 10) & " " & (CInt(address(2)) + 10))
                ' Clicked in the 200 ms between two passes (TimerMainLoop), after the last board's
                ' temperature: a click taken while the program waits for a reply opens the board's
                ' view inside that wait, and the wait then takes the view's reply for its own.
                Assert.True(Received("< :05<", Heard()))
                Threading.Thread.Sleep(50)
                VELNEZA.Tests.Bus.Xdotool("click 1")
                VELNEZA.Tests.Bus.Xdotool("search --sync --onlyvisible --name ""Board #01$""")
                ' The main window is minimized under the board's view, and stays so.
                Threading.Thread.Sleep(2000)
                Dim state As String = Nothing
                VELNEZA.Tests.Bus.Run("xprop", "-id " & main & " WM_STATE", state)
                Assert.Contains("Iconic", state)
                ' So it stays after a Save from the board's view, once the file dialog is closed.
                VELNEZA.Tests.Bus.Xdotool("search --sync --onlyvisible --name ""^Save$"" mousemove --window %1 10 10 click 1")
                VELNEZA.Tests.Bus.Press("^Select File Name to save the readings$", "Return")
                Threading.Thread.Sleep(2000)
                Assert.NotEmpty(Directory.GetFiles(Path.Combine(Folder, "..", "ELRELIO-BAT-BASIC-DISPLAY-DATA"), "*-UTF8.txt"))
                VELNEZA.Tests.Bus.Run("xprop", "-id " & main & " WM_STATE", state)
                Assert.Contains("Iconic", state)
            Finally
                Stop_(program)
            End Try
        End Using
    End Sub

End Class
