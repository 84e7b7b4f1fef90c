Namespace ImageEditor
''' <summary>
''' The dialog that edits the text inserted on the cut-out. The caller copies the text into
''' InsertTextBox before ShowDialog and reads it back afterwards; PreviewBox shows it in the caption
''' font and colour over the background the caller sets.
''' </summary>
Public Class InsertTextForm
    Inherits System.Windows.Forms.Form

    Friend WithEvents InsertTextBox As New TextBox With {.Dock = DockStyle.Top}
    Friend WithEvents PreviewBox As New PictureBox With {.Dock = DockStyle.Fill, .BackgroundImageLayout = ImageLayout.Tile}
    Private ReadOnly OkButton As New Button With {.Text = "OK", .Dock = DockStyle.Bottom, .DialogResult = DialogResult.OK}

    Public Sub New()
        Text = "挿入文字"
        ClientSize = New Size(480, 300)
        StartPosition = FormStartPosition.CenterScreen
        Controls.AddRange(New Control() {PreviewBox, InsertTextBox, OkButton})
        AcceptButton = OkButton
    End Sub

    Private Sub OnInsertTextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles InsertTextBox.TextChanged
        PreviewBox.Invalidate()
    End Sub

    Private Sub OnPreviewPaint(ByVal sender As Object, ByVal e As PaintEventArgs) Handles PreviewBox.Paint
        Using brush As New SolidBrush(Settings.CaptionFillColor)
            e.Graphics.DrawString(InsertTextBox.Text, Settings.CaptionFont, brush, 4, 4)
        End Using
    End Sub
End Class
End Namespace
