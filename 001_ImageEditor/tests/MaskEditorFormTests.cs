/*
 * Drives a shown MaskEditorForm end to end through its public controls and, by reflection, through
 * its private event handlers and its private _picture bitmap, then checks labels, files and
 * pixels. xUnit builds a new class instance per test, so each test gets its own scratch Pictures
 * tree and its own form, and Dispose removes both. Modal dialogs are answered by a WinForms timer
 * that ticks inside the dialog's own message loop while the button click that opened it is still
 * blocked. Every sample picture is 40x30 white with one red corner pixel, so later pixel checks
 * can tell the edits apart.
 */
using System;
using System.Drawing;
using System.Drawing.Imaging;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using ImageEditor;
using Xunit;

// Drives the real MaskEditorForm, shown under the test's X display. Its mask folder is
// Pictures/切り抜き/マスク; Mono reads Pictures from XDG_PICTURES_DIR, so each test points that at a
// scratch folder before the form is made.
public class MaskEditorFormTests : IDisposable
{
    /// <summary>
    /// The "N" format gives 32 hex digits with no hyphens, so each instance gets a distinct folder
    /// under the temp path.
    /// </summary>
    private readonly string _pictures = Path.Combine(Path.GetTempPath(), "masks-" + Guid.NewGuid().ToString("N"));
    private readonly string _masks;
    private readonly MaskEditorForm _form;

    public MaskEditorFormTests()
    {
        _masks = Path.Combine(_pictures, "切り抜き", "マスク");
        // CreateDirectory also makes the missing parents, so _pictures exists after this call.
        Directory.CreateDirectory(_masks);
        Environment.SetEnvironmentVariable("XDG_PICTURES_DIR", _pictures);
        _form = new MaskEditorForm();
        // Showing the form makes its buttons visible, which PerformClick needs before it raises
        // Click.
        _form.Show();
    }

    public void Dispose()
    {
        _form.Dispose();
        // Deletes recursively, which also removes the saved masks and the exported files.
        Directory.Delete(_pictures, true);
    }

    /// <summary>
    /// Reads the field on every use, so after a rotate, crop or undo it returns whatever bitmap the
    /// form holds at that moment.
    /// </summary>
    private Bitmap Picture => (Bitmap)typeof(MaskEditorForm).GetField("_picture", BindingFlags.NonPublic | BindingFlags.Instance).GetValue(_form);

    /// <summary>
    /// Calls a private handler by its name. A misspelt name makes GetMethod return null and the
    /// Invoke call throw, and an exception inside the handler arrives wrapped in a
    /// TargetInvocationException.
    /// </summary>
    private void Raise(string handler, object sender, EventArgs e) =>
        typeof(MaskEditorForm).GetMethod(handler, BindingFlags.NonPublic | BindingFlags.Instance).Invoke(_form, new[] { sender, e });

    // A white 40x30 picture with a red pixel at (0,0).
    private string MakeImage(string path, ImageFormat format = null)
    {
        // Returns the path so that callers can pass it straight to Drop or to a dialog's FileName.
        // When no format is given, the picture is saved as PNG.
        using (var b = new Bitmap(40, 30))
        {
            using (var g = Graphics.FromImage(b)) g.Clear(Color.White);
            b.SetPixel(0, 0, Color.Red);
            b.Save(path, format ?? ImageFormat.Png);
        }
        return path;
    }

    /// <summary>
    /// Builds a FileDrop data object holding one path and calls the drop handler directly.
    /// </summary>
    private void Drop(string path) =>
        Raise("Files_DragDrop", _form.ImageBox, new DragEventArgs(new DataObject(DataFormats.FileDrop, new[] { path }), 0, 0, 0, DragDropEffects.Copy, DragDropEffects.Copy));

    /// <summary>
    /// One press, one move and one release make a straight stroke. In these tests a left stroke
    /// paints black and a right stroke paints white.
    /// </summary>
    private void Drag(int x1, int y1, int x2, int y2, MouseButtons button = MouseButtons.Left)
    {
        Raise("ImageBox_MouseDown", _form.ImageBox, new MouseEventArgs(button, 1, x1, y1, 0));
        Raise("ImageBox_MouseMove", _form.ImageBox, new MouseEventArgs(button, 0, x2, y2, 0));
        Raise("ImageBox_MouseUp", _form.ImageBox, new MouseEventArgs(button, 1, x2, y2, 0));
    }

