''' <summary>The shell's windows: Welcome, My Computer, Word and Theme.</summary>
Public Class WindowTests
    <Fact>
    Sub WelcomeWindowRisesOnAClickAndClosesOnItsZone()
        Reset()
        Boot(Sub(k)
                 Dim welcome = k.Controls.OfType(Of WelcomeForm)().Single()
                 Assert.Equal({"Help", "Explore", "About", "Register"}, welcome.Controls.OfType(Of Label)().Select(Function(l) l.Text))
                 k.myStart.BringToFront()
                 ' A click on its picture, not on the form itself, must raise Welcome above Start.
                 Raise(CType(Part(welcome, "PictureBox1"), Control), "OnClick")
                 Assert.Equal(0, k.Controls.GetChildIndex(welcome))
                 Dim bar = CType(Part(welcome, "myTitleBar"), Control)
                 ' A move at width minus 20 on the title bar hits the close zone, the same offset
                 ' MaximizeRestoreClose uses.
                 Raise(bar, "OnMouseMove", Pointer(welcome.Width - 20, 10))
                 Assert.False(k.Controls.Contains(welcome))
                 ' Mono still hands the removed window the pointer's next move.
                 Raise(bar, "OnMouseMove", Pointer(welcome.Width - 20, 10))
             End Sub)
    End Sub

    <Fact>
    Sub MyComputerWindowOpensDragsRisesAndUsesItsZones()
        Reset()
        Boot(Sub(k)
                 ' Folder opens a Window1 at 10, 10; opening My Computer then moves that same
                 ' object to 10, 50, 360 by 400.
                 Open(k, "Folder")
                 Dim window = k.Controls.OfType(Of Window1)().Single()
                 Assert.Equal(New Point(10, 10), window.Location)
                 Open(k, "My Computer")
                 Assert.Equal(New Rectangle(10, 50, 360, 400), window.Bounds)
                 Dim bar = CType(Part(window, "myTitleBar"), Control)
                 ' Pressing then moving on the bar drags the window so its top takes the screen
                 ' pointer's Y, not the event's 10.
                 Raise(bar, "OnMouseDown", Pointer(100, 10))
                 Raise(bar, "OnMouseMove", Pointer(100, 10))
                 Assert.Equal(Control.MousePosition.Y, window.Top)
                 Raise(bar, "OnMouseUp", Pointer(100, 10))
                 ' Start goes to the front first, so index 0 afterwards proves a click on the
                 ' window raised it.
                 k.myStart.BringToFront()
                 Raise(window, "OnClick")
                 Assert.Equal(0, k.Controls.GetChildIndex(window))
                 MaximizeRestoreClose(k, window, 360, 400)
             End Sub)
    End Sub

    <Fact>
    Sub WordWindowOpensCentredWithNoMessage()
        Reset()
        Boot(Sub(k)
                 Open(k, "Word")
                 Assert.Empty(Messages)
                 Dim word = k.Controls.OfType(Of Word.Application)().Single()
                 ' The Name comes from the 64 data on this screen and from Word32 on a small one.
                 Assert.Equal("Word64", word.Name)
                 ' Centred on the 480 by 640 screen: (480 - 360) / 2 = 60 across and (640 - 400) /
                 ' 2 = 120 down.
                 Assert.Equal(New Rectangle(60, 120, 360, 400), word.Bounds)
                 ' The text box takes the window's 400 height less the title bar and 4 more.
                 Assert.Equal(400 - CType(Part(word, "myTitleBar"), Control).Height - 4, CType(Part(word, "myTextBox"), Control).Height)
                 MaximizeRestoreClose(k, word, 360, 400)
             End Sub)
    End Sub

    <Fact, Trait("Screen", "Small")>
    Sub WordWindowReadsWord32OnASmallScreen()
        Reset()
        Boot(Sub(k)
                 Open(k, "Word")
                 Assert.Equal("Word32", k.Controls.OfType(Of Word.Application)().Single().Name)
             End Sub)
    End Sub

    <Fact>
    Sub NewIconWindowAndRightMenuBuildWithTheirPictures()
        Reset()
        Boot(Sub(k)
                 ' Built directly rather than opened, to check that each constructor parents its
                 ' Picture1 to itself.
                 Dim window As New CreateNewIcon(240, 200, "Name")
                 Assert.Same(window, CType(Part(window, "Picture1"), Control).Parent)
                 Dim menu As New RightMenu1()
                 Assert.Same(menu, CType(Part(menu, "Picture1"), Control).Parent)
             End Sub)
    End Sub

    ''' <summary>Opens the Theme window and picks a skin on its drop menu.</summary>
    Function PickSkin(k As kernel.kernel, skin As String) As Theme1
        Open(k, "Display")
        Dim theme = k.Controls.OfType(Of Theme1)().Single()
        Dim menu = CType(Part(theme, "myDropMenu"), DropMenu1)
        ' The drop menu lists both skins in any order, and a click on its picture opens it to 40
        ' high.
        Assert.Equal({"Blue32", "Blue64"}, menu.lblDynamic.Select(Function(l) l.Text).OrderBy(Function(t) t))
        Raise(menu.Picture1, "OnClick")
        Assert.Equal(40, menu.Height)
        Dim row = Array.FindIndex(menu.lblDynamic, Function(l) l.Text = skin)
        ' A move on a row picks that skin: y is the row times 20 plus 5, so 5 for the first row
        ' and 25 for the second; the menu then shuts back to 20.
        Raise(menu, "OnMouseMove", Pointer(menu.Width - 1, row * 20 + 5))
        Assert.Equal(skin & ".xml", Core("img_load"))
        Assert.Equal(20, menu.Height)
        Return theme
    End Function

    <Fact>
    Sub ThemeApplyZoneSavesThePickedSkinAndRestarts()
        Reset()
        Boot(Sub(k)
                 Dim theme = PickSkin(k, "Blue32")
                 Using shot As New Bitmap(theme.Width, theme.Height)
                     theme.DrawToBitmap(shot, New Rectangle(0, 0, theme.Width, theme.Height))
                     Assert.Equal(Color.FromArgb(&H5A, &H8E, &HC5), shot.GetPixel(50, 100))
                 End Using
                 ' The apply zone at 50, 260 must show the restart message and start reboot.exe or
                 ' SimpleOS.exe; Boot's StopStarted ends them afterwards.
                 Raise(theme, "OnMouseMove", Pointer(50, 260))
                 Assert.Contains("SimpleOS will restart!", Messages)
                 Assert.Contains(Started(), Function(id) File.ReadAllText("/proc/" & id & "/cmdline").Contains("reboot.exe") Or File.ReadAllText("/proc/" & id & "/cmdline").Contains("SimpleOS.exe"))
             End Sub)
        ' After the shell exits, kernel.xml must hold the picked skin.
        Assert.Equal("Blue32.xml", Row(Root & "/bin/kernel.xml")("Skin"))
    End Sub

    <Fact>
    Sub ThemeCancelZoneClosesWithoutSaving()
        Reset()
        Boot(Sub(k)
                 Dim theme = PickSkin(k, "Blue32")
                 ' The cancel zone at 200, 260 closes Theme even though img_load already changed;
                 ' kernel.xml keeps Blue64.xml.
                 Raise(theme, "OnMouseMove", Pointer(200, 260))
                 Assert.False(k.Controls.Contains(theme))
             End Sub)
        Assert.Equal("Blue64.xml", Row(Root & "/bin/kernel.xml")("Skin"))
    End Sub
End Class
