using System;
using System.Runtime.CompilerServices;
using System.Windows.Forms;

namespace ImageEditor
{
    public partial class MaskEditorForm : System.Windows.Forms.Form
    {
        internal virtual System.Windows.Forms.PictureBox ImageBox
        {
            get
            {
                return _ImageBox;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler __ImageBox_MouseLeave = new EventHandler(ImageBox_MouseLeave);
                EventHandler __ImageBox_MouseEnter = new EventHandler(ImageBox_MouseEnter);
                EventHandler __ImageBox_DoubleClick = new EventHandler(ImageBox_DoubleClick);
                DragEventHandler __ImageBox_DragDrop = new DragEventHandler(Files_DragDrop);
                DragEventHandler __ImageBox_DragEnter = new DragEventHandler(Files_DragEnter);
                MouseEventHandler __ImageBox_MouseUp = new MouseEventHandler(ImageBox_MouseUp);
                MouseEventHandler __ImageBox_MouseMove = new MouseEventHandler(ImageBox_MouseMove);
                MouseEventHandler __ImageBox_MouseDown = new MouseEventHandler(ImageBox_MouseDown);
                PaintEventHandler __ImageBox_Paint = new PaintEventHandler(ImageBox_Paint);
                if (_ImageBox != null)
                {
                    _ImageBox.MouseLeave -= __ImageBox_MouseLeave;
                    _ImageBox.MouseEnter -= __ImageBox_MouseEnter;
                    _ImageBox.DoubleClick -= __ImageBox_DoubleClick;
                    _ImageBox.DragDrop -= __ImageBox_DragDrop;
                    _ImageBox.DragEnter -= __ImageBox_DragEnter;
                    _ImageBox.MouseUp -= __ImageBox_MouseUp;
                    _ImageBox.MouseMove -= __ImageBox_MouseMove;
                    _ImageBox.MouseDown -= __ImageBox_MouseDown;
                    _ImageBox.Paint -= __ImageBox_Paint;
                }

                _ImageBox = value;
                if (_ImageBox != null)
                {
                    _ImageBox.MouseLeave += __ImageBox_MouseLeave;
                    _ImageBox.MouseEnter += __ImageBox_MouseEnter;
                    _ImageBox.DoubleClick += __ImageBox_DoubleClick;
                    _ImageBox.DragDrop += __ImageBox_DragDrop;
                    _ImageBox.DragEnter += __ImageBox_DragEnter;
                    _ImageBox.MouseUp += __ImageBox_MouseUp;
                    _ImageBox.MouseMove += __ImageBox_MouseMove;
                    _ImageBox.MouseDown += __ImageBox_MouseDown;
                    _ImageBox.Paint += __ImageBox_Paint;
                }
            }
        }

        internal virtual System.Windows.Forms.Button OpenMaskButton
        {
            get
            {
                return _OpenMaskButton;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler __OpenMaskButton_Click = new EventHandler(OpenMaskButton_Click);
                if (_OpenMaskButton != null)
                {
                    _OpenMaskButton.Click -= __OpenMaskButton_Click;
                }

                _OpenMaskButton = value;
                if (_OpenMaskButton != null)
                {
                    _OpenMaskButton.Click += __OpenMaskButton_Click;
                }
            }
        }

        internal virtual System.Windows.Forms.Button ZoomInButton
        {
            get
            {
                return _ZoomInButton;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler __ZoomInButton_Click = new EventHandler(ZoomInButton_Click);
                if (_ZoomInButton != null)
                {
                    _ZoomInButton.Click -= __ZoomInButton_Click;
                }

                _ZoomInButton = value;
                if (_ZoomInButton != null)
                {
                    _ZoomInButton.Click += __ZoomInButton_Click;
                }
            }
        }

        internal virtual System.Windows.Forms.Button ZoomOutButton
        {
            get
            {
                return _ZoomOutButton;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler __ZoomOutButton_Click = new EventHandler(ZoomOutButton_Click);
                if (_ZoomOutButton != null)
                {
                    _ZoomOutButton.Click -= __ZoomOutButton_Click;
                }

                _ZoomOutButton = value;
                if (_ZoomOutButton != null)
                {
                    _ZoomOutButton.Click += __ZoomOutButton_Click;
                }
            }
        }