    /// <summary>
    /// Sends only a thumb-position event carrying the new value.
    /// </summary>
    private void Scroll(ScrollBar bar, string handler, int value) =>
        Raise(handler, bar, new ScrollEventArgs(ScrollEventType.ThumbPosition, value));

    // Presses the default button (Save, Open, Yes, OK) of the next modal dialog.
    private static void AnswerNextDialog()
    {
        // This Timer is the WinForms one, so its Tick runs on the UI thread and keeps firing
        // inside a modal loop. It polls every 200 ms until a dialog is up.
        var timer = new Timer { Interval = 200 };
        timer.Tick += (s, e) =>
        {
            // Only a dialog that is listed in Application.OpenForms as a modal Form is found here.
            var dialog = Application.OpenForms.Cast<Form>().FirstOrDefault(f => f.Modal);
            if (dialog == null) return;
            // Stopping before the click keeps a later tick from pressing the default button of a
            // following dialog.
            timer.Stop();
            ((Button)dialog.AcceptButton).PerformClick();
        };
        timer.Start();
    }

    [Fact]
    public void DropPaintAndSaveIntoTheMaskFolder()
    {
        Drop(MakeImage(Path.Combine(_pictures, "photo.png")));
        Assert.Equal("photo.png", _form.FileNameLabel.Text);
        // The left stroke at y=10 from x=5 to x=30 paints black, and the right stroke down x=15
        // then paints white over it. So (15,10) ends white, (25,10) stays black and the red corner
        // is left untouched.
        Drag(5, 10, 30, 10);
        Drag(15, 0, 15, 29, MouseButtons.Right);
        // Presetting the file name means accepting the save dialog writes to this path.
        _form.SaveImageDialog.FileName = Path.Combine(_masks, "mask.png");
        AnswerNextDialog();
        _form.SaveButton.PerformClick();
        Assert.Equal(_masks, _form.SaveImageDialog.InitialDirectory);
        using (var saved = new Bitmap(Path.Combine(_masks, "mask.png")))
        {
            Assert.Equal(Color.Black.ToArgb(), saved.GetPixel(25, 10).ToArgb());
            Assert.Equal(Color.White.ToArgb(), saved.GetPixel(15, 10).ToArgb());
            Assert.Equal(Color.Red.ToArgb(), saved.GetPixel(0, 0).ToArgb());
        }
    }

    [Fact]
    public void ZoomScalesTheMouseToPicturePixels()
    {
        Drop(MakeImage(Path.Combine(_pictures, "photo.png")));
        // Four presses give 200% and one press back gives 175%, so each zoom step is 25% starting
        // from 100%.
        for (int i = 0; i < 4; i++) _form.ZoomInButton.PerformClick();
        Assert.Equal("200%", _form.ScaleLabel.Text);
        // At 200% the mouse points (40,40) and (60,40) map to picture pixels (20,20) and (30,20),
        // so (25,20) lies on the stroke.
        Drag(40, 40, 60, 40);
        Assert.Equal(Color.Black.ToArgb(), Picture.GetPixel(25, 20).ToArgb());
        _form.ZoomOutButton.PerformClick();
        Assert.Equal("175%", _form.ScaleLabel.Text);
        // After the bar is set to 400, one more zoom-in still reads 400%.
        Scroll(_form.ZoomScrollBar, "ZoomScrollBar_Scroll", 400);
        _form.ZoomInButton.PerformClick();
        Assert.Equal("400%", _form.ScaleLabel.Text);
    }

