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
        Me.ExitTimer = New System.Windows.Forms.Timer(Me._components)
        Me.TouchProbeWorker = New System.ComponentModel.BackgroundWorker
        Me.FontChooser = New FontDialog
        Me.OpenImageDialog = New OpenFileDialog
        Me.SaveImageDialog = New SaveFileDialog
        Me.OpenMaskDialog = New OpenFileDialog
        Me.DeleteMaskDialog = New OpenFileDialog
        Me.DeleteMaskDialog.Filter = "マスク画像|*.png;*.jpg"

        Me.MainImageBox = New PictureBox
        Me.MaskOverlayBox = New PictureBox
        Me.CroppedImageBox = New PictureBox
        Me.FinalImageBox = New PictureBox
        Me.ContentBoundsBox = New PictureBox
        Me.MaskThumbnail1 = New PictureBox
        Me.MaskThumbnail2 = New PictureBox
        Me.MaskThumbnail3 = New PictureBox
        Me.MaskThumbnail4 = New PictureBox
        Me.MaskThumbnail5 = New PictureBox
        Me.MaskThumbnail6 = New PictureBox
        Me.MaskThumbnail7 = New PictureBox
        Me.MaskThumbnail8 = New PictureBox
        Me.MaskThumbnail14 = New PictureBox
        Me.MaskThumbnail13 = New PictureBox
        Me.MaskThumbnail12 = New PictureBox
        Me.MaskThumbnail11 = New PictureBox
        Me.MaskThumbnail10 = New PictureBox
        Me.MaskThumbnail9 = New PictureBox
        Me.MaskThumbnail25 = New PictureBox
        Me.MaskThumbnail24 = New PictureBox
        Me.MaskThumbnail23 = New PictureBox
        Me.MaskThumbnail22 = New PictureBox
        Me.MaskThumbnail21 = New PictureBox
        Me.MaskThumbnail20 = New PictureBox
        Me.MaskThumbnail19 = New PictureBox
        Me.MaskThumbnail18 = New PictureBox
        Me.MaskThumbnail17 = New PictureBox
        Me.MaskThumbnail16 = New PictureBox
        Me.MaskThumbnail15 = New PictureBox
        Me.TextMaskBox = New PictureBox
        Me.MaskThumbnail26 = New PictureBox
        Me.BaseMaskBox = New PictureBox
        Me.MaskThumbnail28 = New PictureBox
        Me.MaskThumbnail27 = New PictureBox
        Me.MaskThumbnail31 = New PictureBox
        Me.MaskThumbnail30 = New PictureBox
        Me.MaskThumbnail29 = New PictureBox
        Me.MaskThumbnail34 = New PictureBox
        Me.MaskThumbnail33 = New PictureBox
        Me.MaskThumbnail32 = New PictureBox
        Me.MaskThumbnail37 = New PictureBox
        Me.MaskThumbnail36 = New PictureBox
        Me.MaskThumbnail35 = New PictureBox
        Me.MaskThumbnail38 = New PictureBox
        Me.MaskThumbnail39 = New PictureBox
        Me.MaskThumbnail40 = New PictureBox
        Me.MaskThumbnail41 = New PictureBox
        Me.MaskThumbnail42 = New PictureBox
        Me.MaskThumbnail43 = New PictureBox
        Me.MaskThumbnail44 = New PictureBox
        Me.MaskThumbnail45 = New PictureBox
        Me.MaskThumbnail46 = New PictureBox
        Me.PageThumbnail6 = New PictureBox
        Me.PageThumbnail5 = New PictureBox
        Me.PageThumbnail4 = New PictureBox
        Me.PageThumbnail3 = New PictureBox
        Me.PageThumbnail2 = New PictureBox
        Me.PageThumbnail1 = New PictureBox

        Me.OriginalImageLabel = New Label
        Me.CutImageLabel = New Label
        Me.CroppedImageLabel = New Label
        Me.RangeImageLabel = New Label
        Me.LoadSaveFrameLabel = New Label
        Me.HighlightLabel = New Label
        Me.StatusLabel = New Label
        Me.SavePlaceLabel = New Label
        Me.CaptionLabel2 = New Label
        Me.FileNameLabel = New Label
        Me.MaskTabHighlightLabel = New Label
        Me.AutoCutoutLabel = New Label
        Me.DetailLabel2 = New Label
        Me.DescriptionLabel = New Label
        Me.FooterLabel = New Label
        Me.MessageLabel = New Label
        Me.WarningLabel = New Label
        Me.InfoLabel2 = New Label
        Me.StartupPathLabel = New Label
        Me.TextFrameLabel = New Label
        Me.TotalLabel = New Label
        Me.ScoreLabel = New Label
        Me.TextOpacityLabel = New Label
        Me.LoadSaveTabHighlightLabel = New Label
        Me.SearchLabel = New Label
        Me.FontNameLabel = New Label
        Me.ImageOpacityLabel = New Label
        Me.ValueLabel2 = New Label
        Me.UnitLabel = New Label
        Me.GuideLabel = New Label

        Me.LoadImageButton = New Button
        Me.SaveImageButton = New Button
        Me.CropButton = New Button
        Me.RangeButton = New Button
        Me.FullSizeButton = New Button
        Me.LoadMaskButton = New Button
        Me.FontButton = New Button
        Me.SelectAllButton = New Button
        Me.ZoomInButton = New Button
        Me.ShrinkButton = New Button
        Me.VerifyButton = New Button
        Me.HelpButton = New Button
        Me.OkButton = New Button
        Me.BrowseButton = New Button
        Me.ExportButton2 = New Button
        Me.ImportButton = New Button
        Me.RefreshButton = New Button
        Me.CloseButton = New Button
        Me.InsertTextButton = New Button
        Me.RedoButton = New Button
        Me.CenterTextButton = New Button
        Me.CreateMaskButton = New Button
        Me.ShowHelpButton = New Button
        Me.NextButton = New Button
        Me.OpenFolderButton = New Button
        Me.ManualButton = New Button
        Me.ResetSettingsButton = New Button
        Me.SmallSizeButton = New Button
        Me.MediumSizeButton = New Button
        Me.LargeSizeButton = New Button
        Me.ShowInViewerButton = New Button
        Me.WatermarkButton = New Button
        Me.LauncherSettingsButton = New Button

        Me.CheckerboardCheckBox = New CheckBox
        Me.InvertCheckBox = New CheckBox
        Me.MirrorCheckBox = New CheckBox
        Me.RoughDragCheckBox = New CheckBox
        Me.GuideCheckBox = New CheckBox
        Me.ExactMatchCheckBox = New CheckBox
        Me.InsertTextCheckBox = New CheckBox
        Me.MinimalCropCheckBox = New CheckBox
        Me.OverwriteCheckBox = New CheckBox
        Me.ShrinkOnLoadCheckBox = New CheckBox
        Me.FlipOriginalCheckBox = New CheckBox
        Me.TopMostCheckBox = New CheckBox
        Me.MaskRotateCheckBox = New CheckBox
        Me.TextScaleCheckBox = New CheckBox
        Me.TextRotateCheckBox = New CheckBox
        Me.MaskScaleCheckBox = New CheckBox
        Me.ToolTipCheckBox = New CheckBox
        Me.ShowOnExitCheckBox = New CheckBox
        Me.TextWatermarkCheckBox = New CheckBox
        Me.DarkenCheckBox = New CheckBox
        Me.TouchPanelCheckBox = New CheckBox

        Me.SaveBesideOriginalRadio = New RadioButton
        Me.SaveToDesktopRadio = New RadioButton
        Me.SaveToFolderRadio = New RadioButton
        Me.MultiplyBlendRadio = New RadioButton
        Me.NormalBlendRadio = New RadioButton
        Me.BlackWhiteBlendRadio = New RadioButton
        Me.MeasureRadio = New RadioButton

        Me.MaskTextBox = New TextBox
        Me.InsertTextBox = New TextBox
        Me.TextOpacityScrollBar = New HScrollBar
        Me.ImageOpacityMaxScrollBar = New HScrollBar
        Me.ImageOpacityMinScrollBar = New HScrollBar
        Me.ScrollPanel = New Panel
        Me.ContentPanel = New Panel
        Me.SavePlacePanel = New Panel
        Me.ButtonPanel = New Panel
        Me.MainTabs = New TabControl
        Me.MaskTab = New TabPage
        Me.SettingsTab = New TabPage
        Me.LoadSaveTab = New TabPage

        Me.LoadContextMenu = New ContextMenuStrip
        Me.MaskContextMenu = New ContextMenuStrip
        Me.CropContextMenu = New ContextMenuStrip
        Me.TextContextMenu = New ContextMenuStrip
        Me.OpenImageMenuItem = New ToolStripMenuItem
        Me.DragDropWindowMenuItem = New ToolStripMenuItem
        Me.LoadPromptMenuItem = New ToolStripMenuItem
        Me.ShrinkOnLoadMenuItem = New ToolStripMenuItem
        Me.FlipOriginalMenuItem = New ToolStripMenuItem
        Me.MaskRightDragMenuItem = New ToolStripMenuItem
        Me.MaskRotateMenuItem = New ToolStripMenuItem
        Me.MaskScaleMenuItem = New ToolStripMenuItem
        Me.MaskMoveMenuItem = New ToolStripMenuItem
        Me.MaskMenuItem = New ToolStripMenuItem
        Me.InvertMenuItem = New ToolStripMenuItem
        Me.MirrorMenuItem = New ToolStripMenuItem
        Me.ExactMatchMenuItem = New ToolStripMenuItem
        Me.MaskRoughDragMenuItem = New ToolStripMenuItem
        Me.CropFrameDragMenuItem = New ToolStripMenuItem
        Me.CropInnerDragMenuItem = New ToolStripMenuItem
        Me.CropRoughDragMenuItem = New ToolStripMenuItem
        Me.MinimalCropMenuItem = New ToolStripMenuItem
        Me.InsertTextMenuItem = New ToolStripMenuItem
        Me.TextSettingsMenuItem = New ToolStripMenuItem
        Me.CenterTextMenuItem = New ToolStripMenuItem
        Me.ShowInViewerMenuItem = New ToolStripMenuItem
        Me.TextRoughDragMenuItem = New ToolStripMenuItem
        Me.TextRightDragMenuItem = New ToolStripMenuItem
        Me.TextRotateMenuItem = New ToolStripMenuItem
        Me.TextScaleMenuItem = New ToolStripMenuItem
        Me.TextMoveMenuItem = New ToolStripMenuItem

        ' Start-up reads these sizes before the first ApplyScaledLayout: the thumbnails are drawn at
        ' MaskThumbnail1's size, and the preview base (_baseWidth) is FinalImageBox's.
        Me.ClientSize = New Size(1008, 595)
        Me.MainImageBox.Size = New Size(256, 256)
        Me.MaskOverlayBox.Size = New Size(256, 256)
        Me.CroppedImageBox.Size = New Size(256, 256)
        Me.FinalImageBox.Size = New Size(256, 256)
        ' The cut-out, the mask text and the custom mask are given at full size and shown whole.
        Me.FinalImageBox.SizeMode = PictureBoxSizeMode.Zoom
        Me.TextMaskBox.SizeMode = PictureBoxSizeMode.Zoom
        Me.BaseMaskBox.SizeMode = PictureBoxSizeMode.Zoom
        Me.MaskThumbnail1.Size = New Size(56, 56)

        Me.Text = "即切抜"
        Me.LoadImageButton.Text = "画像読込"
        Me.LoadImageButton.AllowDrop = True
        Me.SaveImageButton.Text = "画像保存"
        Me.CropButton.Text = "切抜"
        Me.RangeButton.Text = "範囲"
        Me.FullSizeButton.Text = "フルサイズ"
        Me.LoadMaskButton.Text = "マスク読込"
        Me.FontButton.Text = "フォント"
        Me.SelectAllButton.Text = "全選択"
        Me.ZoomInButton.Text = "拡大"
        Me.ShrinkButton.Text = "縮小"
        Me.InsertTextButton.Text = "文字入力"
        Me.CenterTextButton.Text = "文字中央"
        Me.CreateMaskButton.Text = "マスク作成"
        Me.ShowHelpButton.Text = "ヘルプ"
        Me.NextButton.Text = "次へ"
        Me.OpenFolderButton.Text = "フォルダ"
        Me.ManualButton.Text = "説明書"
        Me.ResetSettingsButton.Text = "設定初期化"
        Me.SmallSizeButton.Text = "小"
        Me.MediumSizeButton.Text = "中"
        Me.LargeSizeButton.Text = "大"
        Me.ShowInViewerButton.Text = "Viewer表示"
        Me.WatermarkButton.Text = "透かし"
        Me.LauncherSettingsButton.Text = "D拡ランチャ設定"

        Me.CheckerboardCheckBox.Text = "市松模様"
        Me.InvertCheckBox.Text = "白黒反転"
        Me.MirrorCheckBox.Text = "左右反転"
        Me.RoughDragCheckBox.Text = "ドラッグ粗く"
        Me.GuideCheckBox.Text = "ナビ点滅"
        Me.ExactMatchCheckBox.Text = "完全一致"
        Me.InsertTextCheckBox.Text = "文字挿入"
        Me.MinimalCropCheckBox.Text = "最小切抜"
        Me.OverwriteCheckBox.Text = "上書き保存"
        Me.ShrinkOnLoadCheckBox.Text = "縮小読込"
        Me.FlipOriginalCheckBox.Text = "元画像反転"
        Me.TopMostCheckBox.Text = "最前面"
        Me.MaskRotateCheckBox.Text = "回転"
        Me.MaskScaleCheckBox.Text = "拡縮"
        Me.TextRotateCheckBox.Text = "回転"
        Me.TextScaleCheckBox.Text = "拡縮"
        Me.ToolTipCheckBox.Text = "ツールチップ"
        Me.ShowOnExitCheckBox.Text = "終了時表示"
        Me.TextWatermarkCheckBox.Text = "文字透かし"
        Me.DarkenCheckBox.Text = "暗"
        Me.TouchPanelCheckBox.Text = "タッチパネル"
        Me.SaveBesideOriginalRadio.Text = "元画像のフォルダ"
        Me.SaveToDesktopRadio.Text = "デスクトップ"
        Me.SaveToFolderRadio.Text = "専用フォルダ"
        Me.MultiplyBlendRadio.Text = "乗算合成"
        Me.NormalBlendRadio.Text = "通常合成"
        Me.BlackWhiteBlendRadio.Text = "白黒合成"

        Me.SavePlaceLabel.Text = "保存先"
        Me.TextOpacityLabel.Text = "文字の透明度"
        Me.ImageOpacityLabel.Text = "画像の透明度"
        Me.ImageOpacityLabel.TextAlign = ContentAlignment.MiddleCenter
        Me.AutoCutoutLabel.Text = "自動切抜中"
        Me.AutoCutoutLabel.Visible = False
        Me.LoadSaveFrameLabel.BorderStyle = BorderStyle.FixedSingle
        Me.TextFrameLabel.BorderStyle = BorderStyle.FixedSingle
        Me.MaskTextBox.Multiline = True
        Me.InsertTextBox.Multiline = True
        Me.TextOpacityScrollBar.Maximum = 255
        Me.TextOpacityScrollBar.LargeChange = 1
        Me.ImageOpacityMaxScrollBar.Maximum = 255
        Me.ImageOpacityMaxScrollBar.LargeChange = 1
        Me.ImageOpacityMinScrollBar.Maximum = 255
        Me.ImageOpacityMinScrollBar.LargeChange = 1
        Me.ScrollPanel.AutoScroll = True

        Me.LoadSaveTab.Text = "読込・保存"
        Me.MaskTab.Text = "マスク"
        Me.SettingsTab.Text = "設定"
        Me.LoadPromptMenuItem.Text = "加工する画像を読み込みます"
        Me.OpenImageMenuItem.Text = "画像を開く"
        Me.DragDropWindowMenuItem.Text = "DragDrop小窓"
        Me.ShrinkOnLoadMenuItem.Text = "縮小読込"
        Me.ShrinkOnLoadMenuItem.CheckOnClick = True
        Me.FlipOriginalMenuItem.Text = "元画像反転"
        Me.FlipOriginalMenuItem.CheckOnClick = True
        Me.MaskMenuItem.Text = "マスク"
        Me.InvertMenuItem.Text = "白黒反転"
        Me.InvertMenuItem.CheckOnClick = True
        Me.MirrorMenuItem.Text = "左右反転"
        Me.MirrorMenuItem.CheckOnClick = True
        Me.ExactMatchMenuItem.Text = "完全一致"
        Me.ExactMatchMenuItem.CheckOnClick = True
        Me.MaskRoughDragMenuItem.Text = "ドラッグ粗く"
        Me.MaskRightDragMenuItem.Text = "右ドラッグ：拡縮"
        Me.MaskRotateMenuItem.Text = "青ドラッグ：回転"
        Me.MaskScaleMenuItem.Text = "赤ドラッグ：拡縮"
        Me.MaskMoveMenuItem.Text = "その他ドラッグ：移動"
        Me.CropFrameDragMenuItem.Text = "枠ドラッグ：範囲変更"
        Me.CropRoughDragMenuItem.Text = "ドラッグ粗く"
        Me.MinimalCropMenuItem.Text = "最小切抜"
        Me.MinimalCropMenuItem.CheckOnClick = True
        Me.CropInnerDragMenuItem.Text = "内側ドラッグ：範囲移動"
        Me.InsertTextMenuItem.Text = "挿入文字"
        Me.TextSettingsMenuItem.Text = "文字設定"
        Me.CenterTextMenuItem.Text = "文字中央"
        Me.ShowInViewerMenuItem.Text = "Viewer表示"
        Me.TextRoughDragMenuItem.Text = "ドラッグ粗く"
        Me.TextRightDragMenuItem.Text = "右ドラッグ：拡縮"
        Me.TextRotateMenuItem.Text = "青ドラッグ：回転"
        Me.TextScaleMenuItem.Text = "赤ドラッグ：拡縮"
        Me.TextMoveMenuItem.Text = "その他ドラッグ：移動"

        Me.LoadContextMenu.Items.AddRange(New ToolStripItem() {Me.LoadPromptMenuItem, Me.OpenImageMenuItem, Me.DragDropWindowMenuItem, Me.ShrinkOnLoadMenuItem, Me.FlipOriginalMenuItem})
        Me.MaskContextMenu.Items.AddRange(New ToolStripItem() {Me.MaskMenuItem, Me.InvertMenuItem, Me.MirrorMenuItem, Me.ExactMatchMenuItem, Me.MaskRoughDragMenuItem, Me.MaskRightDragMenuItem, Me.MaskRotateMenuItem, Me.MaskScaleMenuItem, Me.MaskMoveMenuItem})
        Me.CropContextMenu.Items.AddRange(New ToolStripItem() {Me.CropFrameDragMenuItem, Me.CropRoughDragMenuItem, Me.MinimalCropMenuItem, Me.CropInnerDragMenuItem})
        Me.TextContextMenu.Items.AddRange(New ToolStripItem() {Me.InsertTextMenuItem, Me.TextSettingsMenuItem, Me.CenterTextMenuItem, Me.ShowInViewerMenuItem, Me.TextRoughDragMenuItem, Me.TextRightDragMenuItem, Me.TextRotateMenuItem, Me.TextScaleMenuItem, Me.TextMoveMenuItem})
        Me.MainImageBox.ContextMenuStrip = Me.LoadContextMenu
        Me.MaskOverlayBox.ContextMenuStrip = Me.MaskContextMenu
        Me.CroppedImageBox.ContextMenuStrip = Me.CropContextMenu
        Me.FinalImageBox.ContextMenuStrip = Me.TextContextMenu
        ' Tooltips (shown while ツールチップ is checked): the step guide's sentence for the control it frames,
        ' or the text of the context-menu item that does the same.
        Me.HelpToolTip.SetToolTip(Me.LoadImageButton, "加工する画像を読み込みます")
        Me.HelpToolTip.SetToolTip(Me.MainImageBox, "加工する画像を読み込みます")
        Me.HelpToolTip.SetToolTip(Me.ScrollPanel, "切り抜きに使うマスクを選択して下さい")
        Me.HelpToolTip.SetToolTip(Me.MaskThumbnail1, "切り抜きに使うマスクを選択して下さい")
        Me.HelpToolTip.SetToolTip(Me.MaskThumbnail2, "切り抜きに使うマスクを選択して下さい")
        Me.HelpToolTip.SetToolTip(Me.MaskThumbnail3, "切り抜きに使うマスクを選択して下さい")
        Me.HelpToolTip.SetToolTip(Me.MaskThumbnail4, "切り抜きに使うマスクを選択して下さい")
        Me.HelpToolTip.SetToolTip(Me.MaskOverlayBox, "画像上の切り抜きマスク位置をドラッグして調整して下さい")
        Me.HelpToolTip.SetToolTip(Me.MaskRotateCheckBox, "回転のチェックを入れて回転モードにして下さい")
        Me.HelpToolTip.SetToolTip(Me.TextRotateCheckBox, "回転のチェックを入れて回転モードにして下さい")
        Me.HelpToolTip.SetToolTip(Me.MaskScaleCheckBox, "拡縮のチェックを入れて拡大縮小モードにして下さい")
        Me.HelpToolTip.SetToolTip(Me.TextScaleCheckBox, "拡縮のチェックを入れて拡大縮小モードにして下さい")
        Me.HelpToolTip.SetToolTip(Me.CroppedImageBox, "型で切り抜いた画像の使用する範囲をドラッグして選択して下さい")
        Me.HelpToolTip.SetToolTip(Me.SaveImageButton, "完成した画像を名前を付けて保存します")
        Me.HelpToolTip.SetToolTip(Me.InsertTextCheckBox, "切り抜いた画像上に重ねる文字を設定します　文字を合成しないのなら「次へ」をクリックして下さい")
        Me.HelpToolTip.SetToolTip(Me.InsertTextButton, "切り抜いた画像上に重ねる文字を設定します　文字を合成しないのなら「次へ」をクリックして下さい")
        Me.HelpToolTip.SetToolTip(Me.FinalImageBox, "画像に重ねる文字の位置をドラッグして調整して下さい")
        Me.HelpToolTip.SetToolTip(Me.TextOpacityLabel, "画像に重ねる挿入文字の透明度を調整して下さい")
        Me.HelpToolTip.SetToolTip(Me.InvertCheckBox, "白黒反転")
        Me.HelpToolTip.SetToolTip(Me.MirrorCheckBox, "左右反転")
        Me.HelpToolTip.SetToolTip(Me.ExactMatchCheckBox, "完全一致")
        Me.HelpToolTip.SetToolTip(Me.RoughDragCheckBox, "ドラッグ粗く")
        Me.HelpToolTip.SetToolTip(Me.ShrinkOnLoadCheckBox, "縮小読込")
        Me.HelpToolTip.SetToolTip(Me.MinimalCropCheckBox, "最小切抜")
        Me.HelpToolTip.SetToolTip(Me.FlipOriginalCheckBox, "元画像反転")
        Me.HelpToolTip.SetToolTip(Me.CenterTextButton, "文字中央")
        Me.HelpToolTip.SetToolTip(Me.ShowInViewerButton, "Viewer表示")

        ' Earlier in a list is in front: highlight labels lie behind what they frame, frames behind all.
        Me.ScrollPanel.Controls.AddRange(New Control() {Me.MaskThumbnail5, Me.MaskThumbnail6, Me.MaskThumbnail7, Me.MaskThumbnail8, Me.MaskThumbnail9, Me.MaskThumbnail10, Me.MaskThumbnail11, Me.MaskThumbnail12, Me.MaskThumbnail13, Me.MaskThumbnail14, Me.MaskThumbnail15, Me.MaskThumbnail16, Me.MaskThumbnail17, Me.MaskThumbnail18, Me.MaskThumbnail19, Me.MaskThumbnail20, Me.MaskThumbnail21, Me.MaskThumbnail22, Me.MaskThumbnail23, Me.MaskThumbnail24, Me.MaskThumbnail25, Me.MaskThumbnail26, Me.MaskThumbnail27, Me.MaskThumbnail28, Me.MaskThumbnail29, Me.MaskThumbnail30, Me.MaskThumbnail31, Me.MaskThumbnail32, Me.MaskThumbnail33, Me.MaskThumbnail34, Me.MaskThumbnail35, Me.MaskThumbnail36, Me.MaskThumbnail37, Me.MaskThumbnail38, Me.MaskThumbnail39, Me.MaskThumbnail40, Me.MaskThumbnail41, Me.MaskThumbnail42, Me.MaskThumbnail43, Me.MaskThumbnail44, Me.MaskThumbnail45, Me.MaskThumbnail46, Me.PageThumbnail1, Me.PageThumbnail2, Me.PageThumbnail3, Me.PageThumbnail4, Me.PageThumbnail5, Me.PageThumbnail6, Me.TotalLabel})
        Me.MaskTab.Controls.AddRange(New Control() {Me.ScrollPanel, Me.MaskThumbnail1, Me.MaskThumbnail2, Me.MaskThumbnail3, Me.MaskThumbnail4, Me.BaseMaskBox, Me.TextMaskBox, Me.MaskRotateCheckBox, Me.MaskScaleCheckBox, Me.InvertCheckBox, Me.MirrorCheckBox, Me.ExactMatchCheckBox, Me.LoadMaskButton, Me.CreateMaskButton, Me.FontButton, Me.FontNameLabel, Me.MaskTextBox, Me.BlackWhiteBlendRadio, Me.DarkenCheckBox, Me.NormalBlendRadio, Me.MultiplyBlendRadio, Me.SearchLabel, Me.MaskTabHighlightLabel, Me.StatusLabel, Me.UnitLabel, Me.ValueLabel2, Me.CaptionLabel2})
        Me.SavePlacePanel.Controls.AddRange(New Control() {Me.SaveBesideOriginalRadio, Me.SaveToDesktopRadio, Me.SaveToFolderRadio, Me.ShowInViewerButton, Me.OpenFolderButton, Me.SavePlaceLabel, Me.MeasureRadio})
        Me.LoadSaveTab.Controls.AddRange(New Control() {Me.LoadImageButton, Me.SaveImageButton, Me.ImageOpacityMinScrollBar, Me.ImageOpacityMaxScrollBar, Me.SavePlacePanel, Me.InsertTextCheckBox, Me.InsertTextButton, Me.TextRotateCheckBox, Me.TextScaleCheckBox, Me.CenterTextButton, Me.InsertTextBox, Me.TextOpacityScrollBar, Me.TextOpacityLabel, Me.LoadSaveTabHighlightLabel, Me.ImageOpacityLabel, Me.LoadSaveFrameLabel, Me.TextFrameLabel})
        Me.ContentPanel.Controls.AddRange(New Control() {Me.MinimalCropCheckBox, Me.ShrinkOnLoadCheckBox, Me.FlipOriginalCheckBox, Me.OverwriteCheckBox, Me.TextWatermarkCheckBox, Me.TouchPanelCheckBox, Me.CheckerboardCheckBox, Me.RoughDragCheckBox, Me.ToolTipCheckBox, Me.ShowOnExitCheckBox, Me.LargeSizeButton, Me.MediumSizeButton, Me.SmallSizeButton, Me.FullSizeButton, Me.SelectAllButton, Me.ShowHelpButton, Me.ManualButton, Me.WatermarkButton, Me.LauncherSettingsButton, Me.ResetSettingsButton})
        Me.SettingsTab.Controls.Add(Me.ContentPanel)
        Me.MainTabs.TabPages.AddRange(New TabPage() {Me.LoadSaveTab, Me.MaskTab, Me.SettingsTab})
        Me.ButtonPanel.Controls.AddRange(New Control() {Me.HelpButton, Me.OkButton, Me.BrowseButton, Me.ExportButton2, Me.ImportButton, Me.RefreshButton, Me.CloseButton, Me.DetailLabel2, Me.DescriptionLabel, Me.FooterLabel, Me.MessageLabel, Me.WarningLabel, Me.InfoLabel2})
        Me.Controls.AddRange(New Control() {Me.AutoCutoutLabel, Me.GuideLabel, Me.FileNameLabel, Me.MainImageBox, Me.MaskOverlayBox, Me.CroppedImageBox, Me.FinalImageBox, Me.OriginalImageLabel, Me.CutImageLabel, Me.CroppedImageLabel, Me.RangeImageLabel, Me.MainTabs, Me.NextButton, Me.GuideCheckBox, Me.TopMostCheckBox, Me.CropButton, Me.RangeButton, Me.ZoomInButton, Me.ShrinkButton, Me.VerifyButton, Me.ButtonPanel, Me.RedoButton, Me.ScoreLabel, Me.StartupPathLabel, Me.HighlightLabel, Me.ContentBoundsBox})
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
    Private _sourcePath As String
    Private _isAutoProcessing As Boolean
    Private _outputPath As String
    Private _outputFileName As String
    Private _hasUnsavedImage As Boolean
    Private _currentDirectory As String
    Public _settingsFile As New CutoutSettingsFile
    Public _progressForm As New LoadingForm
    Private _batchCount As Integer
    Private _dragStartY As Integer
    Private _isBatchRun As Boolean
    Private _batchFiles As String()
    Public BatchListPath As String
    Public Aborted As Boolean
    Public _abortFlagFile As String = Settings.DragDropFolder & "\強制終了.dat"
    Private _outputFolder As String = Environment.GetFolderPath(Environment.SpecialFolder.MyPictures) & "\切り抜き\素材"
    Private _outputBaseFolder As String = _outputFolder
    Public MaskImageFolder As String = Settings.MaskFolder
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
    Private _cropHandle As Integer
    Private RangeRight As Integer
    Private RangeLeft As Integer
    Private RangeTop As Integer
    Private RangeBottom As Integer
    Private _baseWidth As Integer
    Private _baseHeight As Integer
    Private _isPreviewActive As Boolean
    Private _skipDisplayUpdates As Boolean
    Private _currentStep As Integer
    Private _fadeSteps As Integer
    Private _savedFolder As String
    Private _isBackupMode As Boolean
    Private _isRebuildingLayout As Boolean
    Private _savedFilePath As String
    Public BatchListFile As String = Settings.DragDropFolder & "\ファイル一覧.dat"
    Public _importPath As String
    Public _imageExtensions As String() = {"", ".jpg", ".jpeg", ".jpe", ".jfif", ".png", ".bmp", ".dib", ".tiff", ".tif", ".gif"}
    Public ImageFilterPattern As Object = "*.jpg;*.jpeg;*.jpe;*.jfif;*.png;*.bmp;*.dib;*.tiff;*.tif;*.gif;"
    Private _captionDragMode As Integer
    Private _exportBitmap As System.Drawing.Bitmap
    Private _isTextDialogOpen As Boolean
    Private _pageFilePaths(6) As String
    Private _cornerX1 As Single
    Private _cornerX2 As Single
    Private _cornerX3 As Single
    Private _cornerX4 As Single
    Private _cornerY1 As Single
    Private _cornerY2 As Single
    Private _cornerY3 As Single
    Private _cornerY4 As Single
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
    Private _keepOnTop As Boolean
    Private _watermarkAfterOpen As Boolean
    Private _hasSourceImage As Boolean
    Private _cropFolderName As String
    Private _suspendCrop As Boolean = True
    Private IsOverlayVisible As Boolean
    Private TrimTop As Integer
    Private TrimBottom As Integer
    Private TrimLeft As Integer
    Private TrimRight As Integer
    Private _isRendering As Boolean
    Private _blinkNextButton As Boolean
    Private _savedKeepOnTop As Boolean
    Private _startupDone As Boolean
    Private _isDisplayOnly As Boolean
    Private _closingAfterSave As Boolean
    Public BaseWidth As Integer
    Public BaseHeight As Integer
    Public _clientWidth As Integer
    Public _clientHeight As Integer
    Public _defaultFont As System.Drawing.Font
    Private _maxClientWidth As Integer
    Private _maxClientHeight As Integer
    Private _isRescaling As Boolean
    Private _lastTextChangeTime As Date
    Private _hasPendingTextChange As Boolean
    Public SelectedViewerPath As String
    Public ViewerPaths As String() = {}
    Private _designClientWidth As Integer = 1008
    Private _designClientHeight As Integer = 595
    Private _scrollOffsetX As Single
    Private _scrollOffsetY As Single
    Private BaseFont As New System.Drawing.Font(Control.DefaultFont.Name, 9)
    Private _inputMode As String
    Private _installPath As String
    Private _watermarkSize As System.Drawing.Size
End Class
End Namespace
