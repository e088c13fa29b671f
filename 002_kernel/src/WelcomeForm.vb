''' <summary>
''' Builds a black welcome panel from code: it chooses one of two embedded images by the shared
''' CORE.QVGA flag, sizes the form around that image and stacks four text labels down its left side.
''' The form closes itself by removing itself from its parent when the pointer moves over a small
''' zone at the right end of its title bar. A click on the picture brings the form back to the
''' front, and OnPaint keeps the area below the title bar black.
''' </summary>
Public Class WelcomeForm
    Public Sub New()
        ' Dodawanie zadeklarowanych formantów
        MyBase.New()
        Label1 = New Label
        PictureBox1 = New PictureBox
        Label2 = New Label
        Label3 = New Label
        Label4 = New Label
        Me.SuspendLayout()


        Dim img As Bitmap
        Dim rowSpacing As Integer

        ' CORE.QVGA must already be set by CORE.Load_Resolution, because the resource picked here
        ' fixes every size and position below.
        If CORE.QVGA = False Then
            img = New Bitmap(CORE.asm.GetManifestResourceStream("kernel.cat.jpg"))
            PictureBox1.Image = img
        Else
            img = New Bitmap(CORE.asm.GetManifestResourceStream("kernel.cat2.jpg"))
            PictureBox1.Image = img
        End If

        myTitleBar = New TitleBar1(True, False, False, False, "Welcome to SimpleOS")
        ' Label rows are quarters of the image height, so with a 200 pixel image rowSpacing is 50
        ' and the labels sit at y 60, 100, 140 and 190.
        rowSpacing = CInt(img.Height / 4)

        PictureBox1.BackColor = Color.Black
        PictureBox1.Location = New Point(40, myTitleBar.Height)
        PictureBox1.Size = New Size(img.Width, img.Height)
        Label1.BackColor = Color.Black
        Label1.Font = New Font("Tahoma", 8, FontStyle.Regular)
        Label1.ForeColor = Color.WhiteSmoke
        Label1.Location = New Point(15, rowSpacing + 10)
        Label1.Size = New Size(103, 30)
        Label1.Text = "Register"
        Label2.BackColor = Color.Black
        Label2.Font = New Font("Tahoma", 8, FontStyle.Regular)
        Label2.ForeColor = Color.WhiteSmoke
        Label2.Location = New Point(15, rowSpacing * 2)
        Label2.Size = New Size(70, 30)
        Label2.Text = "About"
        Label3.BackColor = Color.Black
        Label3.Font = New Font("Tahoma", 8, FontStyle.Regular)
        Label3.ForeColor = Color.WhiteSmoke
        Label3.Location = New Point(15, rowSpacing * 3 - 10)
        Label3.Size = New Size(84, 30)
        Label3.Text = "Explore"
        Label4.BackColor = Color.Black
        Label4.Font = New Font("Tahoma", 8, FontStyle.Regular)
        Label4.ForeColor = Color.WhiteSmoke
        Label4.Location = New Point(15, rowSpacing * 4 - 10)
        Label4.Size = New Size(70, 30)
        Label4.Text = "Help"
        BackColor = Color.White
        ' Earlier additions are in front in the z-order, so the labels draw over the picture where
        ' they overlap it.
        Controls.Add(Label4)
        Controls.Add(Label3)
        Controls.Add(Label2)
        Controls.Add(Label1)
        Controls.Add(PictureBox1)
        Controls.Add(myTitleBar)
        Name = "WelcomeForm"
        BackColor = Color.Black
        ' The 60 extra pixels cover the picture's 40 pixel left offset plus a right margin; the
        ' height adds the title bar and 3 pixels.
        Size = New Size(img.Width + 60, img.Height + myTitleBar.Height + 3)
        myTitleBar.Width = Width
        Me.ResumeLayout(False)
    End Sub

    Private WithEvents myTitleBar As TitleBar1
    Dim _Mouse As Boolean

    Private Sub WelcomeForm_MouseMove(sender As Object, e As MouseEventArgs) Handles myTitleBar.MouseMove
        ' With a width of 200, the zone is x from 171 to 189 and y from 2 to 29, measured on the
        ' title bar.
        If e.X > Width - 10 - 20 And e.X < Width - 10 And e.Y > 1 And e.Y < 30 Then
            Parent?.Controls.Remove(Me)
        End If
    End Sub

    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        Using fill As New SolidBrush(Color.Black)
            ' The brush leaves a one pixel column at each side and starts under the title bar.
            e.Graphics.FillRectangle(fill,
             1, myTitleBar.Height, Width - 2, Height - 1)
        End Using
    End Sub

    Private Sub PictureBox1_Click(sender As Object, e As EventArgs) Handles PictureBox1.Click
        Me.BringToFront()
    End Sub
End Class
