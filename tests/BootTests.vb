''' <summary>
''' Boots the shell twice from freshly reset data. The first boot expects a 480 by 640 background,
''' one Start, task bar and Welcome window, and one icon per Desktop file at its saved X, Y plus one
''' more. The second boot expects no Welcome window, since the first boot left Welcome at "0".
''' </summary>
Public Class BootTests
    <Fact>
    Sub ShellBootsFromTheShippedData()
        Reset()
        Dim files = Directory.GetFiles(Root & "/Desktop")
        Boot(Sub(k)
                 Assert.Equal(New Size(480, 640), CType(Core("backgroundImage"), Image).Size)
                 Assert.Single(k.Controls.OfType(Of Start)())
                 Assert.Single(k.Controls.OfType(Of TaskBar1)())
                 Assert.Single(k.Controls.OfType(Of WelcomeForm)())
                 Dim icons = k.Controls.OfType(Of Icon1)().ToList()
                 Assert.Equal(files.Length + 1, icons.Count)
                 For Each f In files
                     Dim r = Row(f)
                     Assert.Contains(icons, Function(i) CStr(Part(i, "_Text")) = Path.GetFileNameWithoutExtension(f) And i.Location = New Point(r("X"), r("Y")))
                 Next
                 Assert.Equal(New Point(480 - 84, 640 - k.myStart.Height - 84), icons.Last().Location)
             End Sub)
        Assert.Equal("0", Row(Root & "/bin/kernel.xml")("Welcome"))
        Boot(Sub(k) Assert.Empty(k.Controls.OfType(Of WelcomeForm)()))
    End Sub
End Class
