Imports ImageEditor
Imports Xunit

Public Class SettingsFileTests

    <Fact>
    Public Sub EveryValueSurvivesARestartAfterTheLineCountChanges()
        If RunsElsewhere() Then Return
        Dim engine As New CutoutSettingsFile()
        engine.Initialize()
        ' The word holds a line break and a comma, and the caption a comma, so the file must keep
        ' both intact across a restart.
        Settings.Word = "一行目" & vbCrLf & "二,行目"
        Settings.WordLineCount = 2
        Settings.CaptionText = "見出し, その2"
        engine.RewriteSettings()
        ' Every value in the file is changed before the restart: flags flipped, numbers raised by one,
        ' texts lengthened. The header, the two line counts and what follows the footer stay.
        Dim lines = File.ReadAllLines(engine.FilePath)
        Dim footer = Array.FindLastIndex(lines, Function(l) l.StartsWith("＊"))
        For i = 2 To footer - 1
            Dim value = lines(i).Trim()
            Dim number As Double
            ' For example, "True" becomes "False", "3" becomes "4" and "見出し, その2" becomes "見出し,
            ' その2x"; index 11 is skipped.
            If i <> 11 Then lines(i) = If(value = "True", "False", If(value = "False", "True", If(Double.TryParse(value, number), CStr(number + 1), value & "x")))
        Next
        File.WriteAllLines(engine.FilePath, lines)

        ' After the reset, the values checked below can only come from reading the edited file.
        engine.ResetDefaults()
        Using boxes As New MessageBoxes()
            Dim restarted As New CutoutSettingsFile()
            restarted.Initialize()
            Assert.Equal("見出し, その2x", Settings.CaptionText)
            restarted.RewriteSettings()
            Assert.Empty(boxes.Texts)
            ' Trimmed line by line, the rewritten file must equal the edited one, so every changed
            ' value was read and written back unchanged.
            Assert.Equal(lines.Select(AddressOf Trim), File.ReadAllLines(restarted.FilePath).Select(AddressOf Trim))
        End Using
    End Sub

    <Fact>
    Public Sub AWrongCountIsReportedAndResetsEverySetting()
        If RunsElsewhere() Then Return
        Dim engine As New CutoutSettingsFile()
        engine.Initialize()
        ' 17 differs from the default of 3, so the assertion at the end shows that the file was
        ' reset.
        Settings.ShapeIndex = 17
        engine.RewriteSettings()
        Dim lines = File.ReadAllLines(engine.FilePath)
        ' The second-to-last line holds the count, and "5" does not match the file.
        lines(lines.Length - 2) = "5"
        File.WriteAllLines(engine.FilePath, lines)
        Using boxes As New MessageBoxes()
            Dim restarted As New CutoutSettingsFile()
            restarted.Initialize()
            ' Single: exactly one message box reports the mismatch.
            Assert.StartsWith("保存データの個数が一致しません", boxes.Texts.Single())
        End Using
        Assert.Equal(3, Settings.ShapeIndex)
    End Sub
End Class