    [Fact]
    public void RotateFlipCropThenUndoAndRedo()
    {
        Drop(MakeImage(Path.Combine(_pictures, "photo.png")));
        // The 40x30 picture turns into 30x40 and the red pixel moves from (0,0) to (29,0). The
        // flip then moves it back to (0,0).
        _form.RotateButton.PerformClick();
        Assert.Equal(new Size(30, 40), Picture.Size);
        Assert.Equal(Color.Red.ToArgb(), Picture.GetPixel(29, 0).ToArgb());
        _form.FlipButton.PerformClick();
        Assert.Equal(Color.Red.ToArgb(), Picture.GetPixel(0, 0).ToArgb());
        // Switches the mouse to selecting, so the drag from (2,2) to (12,22) marks a 10x20 area
        // for the crop.
        _form.ModeButton.PerformClick();
        Drag(2, 2, 12, 22);
        _form.CropButton.PerformClick();
        Assert.Equal(new Size(10, 20), Picture.Size);
        // Undo returns to the rotated 30x40 picture held before the crop, and redo applies the
        // crop again.
        _form.UndoButton.PerformClick();
        Assert.Equal(new Size(30, 40), Picture.Size);
        _form.RedoButton.PerformClick();
        Assert.Equal(new Size(10, 20), Picture.Size);
    }

    [Fact]
    public void ClearAndReset()
    {
        // With no picture loaded, Clear makes a blank picture the size of the image box's client
        // area.
        _form.ClearButton.PerformClick();
        Assert.Equal(_form.ImageBox.ClientSize, Picture.Size);
        Drop(MakeImage(Path.Combine(_pictures, "photo.png")));
        Drag(5, 10, 30, 10);
        _form.ClearButton.PerformClick();
        Assert.Equal(Color.White.ToArgb(), Picture.GetPixel(0, 0).ToArgb());
        // Reset reloads the dropped file. The red corner comes back and the stroke pixel at
        // (20,10) is white again.
        _form.ResetButton.PerformClick();
        Assert.Equal(Color.Red.ToArgb(), Picture.GetPixel(0, 0).ToArgb());
        Assert.Equal(Color.White.ToArgb(), Picture.GetPixel(20, 10).ToArgb());
    }

    [Fact]
    public void EachBarPreviewsUntilApplyAndCancelDropsIt()
    {
        Drop(MakeImage(Path.Combine(_pictures, "photo.png")));
        // While a bar is moved, the change is only previewed, so _picture keeps its white pixel
        // until Apply.
        Scroll(_form.BrightnessScrollBar, "BrightnessScrollBar_Scroll", -100);
        Assert.Equal(Color.White.ToArgb(), Picture.GetPixel(5, 5).ToArgb());
        _form.CancelAdjustmentButton.PerformClick();
        Assert.Equal(0, _form.BrightnessScrollBar.Value);
        _form.ApplyButton.PerformClick();
        Assert.Equal("調整がありません", _form.StatusLabel.Text);

        // Each entry moves one bar to an extreme, applies it and tests a pixel. Brightness -100
        // turns white nearly black, contrast -100 pulls it near 128, saturation -100 brings the
        // red pixel's R and G together, and hue 180 makes G exceed R. Opacity 0 makes the pixel
        // fully transparent, and blur 10 spreads white into the red corner, so G rises above 0.
        var checks = new (HScrollBar bar, string handler, int value, Func<Bitmap, bool> ok)[]
        {
            (_form.BrightnessScrollBar, "BrightnessScrollBar_Scroll", -100, p => p.GetPixel(5, 5).R < 10),
            (_form.ContrastScrollBar, "ContrastScrollBar_Scroll", -100, p => Math.Abs(p.GetPixel(5, 5).R - 128) < 10),
            (_form.SaturationScrollBar, "SaturationScrollBar_Scroll", -100, p => Math.Abs(p.GetPixel(0, 0).R - p.GetPixel(0, 0).G) < 10),
            (_form.HueScrollBar, "HueScrollBar_Scroll", 180, p => p.GetPixel(0, 0).G > p.GetPixel(0, 0).R),
            (_form.OpacityScrollBar, "OpacityScrollBar_Scroll", 0, p => p.GetPixel(5, 5).A == 0),
            (_form.BlurScrollBar, "BlurScrollBar_Scroll", 10, p => p.GetPixel(0, 0).G > 0),
        };
        foreach (var c in checks)
        {
            Scroll(c.bar, c.handler, c.value);
            _form.ApplyButton.PerformClick();
            Assert.True(c.ok(Picture), c.handler);
            // After Apply the bar returns to its neutral value, which is 100 for opacity and 0 for
            // the others.
            Assert.Equal(c.bar == _form.OpacityScrollBar ? 100 : 0, c.bar.Value);
            // Undo restores the untouched picture before the next bar is checked.
            _form.UndoButton.PerformClick();
        }
    }

