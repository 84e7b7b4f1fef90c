' Sizes and scales the editor window, turns caption edits into re-rendered output, and finds an
' external viewer executable. FitWindowToScreen measures the window frame and the desktop working
' area to set minimum and maximum sizes. Its _maxClientWidth and _maxClientHeight then bound the
' Settings.LayoutScale that UpdateScale derives from the client size. Text typed in InsertTextBox
' is checked on each change and marked as pending, and ApplyTextToViewers pushes it through
' CaptionForm and the render steps. FindViewerInstallations fills ViewerPaths through
' AddViewerPath, then SelectLatestViewer keeps the highest file version.
Namespace ImageEditor
Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

    '取り合えず　初期設定時の余白として取得する。
    '本来の背景画像サイズを保持する
    '表示しているサイズ　の大きさに合わせて　本来の大きさを計算するのに使う。

    Private Sub FitWindowToScreen()
        ' BaseWidth and BaseHeight start from the design client size; UpdateScale divides the
        ' current client size by them to get LayoutScale.
        BaseWidth = _designClientWidth
        BaseHeight = _designClientHeight

        '▼タイトルバーの大きさの差を見つけます。▼
        Settings.LayoutScale = 1
        If Not Settings.IsCropping Then
            ' With command-line arguments and no cropping, the window is pinned to its design
            ' client size. Minimum and maximum both equal the current size, and that client size
            ' becomes UpdateScale's upper clamp.
            If Command() <> "" Then
                Settings.LayoutScale = 1
                Me.ClientSize = New Size(_designClientWidth * Settings.LayoutScale, _designClientHeight * Settings.LayoutScale)
                MaximumSize = Size
                MinimumSize = Size
                _maxClientWidth = Me.ClientSize.Width
                _maxClientHeight = Me.ClientSize.Height
                Exit Sub
            End If
        End If
        Me._guideTicksLeft = 0.01
        ' The form is disabled and shown before measuring so that Size and ClientSize belong to a
        ' real window. The frame thickness that is kept comes from FrameSizeDummyForm, which
        ' overwrites the first measurement.
        Me.Enabled = False
        Me._guideTicksLeft = 0.01
        Me.Show()
        Dim borderWidth As Integer = Size.Width - ClientSize.Width
        Dim borderHeight As Integer = Size.Height - ClientSize.Height
        With My.Forms.FrameSizeDummyForm
            borderWidth = .Width - .ClientSize.Width
            borderHeight = .Height - .ClientSize.Height
        End With
        _chromeWidth = borderWidth
        _chromeHeight = borderHeight
        '▲タイトルバーの大きさの差を見つけます。▲
        BaseWidth = _designClientWidth
        BaseHeight = _designClientHeight
        Me.ClientSize = New Point(BaseWidth, BaseHeight)
        Settings.LayoutScale = 1
        With My.Computer.Screen.WorkingArea 'タスクバーを含まないデスクトップ領域
            Dim areaWidth As Integer = .Width
            Dim areaHeight As Integer = .Height

            '▼最小の大きさを指定する
            Me.MinimumSize = New Point(Me.Width * 0.5, Me.Height * 0.5)
            Settings.LayoutScale = 320 / _designClientWidth
            Settings.LayoutScale = 0.5
            Dim halfWidth As Integer = Me.Width * Settings.LayoutScale
            Dim halfHeight As Integer = Me.Height * Settings.LayoutScale
            If halfWidth > 400 Then
                Settings.LayoutScale = 410 / Me.Width
                Me.MinimumSize = New Point(Me.Width * Settings.LayoutScale, Me.Height * Settings.LayoutScale)
            End If
            '▲最小の大きさを指定する
            Do
                ' LayoutScale shrinks in 0.05 steps until the window fits the working area or the
                ' scale is 0.1 or less. MinimumSize is raised to each size tried.
                Me.ClientSize = New Size(_designClientWidth * Settings.LayoutScale, _designClientHeight * Settings.LayoutScale)
                Me.MinimumSize = Size
                If Me.Width > areaWidth Or Me.Height > areaHeight Then
                    If Settings.LayoutScale > 0.1 Then
                        Settings.LayoutScale = Settings.LayoutScale - 0.05
                    Else
                        Exit Do
                    End If
                Else
                    Exit Do
                End If
            Loop Until True = False

            ' This is the largest client size that keeps the design aspect ratio inside the
            ' working area: bound by width first, then by height if too tall. With a 1920×1040
            ' area, 16×39 frame and 983×595 design, it gives 1904×1152, and 1191 is too tall.
            ' Height then becomes 1001 and width 1001/595×983 ≈ 1654.
            Dim fitWidth As Integer = areaWidth - borderWidth
            Dim fitHeight As Integer = fitWidth / _designClientWidth * _designClientHeight
            If fitHeight + borderHeight > areaHeight Then
                fitHeight = areaHeight - borderHeight 'プライマリーディスプレイ　有効画面
                fitWidth = fitHeight / _designClientHeight * _designClientWidth
            End If

            ' _maxClientWidth and _maxClientHeight hold the largest client size and act as the upper clamp
            ' in UpdateScale.
            _maxClientWidth = fitWidth
            _maxClientHeight = fitHeight
            fitWidth = fitWidth + borderWidth
            fitHeight = fitHeight + borderHeight
            ' The frame is added back so the whole window, not only its client area, is bounded.
            MaximumSize = New Size(fitWidth, fitHeight)

            '▲プライマリーディスプレイ(モニター)の有効画面領域の大きさを指定します
            Me.Size = _originalSize
            Settings.LayoutScale = 1
            Dim centredLeft As Integer
            centredLeft = (areaWidth - Me.Width) / 2

            Dim centredTop As Integer
            centredTop = (areaHeight - Me.Height) / 2

            Me.Location = New Point(centredLeft, centredTop)

        End With
    End Sub

    Private Sub UpdateScale()
        ' Scaling is skipped while minimized and while a call is already running, which
        ' _isRescaling tracks.
        If Me.WindowState = FormWindowState.Minimized Then Exit Sub
        If _isRescaling Then Exit Sub
        _isRescaling = True
        Dim clampedWidth As Integer = ClientSize.Width
        Dim clampedHeight As Integer = ClientSize.Height

        ' If either side exceeds its maximum, both sides take the maximum pair, which keeps the
        ' fitted aspect ratio.
        If clampedWidth > _maxClientWidth Or clampedHeight > _maxClientHeight Then
            clampedWidth = _maxClientWidth
            clampedHeight = _maxClientHeight
        End If

        Dim widthScale As Single = clampedWidth / BaseWidth
        Dim heightScale As Single = clampedHeight / BaseHeight
        Dim widthChange As Integer
        Dim heightChange As Integer
        ' The axis that moved more since _clientWidth/_clientHeight sets the scale. With base
        ' 983×595 and a client going from 983×595 to 1200×620, width moved 217 and height 25, so
        ' the scale is 1200/983 ≈ 1.22.
        widthChange = System.Math.Abs(ClientSize.Width - _clientWidth)
        heightChange = System.Math.Abs(ClientSize.Height - _clientHeight)
        If widthChange >= heightChange Then
            Settings.LayoutScale = widthScale
        Else
            Settings.LayoutScale = heightScale
        End If
        ' These checks lower the scale so that neither scaled base side exceeds the stored maximum
        ' client size.
        If BaseWidth * Settings.LayoutScale > _maxClientWidth Then
            Settings.LayoutScale = _maxClientWidth / BaseWidth
        End If
        If BaseHeight * Settings.LayoutScale > _maxClientHeight Then
            Settings.LayoutScale = _maxClientHeight / BaseHeight
        End If

        Dim Width1 As Integer = (BaseWidth) * Settings.LayoutScale
        Dim Height1 As Integer = (BaseHeight) * Settings.LayoutScale

        _isRescaling = False

    End Sub

    ''' <summary>
    ''' Writes two greeting images to the desktop, named by index as 0_cg000.png and 1_cg000.png.
    ''' </summary>
    Private Sub ShowGreetingImages()

        Dim moji As String
        moji = "A Happy" & vbCrLf & "New Year"
        Dim seki As Integer = 0

        RenderTextImage(moji, seki)

        moji = "Merry" & vbCrLf & "Xmas"
        seki = 1

        RenderTextImage(moji, seki)

    End Sub

    Private Sub RenderTextImage(ByVal moji As String, ByVal seki As Integer)

        Dim bmp As New Bitmap(400, 400)

        Dim g As Graphics = Graphics.FromImage(bmp)

        Dim flont As Font
        Dim flont_size As Integer = 30
        Dim mejizai As SizeF
        ' The font grows from 30 points one step at a time while the text still fits in 400×400.
        ' The first size that reaches 400 in width or height is kept, and each rejected font is
        ' disposed.
        Do
            flont = New Font("Blackletter686 BT", flont_size, (FontStyle.Bold) Or (FontStyle.Italic))
            mejizai = g.MeasureString(moji, flont)
            If mejizai.Width < 400.0! And mejizai.Height < 400.0! Then
                flont.Dispose()
                flont_size += 1
                Continue Do
            End If
            Exit Do
        Loop Until True = False

        Dim Width3 As Integer

        Width3 = mejizai.Width
        Dim Height3 As Integer
        Height3 = mejizai.Height
        ' The 400×400 bitmap was only for measuring. A new one is sized to the measured text,
        ' filled white, and the text is drawn at the origin.
        g.Dispose()
        bmp.Dispose()
        bmp = New Bitmap(Width3, Height3)
        g = Graphics.FromImage(bmp)

        g.FillRectangle(Brushes.White, 0, 0, Width3, Height3)
        g.DrawString(moji, flont, Brushes.Black, 0, 0)

        Dim file_pas As String = Environment.GetFolderPath(Environment.SpecialFolder.Desktop) & "\" & seki & "_cg000.png"
        bmp.Save(file_pas, System.Drawing.Imaging.ImageFormat.Png)
        g.Dispose()
        flont.Dispose()
        bmp.Dispose()

    End Sub

    Private Sub OnInsertTextMouseLeave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles InsertTextBox.MouseLeave
        ' The static starts as "$", so the first mouse-leave applies the text unless it is exactly
        ' "$". Later leaves apply it only when it differs from what was last applied here.
        Static _lastCaption As String = "$"
        If _lastCaption <> InsertTextBox.Text Then
            _lastCaption = InsertTextBox.Text
            ApplyTextToViewers()
        End If
    End Sub

    Private Sub OnInsertTextMouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles InsertTextBox.MouseUp
    End Sub

    Private Sub OnInputTextEdited(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles InsertTextBox.TextChanged
        ' No check runs during loading, so text set then is taken as is.
        If _isLoading Then Exit Sub
        Dim mojiretu As String
        Dim tadashii As Boolean
        Dim tokushu As Boolean = False
        mojiretu = InsertTextBox.Text

        Dim kensa As New CutoutSettingsFile
        ' The check's outcome is read from tadashii. It is computed before the special cases
        ' below, which bypass it.
        kensa.VerifyRoundTrip(mojiretu, tadashii)

        '全部消した時、改行を消した時は文字のチェックをせずに次に進む
        If Len(mojiretu) <= 2 Then
            If mojiretu = "" Then
                InsertTextBox.Text = ""
                tokushu = True
            ElseIf mojiretu = " " Or mojiretu = "　" Then
                InsertTextBox.Text = " "
                tokushu = True
            ElseIf mojiretu = vbCrLf Then
                InsertTextBox.Text = ""
                tokushu = True
            End If
        End If
        If Not tokushu Then
            ' Invalid text reverts to Settings.CaptionText, the last applied caption, and nothing
            ' is marked pending.
            If Not tadashii Then Settings.ShowDialogMessage("この文字は使えません") : InsertTextBox.Text = Settings.CaptionText : Exit Sub
        End If

        ' Only a real change records the edit time and sets _hasPendingTextChange; nothing is
        ' rendered here.
        Static _lastInput As String = "$"
        If _lastInput <> InsertTextBox.Text Then '新しい文字<>古い文字
            _lastInput = InsertTextBox.Text
            _lastTextChangeTime = Now
            _hasPendingTextChange = True
        End If
    End Sub

    Private Sub ApplyTextToViewers()
        '▼文字が変わった時の処理準備▼始まり
        InsertTextBox.BackColor = Color.LightGray
        InsertTextBox.Refresh() '更新


        ' A zero caption length first gets a one-space caption, which the textbox text then
        ' replaces.
        If My.Forms.CaptionForm.CaptionLength = 0 Then
            Settings.CaptionText = " "
            My.Forms.CaptionForm.CaptionLength = Len(Settings.CaptionText)
        End If


        ' The caption goes into CaptionForm as text, length and selection, and is applied before
        ' any render step reads it.
        Settings.CaptionText = InsertTextBox.Text
        My.Forms.CaptionForm.CaptionBox.Text = Settings.CaptionText
        '▼抜き出した文字列を代入する
        My.Forms.CaptionForm.CaptionLength = Len(Settings.CaptionText)
        '▲抜き出した文字列を代入する

        '▼選択範囲を取得する▼
        My.Forms.CaptionForm.SetCaption(Settings.CaptionText)
        '▲選択範囲を取得する▲
        '▼
        My.Forms.CaptionForm.CaptionBox.Text = Settings.CaptionText
        '▲
        My.Forms.CaptionForm.ApplyCaption()

        RenderRotation() '表示
        FinalImageBox.Refresh() '更新

        '★▼表示を変える▼
        _needsRedraw = True
        RenderOverlays()
        UpdatePreview()


        ApplyCrop()

        RefreshLabels()

        _needsRedraw = False
        RenderRotation()
        FinalImageBox.Refresh() '更新


        InsertTextBox.BackColor = Control.DefaultBackColor
        InsertTextBox.Refresh() '更新
    End Sub

    Private Sub FindViewerInstallations()
        ' Two or more slots mean the search already ran, so it is not repeated.
        If ViewerPaths.Length >= 2 Then Exit Sub

        SelectedViewerPath = Application.StartupPath & "\半透明Viewer2.exe"

        ' Slot 0 stays Nothing, and slot 1 holds the startup-folder path without an existence
        ' check. AddViewerPath appends found paths after these slots.
        ReDim ViewerPaths(1)

        ViewerPaths(1) = SelectedViewerPath

        ' Install folders are tried under the Program Files path with "\", " (x86)\" and "(x86)\"
        ' joined on, for both viewer folder names and the launcher folder.
        Dim apppas1 As String = Environment.GetFolderPath( _
                     Environment.SpecialFolder.ProgramFiles)
        Dim apppas2 As String = apppas1 & "\Galrero\半透明Viewer"
        If System.IO.Directory.Exists(apppas2) Then
            AddViewerPath(apppas2)
        End If

        apppas2 = apppas1 & "\Galrero\半透明Viewer改"
        If System.IO.Directory.Exists(apppas2) Then
            AddViewerPath(apppas2)
        End If

        apppas2 = apppas1 & " (x86)\Galrero\半透明Viewer"
        If System.IO.Directory.Exists(apppas2) Then
            AddViewerPath(apppas2)
        End If

        apppas2 = apppas1 & " (x86)\Galrero\半透明Viewer改"
        If System.IO.Directory.Exists(apppas2) Then
            AddViewerPath(apppas2)
        End If

        apppas2 = apppas1 & "(x86)\Galrero\半透明Viewer"
        If System.IO.Directory.Exists(apppas2) Then
            AddViewerPath(apppas2)
        End If

        apppas2 = apppas1 & "(x86)\Galrero\半透明Viewer改"
        If System.IO.Directory.Exists(apppas2) Then
            AddViewerPath(apppas2)
        End If

        apppas2 = apppas1 & "\Galrero\DragDrop機能拡張ランチャ\DragDrop用"
        If System.IO.Directory.Exists(apppas2) Then
            AddViewerPath(apppas2)
        End If

        apppas2 = apppas1 & "(x86)\Galrero\DragDrop機能拡張ランチャ\DragDrop用"
        If System.IO.Directory.Exists(apppas2) Then
            AddViewerPath(apppas2)
        End If

        apppas2 = apppas1 & " (x86)\Galrero\DragDrop機能拡張ランチャ\DragDrop用"
        If System.IO.Directory.Exists(apppas2) Then
            AddViewerPath(apppas2)
        End If

        ' A Unicode list file in the roaming AppData folder names files, one per line.
        Dim roamingFolder As String = System.Environment.GetFolderPath(System.Environment.SpecialFolder.ApplicationData)

        Dim launcherFolder = roamingFolder & "\Galrero\起動時刻管理_"
        If System.IO.File.Exists(launcherFolder & "\保存NormalFile.dat") Then
            Dim listedFile As String

            Dim file As String = launcherFolder & "\保存NormalFile.dat"
            Dim sr As System.IO.StreamReader
            sr = My.Computer.FileSystem.OpenTextFileReader(file, System.Text.Encoding.Unicode)

            listedFile = ""
            Do
                Try
                    ' Reading stops on a read error, an empty line, a line reading "end" in any
                    ' case, or the end of the file. At the end ReadLine gives Nothing, which VB
                    ' treats as equal to "".
                    listedFile = sr.ReadLine
                Catch ex As Exception
                    Exit Do
                End Try
                If listedFile = "" Then Exit Do
                If listedFile.ToLower = "end" Then Exit Do
                If System.IO.File.Exists(listedFile) = False Then
                    '存在しないファイルだった時
                    Continue Do
                End If
                Dim fileName = System.IO.Path.GetFileName(listedFile)
                fileName = fileName.ToLower
                ' For a listed sample2.png or sample3.png, the viewer is sought in the EXE色々
                ' folder next to that file's folder. The search ends at the first one found.
                If fileName = "sample2.png" Or fileName = "sample3.png" Then
                    Dim folder As String = System.IO.Path.GetDirectoryName(listedFile)
                    Dim parentFolder As String = System.IO.Path.GetDirectoryName(folder)
                    folder = parentFolder & "\EXE色々"
                    Dim foundPath = AddViewerPath(folder)
                    If foundPath <> "" Then Exit Do
                End If
            Loop

            sr.Close()
        End If
        SelectLatestViewer()
    End Sub

    ''' <summary>
    ''' Returns the first existing viewer executable in folder, or "" if there is none. A found path
    ''' is appended as the new last slot of ViewerPaths.
    ''' </summary>
    Private Function AddViewerPath(ByVal folder As String) As String
        Dim exePath As String
        Dim suffixNumber As String = CStr(0)
        Dim suffix As String = ""
        ' Each round tries the plain, underscore and variant names with one suffix. The suffix
        ' runs "", "1" … "9", so there are at most ten rounds.
        Do
            exePath = folder & "\半透明Viewer" & suffix & ".exe"
            If System.IO.File.Exists(exePath) Then

            Else
                exePath = folder & "\半透明Viewer" & suffix & "_.exe"
                If System.IO.File.Exists(exePath) Then
                    Exit Do
                End If

                exePath = folder & "\半透明Viewer改" & suffix & ".exe"
                If System.IO.File.Exists(exePath) Then
                    Exit Do
                End If

                '▼同じフォルダーに　半透明Viewer.exeが存在しない時
                suffixNumber += 1
                suffix = suffixNumber.ToString()
                If suffixNumber <= 9 Then Continue Do
                '▲同じフォルダーに　半透明Viewer.exeが存在しない時
                Return ""
            End If
            Exit Do
        Loop Until False = True

        Dim slot As Integer = ViewerPaths.Length

        ReDim Preserve ViewerPaths(slot)

        ViewerPaths(slot) = exePath

        Return exePath

    End Function

    Private Sub SelectLatestViewer()
        ' It returns early only when just the two initial slots exist and no path is selected.
        If ViewerPaths.Length <= 2 Then
            If SelectedViewerPath = "" Then
                Exit Sub

            End If
        End If

        Dim viewerPath As String
        Dim report As String = ""
        Dim latestVersion As New Version()
        Dim latestIndex As Integer = 0

        For slotIndex As Integer = 0 To ViewerPaths.Length - 1
            viewerPath = ViewerPaths(slotIndex)
            ' File.Exists gives False for Nothing, so empty slot 0 is skipped along with missing
            ' files.
            If System.IO.File.Exists(viewerPath) = False Then Continue For
            ' Equal versions keep the earlier slot because the comparison is strict.
            Dim info = System.Diagnostics.FileVersionInfo.GetVersionInfo(viewerPath)
            Dim fileVersion As New Version(info.FileMajorPart, info.FileMinorPart, info.FileBuildPart, info.FilePrivatePart)
            ' File versions are compared as numbers, part by part, so 10.0 ranks above 9.9.
            ' latestIndex stays 0, the empty slot, if no listed file exists.
            If fileVersion > latestVersion Then latestVersion = fileVersion : latestIndex = slotIndex

            report = report & info.FileVersion & vbCrLf
            report = report & ViewerPaths(slotIndex) & vbCrLf
        Next
        '▲全てのフォルダーを調べて　最新ヴァージョンのファイルのパスを取得する。

        Dim latestPath = ViewerPaths(latestIndex)
        ' With no viewer found, none is selected and the callers open the file by itself.
        If latestPath Is Nothing Then SelectedViewerPath = "" : Exit Sub
        Dim latestInfo = System.Diagnostics.FileVersionInfo.GetVersionInfo(latestPath)
        '▲最新バージョンの情報を表示する。ver/path

        report = report & vbCrLf & vbCrLf
        report = report & latestInfo.FileVersion & vbCrLf
        report = report & ViewerPaths(latestIndex) & vbCrLf
        ' The newest existing viewer replaces SelectedViewerPath, and it can differ from the
        ' startup-folder copy in slot 1.
        SelectedViewerPath = ViewerPaths(latestIndex)

    End Sub

    Private Sub ResetBaseSize()
        ' The base dimensions are reset at scale 1, so scaled sizes and scroll conversions start
        ' unscaled.
        BaseWidth = 983
        BaseHeight = 595
        Settings.LayoutScale = 1
    End Sub

    Private Sub CaptureScrollOffset()

        ' AutoScrollPosition reads negative, so the stored offsets are negative unscaled values:
        ' -300 at scale 1.5 stores -200.
        _scrollOffsetX = (ScrollPanel.AutoScrollPosition.X) / Settings.LayoutScale
        _scrollOffsetY = (ScrollPanel.AutoScrollPosition.Y) / Settings.LayoutScale

    End Sub

    Private Sub RestoreScrollOffset()
        ' Offsets convert back at the current scale: a stored -200 at scale 2 gives -400, which is
        ' set as 400 and reads back as -400, equal to wanted.
        Dim scrollX As Integer = (_scrollOffsetX) * Settings.LayoutScale
        Dim scrollY As Integer = (_scrollOffsetY) * Settings.LayoutScale

        ' AutoScrollPosition reads back negative but must be set with positive values.
        ScrollPanel.AutoScrollPosition = New Point(-scrollX, -scrollY)
        ScrollPanel.Refresh()

        Dim actual As Point = ScrollPanel.AutoScrollPosition
        Dim wanted As New Point(scrollX, scrollY)
        Dim tries As Integer = 0
        ' The panel may not take the position at once, so it is set up to ten times. From the
        ' third try it sleeps 100 ms, about 0.8 s at most, then returns.
        Do Until actual = wanted
            ScrollPanel.AutoScrollPosition = New Point(-scrollX, -scrollY)
            ScrollPanel.Refresh()
            actual = ScrollPanel.AutoScrollPosition
            tries += 1
            If tries >= 3 Then Threading.Thread.Sleep(100)
            If tries >= 10 Then
                Exit Sub
            End If
        Loop

    End Sub

    Private Sub NoOperation()
    End Sub

End Class
End Namespace
