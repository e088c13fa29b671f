' Stand-in for the .NET Compact Framework's Microsoft.WindowsCE.Forms: only the members SimpleOS calls.

''' <summary>The device's one soft keyboard: every instance shows the same Enabled.</summary>
Public Class InputPanel
    Private Shared _enabled As Boolean

    Public Property Enabled As Boolean
        Get
            Return _enabled
        End Get
        Set(value As Boolean)
            _enabled = value
        End Set
    End Property
End Class

Public Structure Message
    Public HWnd As IntPtr
    Public Msg As Integer
    Public WParam As IntPtr
    Public LParam As IntPtr

    Public Shared Function Create(hWnd As IntPtr, msg As Integer, wParam As IntPtr, lParam As IntPtr) As Message
        Dim m As Message
        m.HWnd = hWnd
        m.Msg = msg
        m.WParam = wParam
        m.LParam = lParam
        Return m
    End Function
End Structure

''' <summary>A window that only receives messages: SendMessage hands each one at once to the WndProc of the window its HWnd names.</summary>
Public Class MessageWindow
    Private Shared windows As New Dictionary(Of IntPtr, MessageWindow)
    Private Shared lastHwnd As Integer
    Private ReadOnly _hwnd As IntPtr

    Public Sub New()
        SyncLock windows
            lastHwnd += 1
            _hwnd = New IntPtr(lastHwnd)
            windows(_hwnd) = Me
        End SyncLock
    End Sub

    Public ReadOnly Property Hwnd As IntPtr
        Get
            Return _hwnd
        End Get
    End Property

    Protected Overridable Sub WndProc(ByRef m As Message)
    End Sub

    Public Shared Sub SendMessage(ByRef m As Message)
        Dim target As MessageWindow = Nothing
        SyncLock windows
            windows.TryGetValue(m.HWnd, target)
        End SyncLock
        If target IsNot Nothing Then target.WndProc(m)
    End Sub
End Class
