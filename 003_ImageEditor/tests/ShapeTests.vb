Imports System.Reflection
Imports ImageEditor
Imports Xunit

''' <summary>
''' Choosing, placing and cutting with the mask shape, on a 400x300 photo in
''' four colours (red, lime / blue, yellow) and a user mask whose left half is black and right half
''' gray 128. The shape sits by default at (128,128) with radii (120,90) in the 256-unit mask box,
''' which on this photo is the rectangle (12.5, 9.4)-(387.5, 290.6).
''' </summary>
Public Class ShapeTests
    Private Const F As BindingFlags = BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance
    Private Shared ReadOnly Placed As New RectangleF(12.5F, 9.375F, 375, 281.25F)

    Private Shared Sub UserMask(home As String)
        Dim folder = Directory.CreateDirectory(Path.Combine(home, "Pictures", "切り抜き", "マスク")).FullName
        Using b As New Bitmap(100, 100), g = Graphics.FromImage(b)
            g.Clear(Color.FromArgb(128, 128, 128))
            g.FillRectangle(Brushes.Black, 0, 0, 50, 100)
            b.Save(Path.Combine(folder, "half.png"), Imaging.ImageFormat.Png)
        End Using
    End Sub

    ''' <summary>Starts the main form as the program does and opens the photo in it.</summary>
    Private Shared Function Start() As MainForm
        Dim form = ShowMainForm()
        Dim photo = Path.Combine(Home, "photo.png")
        Using b As New Bitmap(400, 300), g = Graphics.FromImage(b)
            g.Clear(Color.Yellow)
            g.FillRectangle(Brushes.Red, 0, 0, 200, 150)
            g.FillRectangle(Brushes.Lime, 200, 0, 200, 150)
            g.FillRectangle(Brushes.Blue, 0, 150, 200, 150)
            b.Save(photo, Imaging.ImageFormat.Png)
        End Using
        ' The load button opens it through a dialog; the Windows form of the path is used here.
        GetType(MainForm).GetMethod("LoadImage", F).Invoke(form, {photo.Replace("/"c, "\"c)})
        ' Other tests move the shared display's pointer, which the touch probe may take for a touch
        ' panel (then every drag moves). The probe's finding is applied once: give it "mouse", and
        ' untick the touch panel box in case a touch was applied already.
        GetType(MainForm).GetField("_inputMode", F).SetValue(form, "MOUSE")
        GetType(MainForm).GetMethod("HandleTick", F).Invoke(form, {form, EventArgs.Empty})
        form.TouchPanelCheckBox.Checked = False
        Return form
    End Function

    Private Shared Function Cut(form As MainForm) As Bitmap
        Return CType(GetType(MainForm).GetField("RegionImage", F).GetValue(form), Bitmap)
    End Function

    Private Shared Function Range(form As MainForm) As Rectangle
        Dim get1 = Function(name As String) CInt(GetType(MainForm).GetField(name, F).GetValue(form))
        Return Rectangle.FromLTRB(get1("RangeLeft"), get1("RangeTop"), get1("RangeRight"), get1("RangeBottom"))
    End Function

    Private Shared Sub Raise(c As Control, name As String, e As EventArgs)
        c.GetType().GetMethod("On" & name, F).Invoke(c, {e})
        Application.DoEvents()
    End Sub

    Private Shared Sub Click(c As Control, Optional button As MouseButtons = MouseButtons.Left)
        Raise(c, "MouseMove", New MouseEventArgs(MouseButtons.None, 0, 5, 5, 0))
        Raise(c, "MouseDown", New MouseEventArgs(button, 1, 5, 5, 0))
        Raise(c, "MouseUp", New MouseEventArgs(button, 1, 5, 5, 0))
    End Sub

    ''' <summary>Drags from one point to another, in the box's 256-unit coordinates.</summary>
    Private Shared Sub Drag(c As Control, x1 As Integer, y1 As Integer, x2 As Integer, y2 As Integer, Optional button As MouseButtons = MouseButtons.Left, Optional release As Boolean = True)
        Dim s = c.Width / 256
        Raise(c, "MouseDown", New MouseEventArgs(button, 1, CInt(x1 * s), CInt(y1 * s), 0))
        Raise(c, "MouseMove", New MouseEventArgs(button, 0, CInt((x1 + x2) / 2 * s), CInt((y1 + y2) / 2 * s), 0))
        Raise(c, "MouseMove", New MouseEventArgs(button, 0, CInt(x2 * s), CInt(y2 * s), 0))
        If release Then Raise(c, "MouseUp", New MouseEventArgs(button, 1, CInt(x2 * s), CInt(y2 * s), 0))
    End Sub

    Private Shared Sub Scroll(bar As ScrollBar, value As Integer)
        bar.Value = value
        Raise(bar, "Scroll", New ScrollEventArgs(ScrollEventType.ThumbPosition, value))
    End Sub

    ''' <summary>
    ''' True when the cut-out's alpha follows the darkness of the shape's picture stretched over
    ''' the given rectangle: over a 7x7 grid of cells, the mean alpha and the mean darkness differ
    ''' by more than 60 in at most 2 cells.
    ''' </summary>
    Private Shared Function Shows(cut As Bitmap, shape As Image, rect As RectangleF) As Boolean
        Dim picture As New Bitmap(shape)
        Dim misses = 0
        For i = 0 To 6
            For j = 0 To 6
                Dim difference = 0
                For k = 0 To 15
                    Dim u = (i + (k Mod 4 + 0.5) / 4) / 7, v = (j + (k \ 4 + 0.5) / 4) / 7
                    Dim p = picture.GetPixel(CInt(Int(u * picture.Width)), CInt(Int(v * picture.Height)))
                    difference += cut.GetPixel(CInt(Int(rect.X + u * rect.Width)), CInt(Int(rect.Y + v * rect.Height))).A - (255 - (CInt(p.R) + p.G + p.B) \ 3)
                Next
                If Math.Abs(difference) > 16 * 60 Then misses += 1
            Next
        Next
        Return misses <= 2
    End Function

    <Fact>
    Public Sub EachThumbnailMakesItsShapeTheCutOut()
        If RunsElsewhere(AddressOf UserMask) Then Return
        Dim form = Start()
        ' Materials 2, 14 and 46, the custom mask, the text and the first user mask.
        Dim boxes = {form.MaskThumbnail2, form.MaskThumbnail14, form.MaskThumbnail46, form.BaseMaskBox, form.TextMaskBox, form.PageThumbnail1}
        For i = 0 To boxes.Length - 1
            Click(boxes(i))
            Assert.True(Shows(Cut(form), boxes(i).Image, Placed), "box " & i)
        Next
    End Sub

    <Fact>
    Public Sub DraggingMovesScalesAndRotatesTheSavedShape()
        If RunsElsewhere(AddressOf UserMask) Then Return
        Dim form = Start()
        Click(form.PageThumbnail1)
        Drag(form.MaskOverlayBox, 128, 128, 100, 107)
        Assert.Equal({96.0F, 104.0F}, {Settings.MaskCenterX, Settings.MaskCenterY})
        Drag(form.MaskOverlayBox, 208, 104, 160, 136)
        Assert.Equal({88.0F, 40.0F}, {Settings.MaskRadiusX, Settings.MaskRadiusY})
        Drag(form.MaskOverlayBox, 12, 68, 132, 20)
        Assert.Equal(90, Settings.MaskAngle)

        Dim saved = Path.Combine(Home, "saved.png")
        form.MainTabs.SelectedTab = form.LoadSaveTab
        Using answers As New Answers(Choose(saved), Press("OK"))
            form.SaveImageButton.PerformClick()
        End Using
        ' Centre (150,112.5), turned a quarter clockwise: the black half is now the top half of the
        ' box x 87.5-212.5, y -25-250, the gray half its bottom half.
        Using png As New Bitmap(saved)
            Assert.Equal(Color.Red.ToArgb(), png.GetPixel(150, 60).ToArgb())
            Dim gray = png.GetPixel(150, 180)
            Assert.Equal({127, 0, 0}, {CInt(gray.A), CInt(gray.R), CInt(gray.G)})
            Assert.InRange(gray.B, 250, 255)
            Assert.Equal({0, 0, 0}, {png.GetPixel(60, 60).A, png.GetPixel(240, 60).A, png.GetPixel(150, 270).A})
        End Using
    End Sub

    <Fact>
    Public Sub DragModesFollowButtonLocksMenuShiftAndRoughness()
        If RunsElsewhere() Then Return
        Dim form = Start()
        Dim box = form.MaskOverlayBox
        ' Rough dragging snaps to multiples of 8; without it the point is taken as it is.
        form.RoughDragCheckBox.Checked = False
        Drag(box, 128, 128, 101, 107)
        Assert.Equal({101.0F, 107.0F}, {Settings.MaskCenterX, Settings.MaskCenterY})
        ' The right button scales from anywhere, by √2 times the distance to the centre.
        Drag(box, 101, 107, 141, 137, MouseButtons.Right)
        Assert.Equal({57, 42}, {CInt(Settings.MaskRadiusX), CInt(Settings.MaskRadiusY)})
        ' Shift keeps the proportions while scaling.
        Raise(box, "PreviewKeyDown", New PreviewKeyDownEventArgs(Keys.ShiftKey))
        Drag(box, 101, 107, 181, 109, MouseButtons.Right)
        Assert.Equal(4 / 3.0F, Settings.MaskRadiusX / Settings.MaskRadiusY, 2)
        ' The lock boxes: rotate, then scale, from anywhere; the menu's last item frees both.
        form.MaskRotateCheckBox.Checked = True
        Drag(box, 151, 107, 101, 57)
        Assert.Equal(90, Settings.MaskAngle)
        form.MaskScaleMenuItem.PerformClick()
        Assert.True(form.MaskScaleCheckBox.Checked And Not form.MaskRotateCheckBox.Checked)
        Drag(box, 101, 107, 111, 107)
        Assert.Equal(14, CInt(Settings.MaskRadiusX))
        form.MaskMoveMenuItem.PerformClick()
        Drag(box, 101, 107, 60, 70)
        Assert.Equal({60.0F, 70.0F}, {Settings.MaskCenterX, Settings.MaskCenterY})
        ' A right click without moving opens that menu.
        Click(box, MouseButtons.Right)
        Assert.True(form.MaskContextMenu.Visible)
        ' Dragging on a thumbnail scrolls the shape list.
        Raise(form.MaskThumbnail20, "MouseMove", New MouseEventArgs(MouseButtons.Left, 0, 5, 0, 0))
        Assert.Equal(-2, form.ScrollPanel.AutoScrollPosition.Y)
    End Sub

    <Fact>
    Public Sub TheRangeHandlesAndButtonsChooseWhatIsCut()
        If RunsElsewhere() Then Return
        Dim form = Start()
        Dim box = form.CroppedImageBox
        ' Bottom-right corner, then left edge (rough: edges snap down to 8 image pixels).
        Drag(box, 250, 240, 200, 180)
        Drag(box, 5, 100, 40, 100)
        Assert.Equal(Rectangle.FromLTRB(56, 0, 312, 216), Range(form))
        Dim backup = CType(GetType(MainForm).GetField("_backupImage", F).GetValue(form), Bitmap)
        Assert.Equal(New Size(256, 216), Cut(form).Size)
        Assert.Equal(backup.GetPixel(56 + 100, 100), Cut(form).GetPixel(100, 100))
        ' The right edge dragged but not released is cut by the range button.
        Drag(box, 190, 90, 128, 90, release:=False)
        Assert.Equal(256, Cut(form).Width)
        form.RangeButton.PerformClick()
        Assert.Equal(200 - 56, Cut(form).Width)
        form.MainTabs.SelectedTab = form.SettingsTab
        form.SelectAllButton.PerformClick()
        Assert.Equal(New Size(400, 300), Cut(form).Size)
        ' Full size fits the shape to the photo.
        form.FullSizeButton.PerformClick()
        Assert.Equal({128.0F, 128.0F, 128.0F, 96.0F}, {Settings.MaskCenterX, Settings.MaskCenterY, Settings.MaskRadiusX, Settings.MaskRadiusY})
    End Sub

    <Fact>
    Public Sub TheRangeIsClampedToThePhotoAndMinimalCropTrimsToTheShape()
        If RunsElsewhere(AddressOf UserMask) Then Return
        Dim form = Start()
        Dim box = form.CroppedImageBox
        ' Dragged into the band above the photo, the top edge stops at the photo's first row.
        Drag(box, 128, 5, 128, 0)
        Assert.Equal(0, Range(form).Top)
        ' Rough: a span under 8 pixels becomes one 8-pixel cell.
        Drag(box, 250, 128, 4, 128)
        Assert.Equal(8, Range(form).Width)
        form.MainTabs.SelectedTab = form.SettingsTab
        form.SelectAllButton.PerformClick()
        ' Minimal crop asks to stop rough dragging, then cuts to the shape's bounds.
        Click(form.PageThumbnail1)
        Using answers As New Answers(Press("Yes"))
            form.MinimalCropCheckBox.Checked = True
            Assert.Single(answers.Texts)
        End Using
        Assert.False(form.RoughDragCheckBox.Checked)
        Assert.InRange(Cut(form).Width, 370, 384)
        Assert.InRange(Cut(form).Height, 276, 290)
        Assert.Equal({255, 127}, {Cut(form).GetPixel(10, 10).A, Cut(form).GetPixel(Cut(form).Width - 10, 10).A})
    End Sub

    <Fact>
    Public Sub AStripAtTheEdgeStaysInsideTheNextPhotoWhoseSideIsNoMultipleOf8()
        If RunsElsewhere() Then Return
        Dim form = Start()
        Dim box = form.CroppedImageBox
        Dim open = Sub(width As Integer, height As Integer)
                       Dim photo = Path.Combine(Home, width & "x" & height & ".png")
                       Using b As New Bitmap(width, height), g = Graphics.FromImage(b)
                           g.Clear(Color.Yellow)
                           b.Save(photo, Imaging.ImageFormat.Png)
                       End Using
                       GetType(MainForm).GetMethod("LoadImage", F).Invoke(form, {photo.Replace("/"c, "\"c)})
                   End Sub
        ' Rough: the left edge dragged to the right end leaves the last 8 columns of a 320-wide
        ' photo. The range is kept in the box's units, so on the next photo, 271 wide, it is again
        ' the last 8 columns and not a cell reaching past the edge.
        open(320, 200)
        Drag(box, 5, 128, 250, 128)
        Assert.Equal(Rectangle.FromLTRB(312, 0, 320, 200), Range(form))
        open(271, 200)
        Assert.Equal(Rectangle.FromLTRB(263, 0, 271, 200), Range(form))
        Assert.Equal(New Size(8, 200), Cut(form).Size)
        ' The same with the top edge on tall photos.
        form.MainTabs.SelectedTab = form.SettingsTab
        form.SelectAllButton.PerformClick()
        open(200, 320)
        Drag(box, 128, 5, 128, 250)
        Assert.Equal(Rectangle.FromLTRB(0, 312, 200, 320), Range(form))
        open(200, 271)
        Assert.Equal(Rectangle.FromLTRB(0, 263, 200, 271), Range(form))
    End Sub

    <Fact>
    Public Sub TheOptionsAreSavedAndComeBackAtTheNextStart()
        If RunsElsewhere(AddressOf UserMask) Then Return
        Dim form = Start()
        Click(form.PageThumbnail1)
        form.BlackWhiteBlendRadio.Checked = True
        form.DarkenCheckBox.Checked = False
        Scroll(form.ImageOpacityMaxScrollBar, 204)
        Scroll(form.ImageOpacityMinScrollBar, 51)
        form.InvertCheckBox.Checked = True
        form.MirrorCheckBox.Checked = True
        form.FlipOriginalCheckBox.Checked = True
        form.RoughDragCheckBox.Checked = False
        Using answers As New Answers(Press("OK"))
            form.ExactMatchCheckBox.Checked = True
        End Using
        form.Close()
        StartsAgain(NameOf(OptionsComeBack))
    End Sub

    ''' <summary>The second start of TheOptionsAreSavedAndComeBackAtTheNextStart.</summary>
    Public Sub OptionsComeBack()
        Dim form = Start()
        Assert.True(form.BlackWhiteBlendRadio.Checked And Not form.DarkenCheckBox.Checked)
        Assert.Equal({204, 51}, {form.ImageOpacityMaxScrollBar.Value, form.ImageOpacityMinScrollBar.Value})
        Assert.True(form.InvertCheckBox.Checked And form.MirrorCheckBox.Checked And form.FlipOriginalCheckBox.Checked)
        Assert.True(form.ExactMatchCheckBox.Checked And Not form.RoughDragCheckBox.Checked)
        Assert.Equal(81, Settings.ShapeIndex)
        ' Exact fit: the mask covers the whole photo. Black-white, tone inverted: every pixel but
        ' black gets the maximum 204, black the minimum 51. The mask is mirrored (gray left, black
        ' right) and so is the photo (lime left).
        Dim region = Cut(form)
        Assert.Equal(New Size(400, 300), region.Size)
        Assert.Equal(Color.FromArgb(204, Color.Lime).ToArgb(), region.GetPixel(100, 100).ToArgb())
        Assert.Equal(Color.FromArgb(51, Color.Red).ToArgb(), region.GetPixel(300, 100).ToArgb())
    End Sub

    <Fact>
    Public Sub MaskPixelsGiveAlphaByModeAndTheOpacityBarsKeepTheirOrder()
        If RunsElsewhere(AddressOf UserMask) Then Return
        Dim form = Start()
        Click(form.PageThumbnail1)
        ' The lower bar cannot pass the upper one, and the upper one pushes the lower one up.
        Scroll(form.ImageOpacityMaxScrollBar, 100)
        Scroll(form.ImageOpacityMinScrollBar, 150)
        Assert.Equal(100, form.ImageOpacityMinScrollBar.Value)
        Assert.Equal(0.0F, Settings.MinOpacity)
        Scroll(form.ImageOpacityMaxScrollBar, 204)
        Scroll(form.ImageOpacityMinScrollBar, 51)
        ' Alpha at a black (100,150), gray 128 (300,150) and, outside the shape, white (5,5) pixel.
        Dim expected As New Dictionary(Of RadioButton, Integer()) From {
            {form.NormalBlendRadio, {204, 127, 51}},
            {form.MultiplyBlendRadio, {204, 101, 0}},
            {form.BlackWhiteBlendRadio, {204, 51, 51}}}
        For Each pair In expected
            pair.Key.Checked = True
            Dim region = Cut(form)
            Assert.Equal(pair.Value, {region.GetPixel(100, 150).A, region.GetPixel(300, 150).A, region.GetPixel(5, 5).A})
        Next
        form.DarkenCheckBox.Checked = True
        Assert.Equal({204, 204, 51}, {Cut(form).GetPixel(100, 150).A, Cut(form).GetPixel(300, 150).A, Cut(form).GetPixel(5, 5).A})
        form.NormalBlendRadio.Checked = True
        form.InvertCheckBox.Checked = True
        Assert.Equal({51, 127, 204}, {Cut(form).GetPixel(100, 150).A, Cut(form).GetPixel(300, 150).A, Cut(form).GetPixel(5, 5).A})
    End Sub

    <Fact>
    Public Sub TheMaskButtonOffersToDeleteMasksAndAMaskMadeInTheEditorBecomesAShape()
        If RunsElsewhere(Sub(h)
                             UserMask(h)
                             For i = 1 To 6
                                 File.Copy(Path.Combine(h, "Pictures", "切り抜き", "マスク", "half.png"), Path.Combine(h, "Pictures", "切り抜き", "マスク", "old" & i & ".png"))
                             Next
                         End Sub) Then Return
        Dim form = Start()
        Dim masks = Path.Combine(Home, "Pictures", "切り抜き", "マスク")
        Dim made = Path.Combine(Home, "made.png")
        Using b As New Bitmap(60, 60), g = Graphics.FromImage(b)
            g.Clear(Color.White)
            g.FillEllipse(Brushes.Black, 0, 0, 60, 60)
            b.Save(made, Imaging.ImageFormat.Png)
        End Using
        form.MainTabs.SelectedTab = form.MaskTab
        ' Seven masks: delete two, then in the editor take in a picture as a new mask.
        Using answers As New Answers(Press("Yes"), Choose(Path.Combine(masks, "old1.png")), Press("Yes"),
                                     Choose(Path.Combine(masks, "old2.png")), Press("Yes"), Cancel(),
                                     Edit("ImportButton"), Choose(made), Edit("ExitButton"))
            form.CreateMaskButton.PerformClick()
        End Using
        Assert.Equal({"half.png", "made.png", "old3.png", "old4.png", "old5.png", "old6.png"}, Directory.GetFiles(masks).Select(AddressOf Path.GetFileName).OrderBy(Function(n) n))
        ' Six masks, six slots: the new one is the slot with a white corner.
        Dim slot = {form.PageThumbnail6, form.PageThumbnail5, form.PageThumbnail4, form.PageThumbnail3, form.PageThumbnail2, form.PageThumbnail1}.Single(
            Function(t) t.Enabled AndAlso New Bitmap(t.Image).GetPixel(3, 3).R = 255)
        Click(slot)
        Assert.True(Shows(Cut(form), slot.Image, Placed))
    End Sub

    <Fact>
    Public Sub ALoadedMaskImageBecomesTheCustomShapeAndANameUtf8CannotCarryIsRefused()
        If RunsElsewhere(AddressOf UserMask) Then Return
        Dim form = Start()
        Dim mask = Path.Combine(Home, "Pictures", "切り抜き", "マスク", "half.png")
        form.MainTabs.SelectedTab = form.MaskTab
        Using answers As New Answers(Choose(mask))
            form.LoadMaskButton.PerformClick()
        End Using
        Assert.Equal(0, Settings.ShapeIndex)
        Assert.Equal(mask, Settings.MaskFile)
        Dim thumb As New Bitmap(form.BaseMaskBox.Image)
        Assert.Equal({0, 128}, {CInt(thumb.GetPixel(thumb.Width \ 4, 9).R), CInt(thumb.GetPixel(thumb.Width * 3 \ 4, 9).R)})
        Assert.True(Shows(Cut(form), Image.FromFile(mask), Placed))
        ' A name that UTF-8 cannot carry (a lone surrogate) fails the round trip and is refused.
        ' No file can have that name here and Mono's dialog refuses it, so its answer is set as its
        ' Open button would set it.
        Dim bad = Tuple.Create(Of String, Action(Of Form))("DialogForm", Sub(dialog)
            GetType(FileDialog).GetField("fileNames", F).SetValue(form.OpenMaskDialog, {Path.Combine(Home, "bad" & ChrW(&HD800) & ".png")})
            GetType(FileDialog).GetField("disable_form_closed_event", F).SetValue(form.OpenMaskDialog, True)
            dialog.DialogResult = DialogResult.OK
        End Sub)
        Using answers As New Answers(bad, Press("OK"))
            form.LoadMaskButton.PerformClick()
            Assert.Equal({"このファイルはマスク画像には使えません"}, answers.Texts)
        End Using
        Assert.Equal(mask, Settings.MaskFile)
    End Sub

    ' Answers to the dialogs the code opens on this thread, taken in order.
    Private Shared Function Press(text As String) As Tuple(Of String, Action(Of Form))
        Return Tuple.Create(Of String, Action(Of Form))("MessageBoxForm", Sub(box)
            CType(box.GetType().GetField("buttons", F).GetValue(box), Button()).First(Function(b) b IsNot Nothing AndAlso b.Text = text).PerformClick()
        End Sub)
    End Function

    Private Shared Function Choose(file As String) As Tuple(Of String, Action(Of Form))
        Return Tuple.Create(Of String, Action(Of Form))("DialogForm", Sub(dialog)
            Dim name = dialog.Controls.OfType(Of ComboBox)().First(Function(c) c.GetType() Is GetType(ComboBox) AndAlso c.DropDownStyle = ComboBoxStyle.DropDown)
            name.Text = file
            dialog.AcceptButton.PerformClick()
        End Sub)
    End Function

    Private Shared Function Cancel() As Tuple(Of String, Action(Of Form))
        Return Tuple.Create(Of String, Action(Of Form))("DialogForm", Sub(dialog) dialog.CancelButton.PerformClick())
    End Function

    Private Shared Function Edit(button As String) As Tuple(Of String, Action(Of Form))
        Return Tuple.Create(Of String, Action(Of Form))("MaskEditorForm", Sub(editor) CType(editor.GetType().GetProperty(button, F).GetValue(editor), Button).PerformClick())
    End Function

    ''' <summary>
    ''' While it lives, hands each modal dialog the next answer meant for its kind and records the
    ''' message boxes' texts (MessageBoxes cannot press Yes under Mono: that button's DialogResult is None).
    ''' </summary>
    Private Class Answers
        Implements IDisposable
        Public ReadOnly Texts As New List(Of String)
        Private ReadOnly steps As Queue(Of Tuple(Of String, Action(Of Form)))
        Private ReadOnly timer As New Timer With {.Interval = 200}

        Public Sub New(ParamArray steps As Tuple(Of String, Action(Of Form))())
            Me.steps = New Queue(Of Tuple(Of String, Action(Of Form)))(steps)
            AddHandler timer.Tick, AddressOf Answer
            timer.Start()
        End Sub

        Private Sub Answer(sender As Object, e As EventArgs)
            If steps.Count = 0 Then Return
            Dim top = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) f.Modal AndAlso f.Visible AndAlso f.GetType().Name = steps.Peek().Item1)
            If top Is Nothing Then Return
            If top.GetType().Name = "MessageBoxForm" Then Texts.Add(CStr(top.GetType().GetField("msgbox_text", F).GetValue(top)))
            Dim action = steps.Dequeue().Item2
            ' Run after this tick, so the timer keeps answering dialogs the action opens.
            top.BeginInvoke(Sub() action(top))
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            timer.Dispose()
        End Sub
    End Class
End Class
