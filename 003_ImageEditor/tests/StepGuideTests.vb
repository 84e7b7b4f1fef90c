Imports System.Reflection
Imports ImageEditor
Imports Xunit

' The step guide (GuideCheckBox) and Next/Finish (NextButton).
Public Class StepGuideTests

    <Fact>
    Public Sub TheGuideLeadsThroughEveryStepAndFinishEndsTheProgram()
        Dim scratch As String = Nothing
        If RunsToEnd(scratch) Then
            Assert.True(File.Exists(Path.Combine(scratch, "cut.png")))
            Assert.True(File.Exists(Path.Combine(scratch, ".config", "Galrero", "DragDrop", "形状切抜設定4.dat")))
            Return
        End If
        Dim form = ShowMainForm()
        Assert.True(form.GuideCheckBox.Checked)
        Assert.Equal("加工する画像を読み込みます", form.GuideLabel.Text)
        ' Off, so closing does not reach the reveal that Mono cannot do.
        form.ShowOnExitCheckBox.Checked = False

        ' A picture opened as Windows names it; OnOpenClick hands LoadImage the dialog's path.
        Using picture As New Bitmap(300, 200)
            Graphics.FromImage(picture).Clear(Color.Green)
            picture.Save(Path.Combine(Home, "photo.png"))
        End Using
        GetType(MainForm).GetMethod("LoadImage", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(form, {Home & "\photo.png"})
        Assert.Equal("切り抜きに使うマスクを選択して下さい", form.GuideLabel.Text)

        Drag(form.MaskThumbnail1, 5, 5, 5, 5)
        form.NextButton.PerformClick()
        Assert.Equal("画像上の切り抜きマスク位置をドラッグして調整して下さい", form.GuideLabel.Text)

        Drag(form.MaskOverlayBox, 128, 128, 140, 136)
        form.NextButton.PerformClick()
        Assert.Equal("型で切り抜いた画像の使用する範囲をドラッグして選択して下さい", form.GuideLabel.Text)

        Drag(form.CroppedImageBox, 120, 120, 110, 110)
        form.NextButton.PerformClick()
        Assert.StartsWith("切り抜いた画像上に重ねる文字を設定します", form.GuideLabel.Text)
        form.NextButton.PerformClick()
        Assert.Equal("完成した画像を名前を付けて保存します", form.GuideLabel.Text)

        Using typing = TypeInFileDialog(form.SaveImageDialog, Path.Combine(Home, "cut.png")), boxes As New MessageBoxes()
            form.SaveImageButton.PerformClick()
        End Using
        Assert.StartsWith("全工程完了しました", form.GuideLabel.Text)
        Assert.Equal("終了", form.NextButton.Text)

        ' Finish closes the window, which writes the settings, and ends the program.
        File.Delete(Path.Combine(Home, ".config", "Galrero", "DragDrop", "形状切抜設定4.dat"))
        form.NextButton.PerformClick()
    End Sub
End Class
