Imports System.Reflection
Imports ImageEditor
Imports Xunit

' Opening, dropping and saving an image in the running main window.
Public Class LoadSaveTests

    Friend Shared Function Picture(ByVal name As String, ByVal width As Integer, ByVal height As Integer) As String
        Dim file = Path.Combine(Directory.CreateDirectory(Path.Combine(Home, "in")).FullName, name)
        Using bmp As New Bitmap(width, height)
            Graphics.FromImage(bmp).Clear(Color.Red)
            bmp.Save(file, Imaging.ImageFormat.Png)
        End Using
        Return file
    End Function

    ' Saves as a user does: the 読込・保存 tab (the step guide may have left another open), then
    ' 画像保存.
    Private Shared Sub Save(ByVal form As MainForm)
        form.MainTabs.SelectedTab = form.LoadSaveTab
        form.SaveImageButton.PerformClick()
    End Sub

    ' Raises the control's DragDrop event as a drop of the path from a file manager does.
    Private Shared Sub Drop(ByVal target As Control, ByVal path As String)
        Dim e As New DragEventArgs(New DataObject(DataFormats.FileDrop, New String() {path}), 0, 0, 0, DragDropEffects.Copy, DragDropEffects.Copy)
        GetType(Control).GetMethod("OnDragDrop", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(target, New Object() {e})
    End Sub

    ' Answers the dialog's next showings in turn as a user does: types the name and presses
    ' Open/Save, or presses Cancel for Nothing. Seen records where each showing opened.
    Private Class DialogAnswers
        Implements IDisposable
        Public ReadOnly Seen As New List(Of String)
        Private ReadOnly dialog As FileDialog
        Private ReadOnly names As Queue(Of String)
        Private ReadOnly timer As New Timer With {.Interval = 200}
        Private waited As Integer

        Public Sub New(ByVal dialog As FileDialog, ParamArray names As String())
            Me.dialog = dialog
            Me.names = New Queue(Of String)(names)
            AddHandler timer.Tick, AddressOf Answer
            timer.Start()
        End Sub

        Private Function Part(ByVal name As String) As Object
            Return GetType(FileDialog).GetField(name, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(dialog)
        End Function

        Private Sub Answer(ByVal sender As Object, ByVal e As EventArgs)
            Dim shown = DirectCast(Part("form"), Form)
            waited = If(shown IsNot Nothing AndAlso shown.Visible, waited + 1, 0)
            ' The dialog fills its file list from another thread; it is answered once that had time.
            If waited < 5 OrElse names.Count = 0 Then Return
            waited = 0
            Seen.Add(Path.Combine(dialog.InitialDirectory, dialog.FileName).Replace("\"c, "/"c))
            Dim name = names.Dequeue()
            If name Is Nothing Then DirectCast(Part("cancelButton"), Button).PerformClick() : Return
            DirectCast(Part("fileNameComboBox"), ComboBox).Text = name
            DirectCast(Part("openSaveButton"), Button).PerformClick()
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            timer.Dispose()
        End Sub
    End Class

    <Fact>
    Public Sub TheOpenButtonAsksBeforeAHugeImageAndShowsAPhotoUpright()
        If RunsElsewhere() Then Return
        Dim form = ShowMainForm()
        Dim huge = Picture("huge.png", 3001, 2001)
        Dim photo = PhotoMetadataTests.WriteJpeg(Path.Combine(Home, "in", "photo.jpg"), 6)
        Using asked As New MessageBoxes(DialogResult.No), answers As New DialogAnswers(form.OpenImageDialog, huge, photo)
            form.LoadImageButton.PerformClick()
            Assert.StartsWith("画像サイズが大きいので", asked.Texts.Single())
            Assert.NotEqual(huge, form.FileNameLabel.Text)
            form.OpenImageMenuItem.PerformClick()
            Assert.Single(asked.Texts)
        End Using
        Assert.Equal(photo, form.FileNameLabel.Text)
        ' The 8x4 photo is turned by its EXIF orientation, so the box shows it standing.
        Assert.True(form.MainImageBox.Image.Height > form.MainImageBox.Image.Width)
    End Sub

    <Fact>
    Public Sub DroppingAShortcutLoadsItsImageAndAFolderOrTextIsRefused()
        If RunsElsewhere() Then Return
        Dim form = ShowMainForm()
        Dim image = Picture("a.png", 60, 40)
        Dim text = Path.Combine(Home, "in", "a.txt")
        File.WriteAllText(text, "x")
        Dim link = New WScriptShell().CreateShortcut(Path.Combine(Home, "a.lnk"))
        link.TargetPath = image
        link.Save()
        Using boxes As New MessageBoxes()
            Drop(form.MainImageBox, Path.Combine(Home, "in"))
            Drop(form.LoadImageButton, text)
            Assert.Equal({"フォルダは指定できません", "このﾌｧｲﾙは画像として認識できませんでした"}, boxes.Texts)
            Drop(form.MainImageBox, Path.Combine(Home, "a.lnk"))
            Assert.Equal(2, boxes.Texts.Count)
        End Using
        Assert.Equal(image, form.FileNameLabel.Text)
        Assert.Equal(Color.Red.ToArgb(), DirectCast(form.MainImageBox.Image, Bitmap).GetPixel(10, 10).ToArgb())
    End Sub

    <Fact>
    Public Sub TheSmallDropWindowShowsWhyItRefusesAndLoadsAnImage()
        If RunsElsewhere() Then Return
        Dim form = ShowMainForm()
        Dim image = Picture("b.png", 60, 40)
        Dim text = Path.Combine(Home, "in", "b.txt")
        File.WriteAllText(text, "x")
        Dim refusals As New List(Of String)
        Using timer As New Timer With {.Interval = 200}
            AddHandler timer.Tick,
                Sub()
                    Dim small = Application.OpenForms.OfType(Of DragDropForm)().FirstOrDefault()
                    If small Is Nothing OrElse Not small.Visible Then Return
                    timer.Stop()
                    For Each refused In {Path.Combine(Home, "in"), text}
                        Drop(small, refused)
                        If small.LabelErrMsg.Visible Then refusals.Add(small.LabelErrMsg.Text)
                    Next
                    Drop(small, image)
                End Sub
            timer.Start()
            form.DragDropWindowMenuItem.PerformClick()
        End Using
        Assert.Equal({"*　 フォルダは 　*" & vbNewLine & "*指定できません*", "＊　画像では　＊" & vbNewLine & "＊　ありません　＊"}, refusals)
        Assert.Equal(image, form.FileNameLabel.Text)
        Assert.True(form.Visible)
    End Sub

    ' Dragging the centred drop window by its message moves it with the pointer from where it stands.
    <Fact>
    Public Sub TheSmallDropWindowFollowsItsMessageDraggedFromTheCentre()
        If RunsElsewhere() Then Return
        Dim form = ShowMainForm()
        Dim centred, moved As Point
        Using timer As New Timer With {.Interval = 200}
            AddHandler timer.Tick,
                Sub()
                    Dim small = Application.OpenForms.OfType(Of DragDropForm)().FirstOrDefault()
                    If small Is Nothing OrElse Not small.Visible Then Return
                    timer.Stop()
                    centred = small.Location
                    Drag(small.LabelDragMsg, 20, 20, 50, 40)
                    moved = small.Location
                    small.Close()
                End Sub
            timer.Start()
            form.DragDropWindowMenuItem.PerformClick()
        End Using
        Assert.True(centred.X > 100 AndAlso centred.Y > 100, centred.ToString())
        Assert.Equal(centred + New Size(30, 20), moved)
    End Sub

    ' ConvertToBitmap, which every load goes through, fails as for an undecodable file on a path
    ' it makes no image from.
    <Fact>
    Public Sub ALoadOfAPathWithoutExtensionFailsAsAnUndecodableFile()
        If RunsElsewhere() Then Return
        Dim noExtension = Path.ChangeExtension(Picture("c.png", 60, 40), Nothing)
        File.Move(noExtension & ".png", noExtension)
        Assert.Throws(Of ArgumentException)(Sub() Settings.ConvertToBitmap(noExtension))
    End Sub

    ' The save dialog opens where the chosen save place puts the cut-out, named base_N.png after
    ' the first free number there, or base.png when overwriting.
    <Fact>
    Public Sub EachSavePlaceIsKeptAndNamesTheNextCutOut()
        If RunsElsewhere() Then Return
        Dim form = ShowMainForm()
        Dim image = Picture("a.b.png", 60, 40)
        File.WriteAllText(Path.Combine(Home, "in", "a.b_1.png"), "x")
        Drop(form.MainImageBox, image)
        Dim desktop = Path.Combine(Home, "Desktop")
        Dim dated = Path.Combine(desktop, "切り抜き", Date.Now.ToString("yy-MM-dd"))
        Dim places As New List(Of Integer)
        Using answers As New DialogAnswers(form.SaveImageDialog, Nothing, Nothing, Nothing, Nothing, Nothing)
            form.SaveBesideOriginalRadio.PerformClick()
            places.Add(Settings.SaveFolderMode)
            Save(form)
            form.SaveToDesktopRadio.PerformClick()
            places.Add(Settings.SaveFolderMode)
            Save(form)
            Directory.CreateDirectory(dated)
            Save(form)
            form.SaveToFolderRadio.PerformClick()
            places.Add(Settings.SaveFolderMode)
            Save(form)
            form.OverwriteCheckBox.Checked = True
            Save(form)
            Assert.Equal({Path.Combine(Home, "in", "a.b_2.png"), Path.Combine(desktop, "a.b_1.png"), Path.Combine(dated, "a.b_1.png"),
                          Path.Combine(Home, "Pictures", "切り抜き", "素材", Date.Now.ToString("yy-MM-dd"), "a.b_1.png"),
                          Path.Combine(Home, "Pictures", "切り抜き", "素材", Date.Now.ToString("yy-MM-dd"), "a.b.png")}, answers.Seen)
        End Using
        Assert.Equal({1, 0, 2}, places)
        form.Close()
        Dim restarted As New CutoutSettingsFile()
        Settings.SaveFolderMode = 1
        restarted.Initialize()
        Assert.Equal(2, Settings.SaveFolderMode)
        Assert.True(Settings.OverwriteSave)
    End Sub

    ' Overwrite on: saving over an existing file leaves the new cut-out at its name and the old
    ' file in the desktop's trash (stubs/RecycleBin.vb stands in for the Recycle Bin).
    <Fact>
    Public Sub OverwritingSendsTheOldFileToTheTrash()
        If RunsElsewhere() Then Return
        Dim form = ShowMainForm()
        Drop(form.MainImageBox, Picture("a.png", 60, 40))
        form.OverwriteCheckBox.Checked = True
        Dim old = Path.Combine(Home, "in", "cut.png")
        File.WriteAllText(old, "old")
        ' The dialog asks before replacing; Yes.
        Using answers As New DialogAnswers(form.SaveImageDialog, old), boxes As New MessageBoxes(DialogResult.Yes)
            Save(form)
        End Using
        Using saved As New Bitmap(old)
            Assert.Equal(Imaging.ImageFormat.Png.Guid, saved.RawFormat.Guid)
        End Using
        Dim trash = Path.Combine(Home, ".local", "share", "Trash")
        Assert.Equal("old", File.ReadAllText(Path.Combine(trash, "files", "cut.png")))
        Assert.Contains("Path=" & old, File.ReadAllLines(Path.Combine(trash, "info", "cut.png.trashinfo")))
    End Sub

    ' Overwrite on: an existing file chosen under a name that is refused stays where it is.
    <Fact>
    Public Sub OverwritingLeavesAnExistingFileWhoseNameIsRefused()
        If RunsElsewhere() Then Return
        Dim form = ShowMainForm()
        Drop(form.MainImageBox, Picture("a.png", 60, 40))
        form.OverwriteCheckBox.Checked = True
        Dim old = Path.Combine(Home, "in", "photo.jpeg")
        File.WriteAllText(old, "old")
        ' The dialog asks before replacing (Yes), the name is refused, then Cancel.
        Using answers As New DialogAnswers(form.SaveImageDialog, old, Nothing), boxes As New MessageBoxes(DialogResult.Yes)
            Save(form)
            Assert.Equal("ファイル名が異常です", boxes.Texts.Last())
        End Using
        Assert.Equal("old", File.ReadAllText(old))
    End Sub

    ' With the source folder as the save place, the open-folder button shows the folder
    ' with the source file selected (stubs/shell/explorer stands in for Explorer).
    <Fact>
    Public Sub TheOpenFolderButtonShowsTheSourceFileSelected()
        If RunsElsewhere(check:=Sub(output) Assert.Matches("explorer: opens /\S+/in selecting /\S+/in/a b\.png", output)) Then Return
        Dim form = ShowMainForm()
        Drop(form.MainImageBox, Picture("a b.png", 60, 40))
        form.SaveBesideOriginalRadio.PerformClick()
        form.OpenFolderButton.PerformClick()
    End Sub

    ' PNG and TIFF keep the cut-out's transparent corner, BMP, JPEG and GIF put it on white; any
    ' other extension is refused and the dialog opens again.
    <Fact>
    Public Sub SavingKeepsTransparencyOnlyInPngAndTiff()
        If RunsElsewhere() Then Return
        Dim form = ShowMainForm()
        Drop(form.MainImageBox, Picture("c.png", 90, 60))
        Dim out = Path.Combine(Home, "out")
        Directory.CreateDirectory(out)
        Dim names = {"c.png", "c.tiff", "c.bmp", "c.jpg", "c.gif"}
        Using boxes As New MessageBoxes(), answers As New DialogAnswers(form.SaveImageDialog, names.Select(Function(n) Path.Combine(out, n)).Concat({Path.Combine(out, "c.abc"), Nothing}).ToArray())
            For times As Integer = 1 To 6
                Save(form)
            Next
            Assert.Equal(Enumerable.Repeat("変更後の画像を保存しました", 5).Concat({"ファイル名が異常です"}), boxes.Texts)
        End Using
        For Each n In names
            Using saved As New Bitmap(Path.Combine(out, n))
                Dim corner = saved.GetPixel(0, 0)
                If n.EndsWith("png") OrElse n.EndsWith("tiff") Then
                    Assert.True(corner.A = 0, n)
                Else
                    Assert.True(corner.A = 255 AndAlso corner.R > 240 AndAlso corner.G > 240 AndAlso corner.B > 240, n & " " & corner.ToString())
                End If
                Dim middle = saved.GetPixel(saved.Width \ 2, saved.Height \ 2)
                Assert.True(middle.A = 255 AndAlso middle.R > 240 AndAlso middle.G < 16 AndAlso middle.B < 16, n & " " & middle.ToString())
            End Using
        Next
        Assert.False(File.Exists(Path.Combine(out, "c.abc")))
    End Sub
End Class
