' A desktop icon control. It loads a GIF named by ico from the ico_load folder, sizes itself to
' 1.6 times that image, and paints the image and a caption over the matching slice of the shared
' background. Pressing the icon publishes its index, key and caption into the shared IconIndex,
' IconKey and IconText.
Imports System.Drawing
Imports System.Windows.Forms

Public Class Icon1
    Inherits Control

    Private stream As System.IO.Stream

    Private _Text As String
    Private _Key As String
    Dim Image1 As System.Drawing.Image
    Private _Index As Integer
    Dim drawBrush As New System.Drawing.SolidBrush(System.Drawing.Color.Wheat)


    Public Sub New(ByVal num As Integer, ByVal ico As String, ByVal txt As String, ByVal key As String)
        Me.BackColor = System.Drawing.Color.Blue
        Image1 = New Bitmap(ico_load + ico + ".gif")
        ' Scaling by 1.6 gives a Double that is converted to Integer. A 32-pixel image gives 51.2,
        ' which becomes 51.
        Me.Width = Image1.Width * 1.6
        Me.Height = Image1.Height * 1.6
        _Key = key
        _Text = txt
        _Index = num
        ' ReDim without Preserve resizes the shared IconText to _Index + 1 empty slots, so slot
        ' _Index exists when MouseDown writes it.
        ReDim IconText(_Index)
    End Sub

    Private Sub Icon1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseDown
        IconIndex = _Index
        IconKey = _Key
        IconText(_Index) = _Text
    End Sub

    Private Sub DesktopIcon_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        ' The single colour passed as both bounds of the colour key is drawn as transparent in the
        ' icon image.
        m_mattr.SetColorKey(Color.FromArgb(255, 0, 206), Color.FromArgb(255, 0, 206))
        ' The background is drawn offset by minus the control's location, so the control shows the
        ' part of the background that lies behind it and looks see-through.
        e.Graphics.DrawImage(CORE.backgroundImage, -Location.X, 0 - Location.Y)

        e.Graphics.DrawImage(Image1, New Rectangle(10, 0, Image1.Width, Image1.Height), 0, 0, Image1.Width, Image1.Height, GraphicsUnit.Pixel, m_mattr)

        Dim textLeft As Integer
        ' The caption's left offset depends on its length: fewer than 5 characters gives 20, 5 to
        ' 7 characters gives 10, and 8 or more leaves it at 0.
        If _Text.Length < 5 Then
            textLeft = 20
        ElseIf _Text.Length < 8 Then
            textLeft = 10
        End If
        e.Graphics.DrawString(_Text, SkinFont, drawBrush, textLeft, Image1.Height + 1)
    End Sub

End Class
