' A Windows CE control that lists the folders and then the files of the Start Menu Programs
' directory, drawn over a background bitmap stretched to fit. Every paint reads the directory
' again and draws each entry as a 35-pixel row with an embedded icon and the entry's name; folder
' rows also get Image1 at the right edge. Each mouse move is sent as a WM_RUN2UPDATE message to
' the window handle given to the constructor, with the pointer coordinates. The width follows the
' background bitmap and the height is fixed at 400.
Imports System.Windows.Forms
Imports System.Drawing
Imports System.Runtime.InteropServices
Imports System.IO


Public Class ProgramFiles1
    Inherits Control

    '-------------------------------------------------------------------------
    ' Handle to this control’s destination window for mouse moves
    '-------------------------------------------------------------------------
    Private hwndMsgWindow As IntPtr

    Dim Image1 As System.Drawing.Image
    Dim Image2 As System.Drawing.Image
    Dim Image3 As System.Drawing.Image
    Dim DirIcons() As Icon
    Dim FileIcons() As Icon

    Dim _X As Integer, _Y As Integer
    Private WithEvents Picture1 As System.Windows.Forms.PictureBox

Private m_bitmap As Bitmap

    Public Sub New(ByVal hwnd As IntPtr)

        ' The background's width becomes the control's width, and Paint stretches the bitmap over
        ' the whole client area.
        m_bitmap = New Bitmap(AppPath + "/Art/1046.jpg")

        '-----------------------------------------------------------------
        ' Set the destination window for the mouse moves.
        '----------------------------------------------------------------
        hwndMsgWindow = hwnd
        Image1 = New Bitmap(img_stt(3))
        Me.Width = m_bitmap.Width
        Me.Height = 400
    End Sub


    Protected Overrides Sub OnMouseMove(ByVal e As MouseEventArgs)
        ' The pointer's x and y travel as the message's WParam and LParam. SendMessage delivers
        ' the message before the base handler runs.
        Dim tempMsg As Microsoft.WindowsCE.Forms.Message = _
            Microsoft.WindowsCE.Forms.Message.Create(Me.hwndMsgWindow, _
            myMessageWindowClass.WM_RUN2UPDATE, New IntPtr(e.X), New IntPtr(e.Y))
            Microsoft.WindowsCE.Forms.MessageWindow.SendMessage(tempMsg)
            MyBase.OnMouseMove(e)
    End Sub

    Private Sub ProgramFiles1_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        ' y indexes the icon arrays and restarts for the file loop. fpos is the top of the current
        ' row and starts 10 pixels down.
        Dim y As Integer = 0, fpos As Integer = 10
        Dim sFileInfo As String
        e.Graphics.DrawImage(m_bitmap, ClientRectangle(), New Rectangle(0, 0, m_bitmap.Width, m_bitmap.Height), GraphicsUnit.Pixel)


        ' The listed folder is a fixed device path and is read on every paint.
        Dim dir As New DirectoryInfo("\Windows\Start Menu\Programs")
        Dim fi As FileInfo
        Dim di As DirectoryInfo
        Dim fDate As String, fSize As String
        Dim brush As New SolidBrush(Color.Black)
        Dim rowFont As New Font("Tahoma", 5, FontStyle.Regular)
        Try

            For Each di In dir.GetDirectories
                fDate = di.CreationTime.ToString("MMM dd hh:mm")
                ReDim Preserve DirIcons(y)
                ' Each row loads a fresh icon from the assembly's embedded resources, draws it and
                ' disposes it at once, so the arrays only ever hold icons that have already been
                ' drawn.
                DirIcons(y) = New Icon(asm.GetManifestResourceStream("SimpleOS.13.ico"))
                e.Graphics.DrawIcon(DirIcons(y), 10, fpos)
                DirIcons(y).Dispose()
                e.Graphics.DrawImage(Image1, New Rectangle(Me.Width - Image1.Width - 10, fpos + 8, Image1.Width, Image1.Height), 0, 0, Image1.Width, Image1.Height, GraphicsUnit.Pixel, m_mattr)
                e.Graphics.DrawString(di.Name, rowFont, brush, 60, fpos + 8)
                ' Rows are 35 pixels apart: the first folder's icon is at 10, the second at 45,
                ' and each name is drawn 8 pixels below its row top.
                fpos = fpos + 35
                y = y + 1
            Next
            ' fpos is not reset, so files continue below the last folder row.
            y = 0
            ' The files loop reads the same directory object as the folders loop, so files are
            ' listed in the same folder.
            For Each fi In dir.GetFiles
                fDate = fi.CreationTime.ToString("MMM dd hh:mm")
                fSize = fi.Length.ToString()
                ReDim Preserve FileIcons(y)
                FileIcons(y) = New Icon(asm.GetManifestResourceStream("SimpleOS.14.ico"))
                e.Graphics.DrawIcon(FileIcons(y), 10, fpos)
                FileIcons(y).Dispose()
                e.Graphics.DrawString(fi.Name, rowFont, brush, 60, fpos + 8)
                fpos = fpos + 35
                y = y + 1
            Next
        Catch ex As Exception
        End Try
        brush.Dispose()
        rowFont.Dispose()
    End Sub
End Class
