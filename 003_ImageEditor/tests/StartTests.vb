Imports ImageEditor
Imports Xunit

Public Class StartTests

    <Fact>
    Public Sub TheMainWindowLoadsTheShapesAndTheSettingsAndSavesThemOnClose()
        ' Returns without asserting anything when RunsElsewhere holds.
        If RunsElsewhere() Then Return
        Dim form = ShowMainForm()
        Dim settingsFile = Path.Combine(Home, ".config", "Galrero", "DragDrop", "形状切抜設定4.dat")
        Assert.True(File.Exists(settingsFile))
        Assert.NotNull(form.MaskThumbnail1.Image)
        Assert.NotNull(form.MaskThumbnail46.Image)
        Assert.NotNull(form.BaseMaskBox.Image)
        Assert.Equal(3, Settings.ShapeIndex)

        ' Deleting the file first means the File.Exists check after Close can pass only if closing
        ' the form writes the settings file again.
        File.Delete(settingsFile)
        form.Close()
        Assert.True(File.Exists(settingsFile))
    End Sub
End Class