        internal virtual System.Windows.Forms.Label SaveFolderLabel
        {
            get
            {
                return _SaveFolderLabel;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _SaveFolderLabel = value;
            }
        }

        internal virtual System.Windows.Forms.Button RotateButton
        {
            get
            {
                return _RotateButton;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler __RotateButton_Click = new EventHandler(RotateButton_Click);
                if (_RotateButton != null)
                {
                    _RotateButton.Click -= __RotateButton_Click;
                }

                _RotateButton = value;
                if (_RotateButton != null)
                {
                    _RotateButton.Click += __RotateButton_Click;
                }
            }
        }

        internal virtual System.Windows.Forms.Button SaveButton
        {
            get
            {
                return _SaveButton;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                DragEventHandler __SaveButton_DragDrop = new DragEventHandler(Files_DragDrop);
                DragEventHandler __SaveButton_DragEnter = new DragEventHandler(Files_DragEnter);
                EventHandler __SaveButton_Click = new EventHandler(SaveButton_Click);
                if (_SaveButton != null)
                {
                    _SaveButton.DragDrop -= __SaveButton_DragDrop;
                    _SaveButton.DragEnter -= __SaveButton_DragEnter;
                    _SaveButton.Click -= __SaveButton_Click;
                }

                _SaveButton = value;
                if (_SaveButton != null)
                {
                    _SaveButton.DragDrop += __SaveButton_DragDrop;
                    _SaveButton.DragEnter += __SaveButton_DragEnter;
                    _SaveButton.Click += __SaveButton_Click;
                }
            }
        }

        internal virtual System.Windows.Forms.OpenFileDialog OpenImageDialog
        {
            get
            {
                return _OpenImageDialog;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _OpenImageDialog = value;
            }
        }

        internal virtual System.Windows.Forms.Button OpenButton
        {
            get
            {
                return _OpenButton;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                DragEventHandler __OpenButton_DragDrop = new DragEventHandler(OpenButton_DragDrop);
                DragEventHandler __OpenButton_DragEnter = new DragEventHandler(Files_DragEnter);
                EventHandler __OpenButton_Click = new EventHandler(OpenButton_Click);
                if (_OpenButton != null)
                {
                    _OpenButton.DragDrop -= __OpenButton_DragDrop;
                    _OpenButton.DragEnter -= __OpenButton_DragEnter;
                    _OpenButton.Click -= __OpenButton_Click;
                }

                _OpenButton = value;
                if (_OpenButton != null)
                {
                    _OpenButton.DragDrop += __OpenButton_DragDrop;
                    _OpenButton.DragEnter += __OpenButton_DragEnter;
                    _OpenButton.Click += __OpenButton_Click;
                }
            }
        }

        internal virtual System.Windows.Forms.Button ResetButton
        {
            get
            {
                return _ResetButton;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler __ResetButton_Click = new EventHandler(ResetButton_Click);
                if (_ResetButton != null)
                {
                    _ResetButton.Click -= __ResetButton_Click;
                }

                _ResetButton = value;
                if (_ResetButton != null)
                {
                    _ResetButton.Click += __ResetButton_Click;
                }
            }
        }

        internal virtual System.Windows.Forms.SaveFileDialog SaveImageDialog
        {
            get
            {
                return _SaveImageDialog;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _SaveImageDialog = value;
            }
        }

        internal virtual System.Windows.Forms.Button PrintButton
        {
            get
            {
                return _PrintButton;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler __PrintButton_Click = new EventHandler(PrintButton_Click);
                if (_PrintButton != null)
                {
                    _PrintButton.Click -= __PrintButton_Click;
                }

                _PrintButton = value;
                if (_PrintButton != null)
                {
                    _PrintButton.Click += __PrintButton_Click;
                }
            }
        }

