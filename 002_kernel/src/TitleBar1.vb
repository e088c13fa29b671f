' Draws a skinned title bar and lets the user drag the parent control by it. Close, maximise and
' minimise icons are placed leftward from the right edge, and a keyboard icon sits at the left.
' MouseDown sets pressed and may toggle the kernel form's input panel. MouseMove moves the parent
' only while pressed is set. MouseUp clears pressed, so a drag lasts from press to release.
Imports System.Drawing
Imports System.Windows.Forms
Public Class TitleBar1
    Inherits Control
    Private TopBar As Image
    Private Image(3) As Image
    Public pressed As Boolean
    Public x, max, min, key As Boolean
    ''' <summary>
    ''' Holds the input panel state set by this bar. It starts False, so the first tap on the
    ''' keyboard icon enables the panel.
    ''' </summary>
    Private keyboard As Boolean
    Public text1 As String
    Private Sub TitleBar1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseDown
        pressed = True
        ' Only a press between x 5 and x 20 counts as the keyboard icon, which is drawn at x 5.
        If key = True And e.X > 5 And e.X < 20 Then
            If keyboard = True Then
                My.Forms.kernel.InputPanel1.Enabled = False
                keyboard = False
            Else
                My.Forms.kernel.InputPanel1.Enabled = True
                keyboard = True
            End If
        End If
    End Sub
    Private Sub TitleBar1_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove
        ' Dragging works only in the middle zone, away from the keyboard icon and the right-hand
        ' 80 pixels where the buttons sit.
        If pressed = True And e.X > 20 And e.X < Me.Width - 80 Then
            ' Me.Width cancels out, so the new X is half the gap between the screen pointer and
            ' the parent's old X. For example, a pointer at 200 with the parent at 40 gives 80.
            ' The parent's top edge follows the pointer's screen Y.
            Me.Parent.Location = New Point((Control.MousePosition.X - Me.Width) / 2 - ((Me.Parent.Location.X - Me.Width) / 2), Control.MousePosition.Y)
        End If
    End Sub
    Private Sub TitleBar1_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseUp
        pressed = False
    End Sub
    Public Sub New(ByVal _x As Boolean, ByVal _max As Boolean, ByVal _min As Boolean, ByVal _key As Boolean, Optional ByVal _txt As String = "")
        x = _x
        max = _max
        min = _min
        key = _key
        text1 = _txt
        TopBar = New System.Drawing.Bitmap(CORE.img_stt(9))
        Image(0) = New System.Drawing.Bitmap(CORE.img_stt(6))
        Image(1) = New System.Drawing.Bitmap(CORE.img_stt(7))
        Image(2) = New System.Drawing.Bitmap(CORE.img_stt(8))
        Image(3) = New System.Drawing.Bitmap(CORE.img_stt(10))
        Me.Height = TopBar.Height
    End Sub
    Private Sub TitleBar1_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        ' The source rectangle leaves out the image's last row while the image is stretched over
        ' the whole bar.
        e.Graphics.DrawImage(TopBar, Me.ClientRectangle, New Rectangle(0, 0, TopBar.Width, TopBar.Height - 1), GraphicsUnit.Pixel)
        If x = True Then
            e.Graphics.DrawImage(Image(0), Me.Width - Image(0).Width - 10, 4)
        End If
        If max = True Then
            ' The button offsets always keep room for the close icon, and the minimise icon also
            ' keeps room for the maximise icon, so a hidden button still holds its place.
            e.Graphics.DrawImage(Image(1), Me.Width - Image(0).Width - 10 - Image(1).Width - 3, 4)
        End If
        If min = True Then
            e.Graphics.DrawImage(Image(2), Me.Width - Image(0).Width - 10 - Image(1).Width - 3 - Image(2).Width - 3, 4)
        End If
        If key = True Then
            e.Graphics.DrawImage(Image(3), 5, 4)
        End If
        Using titleFont As New System.Drawing.Font("Tahoma", 7, Drawing.FontStyle.Bold), titleBrush As New Drawing.SolidBrush(System.Drawing.Color.White)
            e.Graphics.DrawString(text1, titleFont, titleBrush, 10, 2)
        End Using
    End Sub
End Class
