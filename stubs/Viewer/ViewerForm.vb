' Stand-in for 半透明Viewer, the companion viewer program of the product, which is not part of this
' repository. It only shows the image file it is given ("/j7 path" or "path") in a window and ends
' when the window is closed.
Public Class ViewerForm
    Inherits Form

    Public Shared Sub Main(ByVal args As String())
        Dim path As String = String.Join(" ", args.Where(Function(a) a <> "/j7")).Trim(""""c, " "c)
        Application.Run(New ViewerForm(path))
    End Sub

    Public Sub New(ByVal path As String)
        Text = "半透明Viewer " & path
        ClientSize = New Size(640, 480)
        Dim box As New PictureBox With {.Dock = DockStyle.Fill, .SizeMode = PictureBoxSizeMode.Zoom, .BackColor = Color.Gray}
        If IO.File.Exists(path) Then box.Image = Image.FromFile(path.Replace("\"c, IO.Path.DirectorySeparatorChar))
        Controls.Add(box)
    End Sub
End Class
