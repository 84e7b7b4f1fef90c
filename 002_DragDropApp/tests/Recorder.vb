Imports System.IO

' Prepares a scratch program folder: a copy of DragDropApp.exe, ファイルDragDrop.dat naming
' rec.sh, and rec.sh itself, a shell script that appends each argument it gets to log.txt beside it.
Module Recorder

    Function PrepareApp(Optional programFolder As String = "") As String
        Dim app = Path.Combine(Path.GetTempPath(), "dragdrop-" & Guid.NewGuid().ToString("N"))
        Dim folder = Path.Combine(app, programFolder)
        Directory.CreateDirectory(folder)
        File.Copy(GetType(DragDropApp.MainForm).Assembly.Location, Path.Combine(app, "DragDropApp.exe"))
        File.WriteAllText(Path.Combine(folder, "ファイルDragDrop.dat"), "Same" & vbCrLf & "rec.sh" & vbCrLf)
        Dim script = Path.Combine(folder, "rec.sh")
        File.WriteAllText(script, "#!/bin/sh" & vbLf & "echo ""$1"" >> ""$(dirname ""$0"")/log.txt""" & vbLf)
        Process.Start(New ProcessStartInfo("chmod", "+x """ & script & """") With {.UseShellExecute = False}).WaitForExit()
        Return app
    End Function

    ' The files the recorder in the folder was run on, sorted.
    Function Recorded(folder As String) As String()
        Dim log = Path.Combine(folder, "log.txt")
        If Not File.Exists(log) Then Return New String() {}
        Dim lines = File.ReadAllLines(log)
        Array.Sort(lines, StringComparer.Ordinal)
        Return lines
    End Function

    ' Makes the given files (relative paths) under a new folder of app and returns the folder.
    Function MakeFolder(app As String, ParamArray names As String()) As String
        Dim folder = Path.Combine(app, "in")
        Directory.CreateDirectory(folder)
        For Each n In names
            Dim f = Path.Combine(folder, n)
            Directory.CreateDirectory(Path.GetDirectoryName(f))
            File.WriteAllText(f, "x")
        Next
        Return folder
    End Function
End Module
