Imports CSharpLibrary

Partial Class kernel
    Inherits System.Windows.Forms.Form

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        App.LockDown.Execute(False)
        MyBase.Dispose(disposing)
    End Sub

    Dim lblMouseXY As System.Windows.Forms.Label
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Public WithEvents InputPanel1 As Microsoft.WindowsCE.Forms.InputPanel

    Private Sub InitializeComponent()
        Me.lblMouseXY = New System.Windows.Forms.Label()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.InputPanel1 = New Microsoft.WindowsCE.Forms.InputPanel()
        Me.SuspendLayout()
        '
        'lblMouseXY
        '
        Me.lblMouseXY.BackColor = System.Drawing.Color.Gainsboro
        Me.lblMouseXY.Font = New System.Drawing.Font("Tahoma", 5.0!, System.Drawing.FontStyle.Regular)
        Me.lblMouseXY.Location = New System.Drawing.Point(231, 3)
        Me.lblMouseXY.Name = "lblMouseXY"
        Me.lblMouseXY.Size = New System.Drawing.Size(205, 32)
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(442, 0)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(35, 35)
        Me.Button1.TabIndex = 2
        Me.Button1.Text = "X"
        '
        'kernel
        '
        Me.BackColor = System.Drawing.Color.WhiteSmoke
        Me.ClientSize = New System.Drawing.Size(480, 640)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.lblMouseXY)
        Me.Location = New System.Drawing.Point(0, 0)
        Me.Name = "SimpleOS"
        Me.Text = "SimpleOS"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.ResumeLayout(False)

    End Sub
End Class
