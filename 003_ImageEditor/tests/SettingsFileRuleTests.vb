Imports ImageEditor
Imports Xunit

' The settings file's rules, beside SettingsFileTests: a damaged file is replaced by
' the defaults without a message.
Public Class SettingsFileRuleTests

    <Fact>
    Public Sub AnOutOfRangeCountAnOldHeaderOrAMissingEndResetsEverySettingSilently()
        ' In the test runner this runs the body in a process of its own with a scratch HOME and
        ' returns, so the settings file below is that process's own.
        If RunsElsewhere() Then Return
        Dim engine As New CutoutSettingsFile()
        engine.Initialize()
        ' Three damages: the last two lines become "250" and "0", the header line is replaced, or
        ' the file is cut to its first 20 lines.
        For Each damage As Func(Of String(), String()) In {
                Function(lines As String()) lines.Take(lines.Length - 2).Concat({"250", "0"}).ToArray(),
                Function(lines As String()) {"old header"}.Concat(lines.Skip(1)).ToArray(),
                Function(lines As String()) lines.Take(20).ToArray()}
            ' Set on each pass and rewritten, so every damage starts from an intact file and the
            ' reset to 3 can be seen.
            Settings.ShapeIndex = 17
            engine.RewriteSettings()
            File.WriteAllLines(engine.FilePath, damage(File.ReadAllLines(engine.FilePath)))
            Using boxes As New MessageBoxes()
                Dim restarted As New CutoutSettingsFile()
                restarted.Initialize()
                ' These damages open no message box, unlike the wrong count in SettingsFileTests.
                Assert.Empty(boxes.Texts)
            End Using
            Assert.Equal(3, Settings.ShapeIndex)
        Next
    End Sub
End Class