        internal virtual System.Windows.Forms.ComboBox FilterComboBox
        {
            get
            {
                return _FilterComboBox;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler __FilterComboBox_MouseLeave = new EventHandler(ComboBox_MouseLeave);
                EventHandler __FilterComboBox_DropDownClosed = new EventHandler(ComboBox_DropDownClosed);
                EventHandler __FilterComboBox_DropDown = new EventHandler(ComboBox_DropDown);
                EventHandler __FilterComboBox_SelectedIndexChanged = new EventHandler(FilterComboBox_SelectedIndexChanged);
                if (_FilterComboBox != null)
                {
                    _FilterComboBox.MouseLeave -= __FilterComboBox_MouseLeave;
                    _FilterComboBox.DropDownClosed -= __FilterComboBox_DropDownClosed;
                    _FilterComboBox.DropDown -= __FilterComboBox_DropDown;
                    _FilterComboBox.SelectedIndexChanged -= __FilterComboBox_SelectedIndexChanged;
                }

                _FilterComboBox = value;
                if (_FilterComboBox != null)
                {
                    _FilterComboBox.MouseLeave += __FilterComboBox_MouseLeave;
                    _FilterComboBox.DropDownClosed += __FilterComboBox_DropDownClosed;
                    _FilterComboBox.DropDown += __FilterComboBox_DropDown;
                    _FilterComboBox.SelectedIndexChanged += __FilterComboBox_SelectedIndexChanged;
                }
            }
        }

        internal virtual System.Windows.Forms.ComboBox SizeComboBox
        {
            get
            {
                return _SizeComboBox;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler __SizeComboBox_SelectedIndexChanged = new EventHandler(SizeComboBox_SelectedIndexChanged);
                EventHandler __SizeComboBox_MouseLeave = new EventHandler(ComboBox_MouseLeave);
                EventHandler __SizeComboBox_DropDownClosed = new EventHandler(ComboBox_DropDownClosed);
                EventHandler __SizeComboBox_DropDown = new EventHandler(ComboBox_DropDown);
                if (_SizeComboBox != null)
                {
                    _SizeComboBox.SelectedIndexChanged -= __SizeComboBox_SelectedIndexChanged;
                    _SizeComboBox.MouseLeave -= __SizeComboBox_MouseLeave;
                    _SizeComboBox.DropDownClosed -= __SizeComboBox_DropDownClosed;
                    _SizeComboBox.DropDown -= __SizeComboBox_DropDown;
                }

                _SizeComboBox = value;
                if (_SizeComboBox != null)
                {
                    _SizeComboBox.SelectedIndexChanged += __SizeComboBox_SelectedIndexChanged;
                    _SizeComboBox.MouseLeave += __SizeComboBox_MouseLeave;
                    _SizeComboBox.DropDownClosed += __SizeComboBox_DropDownClosed;
                    _SizeComboBox.DropDown += __SizeComboBox_DropDown;
                }
            }
        }

        internal virtual System.Windows.Forms.Label StatusLabel
        {
            get
            {
                return _StatusLabel;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _StatusLabel = value;
            }
        }

        internal virtual System.Windows.Forms.Button NextButton
        {
            get
            {
                return _NextButton;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler __NextButton_Click = new EventHandler(NextButton_Click);
                if (_NextButton != null)
                {
                    _NextButton.Click -= __NextButton_Click;
                }

                _NextButton = value;
                if (_NextButton != null)
                {
                    _NextButton.Click += __NextButton_Click;
                }
            }
        }

        internal virtual System.Windows.Forms.Button PreviousButton
        {
            get
            {
                return _PreviousButton;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler __PreviousButton_Click = new EventHandler(PreviousButton_Click);
                if (_PreviousButton != null)
                {
                    _PreviousButton.Click -= __PreviousButton_Click;
                }

                _PreviousButton = value;
                if (_PreviousButton != null)
                {
                    _PreviousButton.Click += __PreviousButton_Click;
                }
            }
        }

        internal virtual System.Windows.Forms.Button DeleteButton
        {
            get
            {
                return _DeleteButton;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler __DeleteButton_Click = new EventHandler(DeleteButton_Click);
                if (_DeleteButton != null)
                {
                    _DeleteButton.Click -= __DeleteButton_Click;
                }

                _DeleteButton = value;
                if (_DeleteButton != null)
                {
                    _DeleteButton.Click += __DeleteButton_Click;
                }
            }
        }

        internal virtual System.Windows.Forms.Label HintLabel
        {
            get
            {
                return _HintLabel;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler __HintLabel_MouseEnter = new EventHandler(Control_MouseEnter);
                if (_HintLabel != null)
                {
                    _HintLabel.MouseEnter -= __HintLabel_MouseEnter;
                }

                _HintLabel = value;
                if (_HintLabel != null)
                {
                    _HintLabel.MouseEnter += __HintLabel_MouseEnter;
                }
            }
        }

