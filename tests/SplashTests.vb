''' <summary>SimpleOS.exe, reboot.exe and the programs that the shell starts.</summary>
Public Class SplashTests
    ''' <summary>
    ''' Loads SimpleOS.exe from the layout root and makes a new splash form by reflection on each
    ''' call.
    ''' </summary>
    Function Splash() As Form
        Return CType(Activator.CreateInstance(Assembly.LoadFrom(Root & "/SimpleOS.exe").GetType("SimpleOS.Form2")), Form)
    End Function

    ''' <summary>
    ''' Polls 30 rounds of 100 ms, about three seconds, for a started process whose command line
    ''' names bin/kernel.exe.
    ''' </summary>
    Function StartedShell() As Boolean
        For round = 1 To 30
            If Started().Any(Function(id) File.ReadAllText("/proc/" & id & "/cmdline").Contains(Root & "/bin/kernel.exe")) Then Return True
            Threading.Thread.Sleep(100)
        Next
        Return False
    End Function

    ''' <summary>Shows the splash, whose Load starts the shell, and closes it.</summary>
    Sub ShowSplash()
        OnNewThread(Sub()
                        Dim form = Splash()
                        form.Show()
                        form.Close()
                    End Sub)
    End Sub

    ''' <summary>
    ''' Both skin tests read this same value, so only the one matching the display's size can pass;
    ''' the Small trait marks the other.
    ''' </summary>
    Function ShownSkin() As String
        Reset()
        ShowSplash()
        ' Read before the shell that the splash started writes kernel.xml itself.
        ShownSkin = Row(Root & "/bin/kernel.xml")("Skin")
        StopStarted()
    End Function

    <Fact>
    Sub SplashGrowsItsBarAndClosesAfterSevenSeconds()
        Reset()
        Dim width As Integer
        Dim watch = Stopwatch.StartNew()
        OnNewThread(Sub()
                        Dim form = Splash()
                        Dim bar = CType(Part(form, "lbar"), PictureBox)
                        Assert.NotNull(CType(Part(form, "PictureBox1"), PictureBox).Image)
                        ' At three seconds the bar must be 192 wide; the splash closes itself,
                        ' ending Application.Run, between 6.9 and 9 seconds after the watch
                        ' starts.
                        Dim look As New Timer With {.Interval = 3000, .Enabled = True}
                        AddHandler look.Tick, Sub()
                                                  look.Stop()
                                                  width = bar.Width
                                              End Sub
                        Application.Run(form)
                    End Sub)
        ' The splash started the shell along the way, so that is ended before the checks.
        StopStarted()
        Assert.Equal(192, width)
        Assert.InRange(watch.ElapsedMilliseconds, 6900, 9000)
    End Sub

    <Fact>
    Sub SplashStartsTheShell()
        Reset()
        ShowSplash()
        Assert.True(StartedShell())
        StopStarted()
    End Sub

    <Fact>
    Sub SplashStartsTheShellWhenKernelXmlHasNoSkin()
        Reset()
        ' A kernel.xml without a Skin element must still let the splash start the shell.
        File.WriteAllText(Root & "/bin/kernel.xml", "<SimpleOS><XML><Welcome>1</Welcome></XML></SimpleOS>")
        ShowSplash()
        Assert.True(StartedShell())
        StopStarted()
    End Sub

    <Fact>
    Sub SplashKeepsThe64SkinOnALargeScreen()
        Assert.Equal("Blue64.xml", ShownSkin())
    End Sub

    <Fact, Trait("Screen", "Small")>
    Sub SplashPicksThe32SkinOnASmallScreen()
        Assert.Equal("Blue32.xml", ShownSkin())
    End Sub

    <Fact>
    Sub RebootStartsSimpleOSAgain()
        ' reboot's Main runs on an STA thread of its own; within 30 polls of 100 ms a SimpleOS.exe
        ' from the layout must appear.
        OnNewThread(AddressOf reboot.Form1.Main)
        Dim found = False
        For round = 1 To 30
            found = Started().Any(Function(id) File.ReadAllText("/proc/" & id & "/cmdline").Contains("/SimpleOS.exe"))
            If found Then Exit For
            Threading.Thread.Sleep(100)
        Next
        StopStarted()
        Assert.True(found)
    End Sub

    <Fact>
    Sub LauncherIconStartsItsProgramWithItsShellLine()
        Reset()
        Dim script = Root & "/bin/launched.sh", output = Root & "/launched.txt"
        File.Delete(output)
        File.WriteAllText(script, "#!/bin/sh" & vbLf & "echo ""$@"" > '" & output & "'" & vbLf)
        Process.Start("chmod", "+x " & script).WaitForExit()
        File.WriteAllText(Root & "/Desktop/Launch.xml", "<Icon><XML><Icon>5</Icon><Key>Program</Key><X>350</X><Y>40</Y><URL>" & Root & "\bin\launched.sh</URL><Shell>one two</Shell></XML></Icon>")
        File.WriteAllText(Root & "/Desktop/Missing.xml", "<Icon><XML><Icon>5</Icon><Key>Program</Key><X>350</X><Y>150</Y><URL>\nowhere\missing.exe</URL><Shell>x</Shell></XML></Icon>")
        Boot(Sub(k)
                 Open(k, "Launch")
                 Assert.Equal("one two" & vbLf, WaitFor(output))
                 Dim before = k.Controls.Count
                 ' Missing names no existing file: opening it must leave the control count
                 ' unchanged and must not throw.
                 Open(k, "Missing")
                 Assert.Equal(before, k.Controls.Count)
             End Sub)
    End Sub
End Class
