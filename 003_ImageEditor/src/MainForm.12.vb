Namespace ImageEditor
Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

    '取り合えず　初期設定時の余白として取得する。
    '本来の背景画像サイズを保持する
    '表示しているサイズ　の大きさに合わせて　本来の大きさを計算するのに使う。

    Private Sub FitWindowToScreen()
        BaseWidth = _batchSize
        BaseHeight = _batchIndex

        '▼タイトルバーの大きさの差を見つけます。▼
        Settings.LayoutScale = 1
        If Not Settings.IsCropping Then
            ' When there are command-line arguments and no cropping, the window is locked to the
            ' base size at scale 1 and no fitting is done.
            If Command() <> "" Then
                Settings.LayoutScale = 1
                Me.ClientSize = New Size(_batchSize * Settings.LayoutScale, _batchIndex * Settings.LayoutScale)
                MaximumSize = Size
                MinimumSize = Size
                _fontSize = Me.ClientSize.Width
                _lineSpacing = Me.ClientSize.Height
                Exit Sub
            End If
        End If
        ' Shown almost transparent and disabled so the frame size can be measured without the user
        ' seeing or using it.
        Me.Opacity = 0.01
        Me.Enabled = False
        Me.Opacity = 0.01
        Me.Show()
        Dim clientSize1 = ClientSize
        Dim size1 = Size
        Dim my_Width As Integer = size1.Width - clientSize1.Width
        Dim my_Height As Integer = size1.Height - clientSize1.Height
        ' The dummy form's frame measurement replaces the one just taken from this window.
        With My.Forms.FrameSizeDummyForm
            my_Width = .Width - .ClientSize.Width
            my_Height = .Height - .ClientSize.Height
        End With
        _chromeWidth = my_Width
        _chromeHeight = my_Height
        '▲タイトルバーの大きさの差を見つけます。▲
        BaseWidth = _batchSize
        BaseHeight = _batchIndex
        Me.ClientSize = New Point(BaseWidth, BaseHeight)
        Settings.LayoutScale = 1
        With My.Computer.Screen.WorkingArea 'タスクバーを含まないデスクトップ領域
            Dim wax1 As Integer = .Width
            Dim hax1 As Integer = .Height

            '▼最小の大きさを指定する
            Me.MinimumSize = New Point(Me.Width * 0.5, Me.Height * 0.5)
            Settings.LayoutScale = 320 / _batchSize
            Settings.LayoutScale = 0.5
            Dim ctmp1 As Integer = Me.Width * Settings.LayoutScale
            Dim ctmp12 As Integer = Me.Height * Settings.LayoutScale
            ' Above 400 px at half scale, the minimum is recomputed so the window is 410 px wide.
            If ctmp1 > 400 Then
                Settings.LayoutScale = 410 / Me.Width
                Me.MinimumSize = New Point(Me.Width * Settings.LayoutScale, Me.Height * Settings.LayoutScale)
            End If
            '▲最小の大きさを指定する
            Do
                ' Shrink by 0.05 steps until the whole window fits the working area. Below 0.1 the
                ' window is left larger than the screen.
                Me.ClientSize = New Size(_batchSize * Settings.LayoutScale, _batchIndex * Settings.LayoutScale)
                Me.MinimumSize = Size
                If Me.Width > wax1 Or Me.Height > hax1 Then
                    If Settings.LayoutScale > 0.1 Then
                        Settings.LayoutScale = Settings.LayoutScale - 0.05
                    Else
                        Exit Do
                    End If
                Else
                    Exit Do
                End If
            Loop Until True = False

            Dim wax21 As Integer = wax1 - my_Width
            ' Fill the working-area width and derive the height from the base aspect. Example:
            ' area 1920x1040, chrome 16x39, base 983x595. Width 1904 gives height 1152, and
            ' 1152+39 exceeds 1040, so height becomes 1001 and width becomes 1654.
            Dim hax21 As Integer = wax21 / _batchSize * _batchIndex
            If hax21 + my_Height > hax1 Then
                hax21 = hax1 - my_Height 'プライマリーディスプレイ　有効画面
                wax21 = hax21 / _batchIndex * _batchSize
            End If

            ' _fontSize and _lineSpacing hold the largest client size and act as the upper clamp
            ' in UpdateScale.
            _fontSize = wax21
            _lineSpacing = hax21
            wax21 = wax21 + my_Width
            hax21 = hax21 + my_Height
            MaximumSize = New Size(wax21, hax21)

            '▲プライマリーディスプレイ(モニター)の有効画面領域の大きさを指定します
            Me.Size = _originalSize
            Settings.LayoutScale = 1
            Dim wax001 As Integer
            wax001 = (wax1 - Me.Width) / 2

            Dim hax001 As Integer
            hax001 = (hax1 - Me.Height) / 2

            ' Centred on the working area's size, which assumes it starts at the origin.
            Me.Location = New Point(wax001, hax001)

        End With
    End Sub

    Private Sub UpdateScale()
        If Me.WindowState = FormWindowState.Minimized Then Exit Sub
        ' Guard against re-entry while the scale is being recomputed.
        If _fontItalic Then Exit Sub
        _fontItalic = True
        Dim Width As Integer = ClientSize.Width
        Dim Height As Integer = ClientSize.Height

        If Width > _fontSize Or Height > _lineSpacing Then
            Width = _fontSize
            Height = _lineSpacing
        End If

        Dim aql_a As Single = Width / BaseWidth
        Dim bgd_a As Single = Height / BaseHeight
        Dim kav As Integer
        Dim kay As Integer
        kav = System.Math.Abs(ClientSize.Width - _clientWidth)
        kay = System.Math.Abs(ClientSize.Height - _clientHeight)
        ' The scale follows whichever axis changed more from the stored client size. It is then
        ' clamped so neither base side exceeds the maximum client size.
        If kav >= kay Then
            Settings.LayoutScale = aql_a
        Else
            Settings.LayoutScale = bgd_a
        End If
        If BaseWidth * Settings.LayoutScale > _fontSize Then
            Settings.LayoutScale = _fontSize / BaseWidth
        End If
        If BaseHeight * Settings.LayoutScale > _lineSpacing Then
            Settings.LayoutScale = _lineSpacing / BaseHeight
        End If

        Dim Width1 As Integer = (BaseWidth) * Settings.LayoutScale
        Dim Height1 As Integer = (BaseHeight) * Settings.LayoutScale

        _fontItalic = False

    End Sub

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
        Do
            Dim str As String = "Blackletter686 BT"
            flont = New Font(str, flont_size, (FontStyle.Bold) Or (FontStyle.Italic))
            mejizai = g.MeasureString(moji, flont)
            ' The size grows until the text reaches 400 in either direction. The final font is the
            ' first one that does not fit, so the picture is at least 400 px on one side.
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
        g.Dispose()
        bmp.Dispose()
        bmp = New Bitmap(Width3, Height3)
        g = Graphics.FromImage(bmp)

        g.FillRectangle(Brushes.White, 0, 0, Width3, Height3)
        g.DrawString(moji, flont, Brushes.Black, 0, 0)

        ' A fixed name per seki, so an existing picture on the desktop is overwritten.
        Dim file_pas As String = Environment.GetFolderPath(Environment.SpecialFolder.Desktop) & "\" & seki & "_cg000.png"
        bmp.Save(file_pas, System.Drawing.Imaging.ImageFormat.Png)
        g.Dispose()
        flont.Dispose()
        bmp.Dispose()

    End Sub

    Private Sub OnCaptionTextChanged(ByVal age1 As System.Object, ByVal age2 As System.EventArgs) Handles SearchTextBox.MouseLeave
        ' Seeded with "$" so the first MouseLeave applies unless the text is exactly "$". After
        ' that it applies only when the text changed since the last apply.
        Static _lastCaption As String = "$"
        If _lastCaption <> SearchTextBox.Text Then
            _lastCaption = SearchTextBox.Text
            ApplyTextToViewers()
        End If
    End Sub

    Private Sub OnPanelMouseMove(ByVal age1 As System.Object, ByVal age2 As System.Windows.Forms.MouseEventArgs) Handles SearchTextBox.MouseUp
    End Sub

    Private Sub OnInputTextEdited(ByVal age1 As System.Object, ByVal age2 As System.EventArgs) Handles SearchTextBox.TextChanged
        If _isLoading Then Exit Sub
        Dim mojiretu As String
        Dim tadashii As Boolean
        Dim tokushu As Boolean = False
        mojiretu = SearchTextBox.Text

        Dim kensa As New CutoutSettingsFile
        kensa.VerifyRoundTrip(mojiretu, tadashii)

        '全部消した時、改行を消した時は文字のチェックをせずに次に進む
        If Len(mojiretu) <= 2 Then
            If mojiretu = "" Then
                SearchTextBox.Text = ""
                tokushu = True
            ElseIf mojiretu = " " Or mojiretu = "　" Then
                SearchTextBox.Text = " "
                tokushu = True
            ElseIf mojiretu = vbCrLf Then
                SearchTextBox.Text = ""
                tokushu = True
            End If
        End If
        If Not tokushu Then
            ' Rejected input reverts to the last applied caption.
            If Not tadashii Then Settings.ShowDialogMessage("この文字は使えません") : SearchTextBox.Text = Settings.CaptionText : Exit Sub
        End If

        Static _lastInput As String = "$"
        If _lastInput <> SearchTextBox.Text Then '新しい文字<>古い文字
            _lastInput = SearchTextBox.Text
            ' Only records the change. The viewers are updated elsewhere, from
            ' _hasPendingTextChange and the time stamp.
            _lastActionTime2 = Now
            _hasPendingTextChange = True
        End If
    End Sub

    Private Sub ApplyTextToViewers()
        '▼文字が変わった時の処理準備▼始まり
        SearchTextBox.BackColor = Color.LightGray
        SearchTextBox.Refresh() '更新


        ' An empty caption is first primed with a single space.
        If My.Forms.CaptionForm.CaptionLength = 0 Then
            Settings.CaptionText = " "
            My.Forms.CaptionForm.CaptionLength = Len(Settings.CaptionText)
        End If


        Settings.CaptionText = SearchTextBox.Text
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
        PreviewPicture.Refresh() '更新

        '★▼表示を変える▼
        _needsRedraw = True
        RenderOverlays()
        UpdatePreview()


        ApplyCrop()

        RefreshLabels()

        _needsRedraw = False
        RenderRotation()
        PreviewPicture.Refresh() '更新


        SearchTextBox.BackColor = Control.DefaultBackColor
        SearchTextBox.Refresh() '更新
    End Sub

    Private Sub FindViewerInstallations()
        ' After the first run the array has two or more slots, so the search happens only once.
        ' ViewerPaths must already be assigned before this is called.
        If ViewerPaths.Length >= 2 Then Exit Sub

        SelectedViewerPath = Application.StartupPath & "\半透明Viewer2.exe"

        ' Slot 0 is left Nothing, and slot 1 holds the copy beside the program. Found folders are
        ' appended after them.
        ReDim ViewerPaths(1)

        ViewerPaths(1) = SelectedViewerPath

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

        Dim tc As String = System.Environment.GetFolderPath(System.Environment.SpecialFolder.ApplicationData)

        Dim tc2 = tc & "\Galrero\起動時刻管理_"
        If System.IO.File.Exists(tc2 & "\保存NormalFile.dat") Then
            Dim bz As String

            Dim file As String = tc2 & "\保存NormalFile.dat"
            Dim sr As System.IO.StreamReader
            sr = My.Computer.FileSystem.OpenTextFileReader(file, System.Text.Encoding.Unicode)

            bz = ""
            Do
                Try
                    bz = sr.ReadLine
                Catch ex As Exception
                    Exit Do
                End Try
                ' ReadLine returns Nothing at the end of the file, and VB treats Nothing as equal
                ' to "", so the end of the file, a blank line or "end" all stop the scan.
                If bz = "" Then Exit Do
                If bz.ToLower = "end" Then Exit Do
                If System.IO.File.Exists(bz) = False Then
                    '存在しないファイルだった時
                    Continue Do
                End If
                Dim aa = System.IO.Path.GetFileName(bz)
                aa = aa.ToLower
                ' A listed sample image marks an install. The viewer is looked for in EXE色々 under
                ' the parent of the image's folder, and the first hit ends the scan.
                If aa = "sample2.png" Or aa = "sample3.png" Then
                    Dim bc As String = System.IO.Path.GetDirectoryName(bz)
                    Dim bc1_ As String = System.IO.Path.GetDirectoryName(bc)
                    bc = bc1_ & "\EXE色々"
                    Dim tv = AddViewerPath(bc)
                    If tv <> "" Then Exit Do
                End If
            Loop

            sr.Close()
        End If
        SelectLatestViewer()
    End Sub

    Private Function AddViewerPath(ByVal chiz As String) As String
        Dim f As String
        Dim f8 As String = CStr(0)
        Dim tb As String = ""
        Do
            f = chiz & "\半透明Viewer" & tb & ".exe"
            If System.IO.File.Exists(f) Then

            Else
                f = chiz & "\半透明Viewer" & tb & "_.exe"
                If System.IO.File.Exists(f) Then
                    Exit Do
                End If

                f = chiz & "\半透明Viewer改" & tb & ".exe"
                If System.IO.File.Exists(f) Then
                    Exit Do
                End If

                '▼同じフォルダーに　半透明Viewer.exeが存在しない時
                f8 += 1
                tb = f8.ToString()
                If f8 <= 9 Then Continue Do
                '▲同じフォルダーに　半透明Viewer.exeが存在しない時
                Return ""
            End If
            Exit Do
        Loop Until False = True

        ' Each hit grows ViewerPaths by one slot. A folder adds at most one file, the first name
        ' matched for the lowest suffix.
        Dim cw As Integer = ViewerPaths.Length

        ReDim Preserve ViewerPaths(cw)

        ViewerPaths(cw) = f

        Return f

    End Function

    Private Sub SelectLatestViewer()
        ' Returns early only when there are no appended entries and nothing is selected yet.
        If ViewerPaths.Length <= 2 Then
            If SelectedViewerPath = "" Then
                Exit Sub

            End If
        End If

        Dim f7 As String
        Dim tb As String = ""
        Dim wo As New Version()
        Dim tw As Integer = 0

        For f8 As Integer = 0 To ViewerPaths.Length - 1
            f7 = ViewerPaths(f8)
            If System.IO.File.Exists(f7) = False Then Continue For
            Dim ih = System.Diagnostics.FileVersionInfo.GetVersionInfo(f7)
            Dim wq As New Version(ih.FileMajorPart, ih.FileMinorPart, ih.FileBuildPart, ih.FilePrivatePart)
            ' File versions are compared as numbers, part by part, so 10.0 ranks above 9.9. tw
            ' stays 0, the empty slot, if no listed file exists.
            If wq > wo Then wo = wq : tw = f8

            tb = tb & ih.FileVersion & vbCrLf
            tb = tb & ViewerPaths(f8) & vbCrLf
        Next
        '▲全てのフォルダーを調べて　最新ヴァージョンのファイルのパスを取得する。

        Dim fup = ViewerPaths(tw)
        ' With no viewer found, none is selected and the callers open the file by itself.
        If fup Is Nothing Then SelectedViewerPath = "" : Exit Sub
        Dim vi = System.Diagnostics.FileVersionInfo.GetVersionInfo(fup)
        '▲最新バージョンの情報を表示する。ver/path

        tb = tb & vbCrLf & vbCrLf
        tb = tb & vi.FileVersion & vbCrLf
        tb = tb & ViewerPaths(tw) & vbCrLf
        SelectedViewerPath = ViewerPaths(tw)

    End Sub

    Private Sub ResetBaseSize()
        BaseWidth = 983
        BaseHeight = 595
        Settings.LayoutScale = 1
    End Sub

    Private Sub CaptureScrollOffset()

        ' Dividing by the current scale stores the offset in unscaled image units, so
        ' RestoreScrollOffset can multiply by whatever scale is current then.
        _scrollOffsetX = (ScrollPanel.AutoScrollPosition.X) / Settings.LayoutScale
        _scrollOffsetY = (ScrollPanel.AutoScrollPosition.Y) / Settings.LayoutScale

    End Sub

    Private Sub RestoreScrollOffset()
        Dim ae As Integer = (_scrollOffsetX) * Settings.LayoutScale
        Dim ofb As Integer = (_scrollOffsetY) * Settings.LayoutScale

        ' AutoScrollPosition reads back negative but must be set with positive values.
        ScrollPanel.AutoScrollPosition = New Point(-ae, -ofb)
        ScrollPanel.Refresh()

        Dim szp11 As Point = ScrollPanel.AutoScrollPosition
        Dim szp As New Point(ae, ofb)
        Dim com As Integer = 0
        ' The getter returns negative offsets, so the loop succeeds once the read-back equals the
        ' stored pair. It retries at most ten times and sleeps 100 ms from the third try on, which
        ' blocks the UI for up to 0.8 s.
        Do Until szp11 = szp
            ScrollPanel.AutoScrollPosition = New Point(-ae, -ofb)
            ScrollPanel.Refresh()
            szp11 = ScrollPanel.AutoScrollPosition
            com += 1
            If com >= 3 Then Threading.Thread.Sleep(100)
            If com >= 10 Then
                Exit Sub
            End If
        Loop

    End Sub

    Private Sub NoOperation()
    End Sub

End Class
End Namespace
