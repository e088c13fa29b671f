''' <summary>The Start menu, Program Files, Run, the soft keyboard and the pointer read-out.</summary>
Public Class StartMenuTests
    ''' <summary>
    ''' Clicking Start must show the one menu at the left edge, 640 - 270 - 40 = 330 down.
    ''' </summary>
    Function OpenMenu(k As kernel.kernel) As StartMenu1
        Raise(k.myStart, "OnClick")
        Dim menu = k.Controls.OfType(Of StartMenu1)().Single()
        Assert.True(menu.Visible)
        Assert.Equal(New Point(0, 640 - 270 - 40), menu.Location)
        Return menu
    End Function

    <Fact, Trait("Screen", "Small")>
    Sub SmallScreenSkipsDesktopFilesNamed64()
        Reset()
        ' On a small screen, Desktop files whose name contains 64 give no icon; Recycle Bin comes
        ' on top of the rest, and both sides are compared in sorted order.
        Dim names = Directory.GetFiles(Root & "/Desktop").Select(Function(f) Path.GetFileNameWithoutExtension(f)).Where(Function(n) Not n.Contains("64"))
        Boot(Sub(k) Assert.Equal(names.Concat({"Recycle Bin"}).OrderBy(Function(n) n), k.Controls.OfType(Of Icon1)().Select(Function(i) CStr(Part(i, "_Text"))).OrderBy(Function(n) n)))
    End Sub

    ''' <summary>
    ''' Each Start menu region is found by pointer height: y 240 opens Run, 180 Program Files, 120
    ''' the shutdown tool and 60 exit.
    ''' </summary>
    <Fact>
    Sub StartMenuRegionsOpenRunProgramFilesShutDownAndExit()
        Reset()
        Dim tool = Root & "/bin/psShutXP.exe", marker = Root & "/shutdown.txt"
        File.Delete(marker)
        ' The shutdown tool is set aside as .real and replaced by a script that writes a marker;
        ' Finally puts it back for later tests.
        File.Copy(tool, tool & ".real", True)
        File.WriteAllText(tool, "#!/bin/sh" & vbLf & "echo asked > '" & marker & "'" & vbLf)
        Try
            Boot(Sub(k)
                     Dim menu = OpenMenu(k)
                     Click(menu, 50, 240)
                     Assert.Equal(New Point(0, 0), k.Controls.OfType(Of Run1)().Single().Location)
                     Raise(menu, "OnMouseMove", Pointer(50, 180))
                     ' Program Files opens on hover at x 145, 640 - 400 - 30 = 210 down; a move at
                     ' 137, 20 keeps it open, one at 20, 50 closes it.
                     Assert.Equal(New Point(145, 640 - 400 - 30), k.Controls.OfType(Of ProgramFiles1)().Single().Location)
                     Raise(menu, "OnMouseMove", Pointer(137, 20))
                     Assert.Single(k.Controls.OfType(Of ProgramFiles1)())
                     Raise(menu, "OnMouseMove", Pointer(20, 50))
                     Assert.Empty(k.Controls.OfType(Of ProgramFiles1)())
                     Raise(menu, "OnMouseMove", Pointer(50, 180))
                     ' A move on the desktop hides the menu and closes Program Files with it.
                     Raise(k, "OnMouseMove", Pointer(300, 300))
                     Assert.False(menu.Visible)
                     Assert.Empty(k.Controls.OfType(Of ProgramFiles1)())
                     ' The menu is shown again as the same single control, so the exit click below
                     ' still goes to it.
                     Click(OpenMenu(k), 50, 120)
                     Assert.Equal("asked" & vbLf, WaitFor(marker))
                     Click(menu, 50, 60)
                     Assert.Empty(Application.OpenForms.OfType(Of kernel.kernel)())
                 End Sub)
        Finally
            File.Copy(tool & ".real", tool, True)
        End Try
    End Sub

    <Fact>
    Sub ProgramFilesListsFoldersThenFilesWithTheirIcons()
        Reset()
        Dim programs = "/Windows/Start Menu/Programs"
        ' Program Files reads /Windows/Start Menu/Programs, so that folder is made afresh at the
        ' machine's root with just one folder and one .lnk file.
        If Directory.Exists(programs) Then Directory.Delete(programs, True)
        Directory.CreateDirectory(programs & "/Games")
        File.WriteAllText(programs & "/Notes.lnk", "notes")
        Boot(Sub(k)
                 Dim list = CType(Part(k, "myProgramFiles"), ProgramFiles1)
                 Using shot As New Bitmap(list.Width, list.Height)
                     list.DrawToBitmap(shot, New Rectangle(0, 0, list.Width, list.Height))
                     ' Pixels at x 26 are checked on three rows 35 apart, from y 26: Games first,
                     ' Notes.lnk second, and the third row past both entries.
                     Assert.Equal(Color.FromArgb(&HE0, &HC0, &H40), shot.GetPixel(26, 26))
                     Assert.Equal(Color.FromArgb(&H80, &H80, &HFF), shot.GetPixel(26, 61))
                     Assert.Equal(Color.FromArgb(&HF4, &HF4, &HF4), shot.GetPixel(26, 96))
                 End Using
             End Sub)
    End Sub

    <Fact>
    Sub RunWindowClosesOnItsTwoZonesAndRisesElsewhere()
        Reset()
        Boot(Sub(k)
                 Dim menu = OpenMenu(k)
                 Click(menu, 50, 240)
                 Dim run = k.Controls.OfType(Of Run1)().Single()
                 ' A click on Run's text box turns on the soft keyboard; a fresh InputPanel shows
                 ' this, because every instance shares one Enabled.
                 Raise(CType(Part(run, "myTextBox"), Control), "OnClick")
                 Assert.True(New Microsoft.WindowsCE.Forms.InputPanel().Enabled)
                 ' Start goes to the front first, so index 0 afterwards proves the click at 100,
                 ' 50 raised Run.
                 k.myStart.BringToFront()
                 Click(run, 100, 50)
                 Assert.Equal(0, k.Controls.GetChildIndex(run))
                 ' Run has two closing zones: 330, 15 and, after reopening, 200, 150.
                 Click(run, 330, 15)
                 Assert.False(k.Controls.Contains(run))
                 Click(menu, 50, 240)
                 Click(run, 200, 150)
                 Assert.False(k.Controls.Contains(run))
             End Sub)
    End Sub

    <Fact>
    Sub KeyboardButtonTogglesTheRunningShellsKeyboard()
        Reset()
        Boot(Sub(k)
                 Open(k, "My Computer")
                 Dim bar = CType(Part(k.Controls.OfType(Of Window1)().Single(), "myTitleBar"), Control)
                 ' Each press on the title bar flips the shell's keyboard: on, then off; after the
                 ' third press, a move on the desktop must leave it off.
                 Raise(bar, "OnMouseDown", Pointer(10, 10))
                 Assert.True(k.InputPanel1.Enabled)
                 Assert.Contains("My Computer", CType(Core("IconText"), String()))
                 Raise(bar, "OnMouseDown", Pointer(10, 10))
                 Assert.False(k.InputPanel1.Enabled)
                 Raise(bar, "OnMouseDown", Pointer(10, 10))
                 Raise(k, "OnMouseMove", Pointer(300, 300))
                 Assert.False(k.InputPanel1.Enabled)
             End Sub)
    End Sub

    <Fact>
    Sub PointerReadoutNamesWhereThePointerIs()
        Reset()
        Boot(Sub(k)
                 ' Each read-out names the control that got the event and gives the event's
                 ' coordinates, not the screen pointer's.
                 Raise(k, "OnMouseMove", Pointer(300, 301))
                 Assert.Equal("Form: mouse x=300, y=301", Readout(k))
                 Dim menu = OpenMenu(k)
                 Raise(menu, "OnMouseMove", Pointer(50, 240))
                 Assert.Equal("Start Move: mouse x=50, y=240", Readout(k))
                 Raise(menu, "OnClick")
                 Assert.Equal("Start Click: mouse x=50, y=240", Readout(k))
                 Raise(k.Controls.OfType(Of Run1)().Single(), "OnMouseMove", Pointer(100, 50))
                 Assert.Equal("RUN Move: mouse x=100, y=50", Readout(k))
                 Raise(CType(Part(k, "myProgramFiles"), Control), "OnMouseMove", Pointer(30, 40))
                 Assert.Equal("Program Files: mouse x=30, y=40", Readout(k))
             End Sub)
    End Sub
End Class
