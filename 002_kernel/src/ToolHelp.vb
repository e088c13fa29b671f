Namespace ToolHelp
    ''' <summary>
    ''' One running process of this machine, as the task manager lists it.
    ''' </summary>
    Public Class Process
        Public ThreadCount As Integer
        Public BaseAddess As Long
        Private name As String

        Public Shared Function GetProcesses() As Process()
            Dim list As New List(Of Process)
            For Each p As Diagnostics.Process In Diagnostics.Process.GetProcesses()
                Dim item As New Process
                Try
                    item.name = p.ProcessName
                Catch ex As InvalidOperationException
                    ' The process has ended since the snapshot was taken: it no longer runs.
                    Continue For
                End Try
                Try
                    item.ThreadCount = p.Threads.Count
                    item.BaseAddess = p.MainModule.BaseAddress.ToInt64()
                Catch ex As Exception
                End Try
                list.Add(item)
            Next
            Return list.ToArray()
        End Function

        Public Overrides Function ToString() As String
            Return name
        End Function
    End Class
End Namespace
