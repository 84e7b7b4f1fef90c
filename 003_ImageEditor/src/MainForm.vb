Imports System.Threading
Imports Microsoft.Win32

Namespace ImageEditor
Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

#Region "UI-Variable"
    ''' <summary>
    ''' WithEvents lets handler methods attach through Handles clauses. Assigning a new control to
    ''' any of these fields detaches those handlers from the old control and attaches them to the
    ''' new one.
    ''' </summary>
    Friend WithEvents MainImageBox As System.Windows.Forms.PictureBox
    ''' <summary>
    ''' MaskOverlayBox is a separate PictureBox from MainImageBox, so each keeps its own Image and
    ''' size settings, and replacing the picture in one does not change the other.
    ''' </summary>
    Friend WithEvents MaskOverlayBox As System.Windows.Forms.PictureBox
    Friend WithEvents OriginalImageLabel As System.Windows.Forms.Label
    Friend WithEvents CutImageLabel As System.Windows.Forms.Label
    ''' <summary>
    ''' One ToolTip component can hold a different tip for each of many controls, set per control
    ''' with SetToolTip, so a single field serves the whole form.
    ''' </summary>
    Friend WithEvents HelpToolTip As System.Windows.Forms.ToolTip
    ''' <summary>
    ''' Both Timer fields are Windows Forms timers, whose Tick events run on the UI thread, so their
    ''' handlers may read and change these controls directly without Invoke.
    ''' </summary>
    Friend WithEvents AnimationTimer As System.Windows.Forms.Timer
    Friend WithEvents LoadImageButton As System.Windows.Forms.Button
    Friend WithEvents SaveImageButton As System.Windows.Forms.Button
    ''' <summary>
    ''' Declared Friend, every field here can be read and replaced by any code in the same assembly,
    ''' not only by this form.
    ''' </summary>
    Friend WithEvents OpenImageDialog As System.Windows.Forms.OpenFileDialog
    Friend WithEvents SaveImageDialog As System.Windows.Forms.SaveFileDialog
    ''' <summary>
    ''' Radio buttons that share one parent container uncheck each other automatically, so whether
    ''' these two exclude each other depends on the container they are placed in.
    ''' </summary>
    Friend WithEvents SaveBesideOriginalRadio As System.Windows.Forms.RadioButton
    Friend WithEvents SaveToDesktopRadio As System.Windows.Forms.RadioButton
    Friend WithEvents LoadSaveFrameLabel As System.Windows.Forms.Label
    Friend WithEvents ExitTimer As System.Windows.Forms.Timer
    Friend WithEvents CheckerboardCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents HighlightLabel As System.Windows.Forms.Label
    ''' <summary>
    ''' Each thumbnail is its own field, not an item in a collection. A handler shared by several
    ''' thumbnails has to name each field in its Handles clause.
    ''' </summary>
    Friend WithEvents MaskThumbnail1 As System.Windows.Forms.PictureBox
    ''' <summary>
    ''' The thumbnail numbers run from 1 to 26 but do not follow declaration order: 14 down to 9 and
    ''' 25 down to 15 are declared in reverse.
    ''' </summary>
    Friend WithEvents MaskThumbnail2 As System.Windows.Forms.PictureBox
    Friend WithEvents MaskThumbnail3 As System.Windows.Forms.PictureBox
    Friend WithEvents MaskThumbnail4 As System.Windows.Forms.PictureBox
    Friend WithEvents MaskThumbnail5 As System.Windows.Forms.PictureBox
    Friend WithEvents MaskThumbnail6 As System.Windows.Forms.PictureBox
    Friend WithEvents StatusLabel As System.Windows.Forms.Label
    Friend WithEvents CropButton As System.Windows.Forms.Button
    Friend WithEvents CroppedImageBox As System.Windows.Forms.PictureBox
    Friend WithEvents RangeButton As System.Windows.Forms.Button
    Friend WithEvents FullSizeButton As System.Windows.Forms.Button
    Friend WithEvents MaskThumbnail7 As System.Windows.Forms.PictureBox
    Friend WithEvents LoadMaskButton As System.Windows.Forms.Button
    ''' <summary>
    ''' OpenMaskDialog is a separate OpenFileDialog instance from OpenImageDialog, so its Filter,
    ''' FileName and other settings are kept apart from those of the image dialog.
    ''' </summary>
    Friend WithEvents OpenMaskDialog As System.Windows.Forms.OpenFileDialog
    Friend WithEvents MaskThumbnail8 As System.Windows.Forms.PictureBox
    Friend WithEvents ScrollPanel As System.Windows.Forms.Panel
    Friend WithEvents MaskThumbnail14 As System.Windows.Forms.PictureBox
    Friend WithEvents MaskThumbnail13 As System.Windows.Forms.PictureBox
    Friend WithEvents MaskThumbnail12 As System.Windows.Forms.PictureBox
    Friend WithEvents MaskThumbnail11 As System.Windows.Forms.PictureBox
    Friend WithEvents MaskThumbnail10 As System.Windows.Forms.PictureBox
    Friend WithEvents MaskThumbnail9 As System.Windows.Forms.PictureBox
    Friend WithEvents MaskThumbnail25 As System.Windows.Forms.PictureBox
    Friend WithEvents MaskThumbnail24 As System.Windows.Forms.PictureBox
    Friend WithEvents MaskThumbnail23 As System.Windows.Forms.PictureBox
    Friend WithEvents MaskThumbnail22 As System.Windows.Forms.PictureBox
    Friend WithEvents MaskThumbnail21 As System.Windows.Forms.PictureBox
    Friend WithEvents MaskThumbnail20 As System.Windows.Forms.PictureBox
    Friend WithEvents MaskThumbnail19 As System.Windows.Forms.PictureBox
    Friend WithEvents MaskThumbnail18 As System.Windows.Forms.PictureBox
    Friend WithEvents MaskThumbnail17 As System.Windows.Forms.PictureBox
    Friend WithEvents MaskThumbnail16 As System.Windows.Forms.PictureBox
    Friend WithEvents MaskThumbnail15 As System.Windows.Forms.PictureBox
    Friend WithEvents TextMaskBox As System.Windows.Forms.PictureBox
    Friend WithEvents MaskThumbnail26 As System.Windows.Forms.PictureBox
    Friend WithEvents InvertCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents BaseMaskBox As System.Windows.Forms.PictureBox
    ''' <summary>
    ''' A TextBox raises TextChanged on every single edit, not once when typing ends, so a handler
    ''' attached to it runs per keystroke.
    ''' </summary>
    Friend WithEvents MaskTextBox As System.Windows.Forms.TextBox
    Friend WithEvents FontButton As System.Windows.Forms.Button
#End Region
End Class
End Namespace
