' Stand-in for the Windows Shell32 COM library (Shell.Application), which Mono does not have.
' Only the members PhotoMetadata calls: ShellClass.NameSpace, Folder.Items, Folder.ParseName and
' Folder.GetDetailsOf. Its columns are 18 Tags, 19 Rating, 31 Dimensions and 241 Orientation; the
' one detail it reads from a file is the orientation, from the image's EXIF tag 0x112.
Namespace Shell32
    Public Class ShellClass
        Public Function [NameSpace](ByVal dir As Object) As Folder
            Return New Folder(CStr(dir))
        End Function
    End Class

    Public Class FolderItems
    End Class

    Public Class FolderItem
        Public Path As String
    End Class

    Public Class Folder
        Private ReadOnly folderPath As String
        Private Shared ReadOnly Headers As New Dictionary(Of Integer, String) From {{18, "Tags"}, {19, "Rating"}, {31, "Dimensions"}, {241, "Orientation"}}

        Public Sub New(ByVal path As String)
            folderPath = path
        End Sub

        Public Function Items() As FolderItems
            Return New FolderItems()
        End Function

        Public Function ParseName(ByVal name As String) As FolderItem
            Return New FolderItem With {.Path = IO.Path.Combine(folderPath, name)}
        End Function

        ' Given the folder's Items, the column's header; given an item, its value in that column.
        Public Function GetDetailsOf(ByVal item As Object, ByVal column As Integer) As String
            Dim file = TryCast(item, FolderItem)
            If file Is Nothing Then Return If(Headers.ContainsKey(column), Headers(column), "")
            If column <> 241 Then Return ""
            Using img = Image.FromFile(file.Path.Replace("\"c, IO.Path.DirectorySeparatorChar))
                If Array.IndexOf(img.PropertyIdList, &H112) >= 0 Then
                    Select Case BitConverter.ToUInt16(img.GetPropertyItem(&H112).Value, 0)
                        Case 3 : Return "180"
                        Case 6 : Return "270"
                        Case 8 : Return "90"
                    End Select
                End If
            End Using
            Return "標準"
        End Function
    End Class
End Namespace
