' Builds a Task Manager window. The constructor lays out a process list, two detail labels and a
' Refresh button under a custom title bar, and binds the list to ToolHelp.Process.GetProcesses().
' Selecting an entry fills the labels from that process object, and Refresh rebinds the list to a
' fresh snapshot. Moving the pointer over title-bar regions closes the window or toggles maximize,
' and restore uses the size saved at construction.
Imports System.Drawing
Imports System.Drawing.Text
Imports System.Drawing.Imaging
Imports System.Text.RegularExpressions
Imports System.threading

Namespace TaskMan
Public Class Application
    Inherits Control

    Dim TopBar As Image
    Dim lstProcess As ListBox
    Dim lblId As Label
    Dim lblThreadCount As Label
    Dim lblBaseAddress As Label
    Dim cmdEndTask As Button
    Dim cmdRefresh As Button

    Dim Image(5) As Image
    Private WithEvents myTitleBar As TitleBar1
    Private WithEvents myTextBox As TextBox
    Dim _max As Boolean

    Friend WithEvents Picture1 As System.Windows.Forms.PictureBox

    ''' <summary>
    ''' Constructor size, kept so the maximize toggle can restore it.
    ''' </summary>
    Dim _w1 As Integer
    Dim _h1 As Integer
    Dim img_stt(9) As String
    Dim img_frm(11) As String
    Private _x(20) As Integer
    Private _y(20) As Integer
    Private _xx(20) As Integer
    Private _yy(20) As Integer

    Private _transparency As New ImageAttributes


    Sub New(ByVal _w As Integer, ByVal _h As Integer)
        If CORE.QVGA Then
            Name = "Word64"
        Else
            Name = "Word32"
        End If

        Width = _w
        Height = _h

        _w1 = _w
        _h1 = _h

        myTitleBar = New TitleBar1(True, True, True, False, "Task Manager")
        myTitleBar.Width = Width

        Controls.Add(myTitleBar)

        lstProcess = New ListBox
        lstProcess.Location = New Point(10, myTitleBar.Height + 5)
        ' Leaves 85 pixels below the list: a 5 gap, two 20-pixel labels, another 5 gap and the
        ' 25-pixel button take 75, with 10 to spare.
        lstProcess.Size = New Size(Width - 20, Height - myTitleBar.Height - 85)
        lstProcess.Font = CORE.SkinFont
        Controls.Add(lstProcess)

        lstProcess.DataSource = ToolHelp.Process.GetProcesses()

        lblThreadCount = New Label
        lblThreadCount.Location = New Point(10, lstProcess.Bottom + 5)
        lblThreadCount.Size = New Size(Width - 20, 20)
        Controls.Add(lblThreadCount)

        lblBaseAddress = New Label
        lblBaseAddress.Location = New Point(10, lblThreadCount.Bottom)
        lblBaseAddress.Size = New Size(Width - 20, 20)
        Controls.Add(lblBaseAddress)

        cmdRefresh = New Button
        cmdRefresh.Location = New Point(10, lblBaseAddress.Bottom + 5)
        cmdRefresh.Size = New Size(80, 25)
        cmdRefresh.Text = "Refresh"
        Controls.Add(cmdRefresh)

        AddHandler lstProcess.SelectedIndexChanged, AddressOf lstProcess_SelectedIndexChanged
        AddHandler cmdRefresh.Click, AddressOf cmdRefresh_Click

    End Sub

    Private Sub cmdRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        ' Clearing the source first makes the ListBox drop the old items before it binds the new
        ' snapshot.
        lstProcess.DataSource = Nothing
        lstProcess.DataSource = toolhelp.Process.GetProcesses()

    End Sub

    Private Sub lstProcess_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim selected As ToolHelp.Process

        ' SelectedItem is the bound ToolHelp.Process itself, so its fields are read without any
        ' lookup.
        selected = lstProcess.SelectedItem

        lblThreadCount.Text = "Thread Count: " & selected.ThreadCount
        lblBaseAddress.Text = "Base Address: " & selected.BaseAddess
    End Sub

    Public Sub ReadXY()
        ' Any failing step, such as a missing file or column, is skipped and the loops go on,
        ' leaving those array entries unchanged.
        On Error Resume Next
        CORE.SettingsDataset = New DataSet
        MsgBox(Name)
        CORE.SettingsDataset.ReadXml(AppPath & "\Applications\" & Name & ".xml")
        Dim i As Integer
        Dim r As New Regex(",")

        For i = 0 To 11
            img_frm(i) = AppPath & CORE.SettingsDataset.Tables("XML").Rows(0).Item("frm" & i)
        Next

        For i = 0 To 9
            img_stt(i) = AppPath & CORE.SettingsDataset.Tables("XML").Rows(0).Item("stt" & i)
        Next

        For i = 0 To 12
            Dim result() As String = r.Split(CORE.SettingsDataset.Tables("XML").Rows(0).Item("xy" & i))
            ' Each entry holds four comma-separated numbers that go to _x, _xx, _y and _yy in that
            ' order, so "5,40,7,30" gives _x=5, _xx=40, _y=7, _yy=30.
            _x(i) = result(0) : _xx(i) = result(1) : _y(i) = result(2) : _yy(i) = result(3)
        Next
    End Sub

    Private Sub myTitleBar_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles myTitleBar.MouseMove

        ' Reacts to pointer movement, not clicks. The close region is 20 pixels wide and ends 10
        ' pixels from the right edge, so for Width 240 it covers 210 < X < 230 and 3 < Y < 30.
        If (e.X > Width - 10 - 20 And e.X < Width - 10) And (e.Y > 3 And e.Y < 30) Then
            Me.Parent?.Controls.Remove(Me)
            Exit Sub
        End If

        ' The maximize region sits 3 pixels left of the close region, so for Width 240 it covers
        ' 187 < X < 207.
        If (e.X > Width - 10 - 20 - 3 - 20 And e.X < Width - 10 - 20 - 3) And (e.Y > 3 And e.Y < 30) Then
            If Not _max Then
                Me.Location = New Point(0, 0)
                ' Fills the screen width and all but the bottom 30 pixels of the screen height.
                Me.Width = ScreenX - Me.Location.X
                Me.Height = ScreenY - Me.Location.Y - 30
                _max = True
            Else
                Me.Location = New Point(10, 50)
                Me.Width = _w1
                Me.Height = _h1
                _max = False
            End If

            ' Resized after either branch so the title bar spans the new width.
            myTitleBar.Width = Width
            Exit Sub
        End If

    End Sub

    Private Sub Application_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Click
        BringToFront()
    End Sub

    Private Sub Me_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint
        Using border As New Pen(Color.Blue)
            ' Width - 1 and Height - 1 keep the one-pixel outline inside the control, since the
            ' drawn rectangle covers one pixel more than its given size.
            e.Graphics.DrawRectangle(border, 0, 0, Width - 1, Height - 1)
        End Using
    End Sub

    Private Sub Picture1_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Picture1.Paint

    End Sub
End Class
End Namespace
