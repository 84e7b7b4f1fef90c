Imports ImageEditor
Imports Xunit

Public Class PhotoMetadataTests

    ' A JPEG whose EXIF block holds only the orientation tag 0x112 with the given value.
    Friend Shared Function WriteJpeg(ByVal path As String, ByVal orientation As Integer) As String
        Dim stream As New MemoryStream()
        Using bmp As New Bitmap(8, 4)
            bmp.Save(stream, Imaging.ImageFormat.Jpeg)
        End Using
        Dim jpeg = stream.ToArray()
        Dim exif As Byte() = {&HFF, &HE1, 0, 34, &H45, &H78, &H69, &H66, 0, 0, &H49, &H49, &H2A, 0, 8, 0, 0, 0, 1, 0, &H12, 1, 3, 0, 1, 0, 0, 0, CByte(orientation), 0, 0, 0, 0, 0, 0, 0}
        File.WriteAllBytes(path, If(orientation = 0, jpeg, jpeg.Take(2).Concat(exif).Concat(jpeg.Skip(2)).ToArray()))
        Return path
    End Function

    <Fact>
    Public Sub GetOrientationReadsTheExifOrientation()
        Dim folder = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"))).FullName
        If RunsElsewhere() Then Return
        Dim meta As New PhotoMetadata()
        meta.LocateColumns(folder)
        Assert.Equal(270, meta.GetOrientation(WriteJpeg(Path.Combine(folder, "six.jpg"), 6)))
        Assert.Equal(90, meta.GetOrientation(WriteJpeg(Path.Combine(folder, "eight.jpg"), 8)))
        Assert.Equal(0, meta.GetOrientation(WriteJpeg(Path.Combine(folder, "plain.jpg"), 0)))
    End Sub

    ' Without a rating column the tags and the size are still read; a size column that gives
    ' nothing is measured from the image.
    <Fact>
    Public Sub ReadFileInfoReadsTheSizeWithoutARatingColumn()
        Dim folder = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"))).FullName
        If RunsElsewhere() Then Return
        Dim meta As New PhotoMetadata()
        meta.LocateColumns(folder)
        meta.RatingColumnIndex = -1
        Assert.Equal(0, meta.ReadFileInfo(WriteJpeg(Path.Combine(folder, "plain.jpg"), 0)))
        Assert.Equal({8, 4}, {meta.Width, meta.Height})
    End Sub
End Class
