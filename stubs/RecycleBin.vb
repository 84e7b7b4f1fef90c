' Stand-in for the Recycle Bin of Visual Basic's My.Computer.FileSystem, which fails under Mono:
' there DeleteFile(file, UIOption, RecycleOption.SendToRecycleBin) takes the file for a folder and
' throws DirectoryNotFoundException. Only the members 003 calls on My.Computer.FileSystem. A
' recycled file goes to the desktop's trash as freedesktop.org keeps it ($XDG_DATA_HOME/Trash or
' ~/.local/share/Trash: the file in files/, its Path and DeletionDate in info/NAME.trashinfo), so
' it can be restored as from the Recycle Bin. The rest is handed on to the run-time's own.
Namespace My
    Partial Friend Class MyComputer
        Public Shadows ReadOnly Property FileSystem As New RecyclingFileSystem()
    End Class

    Friend Class RecyclingFileSystem
        Public Function OpenTextFileReader(ByVal file As String, ByVal encoding As System.Text.Encoding) As IO.StreamReader
            Return FileIO.FileSystem.OpenTextFileReader(file, encoding)
        End Function

        Public Sub DeleteFile(ByVal file As String, ByVal showUI As FileIO.UIOption, ByVal recycle As FileIO.RecycleOption)
            If recycle <> FileIO.RecycleOption.SendToRecycleBin Then FileIO.FileSystem.DeleteFile(file, showUI, recycle) : Return
            Dim full = IO.Path.GetFullPath(file.Replace("\"c, IO.Path.DirectorySeparatorChar))
            ' Mono's LocalApplicationData is $XDG_DATA_HOME, or ~/.local/share when that is unset.
            Dim trash = IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "Trash")
            IO.Directory.CreateDirectory(IO.Path.Combine(trash, "files"))
            IO.Directory.CreateDirectory(IO.Path.Combine(trash, "info"))
            Dim name = IO.Path.GetFileName(full)
            Dim n = 1
            Do While IO.File.Exists(IO.Path.Combine(trash, "files", name)) OrElse IO.File.Exists(IO.Path.Combine(trash, "info", name & ".trashinfo"))
                n += 1
                name = IO.Path.GetFileNameWithoutExtension(full) & "." & n & IO.Path.GetExtension(full)
            Loop
            IO.File.WriteAllText(IO.Path.Combine(trash, "info", name & ".trashinfo"),
                                 "[Trash Info]" & vbLf & "Path=" & Uri.EscapeUriString(full) & vbLf & "DeletionDate=" & Now.ToString("yyyy-MM-ddTHH:mm:ss") & vbLf)
            IO.File.Move(full, IO.Path.Combine(trash, "files", name))
        End Sub
    End Class
End Namespace