        internal virtual System.Windows.Forms.Label TitleLabel
        {
            get
            {
                return _TitleLabel;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler __TitleLabel_MouseEnter = new EventHandler(Control_MouseEnter);
                if (_TitleLabel != null)
                {
                    _TitleLabel.MouseEnter -= __TitleLabel_MouseEnter;
                }

                _TitleLabel = value;
                if (_TitleLabel != null)
                {
                    _TitleLabel.MouseEnter += __TitleLabel_MouseEnter;
                }
            }
        }

        internal virtual System.Windows.Forms.Label FilterLabel
        {
            get
            {
                return _FilterLabel;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _FilterLabel = value;
            }
        }

        internal virtual System.Windows.Forms.ToolTip HelpToolTip
        {
            get
            {
                return _HelpToolTip;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _HelpToolTip = value;
            }
        }

        internal virtual System.Windows.Forms.HScrollBar ZoomScrollBar
        {
            get
            {
                return _ZoomScrollBar;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler __ZoomScrollBar_MouseEnter = new EventHandler(Control_MouseEnter);
                EventHandler __ZoomScrollBar_MouseLeave = new EventHandler(ZoomScrollBar_MouseLeave);
                ScrollEventHandler __ZoomScrollBar_Scroll = new ScrollEventHandler(ZoomScrollBar_Scroll);
                if (_ZoomScrollBar != null)
                {
                    _ZoomScrollBar.MouseEnter -= __ZoomScrollBar_MouseEnter;
                    _ZoomScrollBar.MouseLeave -= __ZoomScrollBar_MouseLeave;
                    _ZoomScrollBar.Scroll -= __ZoomScrollBar_Scroll;
                }

                _ZoomScrollBar = value;
                if (_ZoomScrollBar != null)
                {
                    _ZoomScrollBar.MouseEnter += __ZoomScrollBar_MouseEnter;
                    _ZoomScrollBar.MouseLeave += __ZoomScrollBar_MouseLeave;
                    _ZoomScrollBar.Scroll += __ZoomScrollBar_Scroll;
                }
            }
        }

        internal virtual System.Windows.Forms.Button ModeButton
        {
            get
            {
                return _ModeButton;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler __ModeButton_Click = new EventHandler(ModeButton_Click);
                if (_ModeButton != null)
                {
                    _ModeButton.Click -= __ModeButton_Click;
                }

                _ModeButton = value;
                if (_ModeButton != null)
                {
                    _ModeButton.Click += __ModeButton_Click;
                }
            }
        }

        internal virtual System.Windows.Forms.Button CopyButton
        {
            get
            {
                return _CopyButton;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler __CopyButton_Click = new EventHandler(CopyButton_Click);
                if (_CopyButton != null)
                {
                    _CopyButton.Click -= __CopyButton_Click;
                }

                _CopyButton = value;
                if (_CopyButton != null)
                {
                    _CopyButton.Click += __CopyButton_Click;
                }
            }
        }

        internal virtual System.Windows.Forms.Button PasteButton
        {
            get
            {
                return _PasteButton;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler __PasteButton_Click = new EventHandler(PasteButton_Click);
                if (_PasteButton != null)
                {
                    _PasteButton.Click -= __PasteButton_Click;
                }

                _PasteButton = value;
                if (_PasteButton != null)
                {
                    _PasteButton.Click += __PasteButton_Click;
                }
            }
        }

        internal virtual System.Windows.Forms.Button CropButton
        {
            get
            {
                return _CropButton;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler __CropButton_Click = new EventHandler(CropButton_Click);
                if (_CropButton != null)
                {
                    _CropButton.Click -= __CropButton_Click;
                }

                _CropButton = value;
                if (_CropButton != null)
                {
                    _CropButton.Click += __CropButton_Click;
                }
            }
        }

        internal virtual System.Windows.Forms.Label PreviewLabel
        {
            get
            {
                return _PreviewLabel;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler __PreviewLabel_MouseEnter = new EventHandler(Control_MouseEnter);
                if (_PreviewLabel != null)
                {
                    _PreviewLabel.MouseEnter -= __PreviewLabel_MouseEnter;
                }

                _PreviewLabel = value;
                if (_PreviewLabel != null)
                {
                    _PreviewLabel.MouseEnter += __PreviewLabel_MouseEnter;
                }
            }
        }

