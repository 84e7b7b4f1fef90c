Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging

Namespace ImageEditor
''' <summary>
''' The caption renderer. ApplyCaption draws Settings.CaptionText in Settings.CaptionFont, filled
''' with CaptionFillColor and outlined with CaptionOutlineColor, into Settings.CaptionImage, and puts a copy
''' with the alpha applied into Settings.CaptionOverlay, which MainForm draws as the inserted text.
''' MainForm never shows the form itself; CaptionBox holds the text as last set.
''' </summary>
Public Class CaptionForm
    Inherits System.Windows.Forms.Form

    Friend CaptionBox As New TextBox With {.Multiline = True, .Dock = DockStyle.Fill}
    Public CaptionLength As Integer

    Public Sub New()
        Controls.Add(CaptionBox)
    End Sub

    Public Sub SetCaption(ByVal text As String)
        CaptionBox.Text = text
        CaptionLength = Len(text)
    End Sub

    Public Sub ApplyCaption()
        Dim captionFont As Font = Settings.CaptionFont
        Using path As New GraphicsPath
            ' An empty caption still gives a one-pixel transparent bitmap.
            path.AddString(Settings.CaptionText & "", captionFont.FontFamily, CInt(captionFont.Style), captionFont.SizeInPoints * 96 / 72, New PointF(0, 0), StringFormat.GenericDefault)
            Dim bounds As RectangleF = path.GetBounds()
            Dim outline As Single = Math.Max(2, captionFont.SizeInPoints / 16)
            Using move As New Matrix
                move.Translate(outline - bounds.X, outline - bounds.Y)
                path.Transform(move)
            End Using
            Settings.CaptionImage = New Bitmap(CInt(Math.Ceiling(bounds.Width + outline * 2)) + 1, CInt(Math.Ceiling(bounds.Height + outline * 2)) + 1)
            Using g As Graphics = Graphics.FromImage(Settings.CaptionImage), fill As New SolidBrush(Settings.CaptionFillColor), pen As New Pen(Settings.CaptionOutlineColor, outline)
                g.SmoothingMode = SmoothingMode.AntiAlias
                g.DrawPath(pen, path)
                g.FillPath(fill, path)
            End Using
        End Using
        Settings.CaptionOverlay = DirectCast(Settings.CaptionImage.Clone, Bitmap)
        ApplyAlpha(Settings.CaptionOverlay)
    End Sub

    ''' <summary>
    ''' Scales every pixel's alpha of the bitmap by Settings.CaptionAlpha (0 to 255).
    ''' </summary>
    Public Sub ApplyAlpha(ByVal bitmap As Bitmap)
        Using copy As Bitmap = DirectCast(bitmap.Clone, Bitmap), g As Graphics = Graphics.FromImage(bitmap), attributes As New ImageAttributes
            attributes.SetColorMatrix(New ColorMatrix With {.Matrix33 = Settings.CaptionAlpha / 255.0F})
            g.Clear(Color.Transparent)
            g.DrawImage(copy, New Rectangle(0, 0, bitmap.Width, bitmap.Height), 0, 0, bitmap.Width, bitmap.Height, GraphicsUnit.Pixel, attributes)
        End Using
    End Sub
End Class
End Namespace
