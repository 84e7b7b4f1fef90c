' Finds which Windows Shell detail columns hold rating, dimensions, tags and orientation, then
' reads those values and the file times for single image files through Shell32. LocateColumns
' works on a reference image found through MainForm.FindDataFile and stores the column numbers in
' the public index fields, with -1 for a column it could not find. GetOrientation and ReadFileInfo
' then query one file's folder through the shared ShellClass instance with those indexes, leave
' their results in the public fields and return a number. LocateColumns should run before the
' readers: until then every index is 0, which the readers use as a real column for rating and
' orientation but skip for tags and dimensions. FormatTimestamp turns the file times into
' fixed-width text.
Imports Shell32

Namespace ImageEditor
Partial Public Class PhotoMetadata

    ''' <summary>
    ''' The constructor does no work; the Shell object and the starting field values all come from
    ''' the field initializers.
    ''' </summary>
    Public Sub New()

    End Sub

    ' FolderItem の詳細名 取得用 Shell32.dll が必要
    Private shell As New Shell32.ShellClass

    ' shell32 Rating の列番号
    Public RatingColumnIndex As Integer = 0
    ' shell32 Rate    標準= 0 - 評価 なし=-1, 星 1=1, 2=2, 3=3, 4=4, 5=5
    Public Rating As Integer = -1
    ' shell32 Dimensions の列番号
    Public DimensionsColumnIndex As Integer = 0
    ' shell32 Tags の列番号
    Public TagsColumnIndex As Integer = 0
    ' shell32 Orientation の列番号
    Public OrientationColumnIndex As Integer = 0
    ' Dimensions  x,y
    Public Width As Integer
    Public Height As Integer
    ' 更新日時
    Public ModifiedDate As String
    ' 作成日時
    Public CreatedDate As String
    ' Tag
    Public Tags As String
    ' 向き
    Public OrientationValue As String

    ''' <summary>
    ''' These eight names are compared against each column header ahead of the literal Japanese and
    ''' English names, so a match on any of them also selects the column.
    ''' </summary>
    Private FnameRating As String = "うんこ"
    Private FnameDimensions As String = "うんこ"
    Private FnameTags As String = "うんこ"
    Private FnameOrientation As String = "うんこ"
    Private FnameRating7 As String = "うんこ"
    Private FnameDimensions7 As String = "うんこ"
    Private FnameTags7 As String = "うんこ"
    Private FnameOrientation7 As String = "うんこ"

    ''' <summary>
    ''' VB array bounds are upper indexes, so this holds 51 rows of 4 strings.
    ''' </summary>
    Private nameTable As String(,) = New String(50, 3) {}

    ''' <summary>
    ''' フォルダ内部分類名を徹底検討
    ''' </summary>
    Public Sub LocateColumns(ByVal filePath As String)

        ' The argument is replaced by the path of the reference image, so the columns are always
        ' located on that file, and its path is kept in Settings.MeasureImagePath for other code.
        filePath = CStr(My.Forms.MainForm.FindDataFile("計測.jpg", True))
        Settings.MeasureImagePath = filePath

        Dim header As String
        Dim fileItem As FolderItem
        Dim shellFolder As Folder
        Dim folderPath As String
        Dim fileName As String
        Dim con As Integer
        Dim index As Integer

        folderPath = IO.Path.GetDirectoryName(filePath)
        fileName = IO.Path.GetFileName(filePath)
        shellFolder = shell.NameSpace(CType(folderPath, Object))
        fileItem = shellFolder.ParseName(fileName)

        ' rate
        con = 0
        ' The text read from the folder's Items is compared with column names, so it is used as
        ' the header of column 19; a match at this expected position skips the scans below.
        Dim firstHeader As String = shellFolder.GetDetailsOf(shellFolder.Items(), 19).ToString
        If firstHeader = FnameRating Then
            RatingColumnIndex = 19
        ElseIf firstHeader = FnameRating7 Then
            RatingColumnIndex = 19
        ElseIf firstHeader = "評価" Then
            RatingColumnIndex = 19
        ElseIf firstHeader = "Rating" Then
            RatingColumnIndex = 19
        Else
            ' con only marks whether a match was found. The search tries the narrow range 16 to 30
            ' first and scans every column from 0 to 600 only if that finds nothing, stopping at
            ' the first match.
            con = 0
            ' 標準= 0 - 評価 なし=-1, 星 1=1, 2=2, 3=3, 4=4, 5=5
            For index = 16 To 30
                ' Rating name
                header = shellFolder.GetDetailsOf(shellFolder.Items(), index)
                If header.ToString = FnameRating Then
                    RatingColumnIndex = index
                    con = con + 1
                    Exit For
                ElseIf header.ToString = FnameRating7 Then
                    RatingColumnIndex = index
                    con = con + 1
                    Exit For
                ElseIf header.ToString = "評価" Then
                    RatingColumnIndex = index
                    con = con + 1
                    Exit For
                ElseIf header.ToString = "Rating" Then
                    RatingColumnIndex = index
                    con = con + 1
                    Exit For
                End If
            Next
            If con = 0 Then
                con = 0
                For index = 0 To 600
                    ' Rating name
                    header = shellFolder.GetDetailsOf(shellFolder.Items(), index)
                    If header.ToString = FnameRating Then
                        RatingColumnIndex = index
                        con = con + 1
                        Exit For
                    ElseIf header.ToString = FnameRating7 Then
                        RatingColumnIndex = index
                        con = con + 1
                        Exit For
                    ElseIf header.ToString = "評価" Then
                        RatingColumnIndex = index
                        con = con + 1
                        Exit For
                    ElseIf header.ToString = "Rating" Then
                        RatingColumnIndex = index
                        con = con + 1
                        Exit For
                    End If
                Next
            End If
        End If
        ' Column 0 is treated as not found, the same as the field's starting value. The field is
        ' not reset at the start of the method, so if no header matches, the value from an earlier
        ' call (or 0, which becomes -1) remains.
        If RatingColumnIndex <= 0 Then
            RatingColumnIndex = -1
        End If

        ' dimensions
        firstHeader = shellFolder.GetDetailsOf(shellFolder.Items(), 31).ToString
        ' Same three-stage search as for rating: column 31 first, then 16 to 32, then 0 to 600.
        If firstHeader = FnameDimensions Then
            DimensionsColumnIndex = 31
        ElseIf firstHeader = FnameDimensions7 Then
            DimensionsColumnIndex = 31
        ElseIf firstHeader = "大きさ" Then
            DimensionsColumnIndex = 31
        ElseIf firstHeader = "Dimensions" Then
            DimensionsColumnIndex = 31
        Else
            con = 0
            For index = 16 To 32
                ' Dimensions name
                header = shellFolder.GetDetailsOf(shellFolder.Items(), index)
                If header.ToString = FnameDimensions Then
                    DimensionsColumnIndex = index
                    con = con + 1
                    Exit For
                ElseIf header.ToString = FnameDimensions7 Then
                    DimensionsColumnIndex = index
                    con = con + 1
                    Exit For
                ElseIf header.ToString = "大きさ" Then
                    DimensionsColumnIndex = index
                    con = con + 1
                    Exit For
                ElseIf header.ToString = "Dimensions" Then
                    DimensionsColumnIndex = index
                    con = con + 1
                    Exit For
                End If
            Next
            If con = 0 Then
                con = 0
                For index = 0 To 600
                    ' Dimensions name
                    header = shellFolder.GetDetailsOf(shellFolder.Items(), index)
                    If header.ToString = FnameDimensions Then
                        DimensionsColumnIndex = index
                        con = con + 1
                        Exit For
                    ElseIf header.ToString = FnameDimensions7 Then
                        DimensionsColumnIndex = index
                        con = con + 1
                        Exit For
                    ElseIf header.ToString = "大きさ" Then
                        DimensionsColumnIndex = index
                        con = con + 1
                        Exit For
                    ElseIf header.ToString = "Dimensions" Then
                        DimensionsColumnIndex = index
                        con = con + 1
                        Exit For
                    End If
                Next
            End If
        End If
        If DimensionsColumnIndex <= 0 Then
            DimensionsColumnIndex = -1
        End If


        ' tag
        firstHeader = shellFolder.GetDetailsOf(shellFolder.Items(), 18).ToString
        ' Same search again, with column 18 as the expected position and 16 to 30 as the narrow
        ' range.
        If firstHeader = FnameTags Then
            TagsColumnIndex = 18
        ElseIf firstHeader = FnameTags7 Then
            TagsColumnIndex = 18
        ElseIf firstHeader = "タグ" Then
            TagsColumnIndex = 18
        ElseIf firstHeader = "Tags" Then
            TagsColumnIndex = 18
        Else
            con = 0
            For index = 16 To 30
                ' Tags name
                header = shellFolder.GetDetailsOf(shellFolder.Items(), index)
                If header.ToString = FnameTags Then
                    TagsColumnIndex = index
                    con = con + 1
                    Exit For
                ElseIf header.ToString = FnameTags7 Then
                    TagsColumnIndex = index
                    con = con + 1
                    Exit For
                ElseIf header.ToString = "タグ" Then
                    TagsColumnIndex = index
                    con = con + 1
                    Exit For
                ElseIf header.ToString = "Tags" Then
                    TagsColumnIndex = index
                    con = con + 1
                    Exit For
                End If
            Next
            If con = 0 Then
                con = 0
                For index = 0 To 600
                    ' Tags name
                    header = shellFolder.GetDetailsOf(shellFolder.Items(), index)
                    If header.ToString = FnameTags Then
                        TagsColumnIndex = index
                        con = con + 1
                        Exit For
                    ElseIf header.ToString = FnameTags7 Then
                        TagsColumnIndex = index
                        con = con + 1
                        Exit For
                    ElseIf header.ToString = "タグ" Then
                        TagsColumnIndex = index
                        con = con + 1
                        Exit For
                    ElseIf header.ToString = "Tags" Then
                        TagsColumnIndex = index
                        con = con + 1
                        Exit For
                    End If
                Next
            End If
        End If
        ' As with rating, 0 or no match ends as -1, which ReadFileInfo's "greater than 0" check
        ' then skips.
        If TagsColumnIndex <= 0 Then
            TagsColumnIndex = -1
        End If

        ' Orientation
        firstHeader = shellFolder.GetDetailsOf(shellFolder.Items(), 241).ToString
        ' Same search with 241 as the expected position and 238 to 250 as the narrow range.
        If firstHeader = FnameOrientation Then
            OrientationColumnIndex = 241
        ElseIf firstHeader = FnameOrientation7 Then
            OrientationColumnIndex = 241
        ElseIf firstHeader = "向き" Then
            OrientationColumnIndex = 241
        ElseIf firstHeader = "Orientation" Then
            OrientationColumnIndex = 241
            ' プロパティ分類名が日本語の場合、強制的に分類名を解明する
        Else
            con = 0
            For index = 238 To 250
                ' Orientation Wild card
                header = shellFolder.GetDetailsOf(shellFolder.Items(), index)
                If header.ToString = FnameOrientation Then
                    OrientationColumnIndex = index
                    con = con + 1
                    Exit For
                ElseIf header.ToString = FnameOrientation7 Then
                    OrientationColumnIndex = index
                    con = con + 1
                    Exit For
                ElseIf header.ToString = "向き" Then
                    OrientationColumnIndex = index
                    con = con + 1
                    Exit For
                ElseIf header.ToString = "Orientation" Then
                    OrientationColumnIndex = index
                    con = con + 1
                    Exit For
                End If
            Next
            If con = 0 Then
                con = 0
                ' Orientation Wild card
                For index = 0 To 600
                    ' Orientation name
                    header = shellFolder.GetDetailsOf(shellFolder.Items(), index)
                    If header.ToString = FnameOrientation Then
                        OrientationColumnIndex = index
                        con = con + 1
                        Exit For
                    ElseIf header.ToString = FnameOrientation7 Then
                        OrientationColumnIndex = index
                        con = con + 1
                        Exit For
                    ElseIf header.ToString = "向き" Then
                        OrientationColumnIndex = index
                        con = con + 1
                        Exit For
                    ElseIf header.ToString = "Orientation" Then
                        OrientationColumnIndex = index
                        con = con + 1
                        Exit For
                    End If
                Next
            End If
        End If
        ' A located orientation column is always positive after this, or -1.
        If OrientationColumnIndex <= 0 Then
            OrientationColumnIndex = -1
        End If

    End Sub


    ''' <summary>
    ''' 画像の向きを取得する
    ''' </summary>
    Public Function GetOrientation(ByVal filePath As String) As Integer

        ' With no orientation column the value is 0 and OrientationValue is set to match; a
        ' missing file below also returns 0 but leaves OrientationValue as it was.
        If OrientationColumnIndex < 0 Then OrientationValue = CStr(0) : Return 0
        If Not IO.File.Exists(filePath) Then Return 0

        Dim index As Integer

        Dim folderPath As String
        Dim fileName As String
        Dim detail As String

        Dim fileItem As FolderItem
        Dim shellFolder As Folder

        folderPath = IO.Path.GetDirectoryName(filePath)
        fileName = IO.Path.GetFileName(filePath)
        shellFolder = shell.NameSpace(CType(folderPath, Object))
        fileItem = shellFolder.ParseName(fileName)

        'アイテムのプロパティを取得する
        ' oriantation
        detail = shellFolder.GetDetailsOf(fileItem, OrientationColumnIndex).ToString
        ' The text "標準" maps to 0; any other text is reduced to its first run of digits.
        If detail = "標準" Then
            OrientationValue = CStr(0)
        Else
            ' bol turns true at the first digit; the first non-digit after that sets index to
            ' 1000, which ends the loop so later digits are ignored. For example "abc12def34"
            ' gives "12", and so 12.
            Dim bol As Boolean = False
            Dim strB As String = ""
            For index = 1 To Len(detail)
                Dim strA As String = Mid(detail, index, 1)
                If "0" <= strA And strA <= "9" Then
                    strB = strB + strA
                    bol = True
                Else
                    If bol Then index = 1000
                End If
            Next
            ' Val of an empty string is 0, so text with no digits gives 0.
            OrientationValue = CStr(Val(strB))
        End If

        ' The returned number is the same value that was stored as text in OrientationValue.
        Return CInt(OrientationValue)

    End Function

    ''' <summary>
    ''' 評価・タグ・画像サイズ・日時の読込
    ''' </summary>
    Public Function ReadFileInfo(ByVal filePath As String) As Integer

        Dim index As Integer
        Dim detail As String
        Dim tagsDetail As String
        ' ltrMark is only set in the branch that reads a rating; otherwise it stays Nothing, which
        ' VB compares like an empty string, so no leading character is stripped from the
        ' dimensions text.
        Dim ltrMark As String = Nothing

        Dim folderPath As String
        Dim fileName As String
        Dim fileItem As FolderItem = Nothing
        Dim shellFolder As Folder = Nothing

        ' With no rating column, Rating is 0 and the file-existence check below is skipped; the
        ' item is still looked up for the tags and dimensions below.
        If RatingColumnIndex < 0 Then
            Rating = 0
            shellFolder = shell.NameSpace(CType(IO.Path.GetDirectoryName(filePath), Object))
            fileItem = shellFolder.ParseName(IO.Path.GetFileName(filePath))
        Else
            ' A missing file gets empty tags, zero size and both dates set to twenty years before
            ' now, and the method returns before any Shell lookup.
            If Not IO.File.Exists(filePath) Then
                Tags = ""
                Width = 0
                Height = 0
                Dim timer As DateTime = DateAdd(DateInterval.Year, -20, Now)

                ModifiedDate = FormatTimestamp(CType(timer.ToString, Date))
                CreatedDate = FormatTimestamp(CType(timer.ToString, Date))

                Rating = 0
                Return Rating
            End If

            folderPath = IO.Path.GetDirectoryName(filePath)
            fileName = IO.Path.GetFileName(filePath)
            shellFolder = shell.NameSpace(CType(folderPath, Object))
            fileItem = shellFolder.ParseName(fileName)

            ' rate
            ltrMark = ChrW(&H200E)
            ' The rating text may start with a left-to-right mark (U+200E); that mark is skipped
            ' and only the next character is kept. For example a mark followed by "3" gives 3.
            detail = shellFolder.GetDetailsOf(fileItem, RatingColumnIndex).ToString
            If Mid(detail, 1, 1) = ltrMark Then
                detail = Mid(detail, 2, 1)
            End If
            detail = Mid(detail, 1, 1)
            ' A first character of "評" gives 0; any other character that does not convert to an
            ' integer, or an empty text, throws in CType and also gives 0.
            If detail = "評" Then
                Rating = 0
            Else
                Try
                    Rating = CType(detail, Integer)
                Catch ex As Exception
                    Rating = 0
                End Try
            End If
        End If

        ' Tag読込 ''
        If TagsColumnIndex > 0 Then
            ' Tags keeps the column text unchanged; it is not split into separate tags.
            tagsDetail = shellFolder.GetDetailsOf(fileItem, TagsColumnIndex).ToString
            Try
                Tags = tagsDetail
            Catch ex As Exception
                Tags = ""
            End Try
        End If

        'アイテムのプロパティを取得する
        ' dimensions
        If DimensionsColumnIndex > 0 Then
            ' Only a leading left-to-right mark is removed here; other marks are treated as
            ' non-digits by the parsing below.
            detail = shellFolder.GetDetailsOf(fileItem, DimensionsColumnIndex).ToString
            If Mid(detail, 1, 1) = ltrMark Then
                detail = Mid(detail, 2)
            End If

            ' The first loop builds the width from the first number. Non-digits before it add Val
            ' of 0 and so leave wid_buf at 0; once wid_buf is non-zero, the first non-digit
            ' records its position in index2 and ends the loop. For "6000 x 4000" this gives 6000,
            ' with index2 at the space.
            Dim index2 As Integer = 1
            Dim wid_buf As Integer = 0
            For index = 1 To Len(detail)
                Dim strA As String = Mid(detail, index, 1)
                If (strA < "0" Or "9" < strA) And Not wid_buf = 0 Then
                    index2 = index
                    index = 100000
                Else
                    wid_buf = CInt(wid_buf * 10 + Val(strA))
                    index2 = index
                End If
            Next

            ' From index2 on, every digit is appended to the height and every non-digit is
            ' skipped, so "6000 x 4000" gives 4000. Digits appearing after a second number would
            ' be appended to it too.
            Dim hei_buf As Integer = 0
            For index = index2 To Len(detail)
                Dim strA As String = Mid(detail, index, 1)
                If strA < "0" Or "9" < strA Then
                Else
                    hei_buf = CInt(hei_buf * 10 + Val(strA))
                End If
            Next
            Width = wid_buf
            Height = hei_buf
            ' When the text gives no numbers, the size is read by loading the file as a Bitmap,
            ' which is then disposed; if that fails the size stays 0 by 0.
            If wid_buf = 0 And hei_buf = 0 Then
                Try
                    Dim img2 As Bitmap = CType(Bitmap.FromFile(filePath), Bitmap)
                    Width = img2.Width
                    Height = img2.Height
                    img2.Dispose()
                Catch ex As Exception
                    Width = 0
                    Height = 0
                End Try
            End If
        End If

        ' The times come from the file system, not from the Shell columns, and are read even when
        ' no rating column exists and the file was never checked for existence.
        Dim f2 As DateTime = System.IO.File.GetLastWriteTime(filePath)
        Dim fc As DateTime = System.IO.File.GetCreationTime(filePath)
        ModifiedDate = FormatTimestamp(f2)
        CreatedDate = FormatTimestamp(fc)

        Return Rating
    End Function

    ''' <summary>
    ''' Builds "yyyy/MM/dd HH:mm:ss" with the hour in 24-hour form. Each part is left-padded with
    ''' zeros and cut to its width by Right, so month 3 becomes "03" and a three-digit year gets one
    ''' leading zero.
    ''' </summary>
    Public Function FormatTimestamp(ByVal timer As DateTime) As String
        Dim y1 As Integer = timer.Year
        Dim mo1 As Integer = timer.Month
        Dim d1 As Integer = timer.Day
        Dim h1 As Integer = timer.Hour
        Dim mi1 As Integer = timer.Minute
        Dim s1 As Integer = timer.Second

        Dim strdate As String
        strdate = Right("0000" & y1.ToString, 4) & "/"
        strdate = strdate & Right("00" & mo1.ToString, 2) & "/"
        strdate = strdate & Right("00" & d1.ToString, 2) & " "
        strdate = strdate & Right("00" & h1.ToString, 2) & ":"
        strdate = strdate & Right("00" & mi1.ToString, 2) & ":"
        strdate = strdate + Right("00" & s1.ToString, 2) + ""

        Return strdate
    End Function

End Class
End Namespace
