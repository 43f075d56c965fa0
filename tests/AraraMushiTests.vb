' One test a job of shared/JOBS.md, then the rules that the watch rests on.
Public Class AraraMushiTests

    ' The built program's folder: AraraMushi.exe and the arara3.wav that it plays.
    Shared ReadOnly ProgramFolder As String = Path.GetDirectoryName(GetType(Form1).Assembly.Location)

    Shared Function Run(file As String, arguments As String, Optional workingFolder As String = Nothing) As Process
        Return Process.Start(New ProcessStartInfo(file, arguments) With {.WorkingDirectory = If(workingFolder, ProgramFolder), .UseShellExecute = False})
    End Function

    ' Shows a Form1 for the given work, then disposes it with its tray icon: Mono's NotifyIcon does not join the
    ' form's components, and one left to the finalizer crashes the test runner at exit.
    Shared Sub WithShownForm(work As Action(Of Form1))
        Using form As New Form1
            form.Show()
            Try
                work(form)
            Finally
                CType(GetType(Form1).GetProperty("AraraIcon", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(form), IDisposable).Dispose()
            End Try
        End Using
    End Sub

    ' Writes entries into a fresh event-log folder early in a minute, shows a Form1 and keeps it running
    ' for the given seconds; returns each picture that its timer sets, with the seconds since it was shown.
    Shared Function Watch(seconds As Integer, write As Action) As List(Of KeyValuePair(Of Image, Double))
        Dim folder = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Environment.SetEnvironmentVariable("MONO_EVENTLOG_TYPE", "local:" & folder)
        ' The code matches an entry to the minute: start early enough that a second shock would still match.
        While Now.Second >= 40
            Threading.Thread.Sleep(200)
        End While
        write()
        Dim changes As New List(Of KeyValuePair(Of Image, Double))
        Dim clock = Stopwatch.StartNew()
        WithShownForm(Sub(form)
                          AddHandler form.BackgroundImageChanged, Sub() changes.Add(New KeyValuePair(Of Image, Double)(form.BackgroundImage, clock.Elapsed.TotalSeconds))
                          While clock.Elapsed.TotalSeconds < seconds
                              Application.DoEvents()
                              Threading.Thread.Sleep(20)
                          End While
                      End Sub)
        Directory.Delete(folder, True)
        Return changes
    End Function

    <Fact>
    Sub StartRunsOneInstanceAndPlacesTheFormAtATenthOfTheWorkingArea()
        Using first = Run("mono", "AraraMushi.exe")
            Try
                Assert.False(first.WaitForExit(4000))
                Using second = Run("mono", "AraraMushi.exe")
                    Assert.True(second.WaitForExit(10000))
                    Assert.Equal(0, second.ExitCode)
                End Using
                Assert.False(first.HasExited)
            Finally
                first.Kill()
            End Try
        End Using
        WithShownForm(Sub(form)
                          Assert.Equal(CInt(Screen.PrimaryScreen.WorkingArea.Width / 10), form.Left)
                          Assert.Equal(CInt(Screen.PrimaryScreen.WorkingArea.Height / 10), form.Top)
                      End Sub)
    End Sub

    <Fact>
    Sub AnErrorEntryShowsThePictureForAboutSevenSecondsThenClearsIt()
        Dim changes = Watch(12, Sub() EventLog.WriteEntry("AraraTest", "bad block", EventLogEntryType.Error))
        Assert.NotNull(changes(0).Key)
        Assert.Null(changes(1).Key)
        Assert.InRange(changes(1).Value - changes(0).Value, 7.0, 10.0)
    End Sub

    <Theory>
    <InlineData("Disk")>
    <InlineData("CDROM")>
    <InlineData("application Popup")>
    Sub TheWatchedSourcesShockWhateverTheType(source As String)
        Dim changes = Watch(12, Sub() EventLog.WriteEntry(source, "notice", EventLogEntryType.Information))
        Assert.NotNull(changes(0).Key)
    End Sub

    <Fact>
    Sub AnInformationEntryOfAnotherSourceSetsOffNothing()
        Assert.Empty(Watch(5, Sub() EventLog.WriteEntry("AraraTest", "all is well", EventLogEntryType.Information)))
    End Sub

    <Fact>
    Sub TwoMatchingEntriesInOneMinuteGiveOneShock()
        Dim changes = Watch(16, Sub()
                                    EventLog.CreateEventSource("Disk", "System")
                                    EventLog.WriteEntry("Disk", "bad block", EventLogEntryType.Warning)
                                    EventLog.WriteEntry("AraraTest", "bad block", EventLogEntryType.Error)
                                End Sub)
        Assert.Equal(1, changes.Where(Function(change) change.Key IsNot Nothing).Count())
    End Sub

    ' Root without the rights to pass file modes stands for a user who may not read the Security log.
    <Fact>
    Sub TheWatchSkipsAnUnreadableLogAndTheShockFindsItsSoundFromAnotherWorkingFolder()
        Dim folder = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Environment.SetEnvironmentVariable("MONO_EVENTLOG_TYPE", "local:" & folder)
        EventLog.CreateEventSource("Audit", "Security")
        EventLog.WriteEntry("Audit", "logon", EventLogEntryType.Information)
        Run("chmod", "000 " & Path.Combine(folder, "Security")).WaitForExit()
        While Now.Second >= 40
            Threading.Thread.Sleep(200)
        End While
        EventLog.WriteEntry("AraraTest", "bad block", EventLogEntryType.Error)
        Using program = Run("setpriv", "--bounding-set -dac_override,-dac_read_search mono " & Path.Combine(ProgramFolder, "AraraMushi.exe"), Path.GetTempPath())
            Try
                Assert.False(program.WaitForExit(8000))
            Finally
                If Not program.HasExited Then program.Kill()
            End Try
        End Using
        Directory.Delete(folder, True)
    End Sub

    <Fact>
    Sub ADoubleClickOnTheTrayIconEndsTheProgram()
        Dim screenSize = Screen.PrimaryScreen.Bounds.Size
        Using tray = Run("trayer", "--edge bottom --align right --widthtype pixel --width 24 --heighttype pixel --height 24"),
              program = Run("mono", "AraraMushi.exe")
            Try
                Threading.Thread.Sleep(4000)
                ' The icon fills trayer's 24-pixel dock in the bottom right corner; its first click is not taken.
                For Each clicks In {$"mousemove {screenSize.Width - 12} {screenSize.Height - 12} click 1", "sleep 1 click --repeat 2 1"}
                    Using xdotool = Run("xdotool", clicks)
                        xdotool.WaitForExit()
                    End Using
                Next
                Assert.True(program.WaitForExit(5000))
                Assert.Equal(0, program.ExitCode)
            Finally
                If Not program.HasExited Then program.Kill()
                tray.Kill()
            End Try
        End Using
    End Sub
End Class
