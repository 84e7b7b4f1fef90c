' Holds the image editor's shared state in one module: adjustment values, mask and caption
' geometry, caption font and colors, and file and folder paths under the user's application data
' and pictures folders. Field initializers run when the module is first used, and several read
' earlier fields, so declaration order matters. The ShowDialogMessage overloads set
' IsShowingDialog and reset LastActivity, and HideIfInactive reads both to beep and then close the
' main form after an idle period. ConvertToBitmap loads an image file, handing WebP files to an
' external dwebp tool, and DetectWebpSupport sets IsWebpSupported.
Imports VB = Microsoft.VisualBasic
Imports System.Security.Permissions 'インポート追加


Imports System.IO


Namespace ImageEditor
''' <summary>
''' A Module's members are shared, so every form reads and writes these fields directly and
''' unqualified.
''' </summary>
Module Settings

    Public OffsetX As Single
    Public OffsetY As Single
    Public ZoomLevel As Single
    Public Brightness As Single
    Public Contrast As Single
    Public Opacity As Single
    Public Threshold As Single
    Public Tolerance As Single
    Public GammaValue As Single
    Public Sharpness As Single
    Public Saturation As Single
    Public Hue As Single
    Public Rotation As Single
    Public Scale As Single
    Public Blur As Single
    Public Feather As Single
    Public Padding As Single
    Public Margin As Single
    Public Spacing As Single
    Public Gain As Single
    Public Bias As Single
    Public Softness As Single
    Public Weight As Single
    Public Radius As Single
    Public Placeholder As Single
    Public SaveToDesktop As Boolean
    Public BatchCount As Integer
    Public BatchIndex As Integer
    Public BatchOffset As Integer
    Public MaskFile As String
    Public BlendMode As Integer
    Public CurrentFile As String
    Public CurrentFolder As String
    Public CaptionImage As Bitmap
    Public FontName As String
    Public LayoutScale As Single
    Public FontScale As Single
    Public WindowsVersion As String

    Public PhotoInfo As New PhotoMetadata()
    Public MeasureImagePath As String = ""
    Public ItemListFile As String = "Plopaty項目一覧.dat"
    Public AppDataFolder As String = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData)
    ''' <summary>
    ''' Declared as Object, but it holds the string built from AppDataFolder, which must be
    ''' initialized above it.
    ''' </summary>
    Public DragDropFolder As Object = AppDataFolder + "\Galrero\DragDrop"
    Public MaskFolder As String = Environment.GetFolderPath(Environment.SpecialFolder.MyPictures) + "\切り抜き\マスク"
    Public IsFirstRun As Boolean = False
    Public InvertBlackWhite As Boolean = False
    Public CoarseDrag As Boolean = True
    Public OptionFlag As Object = False
    Public EmptyBitmap As New Bitmap(5, 5)
    Public MaskAngle As Integer = 0
    Public ShapeIndex As Integer = 2
    ''' <summary>
    ''' The mask defaults place the center at 80,80 with radii of 60, so the span on each axis runs
    ''' from 20 to 140.
    ''' </summary>
    Public MaskCenterX As Single = 80
    Public MaskCenterY As Single = 80
    Public MaskRadiusX As Single = 60
    Public MaskRadiusY As Single = 60
    Public CaptionAngle As Integer = 0
    Public CaptionCenterX As Single = 80
    Public CaptionCenterY As Single = 80
    Public CaptionRadiusX As Single = 60
    Public CaptionRadiusY As Single = 60
    Public Word As String = "言葉"
    Public WordFontName As String = " "

    Public Enum PasteMode As Integer
        Normal = 0
        Overlay
        Replace
    End Enum

    ''' <summary>
    ''' With these defaults the crop spans 236 minus 20, which is 216 units on each axis.
    ''' </summary>
    Public CropRight As Single = 236, CropLeft As Single = 20, CropTop As Single = 20, CropBottom As Single = 236
    Public FlipHorizontal As Boolean = False

    Public WordLineCount As Integer = 1
    Public SaveFolderMode As Integer = 1
    Public WordBold As Boolean = True
    Public WordItalic As Boolean = False
    Public WordUnderline As Boolean = False
    Public ExactFit As Boolean = False
    Public AllowRotate As Boolean = False
    Public AllowScale As Boolean = False
    Public ShowHint As Boolean = True

    Public CaptionText As String = "* メッセージ *"

    Public CaptionOverlay As New Bitmap(80, 60)

    Public FontSize As Integer = 50
    Public CaptionFillColor As Color = Color.Yellow
    Public CaptionOutlineColor As Color = Color.Red

    ''' <summary>
    ''' All four flags start False because they have no initializer.
    ''' </summary>
    Public IsLocked, IsHidden, IsSaved, InsertCaption As Boolean

    ''' <summary>
    ''' Built once at load from FontName and FontSize as they are at that moment, so later changes
    ''' to either field do not rebuild this font.
    ''' </summary>
    Public CaptionFont As Font = New Font(FontName, FontSize)

    ''' <summary>
    ''' These copies are taken once at load, so later changes to CaptionFillColor or
    ''' CaptionOutlineColor do not reach them.
    ''' </summary>
    Public CaptionAlpha As Integer = CaptionFillColor.A
    Public CaptionFillRed As Integer = CaptionFillColor.R
    Public CaptionFillGreen As Integer = CaptionFillColor.G
    Public CaptionFillBlue As Integer = CaptionFillColor.B

    Public CaptionOutlineAlpha As Integer = CaptionOutlineColor.A
    Public CaptionOutlineRed As Integer = CaptionOutlineColor.R
    Public CaptionOutlineGreen As Integer = CaptionOutlineColor.G
    Public CaptionOutlineBlue As Integer = CaptionOutlineColor.B

    Public ShowMessage As Boolean = True
    Public BlinkGuide As Boolean = True
    Public GridSize As Integer = 8

    Public MaxOpacity As Single = 1

    Public MinOpacity As Single = 0.1

    Public OverwriteSave As Boolean = False

    Public ShrinkOnLoad As Boolean = True

    Public MinimalCrop As Boolean = True
    Public FlipSource As Boolean = False
    Public ShowOnExit As Boolean = True

    Public TextWatermark As Boolean = False

    Public SavePlaceFont As Font = New Font(" ", 9)

    Public TouchPanel As Boolean = False

    ''' <summary>
    ''' The four image paths and PastePositionPath below are built from this folder, so it must stay
    ''' declared before them.
    ''' </summary>
    Public DataFolder As String = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) + "\Galrero\半透明Viewer_"

    Public BeforeCutPath As String = DataFolder + "\切抜前CG.png"    '言葉スライド用の背景＝切抜前CG
    Public AfterCutPath As String = DataFolder + "\切抜後CG.png"    '同じく背景＝切抜後CG　　注意！　最終的に表示されるエリア（切抜き後のB.BMP+C.BMP)
    Public AfterCutOnlyPath As String = DataFolder + "\切抜後のみCG.png"    '透明ＥＸ表示用の背景＝切抜後のB.BMP
    Public AfterCutRangePath As String = DataFolder + "\切抜後範囲のみCG.png"   '透明ＥＸ表示用の最終的に表示されるエリア（切抜き後のB.BMP+C.BMP)

    Public IsCropping As Boolean = False   'ウィンドウをしまうかしまわないか
    Public PastePositionPath As String = DataFolder & "\貼付位置.dat"


    Public IsVistaOrWindows7 As Boolean = False
    Public StatusText As String = "まだ"
    Public IsShowingDialog As Boolean = False
    Public LastActivity As DateTime = Now
    ''' <summary>
    ''' HideIfInactive uses this as the idle limit in seconds and starts beeping 10 seconds before
    ''' it.
    ''' </summary>
    Public IdleSeconds As Integer = 90

    Private DwebpFileName As String = "dwebp.exe"
    Private CwebpFileName As String = "cwebp.exe"
    ''' <summary>
    ''' Private, but it feeds _dwebpPath and _webpBlockFile, the fixed decode output in
    ''' ConvertToBitmap, and the folder check in DetectWebpSupport.
    ''' </summary>
    Private WebpFolder As String = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) + "\Galrero\Webp設定"

    Public _dwebpPath As String = WebpFolder & "\" & DwebpFileName
    ''' <summary>
    ''' If this file exists, DetectWebpSupport reports no WebP support even when the decoder is
    ''' present.
    ''' </summary>
    Public _webpBlockFile As String = WebpFolder & "\WebP禁止.dat"
    Public IsWebpSupported As Boolean = False


    ''' <summary>
    ''' Sets IsShowingDialog and stamps LastActivity before the box opens, so HideIfInactive counts
    ''' idle time from the moment the dialog appears.
    ''' </summary>
    Public Function ShowDialogMessage(ByVal prompt As String, ByVal style As MsgBoxStyle) As MsgBoxResult

        IsShowingDialog = True
        Cursor.Show()
        LastActivity = System.DateTime.Now

        ' SuspendTopMost and RestoreTopMost bracket the message box. The three overloads differ only in
        ' the MsgBox arguments.
        My.Forms.MainForm.SuspendTopMost()
        Dim result As MsgBoxResult = MsgBox(prompt, style)
        My.Forms.MainForm.RestoreTopMost()

        ' Cleared only after the user dismisses the box, so HideIfInactive stays active for the
        ' whole time the dialog is open.
        IsShowingDialog = False

        Return result

    End Function


    Public Function ShowDialogMessage(ByVal prompt As String, ByVal style As MsgBoxStyle, ByVal title As String) As MsgBoxResult

        IsShowingDialog = True
        Cursor.Show()
        LastActivity = System.DateTime.Now
        My.Forms.MainForm.SuspendTopMost()
        Dim result As MsgBoxResult = MsgBox(prompt, style, title)
        My.Forms.MainForm.RestoreTopMost()

        IsShowingDialog = False

        Return result

    End Function

    Public Sub ShowDialogMessage(ByVal prompt As String)

        IsShowingDialog = True
        Cursor.Show()
        LastActivity = System.DateTime.Now

        My.Forms.MainForm.SuspendTopMost()
        MsgBox(prompt)
        My.Forms.MainForm.RestoreTopMost()

        IsShowingDialog = False

    End Sub

    ''' <summary>
    ''' Acts only while a dialog is shown, and at most once per clock second. With IdleSeconds at
    ''' 90, limit is now minus 90 s and warnTime is now minus 80 s. Activity older than 80 s beeps
    ''' on each pass, and activity older than 90 s hides and closes the main form.
    ''' </summary>
    Public Sub HideIfInactive()
        If IsShowingDialog = True Then

            ' Static keeps its value between calls. Only the seconds field is compared, so two
            ' calls exactly a minute apart look like the same second and the second call is
            ' skipped.
            Static lastSecond As Integer = 0

            If lastSecond <> Now.Second Then

                lastSecond = Now.Second
                Dim limit As DateTime = DateAdd(DateInterval.Second, (-IdleSeconds), System.DateTime.Now)
                Dim warnTime As DateTime = DateAdd(DateInterval.Second, 10, limit)

                If LastActivity < warnTime Then
                    My.Computer.Audio.PlaySystemSound(System.Media.SystemSounds.Beep)
                End If

                ' This is checked after the beep, so the last tick beeps and then closes the form.
                If LastActivity < limit Then
                    My.Forms.MainForm.Hide()
                    My.Forms.MainForm.Close()

                    Return
                End If
            End If
        End If

    End Sub

    Public Function ConvertToBitmap(ByVal filePath As String) As Bitmap

        Const outName As String = "\OutWebp.png"

        ' Every decode writes to this same file in WebpFolder.
        Dim file As String = WebpFolder + outName

        Dim ext As String

        ext = Path.GetExtension(filePath)  '拡張子を取得

        Dim source As Bitmap = Nothing

        ' An empty extension skips both branches and leaves source as Nothing.
        If ext <> "" Then

            If ext.ToLower = ".webp" Then

                Dim quote As String = """"

                Dim cmd As String

                ' dwebp always writes to the same OutWebp.png. The previous output is deleted first,
                ' so a decode that writes nothing leaves no earlier image to be taken for this file.
                ' The paths are quoted so spaces in folder names survive.
                cmd = quote + _dwebpPath + quote + " " + quote + filePath + quote + " -o " + quote + file + quote
                IO.File.Delete(file)

                ' Passing True for Wait blocks until dwebp exits, so the existence check that
                ' follows sees the finished output.
                Shell(cmd, AppWinStyle.MinimizedNoFocus, True)

                If IO.File.Exists(file) Then
                    source = Bitmap.FromFile(file)
                End If

            Else
                ' Any extension other than .webp, matched case-insensitively, is read directly by
                ' GDI+.
                source = Bitmap.FromFile(filePath.Replace("\"c, IO.Path.DirectorySeparatorChar))
            End If


        End If

        ' source stays Nothing when the path has no extension or the decoder wrote no file. That
        ' throws, as a file that does not decode does.
        If source Is Nothing Then Throw New ArgumentException("画像を読み込めません: " & filePath)
        ' New Bitmap(width, height) always uses 32-bit ARGB, so the result has that pixel format
        ' whatever format the source had.
        Dim result As Bitmap = New Bitmap(source.Width, source.Height)
        Dim g As Graphics = Graphics.FromImage(result)
        g.DrawImage(source, 0, 0, source.Width, source.Height)
        g.Dispose()
        ' The pixels are copied into a fresh bitmap so the one from Bitmap.FromFile can be
        ' disposed, which releases its hold on the file. The next WebP decode can then delete
        ' OutWebp.png.
        source.Dispose()

        Return result

    End Function

    ''' <summary>
    ''' Runs three file checks in order, and the first one that fails sets False and returns. Only
    ''' after all three pass does it move on to the directory count.
    ''' </summary>
    Public Sub DetectWebpSupport()

        If Directory.Exists(WebpFolder) = False Then
            IsWebpSupported = False
            Return
        End If

        If System.IO.File.Exists(_dwebpPath) = False Then
            IsWebpSupported = False
            Return
        End If


        If System.IO.File.Exists(_webpBlockFile) Then
            IsWebpSupported = False
            Return
        End If

        ' Counts the top-level folders on C:\ whose names begin with "C:\Program Files", ignoring
        ' case. For example, "C:\Program Files" plus "C:\Program Files (x86)" gives 2, which leads
        ' to True; a single match leads to False.
        Dim programFiles As String = "C:\Program Files"
        Dim dirs() As String = System.IO.Directory.GetDirectories("C:\")

        Dim count As Integer = 0

        Dim i As Integer, dirPath As String
        For i = 0 To dirs.Length - 1
            dirPath = dirs(i)
            ' The length test comes before Mid, so shorter names such as "C:\Users" are skipped
            ' rather than compared against a clipped prefix.
            If Len(dirPath) >= Len(programFiles) Then
                If Mid(dirPath, 1, Len(programFiles)).ToLower = programFiles.ToLower Then
                    count += 1
                End If
            End If
        Next i


        If count <= 1 Then
            IsWebpSupported = False
            Return
        End If

        IsWebpSupported = True

    End Sub

End Module
End Namespace
