Imports ImageEditor
Imports Xunit

Public Class SettingsFileTests

    <Fact>
    Public Sub EveryValueSurvivesARestartAfterTheLineCountChanges()
        If RunsElsewhere() Then Return
        Dim engine As New CutoutSettingsFile()
        engine.Initialize()
        Settings.Word = "一行目" & vbCrLf & "二,行目"
        Settings.Step = 2
        Settings.MessageTitle = "見出し, その2"
        Settings.Quality = 17
        Settings.IsReserved = True
        engine.RewriteSettings()
        Dim written = File.ReadAllText(engine.FilePath)

        engine.ResetDefaults()
        Using boxes As New MessageBoxes()
            Dim restarted As New CutoutSettingsFile()
            restarted.Initialize()
            Assert.Equal("見出し, その2", Settings.MessageTitle)
            restarted.RewriteSettings()
            Assert.Empty(boxes.Texts)
            Assert.Equal(written, File.ReadAllText(restarted.FilePath))
        End Using
    End Sub

    <Fact>
    Public Sub AWrongCountOrHeaderResetsEverySetting()
        If RunsElsewhere() Then Return
        Dim engine As New CutoutSettingsFile()
        engine.Initialize()
        Settings.Quality = 17
        engine.RewriteSettings()
        Dim lines = File.ReadAllLines(engine.FilePath)
        lines(lines.Length - 2) = "5"
        File.WriteAllLines(engine.FilePath, lines)
        Using boxes As New MessageBoxes()
            Dim restarted As New CutoutSettingsFile()
            restarted.Initialize()
            Assert.StartsWith("保存データの個数が一致しません", boxes.Texts.Single())
        End Using
        Assert.Equal(3, Settings.Quality)

        Settings.Quality = 17
        engine.RewriteSettings()
        lines = File.ReadAllLines(engine.FilePath)
        lines(0) = "old header"
        File.WriteAllLines(engine.FilePath, lines)
        Using boxes As New MessageBoxes()
            Dim restarted As New CutoutSettingsFile()
            restarted.Initialize()
            Assert.Empty(boxes.Texts)
        End Using
        Assert.Equal(3, Settings.Quality)
    End Sub
End Class
