' Runs a desktop shell for Windows CE. The constructor builds the taskbar, the start button and
' the start menu, then loads one desktop icon for each XML file in the Desktop folder and places
' it at that file's stored X and Y. Child controls send pointer positions through a message window
' to UpdateMouse, which stores them in _X and _Y and tags their source in CORE.OpenForm. The Click
' handlers then test those stored values against hit rectangles. Double-clicking an icon either
' opens a built-in window chosen by CORE.IconKey or launches the program named in that icon's XML.
Imports CSharpLibrary
Imports Microsoft.WindowsCE.Forms
Imports Microsoft.Win32
Imports System.IO

Public Class kernel
    ''' <summary>
    ''' The same instance is passed to every CORE.CreateProcess call, so each launch reuses it.
    ''' </summary>
    Dim pi As New ProcessInfo
    Public IconDataset As System.Data.DataSet
    Dim Icon1 As Drawing.Icon
    Dim m_bmpBack As Bitmap
    ''' <summary>
    ''' Last pointer position, in the coordinates of whichever control reported it last; UpdateMouse
    ''' and OnMouseMove set it, and the Click handlers and the desktop menu read it.
    ''' </summary>
    Dim _X As Integer
    Dim _Y As Integer
    Dim myMessageWindow As myMessageWindowClass
    Private WithEvents ico_myBin As Icon1
    ''' <summary>
    ''' Desktop icons in load order; indices 0 to 100 give 101 slots, and OnMouseMove pairs ico(i)
    ''' with CORE.IconText(i).
    ''' </summary>
    Dim ico(100) As Icon1
    Dim m_menu As ContextMenu
    Public WithEvents myStart As Start
    Private WithEvents myTaskBar As TaskBar1
    Private WithEvents myStartMenu As StartMenu1
    Private WithEvents myWelcome As WelcomeForm
    Friend WithEvents myRun As Run1
    Friend WithEvents myProgramFiles As ProgramFiles1
    Private myPanel As PanelMsgGenerator
    ''' <summary>
    ''' The constructor uses this as the next free icon slot, and OnMouseMove reuses it as its loop
    ''' variable, so after a form mouse move it no longer holds the icon count.
    ''' </summary>
    Dim i As Integer
    Private WithEvents myWindow1 As Window1

    Public Sub New()
        ' The resolution is loaded before any layout, since every position below uses
        ' CORE.ScreenX, ScreenY and SY.
        CORE.Load_Resolution()
        InitializeComponent()
        ' The message window must exist before the start menu, Run, Program Files and panel
        ' controls are created, because each of them takes its Hwnd.
        myMessageWindow = New myMessageWindowClass(Me)
        '-----------------------------main application icons---------------
        myStart = New Start
        m_menu = New ContextMenu
        myTaskBar = New TaskBar1
        myStartMenu = New StartMenu1(myMessageWindow.Hwnd)
        myRun = New Run1(myMessageWindow.Hwnd)
        myProgramFiles = New ProgramFiles1(myMessageWindow.Hwnd)
        ico_myBin = New Icon1(0, "11", "Recycle Bin", "")
        myWindow1 = New Window1(360, 400, "My Computer")
        myPanel = New PanelMsgGenerator(myMessageWindow.Hwnd)
        '-----------------------------main application icons---------------
        Controls.Add(myTaskBar)
        ' The taskbar starts right of the start button in the bottom strip of height CORE.SY; for
        ' example, ScreenY 320 and SY 26 put its top at 294.
        myTaskBar.Location = New Point(myStart.Width, CORE.ScreenY - CORE.SY)
        Controls.Add(myStart)
        myStart.Location = New Point(0, CORE.ScreenY - CORE.SY)
        Controls.Add(myStartMenu)
        myStartMenu.Visible = False
        ' The start menu is hidden and placed so that its bottom edge meets the top of the
        ' taskbar.
        myStartMenu.Location = New Point(0, CORE.ScreenY - myStartMenu.Height - CORE.SY)
        If CORE.welcome1 = 1 Then
            myWelcome = New WelcomeForm
            ' Centres the welcome form; for example, ScreenX 240 and a width of 200 give X 20.
            myWelcome.Location = New Point(CORE.ScreenX / 2 - myWelcome.Width / 2, CORE.ScreenY / 2 - myWelcome.Height / 2)
            Controls.Add(myWelcome)
        End If
        Dim dir As DirectoryInfo = New DirectoryInfo(CORE.AppPath & "\Desktop")
        Dim file As FileInfo
        For Each file In dir.GetFiles()
            ' InStr returns a position, and And with True (-1) keeps it, so any non-zero result
            ' skips names containing "64" on a screen that is not QVGA.
            If CORE.QVGA = False And InStr(file.Name, "64") Then Continue For
            ' A file that fails to parse or lacks an Icon, Key, X or Y value is skipped silently;
            ' i advances only after the icon is added, so the slots stay packed.
            Try
                IconDataset = New DataSet
                IconDataset.ReadXml(CORE.AppPath & "\Desktop\" & file.Name)
                ' The display name is the file name without ".xml".
                ico(i) = New Icon1(i, IconDataset.Tables("XML").Rows(0).Item("Icon"), file.Name.Replace(".xml", ""), IconDataset.Tables("XML").Rows(0).Item("Key"))
                ico(i).Location = New Point(IconDataset.Tables("XML").Rows(0).Item("X"), IconDataset.Tables("XML").Rows(0).Item("Y"))
                AddHandler ico(i).MouseMove, AddressOf iconMove
                AddHandler ico(i).DoubleClick, AddressOf iconClick
                Controls.Add(ico(i))
                i = i + 1
            Catch ex As Exception
            End Try
        Next
        Me.Controls.Add(ico_myBin)
        ' Places the Recycle Bin 20 pixels in from the bottom-right corner above the taskbar,
        ' allowing 64 pixels for the icon; for example, ScreenX 240 gives X 156.
        ico_myBin.Location = New Point(CORE.ScreenX - 20 - 64, CORE.ScreenY - CORE.SY - 20 - 64)
        ' Menu items are rebuilt on every Popup rather than once at startup.
        AddHandler m_menu.Popup, AddressOf m_menu_popup
    End Sub
    Protected Sub m_menu_popup(ByVal sender As Object, ByVal e As EventArgs)
        ' Clearing first stops items from piling up when the menu opens again.
        m_menu.MenuItems.Clear()
        Dim menuItem1 As MenuItem
        menuItem1 = New MenuItem
        menuItem1.Text = "New Icon"
        m_menu.MenuItems.Add(menuItem1)
        AddHandler menuItem1.Click, AddressOf menuItem_Click
        menuItem1 = New MenuItem
        menuItem1.Text = "Style"
        m_menu.MenuItems.Add(menuItem1)
        AddHandler menuItem1.Click, AddressOf menuItem_Click
        menuItem1 = New MenuItem
        menuItem1.Text = "About SimpleOS"
        m_menu.MenuItems.Add(menuItem1)
        AddHandler menuItem1.Click, AddressOf menuItem_Click
        menuItem1 = New MenuItem
        ' A "-" caption shows as a separator line and gets no Click handler.
        menuItem1.Text = "-"
        m_menu.MenuItems.Add(menuItem1)
        menuItem1 = New MenuItem
        menuItem1.Text = "Task Manager"
        m_menu.MenuItems.Add(menuItem1)
        AddHandler menuItem1.Click, AddressOf menuItem_Click
    End Sub
    Protected Sub menuItem_Click(ByVal sender As Object, ByVal e As EventArgs)
        On Error Resume Next
        ' Every item shares this handler and is told apart by its caption; only Task Manager does
        ' anything here.
        If CType(sender, MenuItem).Text = "Task Manager" Then
            ' Each click creates a new Task Manager control, so repeated clicks stack several
            ' copies.
            Dim myTaskMan As TaskMan.Application = New TaskMan.Application(300, 400)
            myTaskMan.Location = New Point(32, 134)
            Controls.Add(myTaskMan)
            myTaskMan.BringToFront()
        End If
    End Sub
    Private Sub iconClick(ByVal o As Object, ByVal e As EventArgs)
        On Error Resume Next
        ' The icon that was double-clicked is read from CORE.IconKey and CORE.IconIndex, not from
        ' the sender.
        If CORE.IconKey = "My Computer" Then
            ' My Computer and Folder both show the single myWindow1 instance and differ only in
            ' its position.
            Controls.Add(myWindow1)
            myWindow1.Location = New Point(10, 50)
            myWindow1.BringToFront()
            Exit Sub
        End If
        If CORE.IconKey = "Folder" Then
            Controls.Add(myWindow1)
            myWindow1.Location = New Point(10, 10)
            myWindow1.BringToFront()
            Exit Sub
        End If
        If CORE.IconKey = "Display" Then
            Dim myTheme As New Theme1
            Controls.Add(myTheme)
            myTheme.Location = New Point(10, 100)
            myTheme.BringToFront()
            Exit Sub
        End If
        If CORE.IconKey = "Word" Then
            Dim wordProc As New Word.Application(360, 400, "Word")
            wordProc.Location = New Point(CORE.ScreenX / 2 - wordProc.Width / 2, CORE.ScreenY / 2 - wordProc.Height / 2)
            Controls.Add(wordProc)
            wordProc.BringToFront()
            Exit Sub
        End If
        ' Any key not handled above falls through to launching a program, so the Recycle Bin has
        ' to leave here.
        If CORE.IconKey = "Recycle Bin" Then Exit Sub
        Dim ds As DataSet
        ds = New DataSet
        ds.ReadXml(CORE.AppPath & "\Desktop\" & CORE.IconText(CORE.IconIndex) & ".xml")
        ' The URL and Shell values of the icon's XML become the first two arguments of
        ' CORE.CreateProcess.
        Dim param As String = ds.Tables("XML").Rows(0).Item("URL")
        Dim param2 As String = ds.Tables("XML").Rows(0).Item("Shell")
        CORE.CreateProcess(param, param2, IntPtr.Zero, IntPtr.Zero, 0, 0, IntPtr.Zero, IntPtr.Zero, New Byte(128) {}, pi)
    End Sub
    Private Sub iconMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        ' A stylus moves only while it presses; a mouse that passes over an icon drags nothing.
        If e.Button = MouseButtons.None Then Exit Sub
        ' This moves the icon at CORE.IconIndex, not the sender, and centres it under the pointer.
        ' For example, with a 64 wide icon and MousePosition.X 200, X becomes 168.
        ico(CORE.IconIndex).Location = New Point(MousePosition.X - ico(CORE.IconIndex).Width / 2, MousePosition.Y - ico(CORE.IconIndex).Height / 2)
    End Sub
    Private Sub picture_MouseDown(ByVal sender As Object, ByVal e As System.EventArgs)
    End Sub
    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        ' Draws the background at its own pixel size from the top-left corner through the image
        ' attributes in CORE.m_mattr.
        e.Graphics.DrawImage(CORE.backgroundImage, New Rectangle(0, 0, CORE.backgroundImage.Width, CORE.backgroundImage.Height), 0, 0, CORE.backgroundImage.Width, CORE.backgroundImage.Height, GraphicsUnit.Pixel, CORE.m_mattr)
    End Sub 'OnPaint
    Shared Sub Main()
        ' My.Forms.kernel is the default instance, so the constructor runs here.
        System.Windows.Forms.Application.Run(My.Forms.kernel)
    End Sub

    ''' <summary>
    ''' ctrl names the control that reported the position and is kept in CORE.OpenForm, so the next
    ''' Click handler knows whose coordinates _X and _Y hold.
    ''' </summary>
    Public Sub UpdateMouse(ByVal x As Integer, ByVal y As Integer, ByVal ctrl As String)
        If ctrl = "BOX" Then
            lblMouseXY.Text = "Box: x=" & x.ToString & ", y=" & y.ToString
        ElseIf ctrl = "RUN" Then
            lblMouseXY.Text = "RUN Move: mouse x=" & x.ToString & ", y=" & y.ToString
        ElseIf ctrl = "RUN2" Then
            lblMouseXY.Text = "Program Files: mouse x=" & x.ToString & ", y=" & y.ToString
        ElseIf ctrl = "PNL" Then
            lblMouseXY.Text = "Start Move: mouse x=" & x.ToString & ", y=" & y.ToString
            ' Hovering over rectangle 2 of the CORE hit tables opens Program Files, and moving
            ' left of X 135 closes it; the bounds are strict, so edge pixels count as outside.
            If x > CORE._x(2) And x < CORE._xx(2) And y > CORE._y(2) And y < CORE._yy(2) Then
                Me.Controls.Add(myProgramFiles)
                myProgramFiles.BringToFront()
                ' X 145 puts the panel beside the menu, with its bottom 30 pixels above the bottom
                ' of the screen.
                myProgramFiles.Location = New Point(145, CORE.ScreenY - myProgramFiles.Height - 30)
            ElseIf x < 135 Then
                Me.Controls.Remove(myProgramFiles)
            End If
        End If
        CORE.OpenForm = ctrl
        _X = x
        _Y = y
    End Sub 'UpdateMouse

    Protected Overloads Overrides Sub OnMouseMove(ByVal e As System.Windows.Forms.MouseEventArgs)
        ' Resume Next lets the save loop carry on past a missing file or an empty icon slot.
        On Error Resume Next
        lblMouseXY.Text = "Form: mouse x=" & e.X.ToString & ", y=" & e.Y.ToString
        ' Any movement over the bare desktop hides the input panel, the start menu and Program
        ' Files.
        InputPanel1.Enabled = False
        myStartMenu.Visible = False
        Me.Controls.Remove(myProgramFiles)
        _X = e.X
        _Y = e.Y
        ' Every listed icon's position is written back to its XML on each form mouse move, which
        ' is how dragged icons keep their place for the next start.
        For i = 0 To UBound(CORE.IconText)
            IconDataset = New DataSet
            IconDataset.ReadXml(CORE.AppPath & "\Desktop\" & CORE.IconText(i) & ".xml")
            IconDataset.Tables("XML").Rows(0).Item("X") = ico(i).Location.X
            IconDataset.Tables("XML").Rows(0).Item("Y") = ico(i).Location.Y
            IconDataset.WriteXml(CORE.AppPath & "\Desktop\" & CORE.IconText(i) & ".xml")
        Next
    End Sub
    Private Sub MyWelcome_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles myWelcome.Click
        myWelcome.BringToFront()
    End Sub
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        System.Windows.Forms.Application.Exit()

    End Sub
    Private Sub MyStart_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles myStart.Click
        myStartMenu.Visible = True
        myStartMenu.BringToFront()
    End Sub
    Private Sub myStartMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles myStartMenu.Click

        ' _X and _Y were last set through UpdateMouse under this same tag, so here they are in
        ' that control's coordinates.
        If CORE.OpenForm = "BOX" Then
            lblMouseXY.Text = "Box: x=" & _X.ToString & ", y=" & _Y.ToString
        ElseIf CORE.OpenForm = "RUN" Then

        ElseIf CORE.OpenForm = "PNL" Then
            lblMouseXY.Text = "Start Click: mouse x=" & _X.ToString & ", y=" & _Y.ToString
            ' The rectangles are tested in order, so the first match wins: 0 exits the shell, 1
            ' starts psShutXP.exe from the bin folder, and 3 opens Run at the top left.
            If _X > CORE._x(0) And _X < CORE._xx(0) And _Y > CORE._y(0) And _Y < CORE._yy(0) Then
                System.Windows.Forms.Application.Exit()
            ElseIf _X > CORE._x(1) And _X < CORE._xx(1) And _Y > CORE._y(1) And _Y < CORE._yy(1) Then
                CORE.CreateProcess(CORE.AppPath & "\bin\psShutXP.exe", "", IntPtr.Zero, IntPtr.Zero, 0, 0, IntPtr.Zero, IntPtr.Zero, New Byte(128) {}, pi)

            ElseIf _X > CORE._x(3) And _X < CORE._xx(3) And _Y > CORE._y(3) And _Y < CORE._yy(3) Then
                Me.Controls.Add(myRun)
                myRun.BringToFront()
                myRun.Location = New Point(0, 0)
            End If
        Else
            ' When the last report came from something other than these controls, a click just
            ' hides the start menu.
            myStartMenu.Visible = False
        End If

    End Sub
    Private Sub myRun_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles myRun.Click
        ' Run closes only when the last report came from it and the point lies in one of two fixed
        ' rectangles, for example 330,20 or 200,150.
        If CORE.OpenForm = "RUN" AndAlso ((_X > 325 And _X < 340 And _Y > 10 And _Y < 25) Or (_X > 185 And _X < 250 And _Y > 140 And _Y < 165)) Then
            Me.Controls.Remove(myRun)
        End If
        myRun.BringToFront()
    End Sub
    Private Sub SimpleOS_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.DoubleClick
        ' The desktop menu opens at the last stored pointer position.
        m_menu.Show(Me, New Point(_X, _Y))
    End Sub
    ''' <summary>
    ''' Reads a string value under HKEY_CURRENT_USER; a missing key makes GetValue throw, so the
    ''' error is shown and an empty string is returned.
    ''' </summary>
    Public Function RegValue(ByVal Key As String, ByVal ValueName As String, Optional ByRef ErrInfo As String = "") As String

        Dim InputValue As String = ""

        Dim oPath As RegistryKey
        Try
            oPath = Registry.CurrentUser.OpenSubKey(Key)
            InputValue = oPath.GetValue(ValueName)
        Catch ex As Exception
            MsgBox(ex.Message)
        Finally
            ' The null-conditional call skips Close when the key never opened.
            oPath?.Close()
        End Try
        Return InputValue
    End Function

    Private Sub ico_myBin_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ico_myBin.MouseMove
        ' Drags the Recycle Bin itself with the same centring rule that iconMove uses.
        If e.Button = MouseButtons.None Then Exit Sub
        ico_myBin.Location = New Point(MousePosition.X - ico_myBin.Width / 2, MousePosition.Y - ico_myBin.Height / 2)
    End Sub

    Private Sub myWindow1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles myWindow1.Click
        myWindow1.BringToFront()
    End Sub

    Private Sub myTaskBar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles myTaskBar.Click
        ' Tapping the taskbar hides the soft input panel.
        InputPanel1.Enabled = False
    End Sub

End Class
''' <summary>
''' The start button takes its size from CORE.img_stt(0) and paints it with the shared image
''' attributes.
''' </summary>
Public Class Start
    Inherits Control

    Dim Image1 As Drawing.Image
    Public Sub New()
        Image1 = New Bitmap(CORE.img_stt(0))
        Me.Width = Image1.Width
        Me.Height = Image1.Height
    End Sub
    Private Sub Start_Paint(ByVal sender As Object, ByVal e As PaintEventArgs) Handles Me.Paint

        e.Graphics.DrawImage(Image1, New Rectangle(0, 0, Image1.Width, Image1.Height), 0, 0, Image1.Width, Image1.Height, GraphicsUnit.Pixel, CORE.m_mattr)

    End Sub
End Class
''' <summary>
''' The start menu is two images stacked vertically, and it hands every pointer move to the message
''' window instead of hit-testing itself.
''' </summary>
Public Class StartMenu1
    Inherits Control
    Dim hwndMsgWindow As IntPtr
    Dim Image1 As Drawing.Image
    Dim Image2 As Drawing.Image

    Dim _X As Integer
    Dim _Y As Integer
    Sub New(ByVal hwnd As IntPtr)
        MyBase.New()
        hwndMsgWindow = hwnd
        Image1 = New Bitmap(CORE.img_stt(1))
        Image2 = New Bitmap(CORE.img_stt(2))
        Me.Width = Image2.Width
        ' The height is the sum of both images and the width follows the lower image; for example,
        ' images 40 and 200 high give 240.
        Me.Height = Image1.Height + Image2.Height
    End Sub
    Protected Overrides Sub OnMouseMove(ByVal e As System.Windows.Forms.MouseEventArgs)
        ' The X and Y positions travel as wParam and lParam; SendMessage returns only after the
        ' message window has handled them, and only then does the base handler run.
        Dim myMessage As Message = Message.Create(hwndMsgWindow, _
                myMessageWindowClass.WM_PNLUPDATE, New IntPtr(e.X), New IntPtr(e.Y))
        MessageWindow.SendMessage(myMessage)
        MyBase.OnMouseMove(e)
    End Sub
    Private Sub StartMenu1_Paint(ByVal sender As Object, ByVal e As PaintEventArgs) Handles Me.Paint
        ' Magenta becomes the transparent key on the shared attributes at each paint, which also
        ' affects later draws elsewhere that use CORE.m_mattr.
        CORE.m_mattr.SetColorKey(Color.Magenta, Color.Magenta)
        Try
            e.Graphics.DrawImage(Image1, New Rectangle(0, 0, Image1.Width, Image1.Height), _
            0, 0, Image1.Width, Image1.Height, GraphicsUnit.Pixel, CORE.m_mattr)
            ' The second image is drawn directly below the first, starting at Image1.Height.
            e.Graphics.DrawImage(Image2, New Rectangle(0, Image1.Height, Image2.Width, Image2.Height), _
            0, 0, Image2.Width, Image2.Height, GraphicsUnit.Pixel, CORE.m_mattr)
        Catch ex As Exception

        End Try
    End Sub
End Class