        internal virtual System.Windows.Forms.Button FlipButton
        {
            get
            {
                return _FlipButton;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler __FlipButton_Click = new EventHandler(FlipButton_Click);
                if (_FlipButton != null)
                {
                    _FlipButton.Click -= __FlipButton_Click;
                }

                _FlipButton = value;
                if (_FlipButton != null)
                {
                    _FlipButton.Click += __FlipButton_Click;
                }
            }
        }

        internal virtual System.Windows.Forms.Button ApplyButton
        {
            get
            {
                return _ApplyButton;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler __ApplyButton_Click = new EventHandler(ApplyButton_Click);
                if (_ApplyButton != null)
                {
                    _ApplyButton.Click -= __ApplyButton_Click;
                }

                _ApplyButton = value;
                if (_ApplyButton != null)
                {
                    _ApplyButton.Click += __ApplyButton_Click;
                }
            }
        }

        internal virtual System.Windows.Forms.Label SizeLabel
        {
            get
            {
                return _SizeLabel;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _SizeLabel = value;
            }
        }

        internal virtual System.Windows.Forms.Timer SlideshowTimer
        {
            get
            {
                return _SlideshowTimer;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler __SlideshowTimer_Tick = new EventHandler(SlideshowTimer_Tick);
                if (_SlideshowTimer != null)
                {
                    _SlideshowTimer.Tick -= __SlideshowTimer_Tick;
                }

                _SlideshowTimer = value;
                if (_SlideshowTimer != null)
                {
                    _SlideshowTimer.Tick += __SlideshowTimer_Tick;
                }
            }
        }

        internal virtual System.Windows.Forms.Label WidthLabel
        {
            get
            {
                return _WidthLabel;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _WidthLabel = value;
            }
        }

        internal virtual System.Windows.Forms.Button UndoButton
        {
            get
            {
                return _UndoButton;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler __UndoButton_Click = new EventHandler(UndoButton_Click);
                if (_UndoButton != null)
                {
                    _UndoButton.Click -= __UndoButton_Click;
                }

                _UndoButton = value;
                if (_UndoButton != null)
                {
                    _UndoButton.Click += __UndoButton_Click;
                }
            }
        }

        internal virtual System.Windows.Forms.Button RedoButton
        {
            get
            {
                return _RedoButton;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler __RedoButton_Click = new EventHandler(RedoButton_Click);
                if (_RedoButton != null)
                {
                    _RedoButton.Click -= __RedoButton_Click;
                }

                _RedoButton = value;
                if (_RedoButton != null)
                {
                    _RedoButton.Click += __RedoButton_Click;
                }
            }
        }

        internal virtual System.Windows.Forms.Label FileNameLabel
        {
            get
            {
                return _FileNameLabel;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler __FileNameLabel_Click = new EventHandler(FileNameLabel_Click);
                if (_FileNameLabel != null)
                {
                    _FileNameLabel.Click -= __FileNameLabel_Click;
                }

                _FileNameLabel = value;
                if (_FileNameLabel != null)
                {
                    _FileNameLabel.Click += __FileNameLabel_Click;
                }
            }
        }

        internal virtual System.Windows.Forms.Label HeightLabel
        {
            get
            {
                return _HeightLabel;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _HeightLabel = value;
            }
        }

        internal virtual System.Windows.Forms.Button ClearButton
        {
            get
            {
                return _ClearButton;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler __ClearButton_Click = new EventHandler(ClearButton_Click);
                if (_ClearButton != null)
                {
                    _ClearButton.Click -= __ClearButton_Click;
                }

                _ClearButton = value;
                if (_ClearButton != null)
                {
                    _ClearButton.Click += __ClearButton_Click;
                }
            }
        }

        internal virtual System.Windows.Forms.Button ExportButton
        {
            get
            {
                return _ExportButton;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler __ExportButton_Click = new EventHandler(ExportButton_Click);
                if (_ExportButton != null)
                {
                    _ExportButton.Click -= __ExportButton_Click;
                }

                _ExportButton = value;
                if (_ExportButton != null)
                {
                    _ExportButton.Click += __ExportButton_Click;
                }
            }
        }

