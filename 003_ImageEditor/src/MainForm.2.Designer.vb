Namespace ImageEditor
Partial Class MainForm
    Inherits System.Windows.Forms.Form

#Region "Windows フォーム デザイナで生成されたコード "

    Friend WithEvents FontChooser As System.Windows.Forms.FontDialog
    Friend WithEvents ContentPanel As System.Windows.Forms.Panel
    Friend WithEvents PrimaryRadio As System.Windows.Forms.RadioButton
    Friend WithEvents ApplyButton2 As System.Windows.Forms.Button
    Friend WithEvents TitleLabel2 As System.Windows.Forms.Label
    Friend WithEvents SubtitleLabel As System.Windows.Forms.Label
    Friend WithEvents PreviewPicture As System.Windows.Forms.PictureBox
    Friend WithEvents CancelButton2 As System.Windows.Forms.Button
    Friend WithEvents SwatchPictureOne As System.Windows.Forms.PictureBox
    Friend WithEvents SwatchPictureTwo As System.Windows.Forms.PictureBox
    Friend WithEvents ValueLabel As System.Windows.Forms.Label
    Friend WithEvents EnableCheckBox2 As System.Windows.Forms.CheckBox
    Friend WithEvents SecondaryRadio As System.Windows.Forms.RadioButton
    Friend WithEvents TertiaryRadio As System.Windows.Forms.RadioButton
    Friend WithEvents QuaternaryRadio As System.Windows.Forms.RadioButton
    Friend WithEvents CaptionLabel2 As System.Windows.Forms.Label
    Friend WithEvents SwatchPictureThree As System.Windows.Forms.PictureBox
    Friend WithEvents SwatchPictureFour As System.Windows.Forms.PictureBox
    Friend WithEvents SwatchPictureFive As System.Windows.Forms.PictureBox
    Friend WithEvents SwatchPictureSix As System.Windows.Forms.PictureBox
    Friend WithEvents SwatchPictureSeven As System.Windows.Forms.PictureBox
    Friend WithEvents SwatchPictureEight As System.Windows.Forms.PictureBox
    Friend WithEvents SwatchPictureNine As System.Windows.Forms.PictureBox
    Friend WithEvents SwatchPictureTen As System.Windows.Forms.PictureBox
    Friend WithEvents SwatchPictureEleven As System.Windows.Forms.PictureBox
    Friend WithEvents HintLabel As System.Windows.Forms.Label
    Friend WithEvents ShowHintCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents ShowGridCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents SaveButton As System.Windows.Forms.Button
    Friend WithEvents ResetButton2 As System.Windows.Forms.Button
    Friend WithEvents NoteLabel As System.Windows.Forms.Label
    Friend WithEvents LockCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents StatusLabel2 As System.Windows.Forms.Label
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
    Friend WithEvents ErrorLabel As System.Windows.Forms.Label
    Friend WithEvents UndoButton As System.Windows.Forms.Button
    Friend WithEvents RedoButton As System.Windows.Forms.Button
    Friend WithEvents AutoSaveCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents DeleteButton As System.Windows.Forms.Button
    Friend WithEvents CountLabel As System.Windows.Forms.Label
    Friend WithEvents ThumbnailPicture As System.Windows.Forms.PictureBox
    Friend WithEvents TotalLabel As System.Windows.Forms.Label
    Friend WithEvents IconPicture As System.Windows.Forms.PictureBox
    Friend WithEvents BannerPicture As System.Windows.Forms.PictureBox
    Friend WithEvents LogoPicture As System.Windows.Forms.PictureBox
    Friend WithEvents AvatarPicture As System.Windows.Forms.PictureBox
    Friend WithEvents BadgePicture As System.Windows.Forms.PictureBox
    Friend WithEvents CoverPicture As System.Windows.Forms.PictureBox
    Friend WithEvents FramePicture As System.Windows.Forms.PictureBox
    Friend WithEvents EmblemPicture As System.Windows.Forms.PictureBox
    Friend WithEvents ConfirmCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents NotifyCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents ReminderCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents ScoreLabel As System.Windows.Forms.Label
    Friend WithEvents ArchiveCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents SubmitButton As System.Windows.Forms.Button
#End Region

End Class
End Namespace