    [Fact]
    public void FilterAndSizeChoices()
    {
        Drop(MakeImage(Path.Combine(_pictures, "photo.png")));
        // A filter choice acts on _picture at once, with no Apply. Index 3 turns white to black
        // and red to cyan.
        _form.FilterComboBox.SelectedIndex = 3;
        Assert.Equal(Color.Black.ToArgb(), Picture.GetPixel(5, 5).ToArgb());
        Assert.Equal(Color.Cyan.ToArgb(), Picture.GetPixel(0, 0).ToArgb());
        _form.FilterComboBox.SelectedIndex = 2;
        Assert.Equal(Color.White.ToArgb(), Picture.GetPixel(0, 0).ToArgb());
        // Size index 0 halves the 40x30 picture to 20x15.
        _form.SizeComboBox.SelectedIndex = 0;
        Assert.Equal(new Size(20, 15), Picture.Size);
    }

    [Fact]
    public void StepsAndPlaysThroughThePngAndJpgFilesOfTheMaskFolder()
    {
        MakeImage(Path.Combine(_masks, "a.png"));
        MakeImage(Path.Combine(_masks, "b.jpg"), ImageFormat.Jpeg);
        MakeImage(Path.Combine(_masks, "c.jpeg"), ImageFormat.Jpeg);
        File.WriteAllText(Path.Combine(_masks, "d.txt"), "x");
        // Only the .png and .jpg files are counted, so c.jpeg and d.txt are skipped and the list
        // holds two files. The first Next from no picture shows the first file.
        _form.NextButton.PerformClick();
        Assert.Equal("a.png 1/2", _form.FileNameLabel.Text + " " + _form.PositionLabel.Text);
        _form.NextButton.PerformClick();
        // From b.jpg, Next wraps to a.png, and Previous from a.png wraps back to b.jpg at 2/2.
        _form.NextButton.PerformClick();
        Assert.Equal("a.png", _form.FileNameLabel.Text);
        _form.PreviousButton.PerformClick();
        Assert.Equal("b.jpg 2/2", _form.FileNameLabel.Text + " " + _form.PositionLabel.Text);

        // Start jumps to the first file and starts the timer, and each tick moves on by one file.
        _form.StartButton.PerformClick();
        Assert.Equal("a.png", _form.FileNameLabel.Text);
        Assert.True(_form.SlideshowTimer.Enabled);
        Raise("SlideshowTimer_Tick", _form.SlideshowTimer, EventArgs.Empty);
        Assert.Equal("b.jpg", _form.FileNameLabel.Text);
        _form.StopButton.PerformClick();
        Assert.False(_form.SlideshowTimer.Enabled);
        _form.PlayButton.PerformClick();
        Assert.True(_form.SlideshowTimer.Enabled);
    }

    [Fact]
    public void ExitEndsTheDialogAsTheMainProgramShowsIt()
    {
        // A separate form is shown with ShowDialog, so the timer's ticks run inside its modal
        // loop.
        using (var editor = new MaskEditorForm())
        {
            bool exitClicked = false, stillOpen = false;
            var timer = new Timer { Interval = 200 };
            timer.Tick += (s, e) =>
            {
                // The first visible tick starts the slideshow and presses Exit. If a later tick
                // still finds the form visible, it records that and closes the form, so the test
                // cannot hang.
                if (!editor.Visible) return;
                if (exitClicked)
                {
                    stillOpen = true;
                    editor.Close();
                    return;
                }
                editor.PlayButton.PerformClick();
                editor.ExitButton.PerformClick();
                exitClicked = true;
            };
            timer.Start();
            editor.ShowDialog();
            timer.Stop();
            Assert.False(stillOpen);
            Assert.False(editor.SlideshowTimer.Enabled);
        }
    }

