' Stand-in for the Windows Script Host COM object "WScript.Shell", which Mono does not have.
' CreateObject("WScript.Shell") finds this class by its ProgId. Only CreateShortcut and the
' shortcut members the program calls; a shortcut is kept as plain "Name=value" lines, so what
' Save writes, CreateShortcut reads back.
Imports System.IO
Imports System.Runtime.InteropServices

<ProgId("WScript.Shell")>
Public Class WScriptShell
    Public Function CreateShortcut(ByVal path As String) As WshShortcut
        Return New WshShortcut(path)
    End Function
End Class

Public Class WshShortcut
    Private ReadOnly linkPath As String
    Public TargetPath As String = ""
    Public IconLocation As String = ""
    Public WindowStyle As Integer = 1
    Public Description As String = ""
    Public WorkingDirectory As String = ""

    Public Sub New(ByVal path As String)
        linkPath = path
        If Not File.Exists(path) Then Return
        For Each line In File.ReadAllLines(path)
            Dim cut = line.IndexOf("="c)
            If cut < 0 Then Continue For
            Dim value = line.Substring(cut + 1)
            Select Case line.Substring(0, cut)
                Case "TargetPath" : TargetPath = value
                Case "IconLocation" : IconLocation = value
                Case "WindowStyle" : WindowStyle = CInt(value)
                Case "Description" : Description = value
                Case "WorkingDirectory" : WorkingDirectory = value
            End Select
        Next
    End Sub

    Public Sub Save()
        File.WriteAllLines(linkPath, {"TargetPath=" & TargetPath, "IconLocation=" & IconLocation, "WindowStyle=" & WindowStyle, "Description=" & Description, "WorkingDirectory=" & WorkingDirectory})
    End Sub
End Class
