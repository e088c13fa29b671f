' Builds a Word window. The constructor reads skin paths and coordinates for its own name, loads
' the frame images, then stacks a text box, a toolbar picture and a right-hand scroll strip under
' a custom title bar. The paint handlers draw the toolbar strips and scroll arrows from those
' images. On each repaint they also re-fit the toolbar and scroll strip to the current size, which
' the title-bar maximize toggle changes.
Imports System.Drawing
Imports System.Drawing.Text
Imports System.Drawing.Imaging
Imports System.Text.RegularExpressions
Imports System.threading

Namespace Word
Public Class Application
    Inherits Control

    Dim TopBar As Image

    Dim Image(5) As Image
    Private WithEvents myTitleBar As TitleBar1
    Private WithEvents myTextBox As TextBox
    Dim _max As Boolean

    Friend WithEvents Picture1 As System.Windows.Forms.PictureBox
    Friend WithEvents Scroll1 As System.Windows.Forms.PictureBox

    Dim _w1 As Integer
    Dim _h1 As Integer
    Dim img_stt(9) As String
    Dim img_frm(11) As String
    Private _x(20) As Integer
    Private _y(20) As Integer
    Private _xx(20) As Integer
    Private _yy(20) As Integer

    Private _transparency As New ImageAttributes


    Sub New(ByVal _w As Integer, ByVal _h As Integer, ByVal _txt As String)
        If CORE.QVGA Then
            Name = "Word64"
        Else
            Name = "Word32"
        End If

        Width = _w
        Height = _h

        _w1 = _w
        _h1 = _h

        ' Pixels of this one exact color are drawn fully transparent wherever _transparency is
        ' passed to DrawImage.
        _transparency.SetColorKey(Color.FromArgb(255, 0, 206), Color.FromArgb(255, 0, 206))

        ' Must run before the images below are created, since it fills img_frm with their file
        ' paths.
        ReadXY()

        myTitleBar = New TitleBar1(True, True, True, False, "Word")
        myTitleBar.Width = Width
        Controls.Add(myTitleBar)

        Image(0) = New Bitmap(img_frm(0))
        Image(1) = New Bitmap(img_frm(1))
        Image(2) = New Bitmap(img_frm(2))
        Image(4) = New Bitmap(img_frm(4))
        Image(5) = New Bitmap(img_frm(5))

        myTextBox = New TextBox(_txt)
        ' The text box starts below the title bar and the first two frame images, with a 4-pixel
        ' gap.
        myTextBox.Location = New Point(2, myTitleBar.Height + Image(0).Height + Image(1).Height + 4)
        myTextBox.Size = New Size(Width - 4, Height - myTitleBar.Height - 4)
        Controls.Add(myTextBox)

        Picture1 = New System.Windows.Forms.PictureBox()
        Picture1.Location = New Point(1, myTitleBar.Height)
        ' Tall enough for images 0, 1, 2 and 4 stacked.
        Picture1.Size = New Size(Width - 2, Image(0).Height + Image(1).Height + Image(2).Height + Image(4).Height)
        Picture1.Image = New Bitmap(CORE.img_frm(6))
        Picture1.SizeMode = PictureBoxSizeMode.StretchImage
        Controls.Add(Picture1)

        Scroll1 = New System.Windows.Forms.PictureBox()
        ' Sits against the right edge 1 pixel in, just under the toolbar, and runs to 1 pixel
        ' above the bottom.
        Scroll1.Location = New Point(Width - Image(5).Width - 1, Picture1.Height + myTitleBar.Height)
        Scroll1.Size = New Size(Image(5).Width, Height - Picture1.Height - myTitleBar.Height - 1)
        Scroll1.Image = Image(5)
        Scroll1.SizeMode = PictureBoxSizeMode.StretchImage
        Controls.Add(Scroll1)
    End Sub

    Public Sub ReadXY()
        ' Errors are skipped step by step, so a missing file or key leaves the matching array
        ' entries unset rather than stopping here.
        On Error Resume Next
        CORE.SettingsDataset = New DataSet
        CORE.SettingsDataset.ReadXml(AppPath & "\Applications\" & Name & ".xml")
        Dim i As Integer
        Dim r As New Regex(",")

        For i = 0 To 11
            img_frm(i) = AppPath & CORE.SettingsDataset.Tables("XML").Rows(0).Item("frm" & i)
        Next

        For i = 0 To 9
            img_stt(i) = AppPath & CORE.SettingsDataset.Tables("XML").Rows(0).Item("stt" & i)
        Next

        For i = 0 To 12
            Dim result() As String = r.Split(CORE.SettingsDataset.Tables("XML").Rows(0).Item("xy" & i))
            ' The order is _x, _xx, _y, _yy, not x, y pairs, so "2,50,4,20" gives _x=2, _xx=50,
            ' _y=4, _yy=20.
            _x(i) = result(0) : _xx(i) = result(1) : _y(i) = result(2) : _yy(i) = result(3)
        Next
    End Sub

    Private Sub myTitleBar_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles myTitleBar.MouseMove

        ' Close region for Width 320 is 290 < X < 310 and 3 < Y < 30. It reacts to pointer
        ' movement, not clicks.
        If (e.X > Width - 10 - 20 And e.X < Width - 10) And (e.Y > 3 And e.Y < 30) Then
            Me.Parent?.Controls.Remove(Me)
            Exit Sub
        End If

        ' Maximize toggle region for Width 320 is 267 < X < 287. Restore returns to (10, 50) with
        ' the size from the constructor.
        If (e.X > Width - 10 - 20 - 3 - 20 And e.X < Width - 10 - 20 - 3) And (e.Y > 3 And e.Y < 30) Then
            If Not _max Then
                Me.Location = New Point(0, 0)
                Me.Width = ScreenX - Me.Location.X
                Me.Height = ScreenY - Me.Location.Y - 30
                _max = True
            Else
                Me.Location = New Point(10, 50)
                Me.Width = _w1
                Me.Height = _h1
                _max = False
            End If

            myTitleBar.Width = Width
            Exit Sub
        End If

    End Sub

    Private Sub Application_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Click
        BringToFront()
    End Sub

    Private Sub Application_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint
        ' Re-fitting here keeps the toolbar width and the scroll strip in step with size changes
        ' from the maximize toggle, which resizes only the window and title bar.
        Picture1.Width = Width - 2
        Scroll1.Location = New Point(Width - Image(5).Width - 1, Picture1.Height + myTitleBar.Height)
        Scroll1.Height = Height - Picture1.Height - myTitleBar.Height - 1
        Using border As New Pen(Color.Blue)
            e.Graphics.DrawRectangle(border, 0, 0, Width - 1, Height - 1)
        End Using
    End Sub

    Private Sub Picture1_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Picture1.Paint
        Dim img As Image = New Bitmap(CORE.img_frm(7))
        ' The strips are stacked with color keying, so with heights 20 and 24 for images 0 and 1
        ' they land at Y 0, 20 and 44.
        e.Graphics.DrawImage(Image(0), New Rectangle(0, 0, Image(0).Width, Image(0).Height), 0, 0, Image(0).Width, Image(0).Height, GraphicsUnit.Pixel, _transparency)
        e.Graphics.DrawImage(Image(1), New Rectangle(0, Image(0).Height, Image(1).Width, Image(1).Height), 0, 0, Image(1).Width, Image(1).Height, GraphicsUnit.Pixel, _transparency)
        e.Graphics.DrawImage(Image(2), New Rectangle(0, Image(0).Height + Image(1).Height, Image(2).Width, Image(2).Height), 0, 0, Image(2).Width, Image(2).Height, GraphicsUnit.Pixel, _transparency)


        ' This image is drawn without color keying over the tops of strips 1 and 2, and it is
        ' loaded and freed on every repaint.
        e.Graphics.DrawImage(img, 0, Image(0).Height)
        e.Graphics.DrawImage(img, 0, Image(0).Height + Image(1).Height)
        img.Dispose()
    End Sub


    Private Sub Scroll1_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Scroll1.Paint
        Const arrowX As Integer = 2

        Using arrow As New Bitmap(CORE.img_frm(8))
            e.Graphics.DrawImage(arrow, arrowX, 1)
        End Using
        Using arrow As New Bitmap(CORE.img_frm(9))
            ' The lower arrow sits 18 pixels above the strip's bottom, and both arrows are 2
            ' pixels in from its left edge.
            e.Graphics.DrawImage(arrow, arrowX, Scroll1.Height - 18)
        End Using

    End Sub
End Class
End Namespace