    [Fact]
    public void DeleteRemovesTheShownMaskAfterYes()
    {
        MakeImage(Path.Combine(_masks, "a.png"));
        MakeImage(Path.Combine(_masks, "b.png"));
        // Shows a.png first, so the confirmed delete removes that file and the list shrinks to
        // b.png alone.
        _form.NextButton.PerformClick();
        AnswerNextDialog();
        _form.DeleteButton.PerformClick();
        Assert.False(File.Exists(Path.Combine(_masks, "a.png")));
        Assert.Equal("b.png 1/1", _form.FileNameLabel.Text + " " + _form.PositionLabel.Text);
    }

    [Fact]
    public void ImportCopiesIntoTheMaskFolderAndExportWritesTheChosenFormat()
    {
        _form.OpenImageDialog.FileName = MakeImage(Path.Combine(_pictures, "photo.bmp"), ImageFormat.Bmp);
        AnswerNextDialog();
        // Import copies the BMP into the mask folder as photo.png, and the first two bytes checked
        // are the PNG signature's start.
        _form.ImportButton.PerformClick();
        Assert.Equal(new byte[] { 0x89, (byte)'P' }, File.ReadAllBytes(Path.Combine(_masks, "photo.png")).Take(2));
        _form.SaveImageDialog.FileName = Path.Combine(_pictures, "out.jpg");
        AnswerNextDialog();
        _form.ExportButton.PerformClick();
        // The .jpg extension selects JPEG, whose files begin with 0xFF 0xD8.
        Assert.Equal(new byte[] { 0xFF, 0xD8 }, File.ReadAllBytes(Path.Combine(_pictures, "out.jpg")).Take(2));
    }

    [Fact]
    public void HintsShowTheControlsToolTip()
    {
        // Entering a control puts its tooltip into the hint line, closing the filter list leaves
        // the hint line empty, and clicking the file name shows the full path there.
        Raise("Control_MouseEnter", _form.BrightnessTab, EventArgs.Empty);
        Assert.Equal("明るさとコントラスト", _form.HintLabel.Text);
        Raise("ComboBox_DropDownClosed", _form.FilterComboBox, EventArgs.Empty);
        Assert.Equal("", _form.HintLabel.Text);
        Drop(MakeImage(Path.Combine(_pictures, "photo.png")));
        Raise("FileNameLabel_Click", _form.FileNameLabel, EventArgs.Empty);
        Assert.Equal(Path.Combine(_pictures, "photo.png"), _form.HintLabel.Text);
    }

    [Fact]
    public void MistakesAreReportedInTheStatusLine()
    {
        foreach (var button in new[] { _form.SaveButton, _form.RotateButton, _form.CropButton, _form.CopyButton, _form.PrintButton, _form.ExportButton })
        {
            // Clearing the status first ensures that each button sets the message itself, rather
            // than it being left over from the previous button.
            _form.StatusLabel.Text = "";
            button.PerformClick();
            Assert.Equal("画像がありません", _form.StatusLabel.Text);
        }
        // The mask folder is empty here, so Next reports that there are no masks.
        _form.NextButton.PerformClick();
        Assert.Equal("マスク画像がありません", _form.StatusLabel.Text);
        File.WriteAllText(Path.Combine(_pictures, "notes.txt"), "not an image");
        Drop(Path.Combine(_pictures, "notes.txt"));
        Assert.Equal("画像を開けません: notes.txt", _form.StatusLabel.Text);
        _form.UndoButton.PerformClick();
        Assert.Equal("これ以上戻せません", _form.StatusLabel.Text);
        Drop(MakeImage(Path.Combine(_pictures, "photo.png")));
        // Crop with no selection reports a message that contains the checked word.
        _form.CropButton.PerformClick();
        Assert.Contains("範囲", _form.StatusLabel.Text);
        // A picture dropped from outside the mask folder cannot be deleted, and the status says
        // so.
        _form.DeleteButton.PerformClick();
        Assert.Equal("マスクフォルダの画像を開いてください", _form.StatusLabel.Text);
    }
}
