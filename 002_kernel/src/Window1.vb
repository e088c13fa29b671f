' A window control made of a title bar across the top, a header picture built from frame images
' with a text field on it, and a stretched scroll strip down the right side under the header.
' Mouse moves over the title bar act as buttons: one hot area removes the window from its parent,
' and the area next to it toggles between full screen and the size given to the constructor. Paint
' lays out the header width and scroll strip again so they follow size changes. The frame images
' are loaded once and shared by all paint handlers.
Imports System.Windows.Forms
Imports System.Drawing
Imports System.Runtime.InteropServices
Imports System.Drawing.Imaging


Public Class Window1
    Inherits Control

    Dim TopBar As System.Drawing.Image
    ''' <summary>
    ''' Six slots, indices 0 to 5, filled from img_frm(0) to img_frm(5) in the constructor.
    ''' </summary>
    Dim Image() As System.Drawing.Image = New System.Drawing.Image(5) {}
    Private WithEvents myTitleBar As TitleBar1
    Private WithEvents myTextBox As TextBox
    Dim _max As Boolean
    Friend WithEvents Picture1 As System.Windows.Forms.PictureBox
    Friend WithEvents Scroll1 As System.Windows.Forms.PictureBox
    ''' <summary>
    ''' Stores the constructor's size, which the restore branch applies again.
    ''' </summary>
    Dim _w1 As Integer, _h1 As Integer
    Dim _transparency As New ImageAttributes()
    Public Sub New(ByVal _w As Integer, ByVal _h As Integer, ByVal _txt As String)
        MyBase.New()
        Me.Width = _w
        Me.Height = _h
        _w1 = _w
        _h1 = _h
        ' The same single colour passed as both bounds is made transparent wherever the header
        ' images are drawn with _transparency.
        _transparency.SetColorKey(Color.FromArgb(255, 0, 206), Color.FromArgb(255, 0, 206))
        myTitleBar = New TitleBar1(True, True, True, True, "")
        myTitleBar.Width = Me.Width
        Me.Controls.Add(myTitleBar)
        Image(0) = New Bitmap(img_frm(0))
        Image(1) = New Bitmap(img_frm(1))
        Image(2) = New Bitmap(img_frm(2))
        Image(3) = New Bitmap(img_frm(3))
        Image(4) = New Bitmap(img_frm(4))
        Image(5) = New Bitmap(img_frm(5))
        
        myTextBox = New TextBox(_txt)
        ' The text box sits just right of Image(2) and below the title bar plus the first two
        ' header images, with 4 extra pixels.
        myTextBox.Location = New Point(Image(2).Width + 2, myTitleBar.Height + Image(0).Height + Image(1).Height + 4)
        myTextBox.Size = New Size(Me.Width - Image(2).Width - 18 - Image(3).Width, _yy(9) - 2)
        Me.Controls.Add(myTextBox)

        Me.Picture1 = New System.Windows.Forms.PictureBox()
        Me.Picture1.Location = New Point(1, myTitleBar.Height)
        Me.Picture1.Size = New Size(Me.Width - 2, _
            Image(0).Height + Image(1).Height + Image(2).Height + Image(4).Height)
        Me.Picture1.Image = New Bitmap(img_frm(6))
        Me.Picture1.SizeMode = PictureBoxSizeMode.StretchImage
        Me.Controls.Add(Me.Picture1)

        Me.Scroll1 = New System.Windows.Forms.PictureBox()
        ' The scroll strip sits 1 pixel in from the right edge, starts under the header and fills
        ' the rest of the height.
        Me.Scroll1.Location = New Point(Me.Width - Image(5).Width - 1, Me.Picture1.Height + myTitleBar.Height)
        Me.Scroll1.Size = New Size(Image(5).Width, Me.Height - Me.Picture1.Height - myTitleBar.Height - 1)
        Me.Scroll1.Image = Image(5)
        Me.Scroll1.SizeMode = PictureBoxSizeMode.StretchImage
        Me.Controls.Add(Me.Scroll1)

    End Sub

    Private Sub Window1_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles myTitleBar.MouseMove
        ' Close area: x strictly between Width - 30 and Width - 10, y between 3 and 30. For a
        ' 240-pixel window that is x from 211 to 229. It reacts to title bar mouse moves, not
        ' clicks.
        If (e.X > (Me.Width - 10 - 20)) And (e.X < (Me.Width - 10)) And (e.Y > 3 And e.Y < 30) Then
            Me.Parent?.Controls.Remove(Me)
           
        ElseIf e.X > (Me.Width - 10 - 20 - 3 - 20) And e.X < (Me.Width - 10 - 20 - 3) And (e.Y > 3 And e.Y < 30) Then
            ' This area lies 23 pixels left of the close area: for a 240-pixel window, x from 188
            ' to 206.
            If _max = False Then
                Me.Location = New Point(0, 0)
                Me.Width = ScreenX - Me.Location.X
                ' Maximizing fills the screen width and leaves 30 pixels free at the bottom.
                Me.Height = ScreenY - Me.Location.Y - 30
                _max = True
                
            Else
                ' Restoring always returns the window to (10, 50), whatever its location was
                ' before maximizing.
                Me.Location = New Point(10, 50)
                Me.Width = _w1
                Me.Height = _h1
                _max = False
                
            End If
            ' Only the title bar is resized here; the header and scroll strip follow on the next
            ' Paint.
            myTitleBar.Width = Me.Width
        ElseIf e.X > 340 And e.X < 355 And (e.Y > 10 And e.Y < 30) Then

        End If
    End Sub

    Private Sub Window1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Click
        ' A click on the window's own surface raises it above its sibling windows.
        BringToFront()
    End Sub

    Private Sub Window1_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint
        ' The header and scroll strip are laid out again on each paint, so size changes made
        ' elsewhere take effect when the window next repaints.
        Me.Picture1.Width = Me.Width - 2
        Me.Scroll1.Location = New Point(Me.Width - Image(5).Width - 1, Me.Picture1.Height + myTitleBar.Height)
        Me.Scroll1.Height = Me.Height - Me.Picture1.Height - myTitleBar.Height - 1
        Using border As New Pen(Color.Blue)
            e.Graphics.DrawRectangle(border, 0, 0, Me.Width - 1, Me.Height - 1)
        End Using

    End Sub
   

    Private Sub Picture1_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Picture1.Paint
        ' p7 is loaded from disk on every header paint and disposed at the end.
        Dim p7 As System.Drawing.Image = New Bitmap(img_frm(7))
        e.Graphics.DrawImage(Image(0), New Rectangle(0, 0, Image(0).Width, Image(0).Height), 0, 0, Image(0).Width, Image(0).Height, GraphicsUnit.Pixel, _transparency)
        e.Graphics.DrawImage(Image(1), New Rectangle(0, Me.Image(0).Height, Image(1).Width, Image(1).Height), 0, 0, Image(1).Width, Image(1).Height, GraphicsUnit.Pixel, _transparency)
        e.Graphics.DrawImage(Image(2), New Rectangle(0, Image(0).Height + Image(1).Height, Image(2).Width, Image(2).Height), 0, 0, Image(2).Width, Image(2).Height, GraphicsUnit.Pixel, _transparency)
        e.Graphics.DrawImage(Image(4), 0, Image(0).Height + Image(1).Height + Image(2).Height)
        ' p7 is drawn after the band images, so it covers the top of the Image(1) and Image(2)
        ' bands.
        e.Graphics.DrawImage(p7, 0, Image(0).Height)
        e.Graphics.DrawImage(p7, 0, Image(0).Height + Image(1).Height)
        e.Graphics.DrawImage(Image(3), New Rectangle(Picture1.Width - Image(3).Width - 10, Image(0).Height + Image(1).Height + 2, Image(3).Width, Image(3).Height), 0, 0, Image(3).Width, Image(3).Height, GraphicsUnit.Pixel, _transparency)
        Using field As New SolidBrush(Color.White), frame As New Pen(Color.FromArgb(_rgb1(0), _rgb2(0), _rgb3(0)))
            ' The white field has height _yy(9) and ends Image(3).Width + 15 pixels from the right
            ' edge. The text box above is sized 3 pixels narrower, so the field's frame shows
            ' around it.
            e.Graphics.FillRectangle(field, Image(2).Width, Image(0).Height + Image(1).Height + 2, Width - Image(2).Width - Image(3).Width - 15, _yy(9))
            e.Graphics.DrawRectangle(frame, Image(2).Width, Image(0).Height + Image(1).Height + 2, Width - Image(2).Width - Image(3).Width - 15, _yy(9))
        End Using
        p7.Dispose()
    End Sub

    Private Sub Scroll1_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Scroll1.Paint
        Using arrow As New Bitmap(img_frm(8))
            e.Graphics.DrawImage(arrow, 2, 1)
        End Using
        Using arrow As New Bitmap(img_frm(9))
            ' The lower arrow is drawn 18 pixels above the bottom of the strip, so it stays at the
            ' bottom when the strip's height changes.
            e.Graphics.DrawImage(arrow, 2, Scroll1.Height - 18)
        End Using
    End Sub


End Class
