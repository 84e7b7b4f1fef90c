Imports ImageEditor
Imports Xunit

' The settings tab (SettingsTab).
Public Class SettingsTabTests

    <Fact>
    Public Sub TheSettingsTabSizesPinsTipsAndResetsTheWindow()
        If RunsElsewhere() Then Return
        Dim form = ShowMainForm()
        form.MainTabs.SelectedTab = form.SettingsTab
        Dim medium = form.MainImageBox.Width
        form.SmallSizeButton.PerformClick()
        Assert.True(form.MainImageBox.Width < medium)
        form.LargeSizeButton.PerformClick()
        Assert.True(form.MainImageBox.Width > medium)
        form.MediumSizeButton.PerformClick()
        Assert.Equal(medium, form.MainImageBox.Width)

        form.TopMostCheckBox.Checked = True
        Assert.True(form.TopMost)
        ' ツールチップ: the load button's tip is the step guide's sentence for it.
        Assert.True(form.HelpToolTip.Active)
        Assert.Equal("加工する画像を読み込みます", form.HelpToolTip.GetToolTip(form.LoadImageButton))
        form.ToolTipCheckBox.Checked = False
        Assert.False(form.HelpToolTip.Active)
        ' No DD拡張ランチャ is installed here.
        Assert.False(form.LauncherSettingsButton.Enabled)

        form.SaveToDesktopRadio.Checked = True
        form.OverwriteCheckBox.Checked = True
        form.MaskTextBox.Text = "別の言葉"
        form.ResetSettingsButton.PerformClick()
        Assert.True(form.SaveBesideOriginalRadio.Checked)
        Assert.False(form.OverwriteCheckBox.Checked)
        Assert.Equal("言葉", form.MaskTextBox.Text)
        form.Close()
        Dim saved = File.ReadAllLines(Path.Combine(Home, ".config", "Galrero", "DragDrop", "形状切抜設定4.dat"))
        Assert.Contains("言葉", saved)
        Assert.DoesNotContain("別の言葉", saved)
    End Sub

    <Fact>
    Public Sub TheManualShipsBesideTheProgramAndAMissingHelpFileIsReported()
        If RunsElsewhere() Then Return
        Dim form = ShowMainForm()
        form.MainTabs.SelectedTab = form.SettingsTab
        Using boxes As New MessageBoxes()
            ' Found, the manual is handed to Process.Start, which cannot open a document under Mono.
            Assert.Throws(Of ComponentModel.Win32Exception)(Sub() form.ManualButton.PerformClick())
            form.ShowHelpButton.PerformClick()
            Assert.Equal({"ヘルプが見つかりません"}, boxes.Texts)
        End Using
    End Sub

    <Fact>
    Public Sub AFarJumpOfThePointerIsTakenForATouchPanel()
        If RunsElsewhere() Then Return
        Dim form = My.MyProject.Forms.MainForm
        form.Show()
        ' Away from the other tests' windows, which sit in the middle of the screen.
        form.Location = Point.Empty
        Application.DoEvents()
        Threading.Thread.Sleep(500)
        ' One move of 300 px or more, as when a finger lands elsewhere; a mouse moves in small steps.
        Cursor.Position = New Point(If(Control.MousePosition.X < 640, 900, 300), 60)
        Dim waited = Stopwatch.StartNew()
        Do Until form.TouchPanelCheckBox.Checked OrElse waited.ElapsedMilliseconds > 10000
            Application.DoEvents()
            Threading.Thread.Sleep(50)
        Loop
        Assert.True(form.TouchPanelCheckBox.Checked)
        Assert.True(Settings.TouchPanel)
    End Sub
End Class
