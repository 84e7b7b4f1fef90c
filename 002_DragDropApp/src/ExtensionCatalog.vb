'<----------------- 使用拡張子一覧 ----------------->
Public Class ExtensionCatalog

    ' Reads 使用拡張子一覧.dat beside the exe, one extension per line such as ".jpg", into
    ' ExtensionList from index 1 on, in lower case as ExtensionMatches compares them. HasExtensionList is set
    ' only when the file was read; without it every file is taken.
    Public Sub LoadExtensions()

        Dim ListFile As String = LinkTrackerModule.AppFolder & "\" & LinkTrackerModule.ExtensionListFile
        If System.IO.File.Exists(ListFile) = False Then Exit Sub

        Dim Ext As String
        Dim BufNo As Integer = FreeFile()
        FileOpen(BufNo, ListFile, OpenMode.Input)
        Do Until EOF(BufNo)
            Ext = LineInput(BufNo).Trim().ToLower()
            If Ext <> "" Then
                ReDim Preserve LinkTrackerModule.ExtensionList(LinkTrackerModule.ExtensionList.Length)
                LinkTrackerModule.ExtensionList(LinkTrackerModule.ExtensionList.Length - 1) = Ext
            End If
        Loop
        FileClose(BufNo)

        LinkTrackerModule.HasExtensionList = True

    End Sub

End Class
