''' <summary>
''' Job 1: the program started as a user starts it (start.sh) from a copy of its folder.
''' </summary>
Public Class StartTests

    Private Shared Function StartCopy(Optional leaveOut As String = "") As Process
        Dim root = AppDomain.CurrentDomain.BaseDirectory
        Do Until IO.File.Exists(Path.Combine(root, "start.sh"))
            root = Path.GetDirectoryName(root.TrimEnd("/"c))
        Loop
        Dim start As New ProcessStartInfo(Path.Combine(root, "start.sh")) With {.UseShellExecute = False}
        start.EnvironmentVariables("VELNEZA_DIR") = Bus.CopyOfProgram(leaveOut)
        Return Process.Start(start)
    End Function

    Private Shared Function Xdotool(arguments As String) As Boolean
        Using run = Process.Start(New ProcessStartInfo("xdotool", arguments) With {.UseShellExecute = False, .RedirectStandardOutput = True})
            Return run.WaitForExit(60000) AndAlso run.ExitCode = 0
        End Using
    End Function

    <Fact>
    Public Sub StartShowsTheSplashThenThePortSelection()
        Using program = StartCopy()
            Try
                Assert.True(Xdotool("search --sync --name ""^Welcome to ELRELIO-BAT-BASIC-DISPLAY"""))
                Assert.True(Xdotool("search --sync --name ""^Port Selection$"""))
                Assert.False(program.HasExited)
            Finally
                Process.Start("pkill", "-P " & program.Id & " -x mono").WaitForExit()
                program.WaitForExit()
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub WithoutSDManTheProgramSaysSoAndEnds()
        Using program = StartCopy("SDMan.dll")
            Assert.True(Xdotool("search --sync --name ""^Attention$"""))
            Assert.True(Xdotool("key Return"))
            Assert.True(program.WaitForExit(20000))
        End Using
    End Sub

End Class