        internal virtual System.Windows.Forms.Button ImportButton
        {
            get
            {
                return _ImportButton;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler __ImportButton_Click = new EventHandler(ImportButton_Click);
                if (_ImportButton != null)
                {
                    _ImportButton.Click -= __ImportButton_Click;
                }

                _ImportButton = value;
                if (_ImportButton != null)
                {
                    _ImportButton.Click += __ImportButton_Click;
                }
            }
        }

        internal virtual System.Windows.Forms.Button CancelAdjustmentButton
        {
            get
            {
                return _CancelAdjustmentButton;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler __CancelAdjustmentButton_Click = new EventHandler(CancelAdjustmentButton_Click);
                if (_CancelAdjustmentButton != null)
                {
                    _CancelAdjustmentButton.Click -= __CancelAdjustmentButton_Click;
                }

                _CancelAdjustmentButton = value;
                if (_CancelAdjustmentButton != null)
                {
                    _CancelAdjustmentButton.Click += __CancelAdjustmentButton_Click;
                }
            }
        }

        internal virtual System.Windows.Forms.TabControl MainTabs
        {
            get
            {
                return _MainTabs;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler __MainTabs_MouseEnter = new EventHandler(Control_MouseEnter);
                EventHandler __MainTabs_MouseEnterAgain = new EventHandler(Control_MouseEnter);
                if (_MainTabs != null)
                {
                    _MainTabs.MouseEnter -= __MainTabs_MouseEnter;
                    _MainTabs.MouseEnter -= __MainTabs_MouseEnterAgain;
                }

                _MainTabs = value;
                if (_MainTabs != null)
                {
                    _MainTabs.MouseEnter += __MainTabs_MouseEnter;
                    _MainTabs.MouseEnter += __MainTabs_MouseEnterAgain;
                }
            }
        }

        internal virtual System.Windows.Forms.TabPage BrightnessTab
        {
            get
            {
                return _BrightnessTab;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler __BrightnessTab_MouseEnter = new EventHandler(Control_MouseEnter);
                EventHandler __BrightnessTab_MouseEnterAgain = new EventHandler(Control_MouseEnter);
                if (_BrightnessTab != null)
                {
                    _BrightnessTab.MouseEnter -= __BrightnessTab_MouseEnter;
                    _BrightnessTab.MouseEnter -= __BrightnessTab_MouseEnterAgain;
                }

                _BrightnessTab = value;
                if (_BrightnessTab != null)
                {
                    _BrightnessTab.MouseEnter += __BrightnessTab_MouseEnter;
                    _BrightnessTab.MouseEnter += __BrightnessTab_MouseEnterAgain;
                }
            }
        }

        internal virtual System.Windows.Forms.TabPage ColorTab
        {
            get
            {
                return _ColorTab;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler __ColorTab_MouseEnter = new EventHandler(Control_MouseEnter);
                if (_ColorTab != null)
                {
                    _ColorTab.MouseEnter -= __ColorTab_MouseEnter;
                }

                _ColorTab = value;
                if (_ColorTab != null)
                {
                    _ColorTab.MouseEnter += __ColorTab_MouseEnter;
                }
            }
        }

        internal virtual System.Windows.Forms.TabPage OpacityTab
        {
            get
            {
                return _OpacityTab;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler __OpacityTab_MouseEnter = new EventHandler(Control_MouseEnter);
                if (_OpacityTab != null)
                {
                    _OpacityTab.MouseEnter -= __OpacityTab_MouseEnter;
                }

                _OpacityTab = value;
                if (_OpacityTab != null)
                {
                    _OpacityTab.MouseEnter += __OpacityTab_MouseEnter;
                }
            }
        }

        internal virtual System.Windows.Forms.Button StartButton
        {
            get
            {
                return _StartButton;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler __StartButton_Click = new EventHandler(StartButton_Click);
                if (_StartButton != null)
                {
                    _StartButton.Click -= __StartButton_Click;
                }

                _StartButton = value;
                if (_StartButton != null)
                {
                    _StartButton.Click += __StartButton_Click;
                }
            }
        }

        internal virtual System.Windows.Forms.Button StopButton
        {
            get
            {
                return _StopButton;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler __StopButton_Click = new EventHandler(StopButton_Click);
                if (_StopButton != null)
                {
                    _StopButton.Click -= __StopButton_Click;
                }

                _StopButton = value;
                if (_StopButton != null)
                {
                    _StopButton.Click += __StopButton_Click;
                }
            }
        }

