/*
 * Edits one picture by drawing black and white strokes and by rotating, flipping, cropping,
 * filtering, resizing and adjusting it, and stores it as PNG in the mask folder. Each edit builds
 * a new Bitmap and hands it to Commit, which pushes the old one on the undo stack and empties
 * redo, so the history is a chain of whole bitmaps. The adjustment bars only build _preview from
 * _picture, which ImageBox_Paint shows in its place until Apply commits it or Cancel drops it.
 * Mouse positions are divided by _zoom into image coordinates before they draw or select. Next,
 * Previous, Delete and the slideshow find the current file by its path in a freshly read, sorted
 * listing of the mask folder.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Drawing.Imaging;
using System.Drawing.Printing;
using System.IO;
using System.Linq;
using System.Runtime.InteropServices;
using System.Windows.Forms;

namespace ImageEditor
{
    // The mask editor 003 opens from OnDeleteMasksClick. It edits one picture and saves it as a PNG
    // in 003's mask folder (Settings.MaskFolder), whose .png and .jpg files 003 then loads as masks.
    public partial class MaskEditorForm
    {
        /// <summary>
        /// Owns the ToolTip and Timer created with it, so Dispose releases them along with the
        /// form.
        /// </summary>
        private System.ComponentModel.IContainer components;
        private PictureBox _ImageBox;
        private Button _OpenMaskButton, _ZoomInButton, _ZoomOutButton, _RotateButton, _SaveButton, _OpenButton, _ResetButton,
            _PrintButton, _NextButton, _PreviousButton, _DeleteButton, _ModeButton, _CopyButton, _PasteButton, _CropButton,
            _FlipButton, _ApplyButton, _UndoButton, _RedoButton, _ClearButton, _ExportButton, _ImportButton, _CancelAdjustmentButton,
            _StartButton, _StopButton, _PlayButton, _HelpButton, _ExitButton;
        private Label _SaveFolderLabel, _StatusLabel, _HintLabel, _TitleLabel, _FilterLabel, _PreviewLabel, _SizeLabel, _WidthLabel,
            _FileNameLabel, _HeightLabel, _PositionLabel, _XLabel, _YLabel, _ScaleLabel, _ValueLabel, _MinLabel, _MaxLabel,
            _BrightnessLabel, _ContrastLabel, _SaturationLabel, _OpacityLabel, _BlurLabel, _ModeLabel, _HueLabel;
        private HScrollBar _ZoomScrollBar, _BrightnessScrollBar, _ContrastScrollBar, _SaturationScrollBar, _HueScrollBar,
            _OpacityScrollBar, _BlurScrollBar;
        private OpenFileDialog _OpenImageDialog;
        private SaveFileDialog _SaveImageDialog;
        private ComboBox _FilterComboBox, _SizeComboBox;
        private ToolTip _HelpToolTip;
        private Timer _SlideshowTimer;
        private TabControl _MainTabs;
        private TabPage _BrightnessTab, _ColorTab, _OpacityTab, _BlurTab;

        // 003's Settings.MaskFolder (Pictures\切り抜き\マスク), built with Path.Combine because
        // System.Drawing opens and saves files natively, where Mono's MONO_IOMAP does not map "\".
        private readonly string _maskFolder = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.MyPictures), "切り抜き", "マスク");
        /// <summary>
        /// _picture is the bitmap being edited. _original is the image as loaded, kept unchanged
        /// for Reset. _preview, when not null, is the adjusted copy shown instead of _picture.
        /// </summary>
        private Bitmap _picture, _original, _preview;
        /// <summary>
        /// Each entry is a whole bitmap with the newest on top. Undo holds the states replaced by
        /// Commit, and redo holds the states stepped back from.
        /// </summary>
        private readonly Stack<Bitmap> _undo = new Stack<Bitmap>(), _redo = new Stack<Bitmap>();
        private string _fileName;
        /// <summary>
        /// Display scale, equal to ZoomScrollBar's percent over 100.
        /// </summary>
        private float _zoom = 1;
        /// <summary>
        /// True in range mode, where a drag sets _selection instead of drawing.
        /// </summary>
        private bool _selecting;
        /// <summary>
        /// Image point where the button went down. It is null while no button is held, so MouseMove
        /// then only updates the coordinate labels.
        /// </summary>
        private Point? _down;
        /// <summary>
        /// Previous point of the stroke, so each mouse move draws one segment from it.
        /// </summary>
        private Point _last;
        /// <summary>
        /// Kept in image coordinates, not screen coordinates; empty when nothing is selected.
        /// </summary>
        private Rectangle _selection;

        public MaskEditorForm()
        {
            InitializeComponent();
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null) components.Dispose();
            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            components = new System.ComponentModel.Container();
            HelpToolTip = new ToolTip(components);
            SlideshowTimer = new Timer(components) { Interval = 1000 };
            OpenImageDialog = new OpenFileDialog { Filter = "画像|*.png;*.jpg;*.jpeg;*.bmp;*.gif;*.tif;*.tiff" };
            SaveImageDialog = new SaveFileDialog();
            Text = "マスク画像編集";
            ClientSize = new Size(900, 630);
            TitleLabel = Put(this, new Label(), "マスク画像編集", 10, 8, 560, "003 の切り抜きに使うマスク画像を作ります");
            ImageBox = Put(this, new PictureBox { BorderStyle = BorderStyle.FixedSingle, BackColor = Color.DarkGray, AllowDrop = true },
                "", 10, 36, 560, "左ドラッグで黒、右ドラッグで白を描きます。画像ファイルをドロップすると開きます");
            ImageBox.Height = 480;
            ModeLabel = Put(this, new Label(), "モード: 描画", 10, 522, 140);
            XLabel = Put(this, new Label(), "", 150, 522, 70);
            YLabel = Put(this, new Label(), "", 220, 522, 70);
            WidthLabel = Put(this, new Label(), "", 290, 522, 90);
            HeightLabel = Put(this, new Label(), "", 380, 522, 90);
            PositionLabel = Put(this, new Label(), "", 470, 522, 100);
            FileNameLabel = Put(this, new Label(), "", 10, 548, 250);
            SaveFolderLabel = Put(this, new Label(), "保存先: " + _maskFolder, 260, 548, 310);
            HintLabel = Put(this, new Label(), "", 10, 574, 560, "ここにヒントが出ます");
            StatusLabel = Put(this, new Label(), "", 10, 600, 560);

            OpenButton = Btn("開く", 0, 0);
            OpenButton.AllowDrop = true;
            OpenMaskButton = Btn("マスクを開く", 1, 0);
            SaveButton = Btn("保存", 2, 0);
            SaveButton.AllowDrop = true;
            ExportButton = Btn("書き出し", 0, 1);
            ImportButton = Btn("取り込み", 1, 1);
            PrintButton = Btn("印刷", 2, 1);
            ZoomInButton = Btn("拡大", 0, 2);
            ZoomOutButton = Btn("縮小", 1, 2);
            RotateButton = Btn("回転", 2, 2);
            FlipButton = Btn("左右反転", 0, 3);
            ModeButton = Btn("描画/範囲", 1, 3);
            CropButton = Btn("切り抜き", 2, 3);
            UndoButton = Btn("元に戻す", 0, 4);
            RedoButton = Btn("やり直し", 1, 4);
            ClearButton = Btn("クリア", 2, 4);
            ResetButton = Btn("リセット", 0, 5);
            CopyButton = Btn("コピー", 1, 5);
            PasteButton = Btn("貼り付け", 2, 5);
            PreviousButton = Btn("前へ", 0, 6);
            NextButton = Btn("次へ", 1, 6);
            DeleteButton = Btn("削除", 2, 6);
            StartButton = Btn("開始", 0, 7);
            StopButton = Btn("停止", 1, 7);
            PlayButton = Btn("再生", 2, 7);
            HelpButton = Btn("ヘルプ", 0, 8);
            ExitButton = Btn("終了", 2, 8);

            ZoomScrollBar = Put(this, new HScrollBar { Minimum = 10, Maximum = 400, LargeChange = 1, Value = 100 }, "", 585, 294, 200, "表示倍率");
            ScaleLabel = Put(this, new Label(), "100%", 789, 292, 98);
            FilterLabel = Put(this, new Label(), "フィルタ", 585, 322, 98);
            FilterComboBox = Put(this, new ComboBox { DropDownStyle = ComboBoxStyle.DropDownList }, "", 687, 320, 200, "画像にフィルタをかけます");
            FilterComboBox.Items.AddRange(new object[] { "なし", "グレースケール", "白黒", "反転", "セピア" });
            SizeLabel = Put(this, new Label(), "サイズ", 585, 350, 98);
            SizeComboBox = Put(this, new ComboBox { DropDownStyle = ComboBoxStyle.DropDownList }, "", 687, 348, 200, "画像の大きさを変えます");
            SizeComboBox.Items.AddRange(new object[] { "50%", "75%", "150%", "200%" });

            MainTabs = Put(this, new TabControl(), "", 585, 380, 302, "調整はプレビューされ、適用で確定します");
            MainTabs.Height = 150;
            BrightnessTab = Tab("明るさ", "明るさとコントラスト");
            ColorTab = Tab("色", "彩度と色相");
            OpacityTab = Tab("透明度", "不透明度");
            BlurTab = Tab("ぼかし", "ぼかし");
            BrightnessLabel = Put(BrightnessTab, new Label(), "明るさ", 6, 6, 280, "明るさ (-100〜100)");
            BrightnessScrollBar = Bar(BrightnessTab, 0, -100, 100, 0);
            ContrastLabel = Put(BrightnessTab, new Label(), "コントラスト", 6, 56, 280);
            ContrastScrollBar = Bar(BrightnessTab, 1, -100, 100, 0);
            SaturationLabel = Put(ColorTab, new Label(), "彩度", 6, 6, 280);
            SaturationScrollBar = Bar(ColorTab, 0, -100, 100, 0);
            HueLabel = Put(ColorTab, new Label(), "色相", 6, 56, 280);
            HueScrollBar = Bar(ColorTab, 1, 0, 359, 0);
            OpacityLabel = Put(OpacityTab, new Label(), "不透明度", 6, 6, 280);
            OpacityScrollBar = Bar(OpacityTab, 0, 0, 100, 100);
            BlurLabel = Put(BlurTab, new Label(), "ぼかし", 6, 6, 280, "ぼかしの強さ (0〜10)");
            BlurScrollBar = Bar(BlurTab, 0, 0, 10, 0);

            ValueLabel = Put(this, new Label(), "", 585, 538, 98);
            MinLabel = Put(this, new Label(), "", 687, 538, 98);
            MaxLabel = Put(this, new Label(), "", 789, 538, 98, "バーの最大値");
            PreviewLabel = Put(this, new Label(), "プレビュー", 585, 568, 98, "バーを動かすとプレビューされます");
            ApplyButton = Put(this, new Button(), "適用", 687, 566, 98);
            CancelAdjustmentButton = Put(this, new Button(), "取り消し", 789, 566, 98);
        }

        /// <summary>
        /// Gives the control its text and bounds, with a height of 18 for scroll bars and 24
        /// otherwise, and adds it to parent. A hint becomes the tooltip, which Control_MouseEnter
        /// also copies into HintLabel.
        /// </summary>
        private T Put<T>(Control parent, T control, string text, int x, int y, int width, string hint = null) where T : Control
        {
            control.Text = text;
            control.SetBounds(x, y, width, control is ScrollBar ? 18 : 24);
            parent.Controls.Add(control);
            if (hint != null) HelpToolTip.SetToolTip(control, hint);
            return control;
        }

        /// <summary>
        /// Places buttons on a three-column grid 102 px wide and 28 px tall; column 2, row 3 lands
        /// at (789, 120).
        /// </summary>
        private Button Btn(string text, int column, int row)
        {
            return Put(this, new Button(), text, 585 + column * 102, 36 + row * 28, 98);
        }

        /// <summary>
        /// The hint becomes the page's tooltip.
        /// </summary>
        private TabPage Tab(string text, string hint)
        {
            var page = new TabPage(text);
            MainTabs.TabPages.Add(page);
            HelpToolTip.SetToolTip(page, hint);
            return page;
        }

        /// <summary>
        /// Slot 0 sits at y 30 and slot 1 at y 80, below labels at y 6 and 56. LargeChange 1 lets
        /// user scrolling reach Maximum.
        /// </summary>
        private HScrollBar Bar(TabPage page, int slot, int min, int max, int value)
        {
            return Put(page, new HScrollBar { Minimum = min, Maximum = max, LargeChange = 1, Value = value }, "", 6, 30 + slot * 50, 280);
        }

        // Picture: every change goes through Commit, so it can be undone.
        private void SetPicture(Bitmap picture)
        {
            // Leaves the undo stacks alone, since Commit and Step manage them. The preview and
            // selection belonged to the previous bitmap, so both are dropped.
            _picture = picture;
            _preview = null;
            _selection = Rectangle.Empty;
            WidthLabel.Text = picture == null ? "" : "幅 " + picture.Width;
            HeightLabel.Text = picture == null ? "" : "高さ " + picture.Height;
            ImageBox.Invalidate();
        }

        private void Commit(Bitmap picture)
        {
            // The old bitmap is stored as it is, so a caller must pass a new Bitmap rather than
            // changing _picture in place.
            if (_picture != null) _undo.Push(_picture);
            // A new edit starts a new branch, so the undone states can no longer be redone.
            _redo.Clear();
            SetPicture(picture);
        }

        private bool HasPicture()
        {
            // Reports a missing picture in the status line, so callers only need to return.
            if (_picture == null) StatusLabel.Text = "画像がありません";
            return _picture != null;
        }

        private bool LoadImage(string path)
        {
            Bitmap picture;
            try
            {
                // Copies the image and disposes the one read from disk, so the file is not kept
                // open and Delete or Save can act on it.
                using (var image = Image.FromFile(path)) picture = new Bitmap(image);
            }
            catch (Exception)
            {
                StatusLabel.Text = "画像を開けません: " + Path.GetFileName(path);
                return false;
            }
            // The history belonged to the previous file.
            _undo.Clear();
            _redo.Clear();
            // _original keeps this copy, and SetPicture gets a separate one, so drawing never
            // reaches _original.
            _original = picture;
            _fileName = path;
            FileNameLabel.Text = Path.GetFileName(path);
            HelpToolTip.SetToolTip(FileNameLabel, path);
            SetPicture(new Bitmap(picture));
            StatusLabel.Text = "開きました";
            return true;
        }

        // Open (from Pictures or the mask folder), drop
        private void OpenButton_Click(object sender, EventArgs e) => OpenWithDialog(Environment.GetFolderPath(Environment.SpecialFolder.MyPictures));

        private void OpenMaskButton_Click(object sender, EventArgs e) => OpenWithDialog(_maskFolder);

        private void ImageBox_DoubleClick(object sender, EventArgs e) => OpenMaskButton_Click(sender, e);

        private void OpenWithDialog(string folder)
        {
            OpenImageDialog.InitialDirectory = folder;
            // LoadImage reports an unreadable file itself.
            if (OpenImageDialog.ShowDialog(this) == DialogResult.OK) LoadImage(OpenImageDialog.FileName);
        }

        /// <summary>
        /// Accepts only file drops.
        /// </summary>
        private void Files_DragEnter(object sender, DragEventArgs e) => e.Effect = e.Data.GetDataPresent(DataFormats.FileDrop) ? DragDropEffects.Copy : DragDropEffects.None;

        /// <summary>
        /// Only the first of several dropped files is opened.
        /// </summary>
        private void Files_DragDrop(object sender, DragEventArgs e) => LoadImage(((string[])e.Data.GetData(DataFormats.FileDrop))[0]);

        private void OpenButton_DragDrop(object sender, DragEventArgs e) => Files_DragDrop(sender, e);

        // Painting: left button black, right button white; in range mode a drag marks the crop rectangle.
        private Point ToImage(Point p)
        {
            // Converts a screen point to an image point; at 150% a click at (300, 150) becomes
            // (200, 100).
            return new Point((int)(p.X / _zoom), (int)(p.Y / _zoom));
        }

        private void ImageBox_MouseDown(object sender, MouseEventArgs e)
        {
            if (_picture == null) return;
            // In draw mode, a copy is committed before the stroke, so everything drawn until
            // release is one undo step. Range mode commits nothing.
            if (!_selecting) Commit(new Bitmap(_picture));
            _down = _last = ToImage(e.Location);
        }

        private void ImageBox_MouseMove(object sender, MouseEventArgs e)
        {
            var p = ToImage(e.Location);
            XLabel.Text = "X " + p.X;
            YLabel.Text = "Y " + p.Y;
            if (_down == null) return;
            if (_selecting)
            {
                // Built from the press point and the current point by min and max, so dragging up
                // or left still gives a positive size.
                _selection = Rectangle.FromLTRB(Math.Min(_down.Value.X, p.X), Math.Min(_down.Value.Y, p.Y), Math.Max(_down.Value.X, p.X), Math.Max(_down.Value.Y, p.Y));
            }
            else
            {
                // Draws into _picture, which is already the copy committed on MouseDown. The
                // 5-pixel pen is measured in image pixels, so its width on screen grows with zoom.
                using (var g = Graphics.FromImage(_picture))
                using (var pen = new Pen(e.Button == MouseButtons.Right ? Color.White : Color.Black, 5) { StartCap = LineCap.Round, EndCap = LineCap.Round })
                    g.DrawLine(pen, _last, p);
            }
            _last = p;
            ImageBox.Invalidate();
        }

        private void ImageBox_MouseUp(object sender, MouseEventArgs e)
        {
            // Runs the move handler once more so the last segment or the final selection reaches
            // the release point.
            ImageBox_MouseMove(sender, e);
            _down = null;
        }

        private void ImageBox_Paint(object sender, PaintEventArgs e)
        {
            // A pending adjustment is shown in place of the picture.
            var shown = _preview ?? _picture;
            if (shown == null) return;
            // Nearest-neighbour scaling shows zoomed pixels as sharp blocks without blending.
            e.Graphics.InterpolationMode = InterpolationMode.NearestNeighbor;
            e.Graphics.DrawImage(shown, 0, 0, shown.Width * _zoom, shown.Height * _zoom);
            if (_selection.IsEmpty) return;
            using (var pen = new Pen(Color.Red) { DashStyle = DashStyle.Dash })
                e.Graphics.DrawRectangle(pen, _selection.X * _zoom, _selection.Y * _zoom, _selection.Width * _zoom, _selection.Height * _zoom);
        }

        private void ImageBox_MouseEnter(object sender, EventArgs e) => Control_MouseEnter(sender, e);

        /// <summary>
        /// Clears the hint and the coordinates once the pointer leaves the picture.
        /// </summary>
        private void ImageBox_MouseLeave(object sender, EventArgs e) => HintLabel.Text = XLabel.Text = YLabel.Text = "";

        private void ModeButton_Click(object sender, EventArgs e)
        {
            _selecting = !_selecting;
            ModeLabel.Text = _selecting ? "モード: 範囲選択" : "モード: 描画";
            // Switching modes drops any selection.
            _selection = Rectangle.Empty;
            ImageBox.Invalidate();
        }

        // Zoom
        private void SetZoom(int percent)
        {
            // Clamps to the bar's range of 10 to 400, so 390 + 25 gives 400 and _zoom 4.
            ZoomScrollBar.Value = Math.Max(ZoomScrollBar.Minimum, Math.Min(ZoomScrollBar.Maximum, percent));
            _zoom = ZoomScrollBar.Value / 100f;
            ScaleLabel.Text = ZoomScrollBar.Value + "%";
            ImageBox.Invalidate();
        }

        private void ZoomInButton_Click(object sender, EventArgs e) => SetZoom(ZoomScrollBar.Value + 25);

        private void ZoomOutButton_Click(object sender, EventArgs e) => SetZoom(ZoomScrollBar.Value - 25);

        private void ZoomScrollBar_Scroll(object sender, ScrollEventArgs e) => SetZoom(e.NewValue);

        // Rotate, flip, crop, clear, reset, undo, redo
        private void RotateButton_Click(object sender, EventArgs e) => Turn(RotateFlipType.Rotate90FlipNone);

        private void FlipButton_Click(object sender, EventArgs e) => Turn(RotateFlipType.RotateNoneFlipX);

        private void Turn(RotateFlipType how)
        {
            if (!HasPicture()) return;
            // A clone: Mono's RotateFlip does not flip a bitmap that has been drawn on.
            var picture = (Bitmap)_picture.Clone();
            picture.RotateFlip(how);
            // Because the rotated bitmap is a clone, the previous one on the undo stack keeps its
            // orientation.
            Commit(picture);
        }

        private void CropButton_Click(object sender, EventArgs e)
        {
            if (!HasPicture()) return;
            // A drag can go past the picture's edge. The intersection keeps the crop inside: a
            // selection at (-20, 10) of size 100×50 on a 60×40 picture becomes (0, 10) of size
            // 60×30.
            var r = Rectangle.Intersect(_selection, new Rectangle(Point.Empty, _picture.Size));
            // A selection that is empty or lies wholly outside the picture leaves a width or
            // height of 0.
            if (r.Width < 1 || r.Height < 1)
            {
                StatusLabel.Text = "描画/範囲で範囲モードにし、切り抜く範囲をドラッグしてください";
                return;
            }
            Commit(_picture.Clone(r, PixelFormat.Format32bppArgb));
        }

        private void ClearButton_Click(object sender, EventArgs e)
        {
            // With no picture, it makes a blank white canvas the size of the picture box, so Clear
            // also starts a new mask.
            var size = _picture == null ? ImageBox.ClientSize : _picture.Size;
            var picture = new Bitmap(size.Width, size.Height);
            using (var g = Graphics.FromImage(picture)) g.Clear(Color.White);
            Commit(picture);
        }

        private void ResetButton_Click(object sender, EventArgs e)
        {
            if (_original == null)
            {
                StatusLabel.Text = "画像がありません";
                return;
            }
            // Puts the bars back to neutral, commits a copy of the loaded image as an undoable
            // step, and returns to 100%.
            ResetBars();
            Commit(new Bitmap(_original));
            SetZoom(100);
        }

        private void UndoButton_Click(object sender, EventArgs e) => Step(_undo, _redo);

        private void RedoButton_Click(object sender, EventArgs e) => Step(_redo, _undo);

        /// <summary>
        /// Serves both undo and redo, with the current picture pushed onto the opposite stack.
        /// After commits A→B→C, undo holds [A, B] with C shown; one undo shows B and leaves [C] on
        /// redo.
        /// </summary>
        private void Step(Stack<Bitmap> from, Stack<Bitmap> to)
        {
            if (from.Count == 0)
            {
                StatusLabel.Text = "これ以上戻せません";
                return;
            }
            if (_picture != null) to.Push(_picture);
            SetPicture(from.Pop());
        }

        // Clipboard
        private void CopyButton_Click(object sender, EventArgs e)
        {
            if (!HasPicture()) return;
            Clipboard.SetImage(_picture);
            StatusLabel.Text = "コピーしました";
        }

        private void PasteButton_Click(object sender, EventArgs e)
        {
            // Returns null when the clipboard holds no image.
            var image = Clipboard.GetImage();
            if (image == null)
            {
                StatusLabel.Text = "クリップボードに画像がありません";
                return;
            }
            Commit(new Bitmap(image));
        }

        // Adjustment bars: shown as a preview until Apply; Cancel drops it.
        private void BrightnessScrollBar_Scroll(object sender, ScrollEventArgs e) => Adjust((ScrollBar)sender, e);

        private void ContrastScrollBar_Scroll(object sender, ScrollEventArgs e) => Adjust((ScrollBar)sender, e);

        private void SaturationScrollBar_Scroll(object sender, ScrollEventArgs e) => Adjust((ScrollBar)sender, e);

        private void HueScrollBar_Scroll(object sender, ScrollEventArgs e) => Adjust((ScrollBar)sender, e);

        private void OpacityScrollBar_Scroll(object sender, ScrollEventArgs e) => Adjust((ScrollBar)sender, e);

        private void BlurScrollBar_Scroll(object sender, ScrollEventArgs e) => Adjust((ScrollBar)sender, e);

        /// <summary>
        /// Scroll reports the new position in e.NewValue, which is copied into Value first because
        /// Adjusted reads every bar's Value.
        /// </summary>
        private void Adjust(ScrollBar bar, ScrollEventArgs e)
        {
            bar.Value = e.NewValue;
            ValueLabel.Text = "値 " + bar.Value;
            MinLabel.Text = "最小 " + bar.Minimum;
            MaxLabel.Text = "最大 " + bar.Maximum;
            if (!HasPicture()) return;
            // The preview is always rebuilt from _picture, so moving a bar replaces the earlier
            // preview instead of adding to it.
            _preview = Adjusted(_picture);
            ImageBox.Invalidate();
        }

        /// <summary>
        /// Applies three colour passes, each clamped to 0–255, then an optional blur. The first
        /// pass does contrast, brightness and opacity, the second saturation, and the third a hue
        /// rotation.
        /// </summary>
        private Bitmap Adjusted(Bitmap source)
        {
            // Luminance weights for red, green and blue.
            const float R = 0.213f, G = 0.715f, B = 0.072f;
            // Maps bars from -100..100 to factors 0..2; a value of 50 gives 1.5.
            float c = (100 + ContrastScrollBar.Value) / 100f, s = (100 + SaturationScrollBar.Value) / 100f;
            double h = HueScrollBar.Value * Math.PI / 180;
            float cos = (float)Math.Cos(h), sin = (float)Math.Sin(h);
            // The (1 - c) / 2 offset keeps mid-grey fixed. With contrast 50, a channel of 128
            // becomes 128 × 1.5 − 0.25 × 255 = 128.25. Brightness 50 then adds 0.5 × 255.
            var result = Transform(source, new[] { c, 0, 0, 0, c, 0, 0, 0, c }, BrightnessScrollBar.Value / 100f + (1 - c) / 2, OpacityScrollBar.Value / 100f);
            // With s = 1 the matrix is the identity; with s = 0 each channel becomes the
            // luminance, which gives grey.
            result = Transform(result, new[] {
                R + (1 - R) * s, G - G * s, B - B * s,
                R - R * s, G + (1 - G) * s, B - B * s,
                R - R * s, G - G * s, B + (1 - B) * s });
            // Rotates colours around the grey axis; at 0 degrees, cos 1 and sin 0 reduce the
            // matrix to the identity.
            result = Transform(result, new[] {
                R + cos * (1 - R) - sin * R, G - cos * G - sin * G, B - cos * B + sin * (1 - B),
                R - cos * R + sin * 0.143f, G + cos * (1 - G) + sin * 0.140f, B - cos * B - sin * 0.283f,
                R - cos * R - sin * (1 - R), G - cos * G + sin * G, B + cos * (1 - B) + sin * B });
            int blur = BlurScrollBar.Value;
            if (blur == 0) return result;
            var blurred = new Bitmap(result.Width, result.Height);
            // Blurs by shrinking and stretching back. At blur 2, a 600×400 image is shrunk to
            // 200×133 and then scaled to 600×400 with bilinear smoothing; Math.Max keeps at least
            // one pixel.
            using (var small = new Bitmap(result, Math.Max(1, result.Width / (blur + 1)), Math.Max(1, result.Height / (blur + 1))))
            using (var g = Graphics.FromImage(blurred))
            {
                g.InterpolationMode = InterpolationMode.HighQualityBilinear;
                g.DrawImage(small, 0, 0, result.Width, result.Height);
            }
            return blurred;
        }

        // m: 3x3, row i gives output channel i (R, G, B) from the input channels; offset is added to each.
        // Done per pixel, as Mono's ColorMatrix wraps results below 0 instead of clamping them.
        private static Bitmap Transform(Bitmap source, float[] m, float offset = 0, float alpha = 1)
        {
            // The clone is in 32bppArgb, so each locked pixel is one ARGB int, and the source is
            // left untouched.
            var result = source.Clone(new Rectangle(0, 0, source.Width, source.Height), PixelFormat.Format32bppArgb);
            var data = result.LockBits(new Rectangle(0, 0, result.Width, result.Height), ImageLockMode.ReadWrite, PixelFormat.Format32bppArgb);
            // Stride / 4 ints per row covers every row, including any padding.
            var pixels = new int[data.Stride / 4 * data.Height];
            Marshal.Copy(data.Scan0, pixels, 0, pixels.Length);
            for (int i = 0; i < pixels.Length; i++)
            {
                var c = Color.FromArgb(pixels[i]);
                // Alpha is scaled and truncated, so at opacity 50 an alpha of 255 becomes 127. The
                // offset is multiplied by 255 before it is added to each channel.
                pixels[i] = Color.FromArgb((int)(c.A * alpha), Clamp(m[0] * c.R + m[1] * c.G + m[2] * c.B + offset * 255),
                    Clamp(m[3] * c.R + m[4] * c.G + m[5] * c.B + offset * 255), Clamp(m[6] * c.R + m[7] * c.G + m[8] * c.B + offset * 255)).ToArgb();
            }
            Marshal.Copy(pixels, 0, data.Scan0, pixels.Length);
            result.UnlockBits(data);
            return result;
        }

        /// <summary>
        /// Limits the value to 0–255 and rounds it: 300 becomes 255, -12 becomes 0, and 127.5
        /// becomes 128.
        /// </summary>
        private static int Clamp(float value) => (int)Math.Round(Math.Max(0, Math.Min(255, value)));

        private void ResetBars()
        {
            // Neutral settings are 0 for every bar except opacity, whose 100 keeps alpha
            // unchanged.
            BrightnessScrollBar.Value = ContrastScrollBar.Value = SaturationScrollBar.Value = HueScrollBar.Value = BlurScrollBar.Value = 0;
            OpacityScrollBar.Value = 100;
            _preview = null;
            ImageBox.Invalidate();
        }

        private void ApplyButton_Click(object sender, EventArgs e)
        {
            if (_preview == null)
            {
                StatusLabel.Text = "調整がありません";
                return;
            }
            // Taken before ResetBars, which clears _preview.
            var adjusted = _preview;
            ResetBars();
            Commit(adjusted);
        }

        private void CancelAdjustmentButton_Click(object sender, EventArgs e) => ResetBars();

        // Filter and size choices
        private void FilterComboBox_SelectedIndexChanged(object sender, EventArgs e)
        {
            const float R = 0.213f, G = 0.715f, B = 0.072f;
            int i = FilterComboBox.SelectedIndex;
            // Item 0 means no filter, so matrices[i - 1] serves items 1 to 4.
            if (i <= 0 || !HasPicture()) return;
            // The black-and-white row multiplies luminance by 100 and subtracts 50 × 255, so
            // luminance 100 clamps to 0 and 200 clamps to 255. The inverse row with offset 1 gives
            // 255 minus each channel.
            var matrices = new[] {
                new[] { R, G, B, R, G, B, R, G, B },
                new[] { 100 * R, 100 * G, 100 * B, 100 * R, 100 * G, 100 * B, 100 * R, 100 * G, 100 * B },
                new[] { -1f, 0, 0, 0, -1, 0, 0, 0, -1 },
                new[] { 0.393f, 0.769f, 0.189f, 0.349f, 0.686f, 0.168f, 0.272f, 0.534f, 0.131f } };
            var offsets = new[] { 0f, -50f, 1f, 0f };
            Commit(Transform(_picture, matrices[i - 1], offsets[i - 1]));
        }

        private void SizeComboBox_SelectedIndexChanged(object sender, EventArgs e)
        {
            if (SizeComboBox.SelectedIndex < 0 || !HasPicture()) return;
            // Reads the percent from the item text. At 75%, a 400×300 picture becomes 300×225, and
            // Math.Max keeps at least one pixel.
            int percent = int.Parse(SizeComboBox.SelectedItem.ToString().TrimEnd('%'));
            Commit(new Bitmap(_picture, Math.Max(1, _picture.Width * percent / 100), Math.Max(1, _picture.Height * percent / 100)));
        }

        // The images of the mask folder, picked as 003 picks them (.png and .jpg).
        private string[] MaskFiles()
        {
            // A missing folder gives an empty list, which ShowMask reports as no masks.
            if (!Directory.Exists(_maskFolder)) return new string[0];
            // The folder is read on every call, so added or deleted files are seen. Extensions are
            // compared in lower case, and the sorted paths set the order for Next and Previous.
            return Directory.GetFiles(_maskFolder).Where(f => f.ToLower().EndsWith(".png") || f.ToLower().EndsWith(".jpg")).OrderBy(f => f).ToArray();
        }

        private int MaskIndex()
        {
            // Compares exact path strings and gives -1 when nothing is open or the open file is
            // not in the list.
            return Array.IndexOf(MaskFiles(), _fileName);
        }

        private void ShowMask(int index)
        {
            var files = MaskFiles();
            if (files.Length == 0)
            {
                StatusLabel.Text = "マスク画像がありません";
                PositionLabel.Text = "";
                return;
            }
            // Wraps in both directions: with 5 files, -1 becomes 4 and 5 becomes 0.
            index = (index % files.Length + files.Length) % files.Length;
            LoadImage(files[index]);
            PositionLabel.Text = (index + 1) + "/" + files.Length;
        }

        /// <summary>
        /// When the file is not in the list, -1 + 1 selects the first mask.
        /// </summary>
        private void NextButton_Click(object sender, EventArgs e) => ShowMask(MaskIndex() + 1);

        /// <summary>
        /// When the file is not in the list, Math.Max gives 0, and 0 − 1 wraps to the last mask.
        /// </summary>
        private void PreviousButton_Click(object sender, EventArgs e) => ShowMask(Math.Max(MaskIndex(), 0) - 1);

        private void DeleteButton_Click(object sender, EventArgs e)
        {
            int index = MaskIndex();
            if (index < 0)
            {
                StatusLabel.Text = "マスクフォルダの画像を開いてください";
                return;
            }
            if (MessageBox.Show(this, Path.GetFileName(_fileName) + " を削除しますか", Text, MessageBoxButtons.YesNo) != DialogResult.Yes) return;
            File.Delete(_fileName);
            // After deletion, the same index shows the file that followed, or wraps to the first
            // one.
            ShowMask(index);
        }

        private void StartButton_Click(object sender, EventArgs e)
        {
            // Start begins at the first mask, while Play resumes from the current one.
            ShowMask(0);
            SlideshowTimer.Start();
        }

        private void StopButton_Click(object sender, EventArgs e) => SlideshowTimer.Stop();

        private void PlayButton_Click(object sender, EventArgs e) => SlideshowTimer.Start();

        /// <summary>
        /// Each tick, every 1000 ms, moves to the next mask and wraps at the end.
        /// </summary>
        private void SlideshowTimer_Tick(object sender, EventArgs e) => NextButton_Click(sender, e);

        // Save, export, import, print
        private void SaveButton_Click(object sender, EventArgs e)
        {
            if (!HasPicture()) return;
            // Created first so the dialog can open in the folder.
            Directory.CreateDirectory(_maskFolder);
            SaveImageDialog.InitialDirectory = _maskFolder;
            SaveImageDialog.Filter = "PNG|*.png";
            if (SaveImageDialog.ShowDialog(this) != DialogResult.OK) return;
            // Saved as PNG whatever extension was typed.
            _picture.Save(SaveImageDialog.FileName, ImageFormat.Png);
            // Updated so Next, Previous and Delete can find the saved file in the folder.
            _fileName = SaveImageDialog.FileName;
            FileNameLabel.Text = Path.GetFileName(_fileName);
            StatusLabel.Text = "保存しました";
        }

        private void ExportButton_Click(object sender, EventArgs e)
        {
            if (!HasPicture()) return;
            SaveImageDialog.InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.MyPictures);
            SaveImageDialog.Filter = "PNG|*.png|JPEG|*.jpg|BMP|*.bmp";
            if (SaveImageDialog.ShowDialog(this) != DialogResult.OK) return;
            // The extension picks JPEG or BMP, and anything else is saved as PNG. _fileName stays
            // as it was.
            var extension = Path.GetExtension(SaveImageDialog.FileName).ToLower();
            _picture.Save(SaveImageDialog.FileName, extension == ".jpg" ? ImageFormat.Jpeg : extension == ".bmp" ? ImageFormat.Bmp : ImageFormat.Png);
            StatusLabel.Text = "書き出しました";
        }

        private void ImportButton_Click(object sender, EventArgs e)
        {
            OpenImageDialog.InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.MyPictures);
            if (OpenImageDialog.ShowDialog(this) != DialogResult.OK) return;
            // LoadImage clears the history and sets _fileName to the source path, which the next
            // lines replace.
            if (!LoadImage(OpenImageDialog.FileName)) return;
            Directory.CreateDirectory(_maskFolder);
            // photo.jpg becomes photo.png in the mask folder and is written at once, replacing any
            // file of that name.
            _fileName = Path.Combine(_maskFolder, Path.GetFileNameWithoutExtension(_fileName) + ".png");
            _picture.Save(_fileName, ImageFormat.Png);
            FileNameLabel.Text = Path.GetFileName(_fileName);
            StatusLabel.Text = "マスクフォルダに取り込みました";
        }

        private void PrintButton_Click(object sender, EventArgs e)
        {
            if (!HasPicture()) return;
            if (PrinterSettings.InstalledPrinters.Count == 0)
            {
                StatusLabel.Text = "プリンタがありません";
                return;
            }
            var document = new PrintDocument();
            // Prints one page with the picture at the margin's top-left corner, without the
            // editor's zoom.
            document.PrintPage += (s, a) => a.Graphics.DrawImage(_picture, a.MarginBounds.Location);
            using (var dialog = new PrintDialog { Document = document })
                if (dialog.ShowDialog(this) == DialogResult.OK) document.Print();
        }

        // Help, exit, hints
        private void HelpButton_Click(object sender, EventArgs e) => MessageBox.Show(this, "左ドラッグで黒、右ドラッグで白を描きます。\n描画/範囲で範囲モードにしてドラッグし、切り抜きで切り抜きます。\n調整バーは適用で確定します。\n保存するとマスクフォルダに PNG で入り、即切抜のマスクになります。", "ヘルプ");

        private void ExitButton_Click(object sender, EventArgs e)
        {
            // Stopped first so no tick runs after the form closes.
            SlideshowTimer.Stop();
            Close();
        }

        /// <summary>
        /// Shows the control's tooltip text in the hint line; the label Click handlers below reuse
        /// this.
        /// </summary>
        private void Control_MouseEnter(object sender, EventArgs e) => HintLabel.Text = HelpToolTip.GetToolTip((Control)sender);

        private void ComboBox_DropDown(object sender, EventArgs e) => Control_MouseEnter(sender, e);

        private void ComboBox_DropDownClosed(object sender, EventArgs e) => HintLabel.Text = "";

        private void ComboBox_MouseLeave(object sender, EventArgs e) => HintLabel.Text = "";

        private void ZoomScrollBar_MouseLeave(object sender, EventArgs e) => HintLabel.Text = "";

        /// <summary>
        /// For FileNameLabel, the hint is the full path that LoadImage sets as its tooltip.
        /// </summary>
        private void FileNameLabel_Click(object sender, EventArgs e) => Control_MouseEnter(sender, e);

        private void BrightnessLabel_Click(object sender, EventArgs e) => Control_MouseEnter(sender, e);

        private void MaxLabel_Click(object sender, EventArgs e) => Control_MouseEnter(sender, e);

        private void BlurLabel_Click(object sender, EventArgs e) => Control_MouseEnter(sender, e);
    }
}
