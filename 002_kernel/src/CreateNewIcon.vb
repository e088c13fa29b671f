' Builds a small popup panel with a title bar that has close and keyboard buttons, a header
' picture stretched from a skin image, and a text box laid over a white field painted on that
' picture. The constructor loads the five frame images first, because every later position and
' size comes from their widths and heights. The picture's paint handler draws the field at the
' same offsets the constructor uses for the text box, so change the two together.
Imports System.Runtime.InteropServices
Public Class CreateNewIcon
    Inherits Control
    Private Image(4) As Image
    Private WithEvents myTitleBar As TitleBar1
    Private WithEvents myTextBox As TextBox
    Friend WithEvents Picture1 As PictureBox
    Private _w1, _h1 As Integer
    Private Sub Me_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles myTitleBar.MouseMove
        ' Closing happens on mouse move over the title bar, not on click. Any movement inside the
        ' 20-pixel strip that ends 10 pixels from the right edge, between y 3 and y 30, removes
        ' the panel from its parent.
        If e.X > Width - 10 - 20 And e.X < Width - 10 And e.Y > 3 And e.Y < 30 Then
            Me.Parent?.Controls.Remove(Me)
        End If
    End Sub
    Private Sub Me_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Click
        BringToFront()
    End Sub
    Public Sub New(ByVal _w As Integer, ByVal _h As Integer, ByVal _txt As String)
        Me.Width = _w
        Me.Height = _h
        _w1 = _w
        _h1 = _h
        myTitleBar = New TitleBar1(True, False, False, True)
        myTitleBar.Width = Me.Width
        Me.Controls.Add(myTitleBar)
        ' The header images are the skin's first five frame images, as in Window1.
        For i As Integer = 0 To 4
            Image(i) = New Bitmap(CORE.img_frm(i))
        Next
        myTextBox = New TextBox(_txt)
        ' The text box sits just inside the painted field. With Image(2).Width = 6, the field
        ' starts at x 6 in the picture, which is x 7 in the panel because the picture is at x 1,
        ' and the box starts at x 8. Vertically the box starts 2 pixels below the field top and is
        ' 2 pixels shorter.
        myTextBox.Location = New System.Drawing.Point(Image(2).Width + 2, myTitleBar.Height + Image(0).Height + Image(1).Height + 4)
        myTextBox.Size = New System.Drawing.Size(Me.Width - Image(2).Width - 18 - Image(3).Width, CORE._yy(9) - 2)
        Me.Controls.Add(myTextBox)
        Picture1 = New PictureBox()
        Picture1.Location = New System.Drawing.Point(1, myTitleBar.Height)
        Picture1.Size = New Drawing.Size(Width - 2, Image(0).Height + Image(1).Height + Image(2).Height + Image(4).Height)
        Picture1.Image = New System.Drawing.Bitmap(CORE.img_frm(6))
        Picture1.SizeMode = PictureBoxSizeMode.StretchImage
        Me.Controls.Add(Picture1)
    End Sub
    Private Sub Me_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        ' Resizing the picture on every paint keeps the header as wide as the panel after the
        ' panel's width changes.
        Picture1.Width = Me.Width - 2
        Using border As New Drawing.Pen(Color.Blue)
            e.Graphics.DrawRectangle(border, 0, 0, Me.Width - 1, Me.Height - 1)
        End Using
    End Sub
    Private Sub Picture1_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Picture1.Paint
        Using field As New Drawing.SolidBrush(Color.White), frame As New Drawing.Pen(Color.FromArgb(CORE._rgb1(0), CORE._rgb2(0), CORE._rgb3(0)))
            e.Graphics.FillRectangle(field, Image(2).Width, Image(0).Height + Image(1).Height + 2, Width - Image(2).Width - Image(3).Width - 15, CORE._yy(9))
            e.Graphics.DrawRectangle(frame, Image(2).Width, Image(0).Height + Image(1).Height + 2, _
            Width - Image(2).Width - Image(3).Width - 15, CORE._yy(9))
        End Using
    End Sub
End Class