        internal virtual System.Windows.Forms.Button PlayButton
        {
            get
            {
                return _PlayButton;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler __PlayButton_Click = new EventHandler(PlayButton_Click);
                if (_PlayButton != null)
                {
                    _PlayButton.Click -= __PlayButton_Click;
                }

                _PlayButton = value;
                if (_PlayButton != null)
                {
                    _PlayButton.Click += __PlayButton_Click;
                }
            }
        }

        internal virtual System.Windows.Forms.Label PositionLabel
        {
            get
            {
                return _PositionLabel;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _PositionLabel = value;
            }
        }

        internal virtual System.Windows.Forms.Button HelpButton
        {
            get
            {
                return _HelpButton;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler __HelpButton_Click = new EventHandler(HelpButton_Click);
                if (_HelpButton != null)
                {
                    _HelpButton.Click -= __HelpButton_Click;
                }

                _HelpButton = value;
                if (_HelpButton != null)
                {
                    _HelpButton.Click += __HelpButton_Click;
                }
            }
        }

        internal virtual System.Windows.Forms.Button ExitButton
        {
            get
            {
                return _ExitButton;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler __ExitButton_Click = new EventHandler(ExitButton_Click);
                if (_ExitButton != null)
                {
                    _ExitButton.Click -= __ExitButton_Click;
                }

                _ExitButton = value;
                if (_ExitButton != null)
                {
                    _ExitButton.Click += __ExitButton_Click;
                }
            }
        }

        internal virtual System.Windows.Forms.Label XLabel
        {
            get
            {
                return _XLabel;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _XLabel = value;
            }
        }

        internal virtual System.Windows.Forms.Label YLabel
        {
            get
            {
                return _YLabel;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _YLabel = value;
            }
        }

        internal virtual System.Windows.Forms.TabPage BlurTab
        {
            get
            {
                return _BlurTab;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler __BlurTab_MouseEnter = new EventHandler(Control_MouseEnter);
                if (_BlurTab != null)
                {
                    _BlurTab.MouseEnter -= __BlurTab_MouseEnter;
                }

                _BlurTab = value;
                if (_BlurTab != null)
                {
                    _BlurTab.MouseEnter += __BlurTab_MouseEnter;
                }
            }
        }

        internal virtual System.Windows.Forms.HScrollBar BrightnessScrollBar
        {
            get
            {
                return _BrightnessScrollBar;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                ScrollEventHandler __BrightnessScrollBar_Scroll = new ScrollEventHandler(BrightnessScrollBar_Scroll);
                if (_BrightnessScrollBar != null)
                {
                    _BrightnessScrollBar.Scroll -= __BrightnessScrollBar_Scroll;
                }

                _BrightnessScrollBar = value;
                if (_BrightnessScrollBar != null)
                {
                    _BrightnessScrollBar.Scroll += __BrightnessScrollBar_Scroll;
                }
            }
        }

        internal virtual System.Windows.Forms.HScrollBar ContrastScrollBar
        {
            get
            {
                return _ContrastScrollBar;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                ScrollEventHandler __ContrastScrollBar_Scroll = new ScrollEventHandler(ContrastScrollBar_Scroll);
                if (_ContrastScrollBar != null)
                {
                    _ContrastScrollBar.Scroll -= __ContrastScrollBar_Scroll;
                }

                _ContrastScrollBar = value;
                if (_ContrastScrollBar != null)
                {
                    _ContrastScrollBar.Scroll += __ContrastScrollBar_Scroll;
                }
            }
        }

        internal virtual System.Windows.Forms.HScrollBar SaturationScrollBar
        {
            get
            {
                return _SaturationScrollBar;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                ScrollEventHandler __SaturationScrollBar_Scroll = new ScrollEventHandler(SaturationScrollBar_Scroll);
                if (_SaturationScrollBar != null)
                {
                    _SaturationScrollBar.Scroll -= __SaturationScrollBar_Scroll;
                }

                _SaturationScrollBar = value;
                if (_SaturationScrollBar != null)
                {
                    _SaturationScrollBar.Scroll += __SaturationScrollBar_Scroll;
                }
            }
        }

        internal virtual System.Windows.Forms.Label ScaleLabel
        {
            get
            {
                return _ScaleLabel;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _ScaleLabel = value;
            }
        }

