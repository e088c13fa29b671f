' A theme picker window that lists the .xml skins in the Art folder, previews the current skin and
' reacts to two skin-defined regions. One region saves the skin to kernel.xml and restarts through
' reboot.exe, and the other just closes the window. Layout and regions come from CORE's shared
' img_frm and coordinate arrays, which must be loaded before construction.
Imports System.Data
Imports System.Data.Odbc
Imports System.IO
Imports System.Runtime.InteropServices


Public Class Theme1
    Inherits Control

    Private WithEvents myTitleBar As TitleBar1
    Private WithEvents myDropMenu As DropMenu1

    Dim Image0 As Image
    Dim i As Integer
    Dim _x As Integer
    Dim _y As Integer

    Sub New()
        i = 0
        Image0 = New Bitmap(CORE.img_frm(10))
        myTitleBar = New TitleBar1(True, False, False, False, "Theme")

        Width = Image0.Width
        ' Sized to the frame image, with the title bar stacked above it.
        Height = Image0.Height + myTitleBar.Height

        myTitleBar.Width = Width
        Controls.Add(myTitleBar)

        myDropMenu = New DropMenu1

        ' Entry 10 is read as X=_x, Y=_xx, width=_y and height=_yy.
        myDropMenu.Location = New Point(CORE._x(10), CORE._xx(10))
        myDropMenu.Width = CORE._y(10)
        myDropMenu.Height = CORE._yy(10)

        Controls.Add(myDropMenu)

        Dim di As New IO.DirectoryInfo(AppPath & "\Art")
        Dim fi As IO.FileInfo


        For Each fi In di.GetFiles()
            ' InStr gives the match position, so any name containing ".xml" counts. Each match is
            ' added to the menu and recorded at index i.
            If InStr(fi.Name, ".xml") Then
                Dim skin As String = fi.Name.Replace(".xml", "")
                myDropMenu.AddItem(skin)
                myDropMenu.Select_Index(i) = skin
                i = i + 1
            End If
        Next


    End Sub

    Private Sub myTitleBar_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles myTitleBar.MouseMove

        If (e.X > Me.Width - 10 - 20 And e.X < Me.Width - 10) And (e.Y > 3 And e.Y < 30) Then
            Me.Parent?.Controls.Remove(Me)
            Exit Sub
        End If

    End Sub

    Private Sub Theme1_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseMove

        ' Any movement over the body collapses the menu and raises the window.
        myDropMenu.Minimize()
        BringToFront()

        ' Both axes use strict bounds from entry 11: _x < X < _xx and _y < Y < _yy.
        If (e.X > CORE._x(11) And e.X < CORE._xx(11)) And (e.Y > CORE._y(11) And e.Y < CORE._yy(11)) Then
            MsgBox("SimpleOS will restart!", vbCritical)

            Dim DS As New DataSet
            DS.ReadXml(Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location) & "\kernel.xml")
            ' Stores img_load as Skin. The window then closes, reboot.exe beside the executable is
            ' started and this application exits.
            DS.Tables("XML").Rows(0).Item("Skin") = img_load
            DS.WriteXml(Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location) & "\kernel.xml")

            Me.Parent?.Controls.Remove(Me)

            Dim restart As New ProcessInfo

            CreateProcess(Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location) & "\reboot.exe", "", IntPtr.Zero, IntPtr.Zero, 0, 0, IntPtr.Zero, IntPtr.Zero, New Byte(128) {}, restart)

            System.Windows.Forms.Application.Exit()

        ElseIf (e.X > CORE._x(12) And e.X < CORE._xx(12)) And (e.Y > CORE._y(12) And e.Y < CORE._yy(12)) Then
            Me.Parent?.Controls.Remove(Me)
        End If


    End Sub

    Private Sub Theme1_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint
        ' If the preview image is missing, each step that uses it is skipped, and the frame and
        ' border are still drawn.
        On Error Resume Next
        Dim preview As New Bitmap(AppPath & "/Art/" & img_load.Replace(".xml", "") & ".gif")
        e.Graphics.DrawImage(preview, 10, 70)
        preview.Dispose()

        e.Graphics.DrawImage(Image0, New Rectangle(0, myTitleBar.Height, Image0.Width, Image0.Height), 0, 0, Image0.Width, Image0.Height, GraphicsUnit.Pixel, m_mattr)
        Dim border As New Pen(Color.Blue)
        e.Graphics.DrawRectangle(border, 0, 0, Width - 1, Height - 1)
        border.Dispose()
    End Sub

End Class
