' A full-width taskbar strip whose image fills it through a docked, stretched picture box. The
' strip's height equals the image height, and that height is also written to the shared SY. Mouse
' moves over either the strip or its picture store the last position in _X and _Y.
Imports System.Windows.Forms
Imports System.Drawing

Public Class TaskBar1
    Inherits Control

    Dim Image1 As System.Drawing.Image
    Dim _X As Integer, _Y As Integer ' last mouse position
    Public ScreenX As Integer = Screen.PrimaryScreen.Bounds.Width
    Private WithEvents Picture1 As System.Windows.Forms.PictureBox

    Public Sub New()
        Image1 = New Bitmap(img_stt(4))
        Picture1 = New PictureBox
        ' Dock Fill makes the picture follow the control's size, so the explicit location and size
        ' set below only apply until docking lays it out.
        Picture1.Dock = DockStyle.Fill
        Picture1.Image = Image1
        Picture1.Location = New Point(0, 0)
        Picture1.Size = New Size(ScreenX, Image1.Height)
        Picture1.SizeMode = PictureBoxSizeMode.StretchImage
        Me.Controls.Add(Picture1)
        ' SY is set here from the image height, so other code reading it sees the taskbar height
        ' once the strip exists.
        SY = Image1.Height
        Me.Width = ScreenX
        Me.Height = Image1.Height
    End Sub

    Private Sub TaskBar1_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseMove, Picture1.MouseMove
        _X = e.X : _Y = e.Y


    End Sub
    Private Sub TaskBar1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Click

    End Sub

End Class
