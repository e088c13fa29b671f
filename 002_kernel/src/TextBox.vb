' Wraps a Windows Forms TextBox inside a plain control. The inner box is moved 2 pixels up and
' left and is made 4 pixels wider on each paint, so its border falls outside the visible area.
' myText returns its current text.
Imports System.Windows.Forms
Imports System.Drawing


Public Class TextBox
    Inherits Control

    Private WithEvents TextBox1 As System.Windows.Forms.TextBox

    Public Sub New(ByVal _txt As String)
        MyBase.New()
        TextBox1 = New System.Windows.Forms.TextBox

        With TextBox1
            .Font = New Font("Vrinda", 5, FontStyle.Regular)
            .Location = New Point(-2, -2)
            .ScrollBars = ScrollBars.None
            .Text = _txt
            .TabIndex = 0
        End With
        Controls.Add(Me.TextBox1)


    End Sub


    Public Function myText() As String
        Return TextBox1.Text

    End Function
    Private Sub TextBox_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint
        ' The size is reapplied on every paint so the inner box follows width changes; its height
        ' stays fixed at 13.
        TextBox1.Size = New Size(Width + 4, 13)

    End Sub

End Class
