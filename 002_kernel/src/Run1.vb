' A run dialog control that shows a background image with a text box placed on it; tapping the
' text box turns on the soft input panel. Each mouse move is sent as a WM_RUNUPDATE message to the
' window handle passed to the constructor, with x and y in the message parameters, before base
' handling. The control takes its size from the image.
Imports System.Windows.Forms
Imports System.Drawing
Imports System.Runtime.InteropServices
Imports Microsoft.WindowsCE.Forms


Public Class Run1
    Inherits Control

    '-------------------------------------------------------------------------
    ' Handle to this control’s destination window for mouse moves
    '-------------------------------------------------------------------------
    Private hwndMsgWindow As IntPtr

    ''' <summary>
    ''' The image decides both the control's size and what Paint draws, through the shared m_mattr
    ''' attributes.
    ''' </summary>
    Dim Image1 As System.Drawing.Image
    Dim _X As Integer, _Y As Integer
    Private WithEvents myTextBox As TextBox
    Dim InputPanel1 As New InputPanel
    Public Sub New(ByVal hwnd As IntPtr)

        '-----------------------------------------------------------------
        ' Set the destination window for the mouse moves.
        '----------------------------------------------------------------
        hwndMsgWindow = hwnd
        Image1 = New Bitmap(img_stt(5))

        Me.Width = Image1.Width
        Me.Height = Image1.Height

        ' TextBox here is the project's own wrapper control, not the Windows Forms class, so its
        ' text is read through myText.
        myTextBox = New TextBox("")
        With myTextBox

            .Size = New Size(200, 14)
            ' The text box's position is fixed in pixels against the background image, so changing
            ' the artwork means moving the text box as well.
            .Location = New Point(65, 92)

        End With
        Me.Controls.Add(myTextBox)


    End Sub


    Protected Overrides Sub OnMouseMove(ByVal e As MouseEventArgs)
        Dim tempMsg As Microsoft.WindowsCE.Forms.Message = _
            Microsoft.WindowsCE.Forms.Message.Create(Me.hwndMsgWindow, _
            myMessageWindowClass.WM_RUNUPDATE, New IntPtr(e.X), New IntPtr(e.Y))
        ' The message is sent synchronously to hwndMsgWindow before MyBase.OnMouseMove raises the
        ' normal event.
        Microsoft.WindowsCE.Forms.MessageWindow.SendMessage(tempMsg)
        MyBase.OnMouseMove(e)
    End Sub

    Private Sub Run1_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        e.Graphics.DrawImage(Image1, New Rectangle(0, 0, Image1.Width, Image1.Height), 0, 0, Image1.Width, Image1.Height, GraphicsUnit.Pixel, m_mattr)

    End Sub

    Private Sub myTextBox_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles myTextBox.Click
        ' The input panel is only switched on here; nothing in this control switches it off.
        InputPanel1.Enabled = True
    End Sub
End Class