        internal virtual System.Windows.Forms.Label ValueLabel
        {
            get
            {
                return _ValueLabel;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _ValueLabel = value;
            }
        }

        internal virtual System.Windows.Forms.Label MinLabel
        {
            get
            {
                return _MinLabel;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _MinLabel = value;
            }
        }

        internal virtual System.Windows.Forms.Label MaxLabel
        {
            get
            {
                return _MaxLabel;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler __MaxLabel_Click = new EventHandler(MaxLabel_Click);
                if (_MaxLabel != null)
                {
                    _MaxLabel.Click -= __MaxLabel_Click;
                }

                _MaxLabel = value;
                if (_MaxLabel != null)
                {
                    _MaxLabel.Click += __MaxLabel_Click;
                }
            }
        }

        internal virtual System.Windows.Forms.Label BrightnessLabel
        {
            get
            {
                return _BrightnessLabel;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler __BrightnessLabel_Click = new EventHandler(BrightnessLabel_Click);
                if (_BrightnessLabel != null)
                {
                    _BrightnessLabel.Click -= __BrightnessLabel_Click;
                }

                _BrightnessLabel = value;
                if (_BrightnessLabel != null)
                {
                    _BrightnessLabel.Click += __BrightnessLabel_Click;
                }
            }
        }

        internal virtual System.Windows.Forms.Label ContrastLabel
        {
            get
            {
                return _ContrastLabel;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _ContrastLabel = value;
            }
        }

        internal virtual System.Windows.Forms.Label SaturationLabel
        {
            get
            {
                return _SaturationLabel;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _SaturationLabel = value;
            }
        }

        internal virtual System.Windows.Forms.HScrollBar HueScrollBar
        {
            get
            {
                return _HueScrollBar;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                ScrollEventHandler __HueScrollBar_Scroll = new ScrollEventHandler(HueScrollBar_Scroll);
                if (_HueScrollBar != null)
                {
                    _HueScrollBar.Scroll -= __HueScrollBar_Scroll;
                }

                _HueScrollBar = value;
                if (_HueScrollBar != null)
                {
                    _HueScrollBar.Scroll += __HueScrollBar_Scroll;
                }
            }
        }

        internal virtual System.Windows.Forms.HScrollBar OpacityScrollBar
        {
            get
            {
                return _OpacityScrollBar;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                ScrollEventHandler __OpacityScrollBar_Scroll = new ScrollEventHandler(OpacityScrollBar_Scroll);
                if (_OpacityScrollBar != null)
                {
                    _OpacityScrollBar.Scroll -= __OpacityScrollBar_Scroll;
                }

                _OpacityScrollBar = value;
                if (_OpacityScrollBar != null)
                {
                    _OpacityScrollBar.Scroll += __OpacityScrollBar_Scroll;
                }
            }
        }

        internal virtual System.Windows.Forms.Label OpacityLabel
        {
            get
            {
                return _OpacityLabel;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _OpacityLabel = value;
            }
        }

        internal virtual System.Windows.Forms.HScrollBar BlurScrollBar
        {
            get
            {
                return _BlurScrollBar;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                ScrollEventHandler __BlurScrollBar_Scroll = new ScrollEventHandler(BlurScrollBar_Scroll);
                if (_BlurScrollBar != null)
                {
                    _BlurScrollBar.Scroll -= __BlurScrollBar_Scroll;
                }

                _BlurScrollBar = value;
                if (_BlurScrollBar != null)
                {
                    _BlurScrollBar.Scroll += __BlurScrollBar_Scroll;
                }
            }
        }

        internal virtual System.Windows.Forms.Label BlurLabel
        {
            get
            {
                return _BlurLabel;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler __BlurLabel_Click = new EventHandler(BlurLabel_Click);
                if (_BlurLabel != null)
                {
                    _BlurLabel.Click -= __BlurLabel_Click;
                }

                _BlurLabel = value;
                if (_BlurLabel != null)
                {
                    _BlurLabel.Click += __BlurLabel_Click;
                }
            }
        }

        internal virtual System.Windows.Forms.Label ModeLabel
        {
            get
            {
                return _ModeLabel;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _ModeLabel = value;
            }
        }

        internal virtual System.Windows.Forms.Label HueLabel
        {
            get
            {
                return _HueLabel;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _HueLabel = value;
            }
        }
    }
}
