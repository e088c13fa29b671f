Imports System.Windows.Forms
Imports System.Drawing
Imports Microsoft.WindowsCE.Forms
Public Class RightMenu1
    Inherits Control
    Private TopBar As Image
    Private Image(3) As Image
    Private Addcount, arrowindex As Integer
    Public Press As Boolean
    Private count, CTop As Integer
    ''' <summary>
    ''' The field initializer runs before the constructor, so Picture1 can take its size from this
    ''' image.
    ''' </summary>
    Public Image3 As Image = New Bitmap(CORE.img_frm(11))
    Friend WithEvents Picture1 As New PictureBox()
    Private intControlNum As Integer
    Public selectedindex As Integer
    Public lblDynamic() As Label
    Public Function AddItem(ByRef _txt As String, Optional ByVal _selected As Boolean = False) As Boolean
        On Error Resume Next
        ' ReDim Preserve grows the array to count + 1 slots and keeps the existing labels, so new
        ' items are only ever appended.
        ReDim Preserve lblDynamic(count)
        lblDynamic(count) = New Label
        lblDynamic(count).Font = New System.Drawing.Font("Arial", 5, System.Drawing.FontStyle.Regular)
        lblDynamic(count).Location = New System.Drawing.Point(1, CTop + 1)
        lblDynamic(count).Size = New System.Drawing.Size(Me.Width - 4, Image3.Height - 2)
        lblDynamic(count).Text = _txt
        If _selected = True Then
            lblDynamic(count).BackColor = System.Drawing.Color.DarkBlue
            lblDynamic(count).ForeColor = System.Drawing.Color.White
        End If
        Me.Controls.Add(lblDynamic(count))
        count = count + 1
        CTop = CTop + Image3.Height
        ' With Image3.Height = 16, the first item's label goes at y 1 with height 14 and the
        ' control becomes 16 tall. The second label then goes at y 17.
        Me.Height = CTop
    End Function
    Public Sub Selected(ByVal _index As Integer)
        ' The index must be between 0 and count - 1. Labels highlighted earlier keep their
        ' colours.
        lblDynamic(_index).BackColor = Color.DarkBlue
        lblDynamic(_index).ForeColor = Color.White
    End Sub
    Private Sub RightMenu1_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        Using border As New Drawing.Pen(Color.FromArgb(135, 156, 182))
            e.Graphics.DrawRectangle(border, 0, 0, Me.Width - 1, Me.Height - 1)
        End Using
    End Sub
    Public Sub Minimize()
        Me.Height = CORE._yy(10)
        Press = True
        Me.Invalidate()
    End Sub
    Public Sub Maximize()
        Me.Height = CTop
        Press = False
        Me.Invalidate()
    End Sub
    Private Sub Picture1_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Picture1.MouseMove
        ' While Press is True the list is collapsed, so this movement restores the full height,
        ' the same result as Maximize.
        If Press = True Then
            Me.Height = CTop
            Press = False
        Else
            Me.Height = CORE._yy(10)
            Press = True
        End If
        Me.Invalidate()
    End Sub
    Public Sub New()
        Picture1.Location = New System.Drawing.Point(CORE._y(10) - Image3.Width, 0)
        Picture1.Size = New System.Drawing.Size(Image3.Width, Image3.Height)
        Picture1.Image = Image3
        Me.Controls.Add(Picture1)
    End Sub
End Class
