' Saves the cutout editor's settings held in Settings to a line-based text file in the user's
' application data folder, and loads them back. Initialize resolves the paths, then CheckHeader
' validates the file and ReadSettings applies it. A missing, mismatched or unreadable file is
' replaced by ResetDefaults followed by RewriteSettings. The file holds a header line, one value
' per line in a fixed order, a footer line, then an item count and a 0. WriteSettings and
' ReadSettings must list the fields in the same order, and CountItems and CheckHeader must count
' items the same way.
Imports System.Drawing.Imaging
Imports System.IO
Namespace ImageEditor
Partial Public Class CutoutSettingsFile
    ''' <summary>
    ''' Holds only the file name until Initialize puts the data folder in front of it, so Initialize
    ''' must run while it is still a bare name; every later read and write uses the full path.
    ''' </summary>
    Public FilePath As String = "形状切抜設定4.dat"
    ''' <summary>
    ''' The item count written after the footer: WriteSettings counts the items it has just written,
    ''' as CheckHeader counts them.
    ''' </summary>
    Dim savedCount As Integer = 0          '保存データ個数カウンタ
    ''' <summary>
    ''' Must match the first line of the file exactly; changing it makes CheckHeader reject each
    ''' existing file, which is then reset to defaults and rewritten.
    ''' </summary>
    Dim headerText As String = "＊＊＊＊　　即切抜変更設定 19/11/171 Ver.0.9973（いじった場合の動作は保証されません）　　＊＊＊＊"
    ''' <summary>
    ''' Ends the values: the counting loops in CountItems and CheckHeader stop on the first item
    ''' equal to this text, so no saved value may equal it.
    ''' </summary>
    Dim footerText As String = "＊＊＊＊　　ＥＮＤ　　＊＊＊＊"

    ''' <summary>
    ''' Holds the CheckResult of the latest CheckHeader pass; each pass sets it in every branch
    ''' before testing it.
    ''' </summary>
    Dim checkState As Integer          '読み込んだ情報の成否確認フラグ
    'ユーザローカルデータ
    Dim appDataFolder As String = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData)

    'ローカルデータ保存場所
    Dim dataFolder As String

    Dim testValue1 As Integer      'テストパラメータ
    Dim testValue2 As Integer      'テストパラメータ
    Dim testValue3 As Integer      'テストパラメータ
    Dim testValue4 As Integer      'テストパラメータ
    Dim testText As String
    Dim testFlag As Boolean
    Dim firstWordLineCount As Integer = 0          ' the first copy of WordLineCount in the file
    Dim checkFilePath As String
    ''' <summary>
    ''' Scratch file used only by VerifyRoundTrip, which deletes it after each check.
    ''' </summary>
    Dim checkFileName As String = "切抜チェック.txt"
    '設定ファイル確認結果
    Enum CheckResult
        Valid     'Info保存済み
        ContentMismatch     'バージョン情報が一致しない
        CountMismatch     '再セットアップ必要
    End Enum

    '全設定サービス
    Public Sub Initialize()
        'ユーザー毎に設定保存場所作成
        dataFolder = appDataFolder & "\Galrero\DragDrop"
        'フォルダの存在を確認する
        If Not (System.IO.Directory.Exists(dataFolder)) Then
            '存在しないとき
            'フォルダを作成する
            System.IO.Directory.CreateDirectory(dataFolder)
        End If
        FilePath = dataFolder & "\" & FilePath
        checkFilePath = dataFolder & "\" & checkFileName

        ' On a first run the defaults are written before the check, so CheckHeader below finds a
        ' file to open.
        Dim exists As Boolean = System.IO.File.Exists(FilePath)
        If exists = False Then
            '設定ファイルが存在しない
            Settings.IsFirstRun = True
            ResetDefaults()
            ' RewriteSettings writes, reads, writes and reads again, so the values pass once
            ' through ReadSettings' conversions (Single to Integer, tabs back to line breaks, the
            ' caption font rebuilt) before the final file is written, and Settings end up as a
            ' later load would give them.
            RewriteSettings()
        End If

        ' Any exception from CheckHeader or ReadSettings, including the Error 1 that ReadSettings
        ' raises, leads to the reset below.
        Try
            'Info確認
            CheckHeader()
            'Info適用
            ReadSettings()
        Catch ex As Exception
            FileClose() ' the file CheckHeader still holds when Input met the end before the footer
            ' Reset and rewrite leave both Settings and the file at their defaults; the rewritten
            ' file is not checked again here.
            ResetDefaults()
            RewriteSettings()
        End Try
    End Sub

    '現在の設定値をファイルに書き込む
    Public Sub RewriteSettings()
        'Info書込
        WriteSettings()
        'Info読込
        ReadSettings()
        'もう一度書き込み
        WriteSettings()
        'もう一度読み込み
        ReadSettings()
    End Sub

    '保存ファイルへの書き込み（Info書込）
    Private Sub WriteSettings()

        testValue1 = 10
        testValue2 = 200
        testValue3 = 3333
        testValue4 = 44444
        testText = "T E S T  D A T A"
        '
        Dim fileNo As Integer = FreeFile()
        ' Output mode replaces any earlier content; the count and the trailing 0 are appended only
        ' after the footer has been written and the file closed.
        FileOpen(fileNo, FilePath, OpenMode.Output)
        'セーブファイルヘッダ
        PrintLine(fileNo, headerText)
        ' WordLineCount is written twice. This first copy is read back only into
        ' firstWordLineCount. The copy before Word sets WordLineCount.
        PrintLine(fileNo, Settings.WordLineCount)      '保存データ数
        'Darw
        PrintLine(fileNo, Settings.SaveToDesktop)
        PrintLine(fileNo, Settings.MaskAngle)
        ' MaskFile, the lines of Word, WordFontName, FontName and CaptionText are read back with
        ' LineInput, so they may hold commas; the other values are read with Input, which also
        ' ends an item at a comma.
        PrintLine(fileNo, Settings.MaskFile)      ' 切抜く対象のファイル名
        PrintLine(fileNo, Settings.MaskRadiusX)
        PrintLine(fileNo, Settings.MaskRadiusY)
        PrintLine(fileNo, Settings.MaskCenterX)
        PrintLine(fileNo, Settings.MaskCenterY)
        PrintLine(fileNo, Settings.InvertBlackWhite)
        PrintLine(fileNo, Settings.CoarseDrag)
        PrintLine(fileNo, Settings.WordLineCount)
        ' Word may span several lines. The WordLineCount written just above must equal its line count, or
        ' every later field is read one or more lines off.
        PrintLine(fileNo, Settings.Word)      ' 保存データの中身
        PrintLine(fileNo, Settings.WordFontName)      ' フォント名
        PrintLine(fileNo, Settings.ShapeIndex)     '形状
        PrintLine(fileNo, Settings.CropRight)
        PrintLine(fileNo, Settings.CropLeft)
        PrintLine(fileNo, Settings.CropTop)
        PrintLine(fileNo, Settings.CropBottom)
        PrintLine(fileNo, Settings.FlipHorizontal)
        PrintLine(fileNo, Settings.SaveFolderMode)      'セル数
        PrintLine(fileNo, Settings.WordBold)
        PrintLine(fileNo, Settings.WordItalic)
        PrintLine(fileNo, Settings.WordUnderline)
        'GazoImage
        PrintLine(fileNo, Settings.BlendMode)
        PrintLine(fileNo, Settings.ExactFit)
        PrintLine(fileNo, Settings.CaptionCenterX)
        PrintLine(fileNo, Settings.CaptionCenterY)
        PrintLine(fileNo, Settings.CaptionRadiusX)
        PrintLine(fileNo, Settings.CaptionRadiusY)
        'Option sonota
        PrintLine(fileNo, Settings.FontName)
        PrintLine(fileNo, Settings.IsLocked)
        PrintLine(fileNo, Settings.IsHidden)
        PrintLine(fileNo, Settings.IsSaved)
        PrintLine(fileNo, Settings.InsertCaption)
        'Color
        PrintLine(fileNo, Settings.CaptionAlpha)      ' RGB分解計算用
        PrintLine(fileNo, Settings.CaptionFillRed)      ' RGB分解計算用
        PrintLine(fileNo, Settings.CaptionFillGreen)      ' RGB分解計算用
        PrintLine(fileNo, Settings.CaptionFillBlue)      ' RGB分解計算用
        PrintLine(fileNo, Settings.CaptionOutlineAlpha)      ' RGB分解計算用
        PrintLine(fileNo, Settings.CaptionOutlineRed)      ' RGB分解計算用
        PrintLine(fileNo, Settings.CaptionOutlineGreen)      ' RGB分解計算用
        PrintLine(fileNo, Settings.CaptionOutlineBlue)      ' RGB分解計算用
        'Option Text
        ' The caption box takes several lines; its line breaks are written as tabs, so the caption
        ' stays one line of the file, as the reader takes it.
        PrintLine(fileNo, Replace(Replace(Settings.CaptionText, vbCrLf, vbTab), vbLf, vbTab))
        'NewOption
        PrintLine(fileNo, Settings.CaptionAngle)            '基本幅設定（ピクセル）
        'アイコン作成
        PrintLine(fileNo, Settings.GridSize)
        PrintLine(fileNo, Settings.OverwriteSave)
        PrintLine(fileNo, Settings.ShrinkOnLoad)
        PrintLine(fileNo, Settings.MinimalCrop)
        PrintLine(fileNo, Settings.FlipSource)
        PrintLine(fileNo, Settings.ShowOnExit)
        PrintLine(fileNo, Settings.MinOpacity)
        PrintLine(fileNo, Settings.MaxOpacity)
        ' A field added to this list must be read at the same position in ReadSettings, or every
        ' later value is read into the wrong field.
        PrintLine(fileNo, Settings.TextWatermark)
        '終端
        PrintLine(fileNo, footerText)
        ' The file must be closed here because CountItems reopens it for input under its own file
        ' number.
        FileClose(fileNo)
        ' With a one-line Word and no comma in any value, 53 values plus the footer give a count
        ' of 54; each extra line in Word adds one, and so does each comma in any line, since
        ' CountItems splits items with Input.
        savedCount = CountItems()
        ' Append puts the count and the 0 after the footer, where CheckHeader reads the count and
        ' ReadSettings stops short of them.
        FileOpen(fileNo, FilePath, OpenMode.Append)
        '保存個数
        PrintLine(fileNo, savedCount)            ' 保存データの保存数
        '保存時の追記フラグ初期化
        PrintLine(fileNo, 0)              ' Info番

        Dim [handles](0 To 0) As Integer
        [handles](0) = fileNo
        FileClose([handles])
    End Sub

    ' Counts the items after the header up to and including the footer, as CheckHeader does.
    Private Function CountItems() As Integer
        Dim fileNo As Integer = FreeFile()
        Dim buffer As String = ""
        Dim count As Integer = 0
        FileOpen(fileNo, FilePath, OpenMode.Input)
        ' The header is read before the loop, so it is not counted, while the footer is; if no
        ' footer is found, Input raises an error at the end of the file.
        Input(fileNo, buffer)
        Do Until buffer = footerText
            Input(fileNo, buffer)
            count = count + 1
        Loop
        FileClose(fileNo)
        Return count
    End Function

    '保存ファイルからの読み込み（Info適用）
    Public Sub ReadSettings()
        Dim flag As Boolean
        Dim fileNo As Integer = FreeFile()
        ' Reads the fields in the order WriteSettings writes them and stores each one directly
        ' into Settings, so a failure partway leaves the earlier fields already changed.
        FileOpen(fileNo, FilePath, OpenMode.Input)
        Dim buffer As String          '入力データ占有場所
        ' Numbers are read as Single; fields set through CInt are rounded to the nearest integer,
        ' halves going to the even neighbour, so 2.5 becomes 2 and 3.5 becomes 4.
        Dim value As Single           '数値入力データ占有場所
        Dim text As String
        Dim i As Integer
        Dim [handles]() As Integer
        Try
            'ヘッダ
            Input(fileNo, buffer)
            Input(fileNo, value)
            firstWordLineCount = CInt(value)
            'Darw
            Input(fileNo, flag)
            Settings.SaveToDesktop = flag
            Input(fileNo, value)
            Settings.MaskAngle = CInt(value)
            buffer = LineInput(fileNo)           '切抜く対象のファイル名
            Settings.MaskFile = buffer
            Input(fileNo, value)
            Settings.MaskRadiusX = value
            Input(fileNo, value)
            Settings.MaskRadiusY = value
            Input(fileNo, value)
            Settings.MaskCenterX = value
            Input(fileNo, value)
            Settings.MaskCenterY = value
            Input(fileNo, flag)
            Settings.InvertBlackWhite = flag
            Input(fileNo, flag)
            Settings.CoarseDrag = flag

            '保存データの中身
            Input(fileNo, value)
            Settings.WordLineCount = CInt(value)
            text = ""
            ' With WordLineCount = 2 and lines "a" and "b", Word becomes "a" & vbCrLf & "b", with no
            ' break after the last line. With WordLineCount = 0 no line is consumed.
            For i = 1 To CInt(value)
                buffer = LineInput(fileNo)
                text = text & buffer
                If value <> i Then
                    text = text & vbCrLf
                End If
            Next i
            Settings.Word = text
            'フォント名
            buffer = LineInput(fileNo)
            Settings.WordFontName = buffer

            '形状
            Input(fileNo, value)
            Settings.ShapeIndex = CInt(value)
            Input(fileNo, value)
            Settings.CropRight = value
            Input(fileNo, value)
            Settings.CropLeft = value
            Input(fileNo, value)
            Settings.CropTop = value
            Input(fileNo, value)
            Settings.CropBottom = value
            Input(fileNo, flag)
            Settings.FlipHorizontal = flag

            'セル数取得
            Input(fileNo, value)
            Settings.SaveFolderMode = CInt(value)
            Input(fileNo, flag)
            Settings.WordBold = flag
            Input(fileNo, flag)
            Settings.WordItalic = flag
            Input(fileNo, flag)
            Settings.WordUnderline = flag

            'GazoImage
            Input(fileNo, value)
            Settings.BlendMode = CInt(value)
            Input(fileNo, flag)
            Settings.ExactFit = flag
            Input(fileNo, value)
            Settings.CaptionCenterX = value
            Input(fileNo, value)
            Settings.CaptionCenterY = value
            Input(fileNo, value)
            Settings.CaptionRadiusX = value
            Input(fileNo, value)
            Settings.CaptionRadiusY = value

            'Option sonota
            buffer = LineInput(fileNo)
            Settings.FontName = buffer
            ' The caption font is rebuilt from the stored name and the current FontSize, which is
            ' not part of the file.
            Settings.CaptionFont = New Font(Settings.FontName, Settings.FontSize)
            Input(fileNo, flag)
            Settings.IsLocked = flag
            Input(fileNo, flag)
            Settings.IsHidden = flag
            Input(fileNo, flag)
            Settings.IsSaved = flag
            Input(fileNo, flag)
            Settings.InsertCaption = flag

            'Color
            Input(fileNo, value)
            Settings.CaptionAlpha = CInt(value)
            Input(fileNo, value)
            Settings.CaptionFillRed = CInt(value)
            Input(fileNo, value)
            Settings.CaptionFillGreen = CInt(value)
            Input(fileNo, value)
            Settings.CaptionFillBlue = CInt(value)
            Input(fileNo, value)
            Settings.CaptionOutlineAlpha = CInt(value)
            Input(fileNo, value)
            Settings.CaptionOutlineRed = CInt(value)
            Input(fileNo, value)
            Settings.CaptionOutlineGreen = CInt(value)
            Input(fileNo, value)
            Settings.CaptionOutlineBlue = CInt(value)

            'Option Text
            buffer = LineInput(fileNo)
            ' Undoes the writer's tab encoding: a caption "a", line feed, "b" was saved as "a",
            ' tab, "b" and comes back as "a", CR LF, "b".
            Settings.CaptionText = Replace(buffer, vbTab, vbCrLf)

            'NewOption
            Input(fileNo, value) '基本幅設定（ピクセル）
            Settings.CaptionAngle = CInt(value)

            'アイコン作成
            Input(fileNo, value)
            Settings.GridSize = CInt(value)
            Input(fileNo, flag)
            Settings.OverwriteSave = flag
            Input(fileNo, flag)
            Settings.ShrinkOnLoad = flag
            Input(fileNo, flag)
            Settings.MinimalCrop = flag
            Input(fileNo, flag)
            Settings.FlipSource = flag
            Input(fileNo, flag)
            Settings.ShowOnExit = flag

            Input(fileNo, value)
            Settings.MinOpacity = value
            Input(fileNo, value)
            Settings.MaxOpacity = value
            Input(fileNo, flag)
            Settings.TextWatermark = flag

            '最後まで正常読み込みされた場合は終了処理
            [handles] = New Integer(0) {}
            [handles](0) = fileNo
            FileClose([handles])
        Catch ex As Exception
            [handles] = New Integer(0) {}
            [handles](0) = fileNo
            FileClose([handles])
            ' Raises runtime error 1 after closing the file, so the failure reaches the Catch in
            ' Initialize, passing through RewriteSettings when called from there.
            Error 1
        End Try
    End Sub


    '保存ファイルヘッダー確認処理
    '-保存すべきファイルの存在とバージョンチェック
    '-保存データ数をカウントしファイル末尾の個数データと照合
    '必須：保存フォーマット変更の際にアップデート
    Private Sub CheckHeader()
        Dim fileNo As Integer
        Dim count As Integer         '保存データ数カウント用
        Dim buffer As String          '不要データ占有場所
        While (True)
            fileNo = FreeFile()
            ' Each pass reopens the file, since the previous pass may have rewritten it.
            FileOpen(fileNo, FilePath, OpenMode.Input)

            'ヘッダチェック
            Input(fileNo, buffer)
            ' On a header mismatch, count is not recounted; the rewritten file carries its own count.
            If buffer <> headerText Then
                'ファイルバージョンが異なる
                checkState = CheckResult.ContentMismatch
            Else
                'バージョンＯＫの時
                '保存データ数読込
                count = 0
                ' Counts like CountItems, leaving out the header and including the footer, so a
                ' file written by WriteSettings matches the count stored in it.
                Do Until buffer = footerText
                    Input(fileNo, buffer)
                    '保存された設定数をカウント
                    count = count + 1
                    ' The first item after the header is the first WordLineCount line.
                    If count = 1 Then
                        ' Val takes the leading number of the text and gives 0 when the text does
                        ' not start with one.
                        firstWordLineCount = Val(buffer)
                    End If
                Loop
                ' Reads the count WriteSettings appended after the footer; the 0 after it is not
                ' read.
                Input(fileNo, buffer)
                Dim storedCount As Integer
                storedCount = Val(buffer)

                ' Counts outside 0 to 199 are rejected before comparing; a stored 54 against a
                ' counted 54 is Valid, while a stored 53 shows the message and forces a rewrite.
                If storedCount < 0 Or storedCount >= 200 Then
                    '保存数がおかしい
                    checkState = CheckResult.CountMismatch
                ElseIf storedCount <> count Then
                    ' The message shows the stored count, firstWordLineCount and the number of
                    ' items counted.
                    Settings.ShowDialogMessage("保存データの個数が一致しません" & vbCrLf & "xx=" & storedCount & " txg=" & firstWordLineCount & " cox=" & count)
                    checkState = CheckResult.CountMismatch
                Else
                    'バージョン情報処理の成否
                    checkState = CheckResult.Valid
                End If
            End If
            Dim [handles](0 To 0) As Integer
            [handles](0) = fileNo
            ' The file is closed before any rewrite, since RewriteSettings opens it for output.
            FileClose([handles])
            '読み込み＆読み込み情報のチェックが全てＯＫだったときの終了処理
            If checkState = CheckResult.Valid Then
                ' savedCount keeps the item count of the file that just passed.
                savedCount = count
                Exit Sub
            End If

            '読み込みエラーだったら設定を初期化してファイルを再生成
            ResetDefaults()
            ' The loop checks the rewritten file again and ends only on a valid pass.
            savedCount = count
            RewriteSettings()
        End While
    End Sub

    '全設定INFO初期化
    Public Sub ResetDefaults()
        ' The first block zeroes these values and the second sets some of them again, so the later
        ' value wins: OffsetY, Tolerance, Saturation and Spacing end as 1.
        Settings.OffsetX = 0
        Settings.OffsetY = 0
        Settings.ZoomLevel = 0
        Settings.Brightness = 0
        Settings.Contrast = 0
        Settings.Opacity = 0
        Settings.Threshold = 0
        Settings.Tolerance = 0
        Settings.GammaValue = 0
        Settings.Sharpness = 0
        Settings.Saturation = 0
        Settings.Hue = 0
        Settings.Rotation = 0
        Settings.Scale = 0
        Settings.Blur = 0
        Settings.Feather = 0
        Settings.Padding = 0
        Settings.Margin = 0
        Settings.Spacing = 0
        Settings.Gain = 0
        Settings.Bias = 0
        Settings.Softness = 0
        Settings.Weight = 0
        Settings.Radius = 0
        Settings.Placeholder = 0
        Settings.Bias = 0
        Settings.Softness = 0
        Settings.Weight = 0

        Settings.OffsetX = 0
        Settings.OffsetY = 1
        Settings.ZoomLevel = 0
        Settings.Opacity = 0
        Settings.Threshold = 0
        Settings.Tolerance = 1
        Settings.Saturation = 1
        Settings.Hue = 0
        Settings.Rotation = 0
        Settings.Spacing = 1
        Settings.SaveToDesktop = False
        Settings.SaveFolderMode = 1  '基本セル数
        Settings.MaskRadiusX = 120
        Settings.MaskRadiusY = 90
        Settings.MaskCenterX = 128
        Settings.MaskCenterY = 128
        Settings.ShapeIndex = 3
        Settings.CropRight = 256
        Settings.CropLeft = 0
        Settings.CropTop = 0
        Settings.CropBottom = 256

        '色情報初期化
        Settings.CaptionFillColor = Color.Yellow
        Settings.CaptionOutlineColor = Color.Red
        ' The channel fields are taken from the colors so the saved values match them: Yellow
        ' gives A 255, R 255, G 255, B 0, and Red gives 255, 255, 0, 0.
        Settings.CaptionAlpha = Settings.CaptionFillColor.A
        Settings.CaptionFillRed = Settings.CaptionFillColor.R
        Settings.CaptionFillGreen = Settings.CaptionFillColor.G
        Settings.CaptionFillBlue = Settings.CaptionFillColor.B
        Settings.CaptionOutlineAlpha = Settings.CaptionOutlineColor.A
        Settings.CaptionOutlineRed = Settings.CaptionOutlineColor.R
        Settings.CaptionOutlineGreen = Settings.CaptionOutlineColor.G
        Settings.CaptionOutlineBlue = Settings.CaptionOutlineColor.B
        'オリジナル設定
        Settings.CaptionAngle = 345
        Settings.GridSize = 8
        ' FontName follows the default control font, and ReadSettings later rebuilds CaptionFont
        ' from that name.
        Settings.CaptionFont = Control.DefaultFont
        Settings.FontName = Settings.CaptionFont.Name
        Settings.CaptionText = "* メッセージ *"
        Settings.CurrentFolder = "* メッセージ *"
        Settings.InsertCaption = False
        'テスト設定
        Settings.MaskFile = Application.StartupPath & "\切抜素材\0002.png"
        Settings.Word = "言葉"
        ' Word is one line, so WordLineCount is 1 to keep the reader aligned.
        Settings.WordLineCount = 1
        Settings.BlendMode = 0
        Settings.InvertBlackWhite = False
        Settings.FlipHorizontal = False
        Settings.ExactFit = False
        Settings.OverwriteSave = False
        Settings.ShrinkOnLoad = False
        Settings.MinimalCrop = False
        Settings.FlipSource = False
        Settings.WordFontName = Control.DefaultFont.Name
        Settings.ShowOnExit = True
        Settings.MaxOpacity = 1
        Settings.MinOpacity = 0
        Settings.TextWatermark = False
        ' Some saved fields, such as MaskAngle, CoarseDrag, the Word style flags, the caption
        ' center and radii, IsLocked, IsHidden and IsSaved, are not set here and keep their
        ' current values through a reset.
        Settings.BlinkGuide = True

    End Sub

    '形状切抜設定初期設定
    Public Sub ApplySampleDefaults()
        ' Changes only the mask, shape and Word fields in Settings; nothing reaches the file until
        ' RewriteSettings runs.
        Settings.MaskAngle = 20    'X30
        Settings.ShapeIndex = 6    'X3
        ' The mask image path is built from the application's startup folder, so it follows
        ' wherever the program runs from.
        Settings.MaskFile = Application.StartupPath & "\切抜素材\" & "車.png"
        Settings.MaskRadiusX = 150  'X120
        Settings.MaskRadiusY = 80   'X90
        Settings.MaskCenterX = 128  'X128
        Settings.MaskCenterY = 128  'X128
        Settings.InvertBlackWhite = True
        Settings.CoarseDrag = True
        ' WordLineCount is not set here. It must still equal the number of lines in Word before the
        ' next write.
        Settings.Word = "あああ"     ' 保存データの中身
        Settings.WordFontName = "@AR P勘亭流H"        'フォント名
    End Sub

    'ファイルへの書き込み確認（機能）
    Public Sub VerifyRoundTrip(ByVal text As String, ByRef result As Boolean)
        Dim endMark As String = "EndCrLf013"
        Dim fileNo As Integer
        Dim compareFlag As Integer
        Dim work As String
        fileNo = FreeFile()
        work = ""

        ' Builds its paths itself, so it works whether or not Initialize has run, and it leaves
        ' FilePath untouched.
        dataFolder = appDataFolder & "\Galrero\DragDrop"
        checkFilePath = dataFolder & "\" & checkFileName
        If Not (System.IO.Directory.Exists(dataFolder)) Then
            '存在しないとき
            'フォルダを作成する
            System.IO.Directory.CreateDirectory(dataFolder)
        End If

        ' Writes and reads with the system default encoding, so result is False when a character
        ' cannot be encoded and comes back changed, and also when any file operation throws.
        Try
            '任意のテキストを保存
            System.IO.File.WriteAllText(checkFilePath, text, System.Text.Encoding.Default)

            '任意のテキスト再読込
            Dim readText As String = System.IO.File.ReadAllText(checkFilePath _
                , System.Text.Encoding.Default)

            '比較
            If text <> readText Then
                compareFlag = 0
                '比較NG
                result = False
            Else
                '比較OK
                result = True
            End If
        Catch ex As Exception
            '比較NG
            result = False
        End Try
        ' The scratch file is removed whatever the result, including after an exception, so the
        ' check leaves nothing in the data folder.
        If System.IO.File.Exists(checkFilePath) Then
            '存在する時
            'ファイルを削除する
            System.IO.File.Delete(checkFilePath)
        End If

    End Sub

End Class
End Namespace
