' Carries pointer positions between windows as custom window messages. PanelMsgGenerator sends its
' mouse X and Y to a window handle it is given. myMessageWindowClass receives four message IDs and
' passes each pair to the kernel form's UpdateMouse, tagged with the source type.
Imports Microsoft.WindowsCE.Forms
Imports System.Runtime.InteropServices
Public Class PanelMsgGenerator
    Inherits Panel
    Dim hwndMsgWindow As IntPtr
    Public Sub New(ByVal hwnd As IntPtr)
        hwndMsgWindow = hwnd
        Me.BackColor = System.Drawing.Color.Gainsboro
        Me.Location = New System.Drawing.Point(30, 220)
        Me.Size = New System.Drawing.Size(176, 32)
        Me.Text = "Panel"
    End Sub
    Protected Overrides Sub OnMouseMove(ByVal e As System.Windows.Forms.MouseEventArgs)
        'Tell the other process where we are 
        Dim msg As Message = _
        Message.Create(hwndMsgWindow, myMessageWindowClass.WM_PNLUPDATE, _
            New IntPtr(e.X), New IntPtr(e.Y))
        ' MessageWindow.SendMessage waits until the target window has handled the message.
        MessageWindow.SendMessage(msg)
        MyBase.OnMouseMove(e)
    End Sub
End Class
Public Class myMessageWindowClass
    Inherits MessageWindow
    ''' <summary>
    ''' These IDs are WM_USER (1024) plus 1 to 4. The sender and the receiver must use the same
    ''' numbers.
    ''' </summary>
    Public Const WM_BOXUPDATE As Int32 = 1025
    Public Const WM_PNLUPDATE As Int32 = 1026
    Public Const WM_RUNUPDATE As Int32 = 1027
    Public Const WM_RUN2UPDATE As Int32 = 1028
    Private updateform As kernel
    Public Sub New(ByVal updateform As kernel)
        Me.updateform = updateform
    End Sub
    Protected Overrides Sub WndProc(ByRef msg As Message)
        Select Case msg.Msg
            Case WM_BOXUPDATE
                updateform.UpdateMouse(msg.WParam.ToInt32(), msg.LParam.ToInt32(), "BOX")
            Case WM_PNLUPDATE
                updateform.UpdateMouse(msg.WParam.ToInt32(), msg.LParam.ToInt32(), "PNL")
            Case WM_RUNUPDATE
                updateform.UpdateMouse(msg.WParam.ToInt32(), msg.LParam.ToInt32(), "RUN")
            Case WM_RUN2UPDATE
                updateform.UpdateMouse(msg.WParam.ToInt32(), msg.LParam.ToInt32(), "RUN2")
        End Select
        ' Every message, handled here or not, still goes to the base window procedure.
        MyBase.WndProc(msg)
    End Sub
End Class
