Imports VB = Microsoft.VisualBasic
Imports System.Security.Permissions 'インポート追加


Imports System.IO


Namespace ImageEditor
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
    Public IsDirty As Boolean
    Public RetryCount As Integer
    Public MaxRetries As Integer
    Public PendingCount As Integer
    Public LastError As String
    Public SelectedIndex As Integer
    Public CurrentFile As String
    Public CurrentFolder As String
    Public PreviewImage As Bitmap
    Public FontName As String
    Public MinScale As Single
    Public MaxScale As Single
    Public ClipboardText As String

    Public Cache As New PhotoMetadata()
    Public Notice As String = ""
    Public ItemListFile As String = "Plopaty項目一覧.dat"
    Public AppDataFolder As String = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData)
    Public DragDropFolder As Object = AppDataFolder + "\Galrero\DragDrop"
    Public MaskFolder As String = Environment.GetFolderPath(Environment.SpecialFolder.MyPictures) + "\切り抜き\マスク"
    Public IsLoaded As Boolean = False
    Public IsPreviewing As Boolean = False
    Public IsEnabled As Boolean = True
    Public OptionFlag As Object = False
    Public EmptyBitmap As New Bitmap(5, 5)
    Public Mode As Integer = 0
    Public Quality As Integer = 2
    Public PreviewWidth As Single = 80
    Public PreviewHeight As Single = 80
    Public FrameWidth As Single = 60
    Public FrameHeight As Single = 60
    Public Index As Integer = 0
    Public MinWidth As Single = 80
    Public MinHeight As Single = 80
    Public MaxWidth As Single = 60
    Public MaxHeight As Single = 60
    Public Word As String = "言葉"
    Public Separator As String = " "

    Public Enum PasteMode As Integer
        ''' <summary>
        ''' Overlay and Replace take 1 and 2 implicitly. Adding a member before them shifts their
        ''' values.
        ''' </summary>
        Normal = 0
        Overlay
        Replace
    End Enum

    Public BoxWidth As Single = 236, BoxX As Single = 20, BoxY As Single = 20, BoxHeight As Single = 236
    Public IsSelecting As Boolean = False

    Public [Step] As Integer = 1
    Public StepCount As Integer = 1
    Public ShowGrid As Boolean = True
    Public IsDragging As Boolean = False
    Public IsDropped As Boolean = False
    Public IsCancelled As Boolean = False
    Public IsResizing As Boolean = False
    Public IsMoving As Boolean = False
    Public ShowHint As Boolean = True

    Public MessageTitle As String = "* メッセージ *"

    Public ThumbnailBitmap As New Bitmap(80, 60)

    Public FontSize As Integer = 50
    Public HighlightColor As Color = Color.Yellow
    Public AlertColor As Color = Color.Red

    Public IsLocked, IsHidden, IsSaved, IsReserved As Boolean

    Public MessageFont As Font = New Font(FontName, FontSize)

    ''' <summary>
    ''' These copies are taken once at load, so later changes to HighlightColor or AlertColor do not
    ''' reach them.
    ''' </summary>
    Public HighlightAlpha As Integer = HighlightColor.A
    Public HighlightRed As Integer = HighlightColor.R
    Public HighlightGreen As Integer = HighlightColor.G
    Public HighlightBlue As Integer = HighlightColor.B

    Public AlertAlpha As Integer = AlertColor.A
    Public AlertRed As Integer = AlertColor.R
    Public AlertGreen As Integer = AlertColor.G
    Public AlertBlue As Integer = AlertColor.B

    Public ShowMessage As Boolean = True
    Public AllowPaste As Boolean = True
    Public GridSize As Integer = 8

    Public DefaultZoom As Single = 1

    Public ZoomStep As Single = 0.1

    Public IsInverted As Boolean = False

    Public AutoSave As Boolean = True

    Public AutoFit As Boolean = True
    Public IsTransparent As Boolean = False
    Public ShowOutline As Boolean = True

    Public IsPinned As Boolean = False

    Public HeaderFont As Font = New Font(" ", 9)

    Public IsModified As Boolean = False

    Public DataFolder As String = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) + "\Galrero\半透明Viewer_"

    ''' <summary>
    ''' These paths are built from DataFolder when the module loads. Reassigning DataFolder
    ''' afterwards leaves them unchanged.
    ''' </summary>
    Public BeforeCutPath As String = DataFolder + "\切抜前CG.png"    '言葉スライド用の背景＝切抜前CG
    Public AfterCutPath As String = DataFolder + "\切抜後CG.png"    '同じく背景＝切抜後CG　　注意！　最終的に表示されるエリア（切抜き後のB.BMP+C.BMP)
    Public AfterCutOnlyPath As String = DataFolder + "\切抜後のみCG.png"    '透明ＥＸ表示用の背景＝切抜後のB.BMP
    Public AfterCutRangePath As String = DataFolder + "\切抜後範囲のみCG.png"   '透明ＥＸ表示用の最終的に表示されるエリア（切抜き後のB.BMP+C.BMP)

    Public IsCropping As Boolean = False   'ウィンドウをしまうかしまわないか
    Public PastePositionPath As String = DataFolder & "\貼付位置.dat"


    Public IsRepositioned As Boolean = False
    Public StatusText As String = "まだ"
    Public IsShowingDialog As Boolean = False
    Public LastActivity As DateTime = Now
    Public IdleSeconds As Integer = 90

    Private DwebpFileName As String = "dwebp.exe"
    Private CwebpFileName As String = "cwebp.exe"
    Private WebpFolder As String = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) + "\Galrero\Webp設定"

    ''' <summary>
    ''' Fixed at load from WebpFolder, in the same way as the paths above.
    ''' </summary>
    Public _dwebpPath As String = WebpFolder & "\" & DwebpFileName
    Public _webpBlockFile As String = WebpFolder & "\WebP禁止.dat"
    Public IsWebpSupported As Boolean = False


    Public Function ShowDialogMessage(ByVal prompt As String, ByVal style As MsgBoxStyle) As MsgBoxResult

        IsShowingDialog = True
        Cursor.Show()
        ' Resetting LastActivity makes the idle timeout in HideIfInactive count from the moment
        ' the dialog opens.
        LastActivity = System.DateTime.Now

        ' SuspendTopMost and RestoreTopMost bracket the message box. The three overloads differ only in
        ' the MsgBox arguments.
        My.Forms.MainForm.SuspendTopMost()
        Dim result As MsgBoxResult = MsgBox(prompt, style)
        My.Forms.MainForm.RestoreTopMost()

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
    ''' Does nothing unless one of the ShowDialogMessage overloads has set IsShowingDialog.
    ''' </summary>
    Public Sub HideIfInactive()
        If IsShowingDialog = True Then

            ' Static keeps lastSecond between calls, so the checks below run at most once per
            ' change of the clock's seconds field, however often this is polled.
            Static lastSecond As Integer = 0

            If lastSecond <> Now.Second Then

                lastSecond = Now.Second
                ' With IdleSeconds = 90, limit is 90 s ago and warnTime is 80 s ago. A dialog idle
                ' past 80 s beeps once per second, and past 90 s the main window is hidden and
                ' closed.
                Dim limit As DateTime = DateAdd(DateInterval.Second, (-IdleSeconds), System.DateTime.Now)
                Dim warnTime As DateTime = DateAdd(DateInterval.Second, 10, limit)

                If LastActivity < warnTime Then
                    My.Computer.Audio.PlaySystemSound(System.Media.SystemSounds.Beep)
                End If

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

        Dim file As String = WebpFolder + outName

        Dim ext As String

        ext = Path.GetExtension(filePath)  '拡張子を取得

        Dim source As Bitmap = Nothing

        If ext <> "" Then

            ' Lower-casing makes ".WEBP" and ".webp" both go through the decoder. Every other
            ' extension is loaded directly.
            If ext.ToLower = ".webp" Then

                Dim quote As String = """"

                Dim cmd As String

                ' dwebp always writes to the same OutWebp.png. The previous output is deleted first,
                ' so a decode that writes nothing leaves no earlier image to be taken for this file.
                ' The paths are quoted so spaces in folder names survive.
                cmd = quote + _dwebpPath + quote + " " + quote + filePath + quote + " -o " + quote + file + quote
                IO.File.Delete(file)

                ' Wait is True, so the existence check below runs only after the decoder process
                ' has exited.
                Shell(cmd, AppWinStyle.MinimizedNoFocus, True)

                If IO.File.Exists(file) Then
                    source = Bitmap.FromFile(file)
                End If

            Else
                source = Bitmap.FromFile(filePath.Replace("\"c, IO.Path.DirectorySeparatorChar))
            End If


        End If

        ' source stays Nothing when the path has no extension or the decoder wrote no file. That
        ' throws, as a file that does not decode does.
        If source Is Nothing Then Throw New ArgumentException("画像を読み込めません: " & filePath)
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
    ''' Support is on only if every check passes. The folder and dwebp.exe must exist, and
    ''' WebP禁止.dat must be absent, before the drive is scanned.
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


        ' The presence of this file turns WebP off even when the decoder is installed.
        If System.IO.File.Exists(_webpBlockFile) Then
            IsWebpSupported = False
            Return
        End If

        ' Counts top-level folders on C:\ whose names begin with "C:\Program Files", ignoring
        ' case. For example, "Program Files" and "Program Files (x86)" both match. Fewer than two
        ' matches leaves support off.
        Dim programFiles As String = "C:\Program Files"
        Dim dirs() As String = System.IO.Directory.GetDirectories("C:\")

        Dim count As Integer = 0

        Dim i As Integer, dirPath As String
        For i = 0 To dirs.Length - 1
            dirPath = dirs(i)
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
