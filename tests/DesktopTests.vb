''' <summary>Desktop icons, the desktop menu and Task Manager, exit and RegValue.</summary>
Public Class DesktopTests
    ''' <summary>
    ''' Drags Word with mouse events raised straight on the icon, then expects the new place in
    ''' Word.xml and on the next boot.
    ''' </summary>
    <Fact>
    Sub DraggedIconIsSavedIntoItsOwnDesktopFile()
        Reset()
        ' The pointer is set before boot; with it at 300, 300 the dragged icons are expected at
        ' 249, 249, whatever place the events give.
        Cursor.Position = New Point(300, 300)
        Boot(Sub(k)
                 Dim word = Icon(k, "Word")
                 ' A move with no button down must leave Word at 120, 150.
                 Raise(word, "OnMouseMove", New MouseEventArgs(MouseButtons.None, 0, 5, 5, 0))
                 Assert.Equal(New Point(120, 150), word.Location)
                 Raise(word, "OnMouseDown", Pointer(5, 5))
                 Raise(word, "OnMouseMove", Pointer(5, 5))
                 Assert.Equal(New Point(249, 249), word.Location)
                 Raise(k, "OnMouseMove", Pointer(10, 300))
                 Dim bin = Icon(k, "Recycle Bin")
                 ' A left-button move on the Recycle Bin, with no press on it, also takes it to
                 ' 249, 249; it has no Desktop file, so nothing of it is saved.
                 Raise(bin, "OnMouseMove", Pointer(5, 5))
                 Assert.Equal(New Point(249, 249), bin.Location)
             End Sub)
        ' Once the shell has exited, Word.xml holds the dragged place while My Computer.xml keeps
        ' 10, 40.
        Assert.Equal({"249", "249"}, {Row(Root & "/Desktop/Word.xml")("X"), Row(Root & "/Desktop/Word.xml")("Y")})
        Assert.Equal({"10", "40"}, {Row(Root & "/Desktop/My Computer.xml")("X"), Row(Root & "/Desktop/My Computer.xml")("Y")})
        Boot(Sub(k) Assert.Equal(New Point(249, 249), Icon(k, "Word").Location))
    End Sub

    <Fact>
    Sub TaskManagerListsProcessesWithTheirDetailsAndRefreshes()
        Reset()
        ' sleep gives a process with a known name and one thread; the first is started before the
        ' shell, so the manager's first listing must show it.
        Dim first = Process.Start("sleep", "60"), second As Process = Nothing, churn As Process = Nothing
        Try
            Boot(Sub(k)
                     Dim menu = CType(Part(k, "m_menu"), ContextMenu)
                     Dim shown As String() = Nothing
                     ' The menu holds the loop while it shows: pick Task Manager from within it, then close it.
                     Dim pick As New Timer With {.Interval = 300, .Enabled = True}
                     ' Runs inside the menu's own loop: it records the item texts, clicks item 4
                     ' (Task Manager), then calls the tracker's non-public Deactivate so the menu
                     ' closes and the raise below returns.
                     AddHandler pick.Tick, Sub()
                                               pick.Stop()
                                               shown = menu.MenuItems.Cast(Of MenuItem)().Select(Function(m) m.Text).ToArray()
                                               menu.MenuItems(4).PerformClick()
                                               Dim tracker = Part(menu, "tracker")
                                               tracker.GetType().GetMethod("Deactivate", BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).Invoke(tracker, Nothing)
                                           End Sub
                     Raise(k, "OnDoubleClick")
                     Assert.Equal({"New Icon", "Style", "About SimpleOS", "-", "Task Manager"}, shown)
                     Dim manager = k.Controls.OfType(Of TaskMan.Application)().Single()
                     Assert.Equal(New Point(32, 134), manager.Location)
                     Dim list = CType(Part(manager, "lstProcess"), ListBox)
                     Dim sleeping = Function() list.Items.Cast(Of Object)().Where(Function(p) p.ToString() = "sleep").ToList()
                     Assert.Single(sleeping())
                     list.SelectedItem = sleeping()(0)
                     Assert.Equal("Thread Count: 1", CType(Part(manager, "lblThreadCount"), Label).Text)
                     Assert.Matches("^Base Address: [1-9][0-9]*$", CType(Part(manager, "lblBaseAddress"), Label).Text)
                     ' Started while the manager shows, so only a refresh can list the second
                     ' sleep.
                     second = Process.Start("sleep", "60")
                     ' Short processes start and end while the list is read: those gone by then are left out.
                     churn = Process.Start("sh", "-c 'while :; do /bin/true; done'")
                     ' Twenty refreshes while the churn runs give many chances to meet a process
                     ' that ends mid-read; none may fail, and exactly two sleeps must be listed.
                     For i = 1 To 20
                         CType(Part(manager, "cmdRefresh"), Button).PerformClick()
                     Next
                     Assert.Equal(2, sleeping().Count)
                     MaximizeRestoreClose(k, manager, 300, 400)
                 End Sub)
        Finally
            ' Killed even when an assertion fails, since each would outlive the test.
            first.Kill()
            If second IsNot Nothing Then second.Kill()
            If churn IsNot Nothing Then churn.Kill()
        End Try
    End Sub

    <Fact>
    Sub XButtonExitsTheShell()
        Reset()
        Dim shell = Boot(Sub(k)
                             k.Controls.OfType(Of Button)().Single(Function(b) b.Text = "X").PerformClick()
                             Assert.Empty(Application.OpenForms.OfType(Of kernel.kernel)())
                         End Sub)
        Assert.True(shell.IsDisposed)
    End Sub

    ''' <summary>
    ''' A missing key gives an empty string and a message box; Boot's timer closes the box and
    ''' records its texts, so Messages is no longer empty.
    ''' </summary>
    <Fact>
    Sub RegValueReadsUnderCurrentUserAndGivesNothingForAMissingKey()
        Reset()
        Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\SimpleOS Tests").SetValue("Owner", "tester")
        Boot(Sub(k)
                 Assert.Equal("tester", k.RegValue("Software\SimpleOS Tests", "Owner"))
                 Assert.Empty(Messages)
                 Assert.Equal("", k.RegValue("Software\No Such Key", "Owner"))
                 Assert.NotEmpty(Messages)
             End Sub)
    End Sub
End Class
