' Runs a copy of the built program as a user does: mono, the stand-in engine and setup, on the display in DISPLAY.
Public Class JobTests
    Implements IDisposable
    Private Const Title As String = "Skip This Ad Before Installing"
    Private Const SetupRan As String = "Stand-in setup ran."
    ''' <summary>
    ''' Each test instance gets its own temporary folder, so copies of the program and config files
    ''' from different tests never mix.
    ''' </summary>
    Private ReadOnly folder As String = Directory.CreateTempSubdirectory().FullName
    Private program As Process

    ''' <summary>
    ''' Writes a page whose title is the given text and returns the config line that points the
    ''' program at it; a second call overwrites the same file.
    ''' </summary>
    Private Function Page(pageTitle As String) As String
        File.WriteAllText(Path.Combine(folder, "page.html"), "<title>" & pageTitle & "</title>")
        Return "url=" & New Uri(Path.Combine(folder, "page.html")).AbsoluteUri
    End Function

    ''' <summary>
    ''' The copied build output may include a config file; it is deleted so that only the given
    ''' lines count, and with no lines there is no config at all.
    ''' </summary>
    Private Sub Start(ParamArray config As String())
        For Each name In Directory.GetFiles(Path.Combine(AppContext.BaseDirectory, "../../../../src/bin/Debug/net48"))
            File.Copy(name, Path.Combine(folder, Path.GetFileName(name)))
        Next
        File.Delete(Path.Combine(folder, "skipadconfig.ini"))
        If config.Length > 0 Then File.WriteAllLines(Path.Combine(folder, "skipadconfig.ini"), config)
        Dim info As New ProcessStartInfo("mono", Path.Combine(folder, "SkipAd.exe")) With {
            .WorkingDirectory = Path.GetTempPath(), .RedirectStandardOutput = True}
        info.Environment("MONO_IOMAP") = "all"
        info.Environment("MONO_BROWSER_ENGINE") = "webkit"
        program = Process.Start(info)
    End Sub

    Private Shared Function Run(command As String, arguments As String) As String
        Dim tool = Process.Start(New ProcessStartInfo(command, arguments) With {.RedirectStandardOutput = True})
        ' Reading to the end blocks until the tool closes its output, which makes each call finish
        ' before the next starts.
        Return tool.StandardOutput.ReadToEnd()
    End Function

    Private Shared Sub WaitFor(condition As Func(Of Boolean))
        ' Polls every 200 ms and fails the test once 60 seconds pass without the condition
        ' holding.
        Dim deadline = DateTime.Now.AddSeconds(60)
        Do Until condition()
            Assert.True(DateTime.Now < deadline, "timed out")
            Threading.Thread.Sleep(200)
        Loop
    End Sub

    Private Function Window() As String
        Dim id = ""
        ' The window only shows up a little after Start, so the search repeats until xdotool
        ' prints an id.
        WaitFor(Function()
                    id = Run("xdotool", "search --onlyvisible --name """ & Title & """").Trim()
                    Return id <> ""
                End Function)
        Return id
    End Function

    ' Clicks where the skip label stands for ten seconds, or until the program ends.
    Private Sub ClickLabel()
        Dim id = Window()
        ' Twenty tries of 500 ms each make the ten seconds, with a click at 100,10 inside the
        ' window on every try.
        For i = 1 To 20
            Run("xdotool", "mousemove --window " & id & " 100 10 click 1")
            If program.WaitForExit(500) Then Return
        Next
    End Sub

    ' Message boxes are the windows with no title.
    Private Shared Sub WaitForMessages(count As Integer)
        ' wmctrl prints one line per window ending in its title, so a line ending just after the
        ' host column has an empty title.
        WaitFor(Function() Regex.Matches(Run("wmctrl", "-l"), "N/A $", RegexOptions.Multiline).Count = count)
    End Sub

    Private Function Output() As String
        ' Standard output is read only after exit, and the test fails if exit takes more than 60
        ' seconds.
        Assert.True(program.WaitForExit(60000), "still running")
        Return program.StandardOutput.ReadToEnd()
    End Function

    Private Sub AssertStaysWithoutSetup()
        ClickLabel()
        ' ClickLabel returns while the program still runs only if ten seconds of clicks did not
        ' run the setup and end it.
        Assert.False(program.HasExited)
        program.Kill()
        Assert.DoesNotContain(SetupRan, Output())
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Stops a program left running by a failed test, so later tests do not find its window
        ' under the same title.
        If Not program.HasExited Then program.Kill()
    End Sub

    <Fact>
    Public Sub StartOpensTheLastUrlAndIgnoresOtherLines()
        ' Only the last url line counts, so the page titled "Skip this ad" is the one opened.
        Start("url=about:Blank", Page("Skip this ad"), "URL=about:Blank", "file=setup.exe")
        AssertStaysWithoutSetup()
    End Sub

    <Fact>
    Public Sub MissingConfigShowsAMessageAndRunsNoSetup()
        Start()
        ' The config's message, and over it the one from starting the setup that it did not name.
        WaitForMessages(2)
        program.Kill()
        Assert.DoesNotContain(SetupRan, Output())
    End Sub

    <Fact>
    Public Sub BlankPageRunsSetupAndExitsWithOne()
        Start("url=about:Blank", "file=setup.exe")
        Assert.Contains(SetupRan, Output())
        Assert.Equal(1, program.ExitCode)
    End Sub

    <Fact>
    Public Sub SkipThisAdPageShowsNoLabelAndStays()
        Start(Page("Skip this ad"), "file=setup.exe")
        AssertStaysWithoutSetup()
    End Sub

    <Fact>
    Public Sub OtherPageShowsTheLabelWhoseClickRunsSetup()
        Start(Page("Ad"), "file=setup.exe")
        ClickLabel()
        Assert.Contains(SetupRan, Output())
        Assert.Equal(1, program.ExitCode)
    End Sub

    <Fact>
    Public Sub MissingSetupShowsAMessageThenExitsWithOne()
        Start("url=about:Blank", "file=nothere.exe")
        WaitForMessages(1)
        ' Pressing Return closes the message box, after which the program should exit.
        Run("xdotool", "key Return")
        Assert.DoesNotContain(SetupRan, Output())
        Assert.Equal(1, program.ExitCode)
    End Sub

    <Fact>
    Public Sub ClosingTheWindowEndsTheProgram()
        Start(Page("Ad"), "file=setup.exe")
        Window()
        ' Asks the window to close the way a user would, and Output then checks that the process
        ' ends.
        Run("wmctrl", "-c """ & Title & """")
        Output()
    End Sub
End Class
