Partial Class Form2
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents Timer2 As System.Windows.Forms.Timer
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents lbar As System.Windows.Forms.PictureBox
    Friend lblDev As System.Windows.Forms.Label
    Friend PictureBox1 As System.Windows.Forms.PictureBox

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(Form2))
        Me.Timer1 = New System.Windows.Forms.Timer
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.lblDev = New System.Windows.Forms.Label
        Me.Timer2 = New System.Windows.Forms.Timer
        Me.lbar = New System.Windows.Forms.PictureBox
        '
        'Timer1
        '
        Me.Timer1.Enabled = True
        Me.Timer1.Interval = 7000
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(16, 0)
        Me.PictureBox1.Size = New System.Drawing.Size(240, 328)
        '
        'lblDev
        '
        Me.lblDev.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular)
        Me.lblDev.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.lblDev.Location = New System.Drawing.Point(0, 296)
        Me.lblDev.Size = New System.Drawing.Size(186, 16)
        Me.lblDev.Text = "Developed by: galviZo Design Studios"
        '
        'Timer2
        '
        Me.Timer2.Enabled = True
        '
        'lbar
        '
        Me.lbar.Image = CType(resources.GetObject("lbar.Image"), System.Drawing.Image)
        Me.lbar.Location = New System.Drawing.Point(16, 280)
        Me.lbar.Size = New System.Drawing.Size(2, 15)
        Me.lbar.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        '
        'Form2
        '
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.BackColor = System.Drawing.Color.Black
        Me.ClientSize = New System.Drawing.Size(272, 328)
        Me.Controls.Add(Me.lbar)
        Me.Controls.Add(Me.lblDev)
        Me.Controls.Add(Me.PictureBox1)
        Me.Text = "Form2"

    End Sub

End Class
