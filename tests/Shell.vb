''' <summary>
''' Runs the programs of the test layout (.test/, made by build.sh test): kernel.exe and these tests in
''' bin/, the shell's data beside it.
''' </summary>
Module Shell
    Public ReadOnly Root As String = Path.GetFullPath(Path.GetDirectoryName(GetType(Shell).Assembly.Location) & "/..")
    ReadOnly Source As String = Root & "/../002_kernel"
    Const Flags As BindingFlags = BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic
    ''' <summary>The texts of the message boxes closed since the last Reset.</summary>
    Public Messages As New List(Of String)

    ''' <summary>Lays bin/kernel.xml and Desktop/ anew from the shipped data.</summary>
    Sub Reset()
        Messages.Clear()
        ' As at a program's start: no icon pressed yet.
        GetType(kernel.kernel).Assembly.GetType("kernel.CORE").GetField("IconIndex").SetValue(Nothing, 0)
        ' The pointer rests on the read-out at the top, where no icon or window of a test lies.
        Cursor.Position = New Point(Screen.PrimaryScreen.Bounds.Width - 60, 10)
        File.Copy(Source & "/kernel.xml", Root & "/bin/kernel.xml", True)
        If Directory.Exists(Root & "/Desktop") Then Directory.Delete(Root & "/Desktop", True)
        Directory.CreateDirectory(Root & "/Desktop")
        For Each f In Directory.GetFiles(Source & "/Desktop")
            File.Copy(f, Root & "/Desktop/" & Path.GetFileName(f))
        Next
    End Sub

    ''' <summary>
    ''' Runs work on a thread of its own, as a program has it: a message loop's quit and late messages
    ''' stay with its thread.
    ''' </summary>
    Sub OnNewThread(work As Action)
        Dim failure As Exception = Nothing
        Dim thread As New Threading.Thread(Sub()
                                               Try
                                                   work()
                                               Catch ex As Exception
                                                   failure = ex
                                               End Try
                                           End Sub)
        thread.SetApartmentState(Threading.ApartmentState.STA)
        thread.Start()
        thread.Join()
        If failure IsNot Nothing Then Throw New Exception(failure.Message, failure)
    End Sub

    ''' <summary>Starts the shell as its Sub Main does and runs check on it once it shows; closes every message box.</summary>
    Function Boot(check As Action(Of kernel.kernel)) As kernel.kernel
        Dim shell As kernel.kernel = Nothing
        OnNewThread(Sub()
                        Dim failure As Exception = New Exception("The shell's loop ended before the check ran")
                        Dim started As New Timer With {.Interval = 300, .Enabled = True}
                        Dim closer As New Timer With {.Interval = 100, .Enabled = True}
                        AddHandler started.Tick, Sub()
                                                     started.Stop()
                                                     failure = Nothing
                                                     Try
                                                         shell = Application.OpenForms.OfType(Of kernel.kernel)().Single()
                                                         check(shell)
                                                     Catch ex As Exception
                                                         failure = ex
                                                     End Try
                                                     ' Exit once: the program itself may have ended its loop.
                                                     If Application.OpenForms.Count > 0 Then Application.Exit()
                                                 End Sub
                        AddHandler closer.Tick, Sub() CloseMessages()
                        kernel.kernel.Main()
                        closer.Stop()
                        If failure IsNot Nothing Then Throw failure
                    End Sub)
        StopStarted()
        Return shell
    End Function

    Sub CloseMessages()
        For Each box In Application.OpenForms.OfType(Of Form)().Where(Function(f) f.GetType().Name = "MessageBoxForm").ToList()
            Messages.AddRange(box.GetType().GetFields(Flags).Where(Function(f) f.FieldType Is GetType(String)).Select(Function(f) CStr(f.GetValue(box))))
            box.Close()
        Next
    End Sub

    ''' <summary>Ends the programs that this test started from the test layout.</summary>
    Sub StopStarted()
        For round = 1 To 5
            Threading.Thread.Sleep(200)
            For Each p In Started()
                Try
                    Process.GetProcessById(p).Kill()
                Catch ex As Exception
                End Try
            Next
        Next
    End Sub

    ''' <summary>The ids of the processes, other than this one, whose command line names a file of the test layout.</summary>
    Function Started() As List(Of Integer)
        Dim ids As New List(Of Integer)
        For Each d In Directory.GetDirectories("/proc")
            Dim id As Integer
            If Not Integer.TryParse(Path.GetFileName(d), id) OrElse id = Process.GetCurrentProcess().Id Then Continue For
            Try
                If File.ReadAllText(d & "/cmdline").Contains(Root & "/") Then ids.Add(id)
            Catch ex As IOException
            End Try
        Next
        Return ids
    End Function

    ''' <summary>Waits up to five seconds for a file that a started program writes.</summary>
    Function WaitFor(file As String) As String
        For round = 1 To 50
            If IO.File.Exists(file) AndAlso New FileInfo(file).Length > 0 Then Return IO.File.ReadAllText(file)
            Threading.Thread.Sleep(100)
        Next
        Return Nothing
    End Function

    ''' <summary>A member of a form or control that the program keeps to itself.</summary>
    Function Part(owner As Object, name As String) As Object
        Dim p = owner.GetType().GetProperty(name, Flags)
        If p IsNot Nothing Then Return p.GetValue(owner)
        Return owner.GetType().GetField(name, Flags).GetValue(owner)
    End Function

    ''' <summary>Raises a control's event as Windows Forms does, through its On method.</summary>
    Sub Raise(target As Control, onEvent As String, Optional e As EventArgs = Nothing)
        GetType(Control).GetMethod(onEvent, Flags).Invoke(target, {If(e, EventArgs.Empty)})
    End Sub

    Function Pointer(x As Integer, y As Integer) As MouseEventArgs
        Return New MouseEventArgs(MouseButtons.Left, 1, x, y, 0)
    End Function

    ''' <summary>Row 0 of table XML of a data file, as the programs read it.</summary>
    Function Row(file As String) As DataRow
        Dim ds As New DataSet
        ds.ReadXml(file)
        Return ds.Tables("XML").Rows(0)
    End Function
End Module

Module Desk
    ''' <summary>A value of the shell's module CORE.</summary>
    Function Core(name As String) As Object
        Return GetType(kernel.kernel).Assembly.GetType("kernel.CORE").GetField(name).GetValue(Nothing)
    End Function

    Function Icon(k As kernel.kernel, text As String) As Icon1
        Return k.Controls.OfType(Of Icon1)().Single(Function(i) CStr(Part(i, "_Text")) = text)
    End Function

    ''' <summary>Presses a desktop icon and double-clicks it.</summary>
    Sub Open(k As kernel.kernel, text As String)
        Dim i = Icon(k, text)
        Raise(i, "OnMouseDown", Pointer(5, 5))
        Raise(i, "OnDoubleClick")
    End Sub

    ''' <summary>Moves the pointer to x, y over a control and clicks there.</summary>
    Sub Click(target As Control, x As Integer, y As Integer)
        Raise(target, "OnMouseMove", Pointer(x, y))
        Raise(target, "OnClick")
    End Sub

    ''' <summary>Checks a window's title bar zones: maximize, restore, then close.</summary>
    Sub MaximizeRestoreClose(k As kernel.kernel, window As Control, width As Integer, height As Integer)
        Dim bar = CType(Part(window, "myTitleBar"), Control)
        Raise(bar, "OnMouseMove", Pointer(width - 40, 10))
        Assert.Equal(New Rectangle(0, 0, 480, 610), window.Bounds)
        Raise(bar, "OnMouseMove", Pointer(480 - 40, 10))
        Assert.Equal(New Rectangle(10, 50, width, height), window.Bounds)
        Raise(bar, "OnMouseMove", Pointer(width - 20, 10))
        Assert.False(k.Controls.Contains(window))
    End Sub

    Function Readout(k As kernel.kernel) As String
        Return CType(Part(k, "lblMouseXY"), Label).Text
    End Function
End Module
