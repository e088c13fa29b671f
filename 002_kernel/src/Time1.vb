' A clock control that, on each paint, draws its slice of the shared background and then the
' current date and time in white. The time only updates when something repaints the control.
Imports System.Windows.Forms
Imports System.Drawing

Public Class Time1
    Inherits Control

    Public Sub New(ByVal _h As Integer, ByVal _w As Integer)
        Me.Height = _h
        Me.Width = _w
    End Sub

    Private Sub Time1_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint

        e.Graphics.DrawImage(CORE.backgroundImage, -Location.X, 0 - Location.Y)
        e.Graphics.DrawString(Now, SkinFont, New SolidBrush(Color.White), 0, 0)
    End Sub

End Class
