Imports System.Reflection
Imports ImageEditor
Imports Xunit

''' <summary>
''' Text as the shape, text inserted on the cut-out, the watermark; and the rules they
''' rest on (characters that do not survive the round trip are refused; the caption and its font
''' survive a restart).
''' </summary>
Public Class TextAndWatermarkTests

    ' Raises a control's own event through its protected On... method, so the form's handlers run.
    Private Shared Sub Raise(ByVal control As Control, ByVal onEvent As String, ByVal args As EventArgs)
        ' GetMethod finds the named non-public instance method by reflection, and Invoke passes
        ' args as its only argument, so onEvent must name an On... method that takes exactly one
        ' EventArgs.
        control.GetType().GetMethod(onEvent, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(control, {args})
    End Sub

    ' Runs the message loop (the form's timers) until done() holds or ten seconds have passed.
    Private Shared Sub WaitFor(ByVal done As Func(Of Boolean))
        ' The loop polls every 50 ms and gives up silently after ten seconds, so a timeout
        ' surfaces as a failed assertion in the caller rather than as an exception.
        Dim limit = Now.AddSeconds(10)
        Do Until done() OrElse Now > limit
            ' DoEvents lets pending messages and the form's WinForms timers run on this thread
            ' between checks.
            Application.DoEvents()
            Threading.Thread.Sleep(50)
        Loop
    End Sub

    ' While it lives, hands each open insert-text, file or font dialog to answer.
    Private Shared Function Answering(ByVal answer As Action(Of Form)) As IDisposable
        ' A WinForms Timer ticks on the UI thread, so it fires only while a modal dialog's loop or
        ' DoEvents pumps messages; disposing the returned timer stops the answering.
        Dim timer As New Timer With {.Interval = 300}
        AddHandler timer.Tick, Sub()
                                   ' ToList takes a snapshot first, because answering a dialog can
                                   ' close it and change Application.OpenForms while it is being
                                   ' enumerated; matching is by InsertTextForm type or by the type
                                   ' name DialogForm.
                                   For Each dialog In Application.OpenForms.Cast(Of Form)().Where(Function(f) TypeOf f Is InsertTextForm OrElse f.GetType().Name = "DialogForm").ToList()
                                       answer(dialog)
                                   Next
                               End Sub
        timer.Start()
        Return timer
    End Function

    Private Shared Function Descendants(ByVal parent As Control) As IEnumerable(Of Control)
        ' Recurses depth first, yielding each child before its own descendants, so controls nested
        ' inside panels are reached.
        Return parent.Controls.Cast(Of Control)().SelectMany(Function(c) {c}.Concat(Descendants(c)))
    End Function

    Private Shared Function CountYellow(ByVal image As Bitmap, ByVal area As Rectangle) As Integer
        Dim count = 0
        For x = area.Left To area.Right - 1
            For y = area.Top To area.Bottom - 1
                Dim c = image.GetPixel(x, y)
                ' A pixel counts as yellow when alpha, red and green are each above 200 and blue
                ' is below 80; Right and Bottom are exclusive, so a 400 by 400 area at 0,0 covers
                ' 0 to 399.
                If c.A > 200 AndAlso c.R > 200 AndAlso c.G > 200 AndAlso c.B < 80 Then count += 1
            Next
        Next
        Return count
    End Function

    ' What the control shows on screen.
    Private Shared Function Shown(ByVal control As Control) As Bitmap
        Dim shot As New Bitmap(control.Width, control.Height)
        control.DrawToBitmap(shot, New Rectangle(Point.Empty, control.Size))
        Return shot
    End Function

    Private Shared Function MiddleRow(ByVal control As Control) As Color()
        Dim shot = Shown(control)
        ' Samples one row at the integer half of the height (a height of 257 gives row 128) as a
        ' cheap fingerprint for comparing renderings.
        Return Enumerable.Range(0, shot.Width).Select(Function(x) shot.GetPixel(x, shot.Height \ 2)).ToArray()
    End Function

    <Fact>
    Public Sub TypedTextInTheChosenFontBecomesTheShape()
        If RunsElsewhere() Then Return
        Dim form = ShowMainForm()
        form.MainTabs.SelectedTab = form.MaskTab
        ' Taken before any text is set, so the later comparison proves that the text box redrew.
        Dim start = MiddleRow(form.TextMaskBox)
        ' Two lines, broken as Mono's text box breaks them.
        form.MaskTextBox.Text = "Cut" & vbLf & "Out"
        ' The Lf typed into the box must be stored as CrLf in Settings.Word.
        Assert.Equal("Cut" & vbCrLf & "Out", Settings.Word)
        Dim upright = MiddleRow(form.TextMaskBox)
        Assert.NotEqual(start, upright)
        Dim shot = Shown(form.TextMaskBox)
        Dim pixels = From x In Enumerable.Range(0, shot.Width) From y In Enumerable.Range(0, shot.Height) Select shot.GetPixel(x, y)
        ' Any pixel with red below 128 shows that something dark was drawn.
        Assert.Contains(pixels, Function(c) c.R < 128)

        Dim serif = FontFamily.GenericSerif.Name
        ' The answer sets FontChooser.Font directly and accepts the dialog, without clicking
        ' inside it.
        Using Answering(Sub(dialog)
                            form.FontChooser.Font = New Font(serif, 12, FontStyle.Italic)
                            dialog.AcceptButton.PerformClick()
                        End Sub)
            form.FontButton.PerformClick()
        End Using
        Assert.Equal(serif, Settings.WordFontName)
        Assert.True(Settings.WordItalic)
        Assert.NotEqual(upright, MiddleRow(form.TextMaskBox))

        ' Choosing the text box makes the text the mask of the cut-out.
        Dim cut = MiddleRow(form.FinalImageBox)
        ' Runs the form's MouseDown handler as a left click at 5,5 on the text box; the shape
        ' index is then expected to be 100.
        Raise(form.TextMaskBox, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, 5, 5, 0))
        Assert.Equal(100, Settings.ShapeIndex)
        Assert.NotEqual(cut, MiddleRow(form.FinalImageBox))
        ' Saves the cut-out's middle row as ARGB integers, one per line, so that
        ' TheTextShapeComesBack can compare it after a restart.
        File.WriteAllLines(Path.Combine(Home, "cut.txt"), MiddleRow(form.FinalImageBox).Select(Function(c) CStr(c.ToArgb())))

        ' The text and its font are kept in the settings file.
        form.Close()
        Dim restarted As New CutoutSettingsFile()
        restarted.ResetDefaults()
        restarted.Initialize()
        Assert.Equal("Cut" & vbCrLf & "Out", Settings.Word)
        Assert.Equal(serif, Settings.WordFontName)
        ' The follow-up method has no Fact attribute, so xUnit never runs it on its own; it runs
        ' only through this call.
        StartsAgain(NameOf(TheTextShapeComesBack))
    End Sub

    ''' <summary>The next start of TypedTextInTheChosenFontBecomesTheShape: the same text cuts the same.</summary>
    Public Sub TheTextShapeComesBack()
        Dim form = ShowMainForm()
        Assert.Equal(100, Settings.ShapeIndex)
        Assert.Equal("Cut" & vbCrLf & "Out", Settings.Word)
        ' Assert.Equal compares the two sequences element by element, so every pixel in the row
        ' must match the one saved before the restart.
        Assert.Equal(File.ReadAllLines(Path.Combine(Home, "cut.txt")), MiddleRow(form.FinalImageBox).Select(Function(c) CStr(c.ToArgb())))
    End Sub

    <Fact>
    Public Sub CharactersThatDoNotSurviveTheRoundTripAreRefused()
        If RunsElsewhere() Then Return
        Dim form = ShowMainForm()
        form.MaskTextBox.Text = "形"
        form.InsertTextBox.Text = "見出し"
        Using boxes As New MessageBoxes()
            ' ChrW(&HD800) is an unpaired high surrogate and cannot be encoded and decoded back
            ' unchanged, so exactly one message box must appear and the previous text must remain.
            form.MaskTextBox.Text = "形" & ChrW(&HD800)
            Assert.Equal({"この文字は使えません"}, boxes.Texts)
            Assert.Equal("形", form.MaskTextBox.Text)
            Assert.Equal("形", Settings.Word)

            form.InsertTextBox.Text = "見" & ChrW(&HD800)
            ' A second refusal adds a second message, and the box must then show
            ' Settings.CaptionText.
            Assert.Equal(2, boxes.Texts.Count)
            Assert.Equal(Settings.CaptionText, form.InsertTextBox.Text)
        End Using
    End Sub

    <Fact>
    Public Sub InsertedTextIsDrawnAndSavedWherePlaced()
        If RunsElsewhere() Then Return
        Dim desktop = Path.Combine(Home, "Desktop")
        ' The picture is 800 by 800, so each quarter of the saved output is 400 pixels wide.
        Using blue As New Bitmap(800, 800), g = Graphics.FromImage(blue)
            g.Clear(Color.Blue)
            blue.Save(Path.Combine(desktop, "blue.png"))
        End Using
        Dim form = ShowMainForm()
        Using Answering(Sub(dialog)
                            ' The file dialog is answered by typing the path into its editable
                            ' ComboBox, the one with DropDown style, and then accepting.
                            Descendants(dialog).OfType(Of ComboBox)().First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown).Text = desktop & "\blue.png"
                            dialog.AcceptButton.PerformClick()
                        End Sub)
            form.LoadImageButton.PerformClick()
        End Using
        form.InsertTextCheckBox.Checked = True
        Using Answering(Sub(dialog)
                            DirectCast(dialog, InsertTextForm).InsertTextBox.Text = "Hello"
                            dialog.AcceptButton.PerformClick()
                        End Sub)
            form.InsertTextButton.PerformClick()
        End Using
        Assert.Equal("Hello", form.InsertTextBox.Text)
        ' The caption is rendered only after the idle delay.
        WaitFor(Function() Settings.CaptionText = "Hello")
        Assert.Equal("Hello", My.Forms.CaptionForm.CaptionBox.Text)
        Dim caption = Settings.CaptionOverlay
        Assert.True(CountYellow(caption, New Rectangle(Point.Empty, caption.Size)) > 0)

        ' Drag the text from its place in the upper left to the lower right.
        Dim px = Function(v As Single) CInt(v * form.FinalImageBox.Width / 256)
        ' Press at the caption's centre, move to 192,192 with the left button held, then release;
        ' afterwards the centre is expected at 192.
        Raise(form.FinalImageBox, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, px(Settings.CaptionCenterX), px(Settings.CaptionCenterY), 0))
        Raise(form.FinalImageBox, "OnMouseMove", New MouseEventArgs(MouseButtons.Left, 0, px(192), px(192), 0))
        Raise(form.FinalImageBox, "OnMouseUp", New MouseEventArgs(MouseButtons.Left, 1, px(192), px(192), 0))
        Assert.Equal(192, Settings.CaptionCenterX)
        Dim preview = Shown(form.FinalImageBox)
        Dim half = preview.Width \ 2
        ' A centre at 192 of 256 puts the caption in the lower-right quarter, so the upper-left
        ' quarter must have no yellow and the lower-right quarter more than 100 yellow pixels.
        Assert.Equal(0, CountYellow(preview, New Rectangle(0, 0, half, half)))
        Assert.True(CountYellow(preview, New Rectangle(half, half, half, half)) > 100)

        ' Every dialog is accepted unchanged, so the image is saved wherever the dialog proposes;
        ' exactly one confirmation message is expected.
        Using boxes As New MessageBoxes(), answers = Answering(Sub(dialog) dialog.AcceptButton.PerformClick())
            form.SaveImageButton.PerformClick()
            Assert.Equal({"変更後の画像を保存しました"}, boxes.Texts)
        End Using
        ' Single requires exactly one png under Home, subfolders included, other than the source
        ' picture.
        Dim saved = Directory.GetFiles(Home, "*.png", SearchOption.AllDirectories).Single(Function(f) Path.GetFileName(f) <> "blue.png")
        Using cut As New Bitmap(saved)
            Assert.Equal(0, CountYellow(cut, New Rectangle(0, 0, 400, 400)))
            Assert.True(CountYellow(cut, New Rectangle(400, 400, 400, 400)) > 100)
        End Using
    End Sub

    <Fact>
    Public Sub TheTextIsCentredAndItsOpacityFollowsTheBar()
        If RunsElsewhere() Then Return
        Dim form = ShowMainForm()
        form.InsertTextCheckBox.Checked = True
        form.CenterTextButton.PerformClick()
        Assert.Equal(128, Settings.CaptionCenterX)
        Assert.Equal(128, Settings.CaptionCenterY)
        Assert.Equal(0, Settings.CaptionAngle)

        ' Value is set before OnScroll is raised, so the form's Scroll handler sees the bar
        ' already at 51.
        form.TextOpacityScrollBar.Value = 51
        Raise(form.TextOpacityScrollBar, "OnScroll", New ScrollEventArgs(ScrollEventType.EndScroll, 51))
        Dim alphas = From x In Enumerable.Range(0, Settings.CaptionOverlay.Width)
                     From y In Enumerable.Range(0, Settings.CaptionOverlay.Height)
                     Select CInt(Settings.CaptionOverlay.GetPixel(x, y).A)
        ' The most opaque overlay pixel must have an alpha within 40 to 60, around the bar value
        ' of 51.
        Assert.InRange(alphas.Max(), 40, 60)
    End Sub

    <Fact>
    Public Sub TheWatermarkSetsShapeBlendPlaceAndTextAndAsksForAnImage()
        If RunsElsewhere() Then Return
        Dim form = ShowMainForm()
        form.MainTabs.SelectedTab = form.SettingsTab
        ' The open dialog receives a 400 by 300 picture, and only InsertTextForm dialogs receive
        ' the watermark text; other dialogs are left alone.
        Using boxes As New MessageBoxes(), typing = TypeInFileDialog(form.OpenImageDialog, LoadSaveTests.Picture("photo.png", 400, 300)), answers = Answering(Sub(dialog)
                                                         If TypeOf dialog Is InsertTextForm Then
                                                             DirectCast(dialog, InsertTextForm).InsertTextBox.Text = "(c) 透かし"
                                                             dialog.AcceptButton.PerformClick()
                                                         End If
                                                     End Sub)
            form.WatermarkButton.PerformClick()
            Assert.Equal({"透かしを入れたい画像を読み込んで下さい"}, boxes.Texts)
        End Using
        ' Shape 1, the first material by name (0000.png, the full frame), keeps the whole picture,
        ' and the text lies on it.
        Dim cut = CType(GetType(MainForm).GetField("RegionImage", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(form), Bitmap)
        Assert.Equal(New Size(400, 300), cut.Size)
        ' Points near three corners and at the centre must be exactly red, so the shape has kept
        ' the picture out to its edges.
        For Each inside In {New Point(390, 10), New Point(10, 290), New Point(390, 290), New Point(200, 150)}
            Assert.Equal(Color.Red.ToArgb(), cut.GetPixel(inside.X, inside.Y).ToArgb())
        Next
        Assert.True(CountYellow(cut, New Rectangle(0, 0, 400, 300)) > 0)
        Assert.Equal(1, Settings.ShapeIndex)
        Assert.True(form.MultiplyBlendRadio.Checked)
        Assert.True(form.SaveToDesktopRadio.Checked)
        Assert.Equal(0, Settings.SaveFolderMode)
        Assert.True(Settings.InsertCaption)
        Assert.Equal("(c) 透かし", form.InsertTextBox.Text)
        Assert.True(Settings.TextWatermark)
        Assert.True(form.TextWatermarkCheckBox.Checked)

        ' Unchecking the box must clear TextWatermark and also disable the box itself.
        form.TextWatermarkCheckBox.Checked = False
        Assert.False(Settings.TextWatermark)
        Assert.False(form.TextWatermarkCheckBox.Enabled)
    End Sub

    <Fact>
    Public Sub TheCaptionAndItsFontSurviveARestart()
        If RunsElsewhere() Then Return
        ' A settings file as an earlier run left it, written by the program's own writer.
        Dim engine As New CutoutSettingsFile()
        engine.Initialize()
        Settings.CaptionText = "保存した文字"
        ' Settings.FontName is written here, but after loading, the check reads
        ' Settings.CaptionFont.Name.
        Settings.FontName = FontFamily.GenericSerif.Name
        engine.RewriteSettings()
        engine.ResetDefaults()

        Dim form = ShowMainForm()
        Assert.Equal("保存した文字", form.InsertTextBox.Text)
        Assert.Equal(FontFamily.GenericSerif.Name, Settings.CaptionFont.Name)
        form.InsertTextBox.Text = "次の" & vbCrLf & "文字"
        ' Waits until the delayed update has copied the new text into CaptionText, so that Close
        ' has it to save.
        WaitFor(Function() Settings.CaptionText = form.InsertTextBox.Text)
        form.Close()

        engine.ResetDefaults()
        Dim restarted As New CutoutSettingsFile()
        ' A fresh CutoutSettingsFile runs Initialize after ResetDefaults, and the asserts then
        ' expect the text and font that Close saved.
        restarted.Initialize()
        Assert.Equal("次の" & vbCrLf & "文字", Settings.CaptionText)
        Assert.Equal(FontFamily.GenericSerif.Name, Settings.CaptionFont.Name)
    End Sub
End Class
