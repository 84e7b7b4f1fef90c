Imports ImageEditor
Imports Xunit

' Fatal paths end through ExitTimer; a message box left open too long closes
' the window (Settings.HideIfInactive).
Public Class ClosingTests

    <Fact>
    Public Sub AFatalMessageLeftUnansweredEndsTheProgramThroughRefreshTimer()
        Dim scratch = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "ie-" & Guid.NewGuid().ToString("N"))).FullName
        Directory.CreateDirectory(Path.Combine(scratch, "Desktop"))
        Dim broken = Path.Combine(scratch, "broken.png")
        File.WriteAllText(broken, "not a picture")
        Dim exe = Path.Combine(Path.GetDirectoryName(New Uri(GetType(MainForm).Assembly.CodeBase).LocalPath), "App.exe")
        Dim info As New ProcessStartInfo("mono", """" & exe & """ """ & broken & """") With {
            .UseShellExecute = False, .RedirectStandardOutput = True, .RedirectStandardError = True}
        info.EnvironmentVariables("HOME") = scratch
        info.EnvironmentVariables("MONO_IOMAP") = "all"
        ' Nobody answers "画像読み込みに失敗しました".
        Using p = Process.Start(info)
            Dim errors = p.StandardError.ReadToEndAsync()
            Dim output = p.StandardOutput.ReadToEndAsync()
            Dim ended = p.WaitForExit(60000)
            If Not ended Then p.Kill()
            Assert.True(ended, "the program waited for its message")
            Assert.Equal(0, p.ExitCode)
            Assert.DoesNotContain("Exception", output.Result & errors.Result)
        End Using
        Assert.False(Directory.Exists(Path.Combine(scratch, "Desktop", "切り抜き")))
    End Sub

    <Fact>
    Public Sub AMessageBoxLeftOpenNinetySecondsHidesTheWindow()
        If RunsElsewhere() Then Return
        Dim form = ShowMainForm()
        form.MainTabs.SelectedTab = form.SettingsTab
        ' While "ヘルプが見つかりません" is open, its opening time is set 91 s back; AnimationTimer's
        ' tick then applies the rule. The box is closed once the window has gone, or after 10 s.
        Dim waited = Stopwatch.StartNew()
        Using user As New Timer With {.Interval = 200}
            AddHandler user.Tick, Sub()
                                      If Settings.IsShowingDialog Then Settings.LastActivity = Now.AddSeconds(-91)
                                      If form.Visible AndAlso waited.ElapsedMilliseconds < 10000 Then Return
                                      For Each box In Application.OpenForms.Cast(Of Form)().Where(Function(f) f.GetType().Name = "MessageBoxForm").ToList()
                                          box.Close()
                                      Next
                                  End Sub
            user.Start()
            form.ShowHelpButton.PerformClick()
        End Using
        ' Mono refuses Close while the message box is modal, so the window stays hidden rather than
        ' closed (Windows would close it and end the program).
        Assert.False(form.Visible)
    End Sub
End Class
