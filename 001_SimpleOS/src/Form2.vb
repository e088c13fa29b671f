Imports System.Reflection.Assembly
Imports System.IO.Path
Public Class Form2
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    ''' <summary>
    ''' Receives the new process's handle, thread handle and IDs when CreateProcess below launches
    ''' kernel.exe.
    ''' </summary>
    Private pi As New ProcessInfo
    Public Declare Function CreateProcess Lib "coredll.Dll" (ByVal strImageName As String, ByVal strCmdLine As String, ByVal pProcessAttributes As IntPtr, ByVal pThreadAttributes As IntPtr, ByVal bInheritsHandle As Integer, ByVal dwCreationFlags As Integer, ByVal pEnvironment As IntPtr, ByVal pCurrentDir As IntPtr, ByVal bArray() As Byte, ByVal oProc As ProcessInfo) As Integer

    Private Sub Form2_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Any failure, such as a missing kernel.xml, a missing "XML" table or "Skin" column, or a
        ' failed write, is skipped, so the form still shows and kernel.exe is still started.
        On Error Resume Next
        WindowState = FormWindowState.Maximized
        Me.WindowState = FormWindowState.Maximized
        FormBorderStyle = FormBorderStyle.None
        ControlBox = False
        Menu = Nothing
        lblDev.Top = Screen.PrimaryScreen.Bounds.Height - 15
        Dim settings As New DataSet
        Dim skin As String
        settings.ReadXml(GetDirectoryName(GetExecutingAssembly.Location) & "\bin\kernel.xml")  ' open config file
        skin = settings.Tables("XML").Rows(0).Item("Skin") ' get skin name
        ' And binds tighter than Or, so this matches a small screen in either orientation: 240x320
        ' qualifies (240<400 and 320<600), 480x640 does not.
        If Screen.PrimaryScreen.Bounds.Width < 400 And Screen.PrimaryScreen.Bounds.Height < 600 Or _
                Screen.PrimaryScreen.Bounds.Height < 400 And Screen.PrimaryScreen.Bounds.Width < 600 Then
            ' InStr returns a position, and any nonzero position counts as True; Replace changes
            ' every "64" to "32", and the new name is written back to kernel.xml so it persists.
            If InStr(skin, "64") Then
                skin = skin.Replace("64", "32")
                settings.Tables("XML").Rows(0).Item("Skin") = skin
                settings.WriteXml(GetDirectoryName(GetExecutingAssembly.Location) & "\bin\kernel.xml")

            End If
        End If
        ' The return value is ignored, so a failed launch is not reported.
        CreateProcess(GetDirectoryName(GetExecutingAssembly().Location) & "\bin\kernel.exe", "", IntPtr.Zero, IntPtr.Zero, 0, 0, IntPtr.Zero, IntPtr.Zero, New Byte(128) {}, pi)

    End Sub
    Dim _Count As Integer = 0
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        Me.Close()
    End Sub

    ''' <summary>
    ''' Widens lbar by 0, 1, ..., 19 on successive ticks, which is 190 pixels over 20 ticks, then
    ''' stops itself.
    ''' </summary>
    Private Sub Timer2_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer2.Tick
        If _Count <= 19 Then
            lbar.Width += _Count
            _Count += 1
        Else
            Timer2.Enabled = False
        End If
    End Sub

End Class

''' <summary>
''' Sequential layout keeps the four Integers in declared order, so CreateProcess can fill them as a
''' native structure.
''' </summary>
<Runtime.InteropServices.StructLayout(Runtime.InteropServices.LayoutKind.Sequential)>
Public Class ProcessInfo
    Public Process As Integer
    Public Thread As Integer
    Public ProcessID As Integer
    Public ThreadID As Integer
End Class
