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
        For Each setting In settings
            Dim nameAndText = setting.Split({"|"c}, 2)
            File.WriteAllText(Path.Combine(Folder, nameAndText(0)), nameAndText(1))
        Next
        Dim root = AppDomain.CurrentDomain.BaseDirectory
        Do Until File.Exists(Path.Combine(root, "start.sh"))
            root = Path.GetDirectoryName(root.TrimEnd("/"c))
        Loop
        Dim start As New ProcessStartInfo(Path.Combine(root, "start.sh")) With {.UseShellExecute = False, .RedirectStandardOutput = True}
        start.EnvironmentVariables("VELNEZA_DIR") = Folder
        ' Boards of one unit: with mixed units the program first tells the user of them.
        File.WriteAllLines(Path.Combine(Folder, "boards.txt"), {"01 LC-1001 Silo-North 1 9 125.4 21.5", "05 LC-1005 Hopper 1 6 12.34 23.5"})
        start.EnvironmentVariables("BOARDS") = Path.Combine(Folder, "boards.txt")
        Dim program = Process.Start(start)
        VELNEZA.Tests.Bus.Collect(program, Bus)
        Return program
    End Function

    ''' <summary>Starts the program on the remembered port COM7, as after an earlier run.</summary>
    Private Function StartOnRememberedPort(ParamArray settings() As String) As Process
        Dim program = StartCopy("", settings)
        File.WriteAllLines(Path.Combine(Directory.GetParent(Folder).FullName, GlobalConsts.cLastPortConfig_txt),
                           {"LastPortsConfigELRELIO-WIM", "Communications Port (COM7)", "EndLastPortsNumberConfig", "RS485StartBaudrate:9600"})
        Return program
    End Function

    Private Shared Function Xdotool(arguments As String) As String
        Using run = Process.Start(New ProcessStartInfo("xdotool", arguments) With {.UseShellExecute = False, .RedirectStandardOutput = True})
            If Not run.WaitForExit(60000) Then run.Kill()
            Assert.True(run.HasExited AndAlso run.ExitCode = 0, "xdotool " & arguments)
            Return run.StandardOutput.ReadToEnd()
        End Using
    End Function

    Private Function Received(line As String) As Boolean
        For tries = 1 To 60
            SyncLock Bus
                If Bus.Contains(line) Then Return True
            End SyncLock
            Threading.Thread.Sleep(1000)
        Next
        Return False
    End Function

    Private Shared Sub Stop_(program As Process)
        If Not program.HasExited Then Process.Start("pkill", "-P " & program.Id & " -x mono").WaitForExit()
        program.WaitForExit()
    End Sub

    <Fact>
    Public Sub StartShowsTheSplashThenThePortSelection()
        Using program = StartCopy("")
            Try
                Xdotool("search --sync --name ""^Welcome to ELRELIO-BAT-BASIC-DISPLAY""")
                Xdotool("search --sync --name ""^Port Selection$""")
                Assert.False(program.HasExited)
            Finally
                Stop_(program)
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub WithoutSDManTheProgramSaysSoAndEnds()
        Using program = StartCopy("SDMan.dll")
            Xdotool("search --sync --name ""^Attention$""")
            Xdotool("key Return")
            Assert.True(program.WaitForExit(20000))
        End Using
    End Sub

    <Fact>
    Public Sub CloudStartWaitsForTheHelloOfTheMaster()
        Using program = StartOnRememberedPort(Cloud.csUseCloud_txt & "|")
            Try
                Xdotool("search --sync --name ""^BASIC DISPLAY CLOUD START$""")
                SyncLock Bus
                    Assert.DoesNotContain("< :??", Bus)
                End SyncLock
                Xdotool("key Return")
                Assert.True(Received("< :40#HL"))
                Assert.True(Received("< :??"))
                Xdotool("search --sync --name ""^ELRELIO-BAT-BASIC-DISPLAY-CLOUD-V2.00, Card version""")
            Finally
                Stop_(program)
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub ExitAsksThenEndsWithTheLogsWritten()
        Using program = StartOnRememberedPort()
            Try
                Dim main = Xdotool("search --sync --name ""^ELRELIO-BAT-BASIC-DISPLAY-V2.00, Card version""").Split()(0)
                Assert.True(Received("< :01R05"))
                Threading.Thread.Sleep(3000)
                Xdotool("key Return")
                Assert.True(Received("< :05!"))
                Xdotool("windowactivate --sync " & main & " key alt+F4")
                Xdotool("search --sync --name ""^Attention$""")
                Xdotool("key Tab Return")
                Assert.True(program.WaitForExit(20000))
                Assert.Contains("End_Application", File.ReadAllText(Path.Combine(Folder, "ErrorLogFile7.txt")))
            Finally
                Stop_(program)
            End Try
        End Using
    End Sub

End Class
