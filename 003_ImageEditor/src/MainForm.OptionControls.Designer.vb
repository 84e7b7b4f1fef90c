Namespace ImageEditor
Partial Class MainForm
    Inherits System.Windows.Forms.Form

#Region "Windows フォーム デザイナで生成されたコード "

    Friend WithEvents FontChooser As System.Windows.Forms.FontDialog
    Friend WithEvents ContentPanel As System.Windows.Forms.Panel
    Friend WithEvents SaveToFolderRadio As System.Windows.Forms.RadioButton
    Friend WithEvents SelectAllButton As System.Windows.Forms.Button
    Friend WithEvents CroppedImageLabel As System.Windows.Forms.Label
    Friend WithEvents RangeImageLabel As System.Windows.Forms.Label
    Friend WithEvents FinalImageBox As System.Windows.Forms.PictureBox
    Friend WithEvents ZoomInButton As System.Windows.Forms.Button
    Friend WithEvents MaskThumbnail28 As System.Windows.Forms.PictureBox
    Friend WithEvents MaskThumbnail27 As System.Windows.Forms.PictureBox
    Friend WithEvents SavePlaceLabel As System.Windows.Forms.Label
    Friend WithEvents MirrorCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents MultiplyBlendRadio As System.Windows.Forms.RadioButton
    Friend WithEvents NormalBlendRadio As System.Windows.Forms.RadioButton
    Friend WithEvents BlackWhiteBlendRadio As System.Windows.Forms.RadioButton
    Friend WithEvents CaptionLabel2 As System.Windows.Forms.Label
    Friend WithEvents MaskThumbnail31 As System.Windows.Forms.PictureBox
    Friend WithEvents MaskThumbnail30 As System.Windows.Forms.PictureBox
    Friend WithEvents MaskThumbnail29 As System.Windows.Forms.PictureBox
    Friend WithEvents MaskThumbnail34 As System.Windows.Forms.PictureBox
    Friend WithEvents MaskThumbnail33 As System.Windows.Forms.PictureBox
    Friend WithEvents MaskThumbnail32 As System.Windows.Forms.PictureBox
    Friend WithEvents MaskThumbnail37 As System.Windows.Forms.PictureBox
    Friend WithEvents MaskThumbnail36 As System.Windows.Forms.PictureBox
    Friend WithEvents MaskThumbnail35 As System.Windows.Forms.PictureBox
    Friend WithEvents FileNameLabel As System.Windows.Forms.Label
    Friend WithEvents RoughDragCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents GuideCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents ShrinkButton As System.Windows.Forms.Button
    Friend WithEvents VerifyButton As System.Windows.Forms.Button
    Friend WithEvents MaskTabHighlightLabel As System.Windows.Forms.Label
    Friend WithEvents ExactMatchCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents AutoCutoutLabel As System.Windows.Forms.Label
    Friend Shadows WithEvents HelpButton As System.Windows.Forms.Button
    Friend WithEvents OkButton As System.Windows.Forms.Button
    Friend WithEvents BrowseButton As System.Windows.Forms.Button
    Friend WithEvents ExportButton2 As System.Windows.Forms.Button
    Friend WithEvents ImportButton As System.Windows.Forms.Button
    Friend WithEvents RefreshButton As System.Windows.Forms.Button
    Friend WithEvents DetailLabel2 As System.Windows.Forms.Label
    Friend WithEvents DescriptionLabel As System.Windows.Forms.Label
    Friend WithEvents FooterLabel As System.Windows.Forms.Label
    Friend WithEvents MessageLabel As System.Windows.Forms.Label
    Friend WithEvents WarningLabel As System.Windows.Forms.Label
    Friend WithEvents CloseButton As System.Windows.Forms.Button
    Friend WithEvents InfoLabel2 As System.Windows.Forms.Label
    Friend WithEvents ButtonPanel As System.Windows.Forms.Panel
    Friend WithEvents StartupPathLabel As System.Windows.Forms.Label
    Friend WithEvents InsertTextButton As System.Windows.Forms.Button
    Friend WithEvents RedoButton As System.Windows.Forms.Button
    Friend WithEvents InsertTextCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents CenterTextButton As System.Windows.Forms.Button
    Friend WithEvents TextFrameLabel As System.Windows.Forms.Label
    Friend WithEvents MaskThumbnail38 As System.Windows.Forms.PictureBox
    Friend WithEvents TotalLabel As System.Windows.Forms.Label
    Friend WithEvents MaskThumbnail46 As System.Windows.Forms.PictureBox
    Friend WithEvents MaskThumbnail45 As System.Windows.Forms.PictureBox
    Friend WithEvents MaskThumbnail44 As System.Windows.Forms.PictureBox
    Friend WithEvents MaskThumbnail43 As System.Windows.Forms.PictureBox
    Friend WithEvents MaskThumbnail42 As System.Windows.Forms.PictureBox
    Friend WithEvents MaskThumbnail41 As System.Windows.Forms.PictureBox
    Friend WithEvents MaskThumbnail40 As System.Windows.Forms.PictureBox
    Friend WithEvents MaskThumbnail39 As System.Windows.Forms.PictureBox
    Friend WithEvents MinimalCropCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents OverwriteCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents ShrinkOnLoadCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents ScoreLabel As System.Windows.Forms.Label
    Friend WithEvents FlipOriginalCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents CreateMaskButton As System.Windows.Forms.Button
#End Region

End Class
End Namespace
