Namespace ImageEditor
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MainForm
    Inherits System.Windows.Forms.Form

    'Windows フォーム デザイナで必要です。
    Private _components As System.ComponentModel.IContainer

    Private Sub InitializeComponent()
        Me._components = New System.ComponentModel.Container
        Me.HelpToolTip = New ToolTip(Me._components)
        Me.AnimationTimer = New System.Windows.Forms.Timer(Me._components)
        Me.RefreshTimer = New System.Windows.Forms.Timer(Me._components)
        Me.TouchProbeWorker = New System.ComponentModel.BackgroundWorker
        Me.FontChooser = New FontDialog
        Me.OpenImageDialog = New OpenFileDialog
        Me.SaveImageDialog = New SaveFileDialog
        Me.LoadImageDialog = New OpenFileDialog
        Me.FileDialog = New OpenFileDialog
        Me.FileDialog.Filter = "マスク画像|*.png;*.jpg"

        Me.MainImageBox = New PictureBox
        Me.PreviewImageBox = New PictureBox
        Me.HoverPictureBox = New PictureBox
        Me.PreviewPicture = New PictureBox
        Me.LogoImage = New PictureBox
        Me.ThumbnailBox1 = New PictureBox
        Me.ThumbnailBox2 = New PictureBox
        Me.ThumbnailBox3 = New PictureBox
        Me.ThumbnailBox4 = New PictureBox
        Me.ThumbnailBox5 = New PictureBox
        Me.ThumbnailBox6 = New PictureBox
        Me.ThumbnailBox7 = New PictureBox
        Me.ThumbnailBox8 = New PictureBox
        Me.ThumbnailBox9 = New PictureBox
        Me.ThumbnailBox10 = New PictureBox
        Me.ThumbnailBox11 = New PictureBox
        Me.ThumbnailBox12 = New PictureBox
        Me.ThumbnailBox13 = New PictureBox
        Me.ThumbnailBox14 = New PictureBox
        Me.ThumbnailBox15 = New PictureBox
        Me.ThumbnailBox16 = New PictureBox
        Me.ThumbnailBox17 = New PictureBox
        Me.ThumbnailBox18 = New PictureBox
        Me.ThumbnailBox19 = New PictureBox
        Me.ThumbnailBox20 = New PictureBox
        Me.ThumbnailBox21 = New PictureBox
        Me.ThumbnailBox22 = New PictureBox
        Me.ThumbnailBox23 = New PictureBox
        Me.ThumbnailBox24 = New PictureBox
        Me.ThumbnailBox25 = New PictureBox
        Me.ThumbnailBox26 = New PictureBox
        Me.ThumbnailBox27 = New PictureBox
        Me.ThumbnailBox28 = New PictureBox
        Me.SwatchPictureOne = New PictureBox
        Me.SwatchPictureTwo = New PictureBox
        Me.SwatchPictureThree = New PictureBox
        Me.SwatchPictureFour = New PictureBox
        Me.SwatchPictureFive = New PictureBox
        Me.SwatchPictureSix = New PictureBox
        Me.SwatchPictureSeven = New PictureBox
        Me.SwatchPictureEight = New PictureBox
        Me.SwatchPictureNine = New PictureBox
        Me.SwatchPictureTen = New PictureBox
        Me.SwatchPictureEleven = New PictureBox
        Me.ThumbnailPicture = New PictureBox
        Me.EmblemPicture = New PictureBox
        Me.FramePicture = New PictureBox
        Me.CoverPicture = New PictureBox
        Me.BadgePicture = New PictureBox
        Me.AvatarPicture = New PictureBox
        Me.LogoPicture = New PictureBox
        Me.BannerPicture = New PictureBox
        Me.IconPicture = New PictureBox
        Me.ThumbnailOne = New PictureBox
        Me.ThumbnailTwo = New PictureBox
        Me.ThumbnailThree = New PictureBox
        Me.ThumbnailFour = New PictureBox
        Me.ThumbnailFive = New PictureBox
        Me.ThumbnailSix = New PictureBox

        Me.InfoLabel = New Label
        Me.TitleLabel = New Label
        Me.TitleLabel2 = New Label
        Me.SubtitleLabel = New Label
        Me.CaptionLabel = New Label
        Me.DetailLabel = New Label
        Me.StatusLabel = New Label
        Me.ValueLabel = New Label
        Me.CaptionLabel2 = New Label
        Me.HintLabel = New Label
        Me.NoteLabel = New Label
        Me.StatusLabel2 = New Label
        Me.DetailLabel2 = New Label
        Me.DescriptionLabel = New Label
        Me.FooterLabel = New Label
        Me.MessageLabel = New Label
        Me.WarningLabel = New Label
        Me.InfoLabel2 = New Label
        Me.ErrorLabel = New Label
        Me.CountLabel = New Label
        Me.TotalLabel = New Label
        Me.ScoreLabel = New Label
        Me.TitleLabel3 = New Label
        Me.StatusLabel3 = New Label
        Me.SearchLabel = New Label
        Me.FooterLabel2 = New Label
        Me.HintLabel2 = New Label
        Me.ValueLabel2 = New Label
        Me.UnitLabel = New Label
        Me.NoteLabel2 = New Label

        Me.DropButton = New Button
        Me.ApplyButton = New Button
        Me.SelectButton = New Button
        Me.CancelButton = New Button
        Me.ResetButton = New Button
        Me.ExportButton = New Button
        Me.ClearButton = New Button
        Me.ApplyButton2 = New Button
        Me.CancelButton2 = New Button
        Me.SaveButton = New Button
        Me.ResetButton2 = New Button
        Me.HelpButton = New Button
        Me.OkButton = New Button
        Me.BrowseButton = New Button
        Me.ExportButton2 = New Button
        Me.ImportButton = New Button
        Me.RefreshButton = New Button
        Me.CloseButton = New Button
        Me.UndoButton = New Button
        Me.RedoButton = New Button
        Me.DeleteButton = New Button
        Me.SubmitButton = New Button
        Me.ApplyButton3 = New Button
        Me.CancelButton3 = New Button
        Me.ResetButton3 = New Button
        Me.CloseButton2 = New Button
        Me.BrowseButton2 = New Button
        Me.RefreshButton2 = New Button
        Me.DeleteButton2 = New Button
        Me.ExportButton3 = New Button
        Me.ImportButton2 = New Button
        Me.HelpButton2 = New Button
        Me.LauncherSettingsButton = New Button

        Me.EnableCheckBox = New CheckBox
        Me.GrayscaleCheckBox = New CheckBox
        Me.EnableCheckBox2 = New CheckBox
        Me.ShowHintCheckBox = New CheckBox
        Me.ShowGridCheckBox = New CheckBox
        Me.LockCheckBox = New CheckBox
        Me.AutoSaveCheckBox = New CheckBox
        Me.ConfirmCheckBox = New CheckBox
        Me.NotifyCheckBox = New CheckBox
        Me.ReminderCheckBox = New CheckBox
        Me.ArchiveCheckBox = New CheckBox
        Me.AutoSaveCheckBox2 = New CheckBox
        Me.WordWrapCheckBox = New CheckBox
        Me.LineNumbersCheckBox = New CheckBox
        Me.SpellCheckBox = New CheckBox
        Me.ShowHiddenCheckBox = New CheckBox
        Me.ConfirmCheckBox2 = New CheckBox
        Me.ReadOnlyCheckBox = New CheckBox
        Me.MuteCheckBox = New CheckBox
        Me.EnableCheckBox3 = New CheckBox
        Me.TouchPanelCheckBox = New CheckBox

        Me.ModeOneRadio = New RadioButton
        Me.ModeTwoRadio = New RadioButton
        Me.PrimaryRadio = New RadioButton
        Me.SecondaryRadio = New RadioButton
        Me.TertiaryRadio = New RadioButton
        Me.QuaternaryRadio = New RadioButton
        Me.ModeRadioButton = New RadioButton

        Me.FilterTextBox = New TextBox
        Me.SearchTextBox = New TextBox
        Me.ZoomScrollBar = New HScrollBar
        Me.VolumeScrollBar = New HScrollBar
        Me.OpacityScrollBar = New HScrollBar
        Me.ScrollPanel = New Panel
        Me.ContentPanel = New Panel
        Me.ContentPanel2 = New Panel
        Me.ButtonPanel = New Panel
        Me.SettingsTabs = New TabControl
        Me.GeneralTab = New TabPage
        Me.AdvancedTab = New TabPage
        Me.ThemeTab = New TabPage

        Me.TreeContextMenu = New ContextMenuStrip
        Me.ListContextMenu = New ContextMenuStrip
        Me.EditContextMenu = New ContextMenuStrip
        Me.ToolsContextMenu = New ContextMenuStrip
        Me.FileMenuItem = New ToolStripMenuItem
        Me.EditMenuItem = New ToolStripMenuItem
        Me.ViewMenuItem = New ToolStripMenuItem
        Me.PreviewMenuItem = New ToolStripMenuItem
        Me.GridMenuItem = New ToolStripMenuItem
        Me.SortMenuItem = New ToolStripMenuItem
        Me.OpenMenuItem = New ToolStripMenuItem
        Me.SaveMenuItem = New ToolStripMenuItem
        Me.ExitMenuItem = New ToolStripMenuItem
        Me.ZoomMenuItem = New ToolStripMenuItem
        Me.StatusBarMenuItem = New ToolStripMenuItem
        Me.ToolBarMenuItem = New ToolStripMenuItem
        Me.SideBarMenuItem = New ToolStripMenuItem
        Me.ClearMenuItem = New ToolStripMenuItem
        Me.CopyMenuItem = New ToolStripMenuItem
        Me.PasteMenuItem = New ToolStripMenuItem
        Me.ShowRulerMenuItem = New ToolStripMenuItem
        Me.ShowToolbarMenuItem = New ToolStripMenuItem
        Me.HelpMenuItem = New ToolStripMenuItem
        Me.UndoMenuItem = New ToolStripMenuItem
        Me.RedoMenuItem = New ToolStripMenuItem
        Me.PrintMenuItem = New ToolStripMenuItem
        Me.ReloadMenuItem = New ToolStripMenuItem
        Me.SelectAllMenuItem = New ToolStripMenuItem
        Me.FindMenuItem = New ToolStripMenuItem
        Me.ReplaceMenuItem = New ToolStripMenuItem
        Me.GoToMenuItem = New ToolStripMenuItem

        ' Start-up reads these sizes before the first ApplyScaledLayout: the thumbnails are drawn at
        ' ThumbnailBox1's size, and the preview base (_baseWidth) is PreviewPicture's.
        Me.ClientSize = New Size(1008, 595)
        Me.MainImageBox.Size = New Size(256, 256)
        Me.PreviewImageBox.Size = New Size(256, 256)
        Me.HoverPictureBox.Size = New Size(256, 256)
        Me.PreviewPicture.Size = New Size(256, 256)
        ' The cut-out, the mask text and the custom mask are given at full size and shown whole.
        Me.PreviewPicture.SizeMode = PictureBoxSizeMode.Zoom
        Me.ThumbnailBox26.SizeMode = PictureBoxSizeMode.Zoom
        Me.ThumbnailBox28.SizeMode = PictureBoxSizeMode.Zoom
        Me.ThumbnailBox1.Size = New Size(56, 56)

        Me.Text = "即切抜"
        Me.DropButton.Text = "画像読込"
        Me.DropButton.AllowDrop = True
        Me.ApplyButton.Text = "画像保存"
        Me.SelectButton.Text = "切抜"
        Me.CancelButton.Text = "範囲"
        Me.ResetButton.Text = "フルサイズ"
        Me.ExportButton.Text = "マスク読込"
        Me.ClearButton.Text = "フォント"
        Me.ApplyButton2.Text = "全選択"
        Me.CancelButton2.Text = "拡大"
        Me.SaveButton.Text = "縮小"
        Me.UndoButton.Text = "文字入力"
        Me.DeleteButton.Text = "文字中央"
        Me.SubmitButton.Text = "マスク作成"
        Me.ApplyButton3.Text = "ヘルプ"
        Me.CancelButton3.Text = "次へ"
        Me.ResetButton3.Text = "フォルダ"
        Me.CloseButton2.Text = "説明書"
        Me.BrowseButton2.Text = "設定初期化"
        Me.RefreshButton2.Text = "小"
        Me.DeleteButton2.Text = "中"
        Me.ExportButton3.Text = "大"
        Me.ImportButton2.Text = "Viewer表示"
        Me.HelpButton2.Text = "透かし"
        Me.LauncherSettingsButton.Text = "D拡ランチャ設定"

        Me.EnableCheckBox.Text = "市松模様"
        Me.GrayscaleCheckBox.Text = "白黒反転"
        Me.EnableCheckBox2.Text = "左右反転"
        Me.ShowHintCheckBox.Text = "ドラッグ粗く"
        Me.ShowGridCheckBox.Text = "ナビ点滅"
        Me.LockCheckBox.Text = "完全一致"
        Me.AutoSaveCheckBox.Text = "文字挿入"
        Me.ConfirmCheckBox.Text = "最小切抜"
        Me.NotifyCheckBox.Text = "上書き保存"
        Me.ReminderCheckBox.Text = "縮小読込"
        Me.ArchiveCheckBox.Text = "元画像反転"
        Me.AutoSaveCheckBox2.Text = "最前面"
        Me.WordWrapCheckBox.Text = "回転"
        Me.ShowHiddenCheckBox.Text = "拡縮"
        Me.SpellCheckBox.Text = "回転"
        Me.LineNumbersCheckBox.Text = "拡縮"
        Me.ConfirmCheckBox2.Text = "ツールチップ"
        Me.ReadOnlyCheckBox.Text = "終了時表示"
        Me.MuteCheckBox.Text = "文字透かし"
        Me.EnableCheckBox3.Text = "暗"
        Me.TouchPanelCheckBox.Text = "タッチパネル"
        Me.ModeOneRadio.Text = "元画像のフォルダ"
        Me.ModeTwoRadio.Text = "デスクトップ"
        Me.PrimaryRadio.Text = "専用フォルダ"
        Me.SecondaryRadio.Text = "乗算合成"
        Me.TertiaryRadio.Text = "通常合成"
        Me.QuaternaryRadio.Text = "白黒合成"

        Me.ValueLabel.Text = "保存先"
        Me.TitleLabel3.Text = "文字の透明度"
        Me.HintLabel2.Text = "画像の透明度"
        Me.HintLabel2.TextAlign = ContentAlignment.MiddleCenter
        Me.StatusLabel2.Text = "自動切抜中"
        Me.StatusLabel2.Visible = False
        Me.CaptionLabel.BorderStyle = BorderStyle.FixedSingle
        Me.CountLabel.BorderStyle = BorderStyle.FixedSingle
        Me.FilterTextBox.Multiline = True
        Me.SearchTextBox.Multiline = True
        Me.ZoomScrollBar.Maximum = 255
        Me.ZoomScrollBar.LargeChange = 1
        Me.VolumeScrollBar.Maximum = 255
        Me.VolumeScrollBar.LargeChange = 1
        Me.OpacityScrollBar.Maximum = 255
        Me.OpacityScrollBar.LargeChange = 1
        Me.ScrollPanel.AutoScroll = True

        Me.ThemeTab.Text = "読込・保存"
        Me.GeneralTab.Text = "マスク"
        Me.AdvancedTab.Text = "設定"
        Me.ViewMenuItem.Text = "加工する画像を読み込みます"
        Me.FileMenuItem.Text = "画像を開く"
        Me.EditMenuItem.Text = "DragDrop小窓"
        Me.PreviewMenuItem.Text = "縮小読込"
        Me.PreviewMenuItem.CheckOnClick = True
        Me.GridMenuItem.Text = "元画像反転"
        Me.GridMenuItem.CheckOnClick = True
        Me.ZoomMenuItem.Text = "マスク"
        Me.StatusBarMenuItem.Text = "白黒反転"
        Me.StatusBarMenuItem.CheckOnClick = True
        Me.ToolBarMenuItem.Text = "左右反転"
        Me.ToolBarMenuItem.CheckOnClick = True
        Me.SideBarMenuItem.Text = "完全一致"
        Me.SideBarMenuItem.CheckOnClick = True
        Me.ClearMenuItem.Text = "ドラッグ粗く"
        Me.SortMenuItem.Text = "右ドラッグ：拡縮"
        Me.OpenMenuItem.Text = "青ドラッグ：回転"
        Me.SaveMenuItem.Text = "赤ドラッグ：拡縮"
        Me.ExitMenuItem.Text = "その他ドラッグ：移動"
        Me.CopyMenuItem.Text = "枠ドラッグ：範囲変更"
        Me.ShowRulerMenuItem.Text = "ドラッグ粗く"
        Me.ShowToolbarMenuItem.Text = "最小切抜"
        Me.ShowToolbarMenuItem.CheckOnClick = True
        Me.PasteMenuItem.Text = "内側ドラッグ：範囲移動"
        Me.HelpMenuItem.Text = "挿入文字"
        Me.UndoMenuItem.Text = "文字設定"
        Me.RedoMenuItem.Text = "文字中央"
        Me.PrintMenuItem.Text = "Viewer表示"
        Me.ReloadMenuItem.Text = "ドラッグ粗く"
        Me.SelectAllMenuItem.Text = "右ドラッグ：拡縮"
        Me.FindMenuItem.Text = "青ドラッグ：回転"
        Me.ReplaceMenuItem.Text = "赤ドラッグ：拡縮"
        Me.GoToMenuItem.Text = "その他ドラッグ：移動"

        Me.TreeContextMenu.Items.AddRange(New ToolStripItem() {Me.ViewMenuItem, Me.FileMenuItem, Me.EditMenuItem, Me.PreviewMenuItem, Me.GridMenuItem})
        Me.ListContextMenu.Items.AddRange(New ToolStripItem() {Me.ZoomMenuItem, Me.StatusBarMenuItem, Me.ToolBarMenuItem, Me.SideBarMenuItem, Me.ClearMenuItem, Me.SortMenuItem, Me.OpenMenuItem, Me.SaveMenuItem, Me.ExitMenuItem})
        Me.EditContextMenu.Items.AddRange(New ToolStripItem() {Me.CopyMenuItem, Me.ShowRulerMenuItem, Me.ShowToolbarMenuItem, Me.PasteMenuItem})
        Me.ToolsContextMenu.Items.AddRange(New ToolStripItem() {Me.HelpMenuItem, Me.UndoMenuItem, Me.RedoMenuItem, Me.PrintMenuItem, Me.ReloadMenuItem, Me.SelectAllMenuItem, Me.FindMenuItem, Me.ReplaceMenuItem, Me.GoToMenuItem})
        Me.MainImageBox.ContextMenuStrip = Me.TreeContextMenu
        Me.PreviewImageBox.ContextMenuStrip = Me.ListContextMenu
        Me.HoverPictureBox.ContextMenuStrip = Me.EditContextMenu
        Me.PreviewPicture.ContextMenuStrip = Me.ToolsContextMenu
        ' Tooltips (shown while ツールチップ is checked): the step guide's sentence for the control it frames,
        ' or the text of the context-menu item that does the same.
        Me.HelpToolTip.SetToolTip(Me.DropButton, "加工する画像を読み込みます")
        Me.HelpToolTip.SetToolTip(Me.MainImageBox, "加工する画像を読み込みます")
        Me.HelpToolTip.SetToolTip(Me.ScrollPanel, "切り抜きに使うマスクを選択して下さい")
        Me.HelpToolTip.SetToolTip(Me.ThumbnailBox1, "切り抜きに使うマスクを選択して下さい")
        Me.HelpToolTip.SetToolTip(Me.ThumbnailBox2, "切り抜きに使うマスクを選択して下さい")
        Me.HelpToolTip.SetToolTip(Me.ThumbnailBox3, "切り抜きに使うマスクを選択して下さい")
        Me.HelpToolTip.SetToolTip(Me.ThumbnailBox4, "切り抜きに使うマスクを選択して下さい")
        Me.HelpToolTip.SetToolTip(Me.PreviewImageBox, "画像上の切り抜きマスク位置をドラッグして調整して下さい")
        Me.HelpToolTip.SetToolTip(Me.WordWrapCheckBox, "回転のチェックを入れて回転モードにして下さい")
        Me.HelpToolTip.SetToolTip(Me.SpellCheckBox, "回転のチェックを入れて回転モードにして下さい")
        Me.HelpToolTip.SetToolTip(Me.ShowHiddenCheckBox, "拡縮のチェックを入れて拡大縮小モードにして下さい")
        Me.HelpToolTip.SetToolTip(Me.LineNumbersCheckBox, "拡縮のチェックを入れて拡大縮小モードにして下さい")
        Me.HelpToolTip.SetToolTip(Me.HoverPictureBox, "型で切り抜いた画像の使用する範囲をドラッグして選択して下さい")
        Me.HelpToolTip.SetToolTip(Me.ApplyButton, "完成した画像を名前を付けて保存します")
        Me.HelpToolTip.SetToolTip(Me.AutoSaveCheckBox, "切り抜いた画像上に重ねる文字を設定します　文字を合成しないのなら「次へ」をクリックして下さい")
        Me.HelpToolTip.SetToolTip(Me.UndoButton, "切り抜いた画像上に重ねる文字を設定します　文字を合成しないのなら「次へ」をクリックして下さい")
        Me.HelpToolTip.SetToolTip(Me.PreviewPicture, "画像に重ねる文字の位置をドラッグして調整して下さい")
        Me.HelpToolTip.SetToolTip(Me.TitleLabel3, "画像に重ねる挿入文字の透明度を調整して下さい")
        Me.HelpToolTip.SetToolTip(Me.GrayscaleCheckBox, "白黒反転")
        Me.HelpToolTip.SetToolTip(Me.EnableCheckBox2, "左右反転")
        Me.HelpToolTip.SetToolTip(Me.LockCheckBox, "完全一致")
        Me.HelpToolTip.SetToolTip(Me.ShowHintCheckBox, "ドラッグ粗く")
        Me.HelpToolTip.SetToolTip(Me.ReminderCheckBox, "縮小読込")
        Me.HelpToolTip.SetToolTip(Me.ConfirmCheckBox, "最小切抜")
        Me.HelpToolTip.SetToolTip(Me.ArchiveCheckBox, "元画像反転")
        Me.HelpToolTip.SetToolTip(Me.DeleteButton, "文字中央")
        Me.HelpToolTip.SetToolTip(Me.ImportButton2, "Viewer表示")

        ' Earlier in a list is in front: highlight labels lie behind what they frame, frames behind all.
        Me.ScrollPanel.Controls.AddRange(New Control() {Me.ThumbnailBox5, Me.ThumbnailBox6, Me.ThumbnailBox7, Me.ThumbnailBox8, Me.ThumbnailBox14, Me.ThumbnailBox13, Me.ThumbnailBox12, Me.ThumbnailBox11, Me.ThumbnailBox10, Me.ThumbnailBox9, Me.ThumbnailBox25, Me.ThumbnailBox24, Me.ThumbnailBox23, Me.ThumbnailBox22, Me.ThumbnailBox21, Me.ThumbnailBox20, Me.ThumbnailBox19, Me.ThumbnailBox18, Me.ThumbnailBox17, Me.ThumbnailBox16, Me.ThumbnailBox15, Me.ThumbnailBox27, Me.SwatchPictureTwo, Me.SwatchPictureOne, Me.SwatchPictureFive, Me.SwatchPictureFour, Me.SwatchPictureThree, Me.SwatchPictureEight, Me.SwatchPictureSeven, Me.SwatchPictureSix, Me.SwatchPictureEleven, Me.SwatchPictureTen, Me.SwatchPictureNine, Me.ThumbnailPicture, Me.EmblemPicture, Me.FramePicture, Me.CoverPicture, Me.BadgePicture, Me.AvatarPicture, Me.LogoPicture, Me.BannerPicture, Me.IconPicture, Me.ThumbnailSix, Me.ThumbnailFive, Me.ThumbnailFour, Me.ThumbnailThree, Me.ThumbnailTwo, Me.ThumbnailOne, Me.TotalLabel})
        Me.GeneralTab.Controls.AddRange(New Control() {Me.ScrollPanel, Me.ThumbnailBox1, Me.ThumbnailBox2, Me.ThumbnailBox3, Me.ThumbnailBox4, Me.ThumbnailBox28, Me.ThumbnailBox26, Me.WordWrapCheckBox, Me.ShowHiddenCheckBox, Me.GrayscaleCheckBox, Me.EnableCheckBox2, Me.LockCheckBox, Me.ExportButton, Me.SubmitButton, Me.ClearButton, Me.FooterLabel2, Me.FilterTextBox, Me.QuaternaryRadio, Me.EnableCheckBox3, Me.TertiaryRadio, Me.SecondaryRadio, Me.SearchLabel, Me.NoteLabel, Me.StatusLabel, Me.UnitLabel, Me.ValueLabel2, Me.CaptionLabel2})
        Me.ContentPanel2.Controls.AddRange(New Control() {Me.ModeOneRadio, Me.ModeTwoRadio, Me.PrimaryRadio, Me.ImportButton2, Me.ResetButton3, Me.ValueLabel, Me.ModeRadioButton})
        Me.ThemeTab.Controls.AddRange(New Control() {Me.DropButton, Me.ApplyButton, Me.OpacityScrollBar, Me.VolumeScrollBar, Me.ContentPanel2, Me.AutoSaveCheckBox, Me.UndoButton, Me.SpellCheckBox, Me.LineNumbersCheckBox, Me.DeleteButton, Me.SearchTextBox, Me.ZoomScrollBar, Me.TitleLabel3, Me.StatusLabel3, Me.HintLabel2, Me.CaptionLabel, Me.CountLabel})
        Me.ContentPanel.Controls.AddRange(New Control() {Me.ConfirmCheckBox, Me.ReminderCheckBox, Me.ArchiveCheckBox, Me.NotifyCheckBox, Me.MuteCheckBox, Me.TouchPanelCheckBox, Me.EnableCheckBox, Me.ShowHintCheckBox, Me.ConfirmCheckBox2, Me.ReadOnlyCheckBox, Me.ExportButton3, Me.DeleteButton2, Me.RefreshButton2, Me.ResetButton, Me.ApplyButton2, Me.ApplyButton3, Me.CloseButton2, Me.HelpButton2, Me.LauncherSettingsButton, Me.BrowseButton2})
        Me.AdvancedTab.Controls.Add(Me.ContentPanel)
        Me.SettingsTabs.TabPages.AddRange(New TabPage() {Me.ThemeTab, Me.GeneralTab, Me.AdvancedTab})
        Me.ButtonPanel.Controls.AddRange(New Control() {Me.HelpButton, Me.OkButton, Me.BrowseButton, Me.ExportButton2, Me.ImportButton, Me.RefreshButton, Me.CloseButton, Me.DetailLabel2, Me.DescriptionLabel, Me.FooterLabel, Me.MessageLabel, Me.WarningLabel, Me.InfoLabel2})
        Me.Controls.AddRange(New Control() {Me.StatusLabel2, Me.NoteLabel2, Me.HintLabel, Me.MainImageBox, Me.PreviewImageBox, Me.HoverPictureBox, Me.PreviewPicture, Me.InfoLabel, Me.TitleLabel, Me.TitleLabel2, Me.SubtitleLabel, Me.SettingsTabs, Me.CancelButton3, Me.ShowGridCheckBox, Me.AutoSaveCheckBox2, Me.SelectButton, Me.CancelButton, Me.CancelButton2, Me.SaveButton, Me.ResetButton2, Me.ButtonPanel, Me.RedoButton, Me.ScoreLabel, Me.ErrorLabel, Me.DetailLabel, Me.LogoImage})
    End Sub

    Private _displayBitmap As New System.Drawing.Bitmap(256, 256)
    Public _autoSaveEnabled As Boolean
    Private _sourceImage As System.Drawing.Bitmap
    Private _gridBitmap As System.Drawing.Bitmap
    Private _originX As Single
    Private _originY As Single
    Private RadiusX As Single
    Private RadiusY As Single
    Private OverlayAlpha As Integer
    Private _currentFilePath As String
    Private _isLoading As Boolean = True
    Private _activeToken As String
    Private _isInitializing As Boolean
    Private _outputPath As String
    Private _fontName As String
    Private _fontBold As Boolean
    Private _currentDirectory As String
    Public _engine As New CutoutSettingsFile
    Public _previewView As New LoadingForm
    Private _dragStartX As Integer
    Private _dragStartY As Integer
    Private _isDragging As Boolean
    Private _fileList As String()
    Public BatchListPath As String
    Public Aborted As Boolean
    Public _cgFolder As String = Settings.DragDropFolder & "\強制終了.dat"
    Private _outputFolder As String = Environment.GetFolderPath(Environment.SpecialFolder.MyPictures) & "\切り抜き\素材"
    Private _baseName As String = _outputFolder
    Public ImageFolder As String = Settings.MaskFolder
    Private _maskWidth As Integer
    Private _canvasWidth As Integer = 200
    Private _canvasHeight As Integer = 200
    Private _baseBitmap As System.Drawing.Bitmap
    Private _gradientImage As System.Drawing.Bitmap
    Private _cornerArcImage As System.Drawing.Bitmap
    Private _ringOfDotsImage As System.Drawing.Bitmap
    Private _orbitImage As System.Drawing.Bitmap
    Private _swirlImage As System.Drawing.Bitmap
    Private MaskImage As New System.Drawing.Bitmap(200, 200)
    Private GuideImage As New System.Drawing.Bitmap(256, 256)
    Private OverlayImage As System.Drawing.Bitmap
    Private PreviewImage As System.Drawing.Bitmap
    Private _backupImage As System.Drawing.Bitmap
    Private RegionImage As System.Drawing.Bitmap
    Private _backupBitmap As System.Drawing.Bitmap
    Private _previewClip As System.Drawing.Bitmap
    Private _dragMode As Integer
    Private IsAlphaMode As Boolean
    Private SkipFontFit As Boolean
    Private _startAngle As Single
    Private _currentAngle As Single
    Private _needsRedraw As Boolean
    Private _materialFiles As String()
    Private _isPaintEnabled As Boolean
    Private _thumbnailSize As Integer
    Private _columnCount As Integer
    Private _dragMode2 As Integer
    Private RangeRight As Integer
    Private RangeLeft As Integer
    Private RangeTop As Integer
    Private RangeBottom As Integer
    Private _baseWidth As Integer
    Private _baseHeight As Integer
    Private _isPreviewActive As Boolean
    Private _isBusy As Boolean
    Private _currentStep As Integer
    Private _fadeSteps As Integer
    Private _directoryPath As String
    Private _isBackupMode As Boolean
    Private _hasError As Boolean
    Private _fullPath As String
    Public BatchListFile As String = Settings.DragDropFolder & "\ファイル一覧.dat"
    Public _importPath As String
    Public _exportFiles As String() = {"", ".jpg", ".jpeg", ".jpe", ".jfif", ".png", ".bmp", ".dib", ".tiff", ".tif", ".gif"}
    Public FilterLabel As Object = "*.jpg;*.jpeg;*.jpe;*.jfif;*.png;*.bmp;*.dib;*.tiff;*.tif;*.gif;"
    Private _dragMode3 As Integer
    Private _exportBitmap As System.Drawing.Bitmap
    Private _exportPending As Boolean
    Private _pageFilePaths(6) As String
    Private _brushScale As Single
    Private _brushRotation As Single
    Private _anchorX As Single
    Private _anchorY As Single
    Private _handle1Y As Single
    Private _handle2Y As Single
    Private _glowRadius As Single
    Private _glowIntensity As Single
    Private _histogramBins As Integer
    Private _redThreshold As Integer
    Private _greenThreshold As Integer
    Private _blueThreshold As Integer
    Private MinX As Integer
    Private MaxX As Integer
    Private MinY As Integer
    Private MaxY As Integer
    Private IsSelecting As Boolean
    Private _mouseDownX As Integer
    Private _mouseDownY As Integer
    Private _lastMouseX As Integer
    Private _lastMouseY As Integer
    Private _isRightButton As Boolean
    Private _lastActionTime As Date
    Private _originalSize As System.Drawing.Size
    Private _baseClientSize As System.Drawing.Size
    Private _chromeWidth As Integer
    Private _chromeHeight As Integer
    Private _isPinnedBack As Boolean
    Private _autoScroll As Boolean
    Private _hasSourceImage As Boolean
    Private _cropFolderName As String
    Private _isLoading2 As Boolean = True
    Private IsOverlayVisible As Boolean
    Private TrimTop As Integer
    Private TrimBottom As Integer
    Private TrimLeft As Integer
    Private TrimRight As Integer
    Private _isRendering As Boolean
    Private _confirmOverwrite As Boolean
    Private _keepAspect As Boolean
    Private _invertMask As Boolean
    Private _isDisplayOnly As Boolean
    Private _closingAfterSave As Boolean
    Public BaseWidth As Integer
    Public BaseHeight As Integer
    Public _clientWidth As Integer
    Public _clientHeight As Integer
    Public _defaultFont As System.Drawing.Font
    Private _fontSize As Integer
    Private _lineSpacing As Integer
    Private _fontItalic As Boolean
    Private _lastActionTime2 As Date
    Private _hasPendingTextChange As Boolean
    Public SelectedViewerPath As String
    Public ViewerPaths As String() = {}
    Private _batchSize As Integer = 1008
    Private _batchIndex As Integer = 595
    Private _scrollOffsetX As Single
    Private _scrollOffsetY As Single
    Private BaseFont As New System.Drawing.Font(Control.DefaultFont.Name, 9)
    Private _inputMode As String
    Private _installPath As String
    Private _watermarkSize As System.Drawing.Size
End Class
End Namespace
