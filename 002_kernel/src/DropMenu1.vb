' A drop-down list control: a picture at its top right toggles the control's height between a
' collapsed value and the full height of its stacked item labels. AddItem stacks one label per
' item, each row as tall as Image3, and advances CTop so that CTop stays equal to the total height
' of all rows. A mouse move over the control picks the row under the pointer, sets the shared
' img_load from Select_Index, collapses the control and makes the parent repaint. Callers fill
' Select_Index themselves; AddItem only makes sure the array is large enough.
Imports System.Drawing
Imports System.Windows.Forms

Public Class DropMenu1
    Inherits Control
    Public WithEvents Picture1 As System.Windows.Forms.PictureBox

    Dim TopBar As System.Drawing.Image
    Dim Image() As System.Drawing.Image = New System.Drawing.Image(3) {}
    Dim Addcount As Integer
    Dim arrowindex As Integer
    Public Press As Boolean
    Dim count As Integer
    Dim CTop As Integer
    Public Image3 As Drawing.Image
    Private intControlNum As Integer
    Public var_y As Integer

    Public Select_Index(20) As String
    Public lblDynamic() As Label

    Public Sub New()

        Image3 = New Bitmap(img_frm(11))
        Picture1 = New PictureBox
        ' The picture's right edge sits at _y(10), on the top edge of the control.
        Picture1.Location = New Point(_y(10) - Image3.Width, 0)
        Picture1.Size = New Size(Image3.Width, Image3.Height)
        Picture1.Image = Image3
        Me.Controls.Add(Picture1)

    End Sub

    Public Overloads Function AddItem(ByRef _txt As String) As Boolean
        On Error Resume Next
        ' ReDim Preserve grows the array to count + 1 slots, so lblDynamic(count) exists. Because
        ' of On Error Resume Next, a failing step below is skipped silently.
        ReDim Preserve lblDynamic(count)
        ' Select_Index starts with 21 slots (0 to 20) and grows only once the item index passes
        ' 20, so every added item has a slot.
        If count > UBound(Select_Index) Then ReDim Preserve Select_Index(count)
        lblDynamic(count) = New Label
        lblDynamic(count).Font = New Font("Arial", 5, FontStyle.Regular)
        lblDynamic(count).Location = New Point(1, CTop + 1)
        lblDynamic(count).Size = New Size(Width - 4, Image3.Height - 2)
        lblDynamic(count).Text = _txt
        Controls.Add(lblDynamic(count))
        count = count + 1
        ' Each item moves the next row down one Image3 height. With three items and 20-pixel rows,
        ' CTop becomes 60, which Maximize and the picture click use as the open height.
        CTop = CTop + Image3.Height
    End Function
    
    Private Sub DropMenu1_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove
        ' Row under the pointer is e.Y \ Image3.Height. With 20-pixel rows, y = 45 gives row 2.
        ' Select_Index holds at least 21 entries, and one for each item added.
        img_load = Select_Index(e.Y \ Image3.Height) + ".xml"

        var_y = e.Y
        ' The control collapses to _yy(10) on any mouse move, right after the row is picked.
        Me.Height = _yy(10)
        ' The parent is invalidated so that it redraws the area the collapsed control no longer
        ' covers.
        Me.Parent.Invalidate()

    End Sub

    Private Sub DropMenu1_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint


        Using border As New Pen(Color.FromArgb(_rgb1(0), _rgb2(0), _rgb3(0)))
            e.Graphics.DrawRectangle(border, 0, 0, Me.Width - 1, Me.Height - 1)
        End Using

    End Sub
    
    Public Sub Minimize()
        Me.Height = _yy(10)
    End Sub
    Public Sub Maximize()

        Me.Height = CTop
        Me.Invalidate()
    End Sub

    Private Sub Picture1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Picture1.Click
        ' Any height above the collapsed value counts as open, so a click closes the list.
        ' Otherwise the click opens it to CTop.
        If Me.Height > _yy(10) Then
            Me.Height = _yy(10)
        Else
            Me.Height = CTop
        End If
    End Sub

    Private Sub Picture1_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Picture1.MouseMove
        Me.Invalidate()

    End Sub
End Class
