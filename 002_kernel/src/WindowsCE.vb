' Holds the kernel's shared global state and reads the settings at startup. Load_Resolution reads
' the screen size to set QVGA and reads kernel.xml beside the assembly to get the skin name and
' the welcome flag. It then loads that skin's XML from the Art folder into image paths, a font,
' coordinate arrays and colour arrays. Other code such as WelcomeForm reads these fields, so
' Load_Resolution has to run first. CreateProcess and ProcessInfo expose process launching from
' coredll.dll.
Imports System.Drawing.Imaging
Imports System.IO
Imports System.Reflection
Imports System.Runtime.InteropServices

Module CORE

#Region "Dll"
    ''' <summary>
    ''' Embedded resources such as WelcomeForm's images are read through this assembly under names
    ''' prefixed with "kernel.".
    ''' </summary>
    Public asm As Reflection.Assembly = Reflection.Assembly.GetExecutingAssembly
    ''' <summary>
    ''' Points one folder above the assembly's directory, and later code appends its own separators
    ''' to it.
    ''' </summary>
    Public AppPath As String = Path.GetDirectoryName([Assembly].GetExecutingAssembly().Location) + "/../"

    Public m_mattr As ImageAttributes = New Imaging.ImageAttributes

#End Region



    ''' <summary>
    ''' ProcessInfo's sequential layout mirrors the native record of two handles followed by two
    ''' IDs.
    ''' </summary>
    Public Declare Function CreateProcess Lib "coredll.Dll" (ByVal strImageName As String, ByVal strCmdLine As String, _
            ByVal pProcessAttributes As IntPtr, _
            ByVal pThreadAttributes As IntPtr, _
            ByVal bInheritsHandle As Integer, _
            ByVal dwCreationFlags As Integer, _
            ByVal pEnvironment As IntPtr, _
            ByVal pCurrentDir As IntPtr, _
            ByVal bArray() As Byte, _
            ByVal oProc As ProcessInfo) As Integer

    Public IconIndex As Integer, IconText() As String, IconUBound As Integer, IconKey As String
    Public QVGA As Boolean, OpenForm As String

    Public DesktopBitmap As String, backgroundImage As Image, ScreenY As Integer, ScreenX As Integer, SY As Integer


    ''' <summary>
    ''' VB bounds are inclusive, so these hold 11 and 13 entries, indexed by the stt and frm keys.
    ''' </summary>
    Public img_stt(10) As String, img_frm(12) As String

    ''' <summary>
    ''' There are 21 slots each; Load_Resolution fills 0 to 12 for the coordinates and 0 to 10 for
    ''' the colours.
    ''' </summary>
    Public _x(20) As Integer
    Public _y(20) As Integer
    Public _xx(20) As Integer
    Public _yy(20) As Integer
    Public _rgb1(20) As Integer
    Public _rgb2(20) As Integer
    Public _rgb3(20) As Integer

    Sub Load_Resolution()

        ' Any failing step, such as a missing file, a missing column or a non-numeric value, is
        ' skipped silently, and later fields keep their earlier values.
        On Error Resume Next

        ScreenY = Screen.PrimaryScreen.Bounds.Height
        ScreenX = Screen.PrimaryScreen.Bounds.Width

        ' For example, 240x320 matches the first clause and gives False, 320x240 matches the
        ' second and gives False, and 480x640 gives True.
        If (ScreenX < 400 And ScreenY < 600) Or (ScreenY < 400 And ScreenX < 600) Then
            QVGA = False
        Else
            QVGA = True
        End If

        Dim w As Integer = 0
        Dim Reg As New System.Text.RegularExpressions.Regex(",")
        SettingsDataset = New DataSet
        SettingsDataset.ReadXml(System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.Location) & "\kernel.xml")

        img_load = SettingsDataset.Tables("XML").Rows(0).Item("Skin")
        welcome1 = SettingsDataset.Tables("XML").Rows(0).Item("Welcome")


        'Zamiana OFF w XML
        SettingsDataset.Tables("XML").Rows(0).Item("Welcome") = 0
        ' Welcome is stored back as 0 so later runs read 0, while welcome1 keeps the value read
        ' before the change.
        If SettingsDataset.Tables.Contains("XML") Then SettingsDataset.WriteXml(System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.Location) & "\kernel.xml")


        SettingsDataset = New DataSet
        ' This replaces the kernel settings with the skin file whose name came from the Skin
        ' column.
        SettingsDataset.ReadXml(AppPath & "\Art\" & img_load)

        DesktopBitmap = AppPath & SettingsDataset.Tables("XML").Rows(0).Item("desktop")
        backgroundImage = New System.Drawing.Bitmap(DesktopBitmap)

        For w = 0 To 12
            img_frm(w) = AppPath & SettingsDataset.Tables("XML").Rows(0).Item("frm" & w)
        Next
        For w = 0 To 10
            img_stt(w) = AppPath & SettingsDataset.Tables("XML").Rows(0).Item("stt" & w)
        Next

        ico_load = AppPath & SettingsDataset.Tables("XML").Rows(0).Item("icons")


        SkinFont = New Font("Tahoma", SettingsDataset.Tables("XML").Rows(0).Item("font"), FontStyle.Regular)

        Dim parts() As String

        For w = 0 To 12
            ' Each value holds four comma-separated numbers in the order x, xx, y, yy, so
            ' "5,100,10,40" gives _x 5, _xx 100, _y 10 and _yy 40.
            parts = Reg.Split(SettingsDataset.Tables("XML").Rows(0).Item("xy" & w))
            _x(w) = CInt(parts(0))
            _xx(w) = CInt(parts(1))
            _y(w) = CInt(parts(2))
            _yy(w) = CInt(parts(3))
        Next

        For w = 0 To 10

            ' Each value holds three comma-separated numbers that fill the three colour arrays at
            ' index w.
            parts = Reg.Split(SettingsDataset.Tables("XML").Rows(0).Item("rgb" & w))
            _rgb1(w) = CInt(parts(0))
            _rgb2(w) = CInt(parts(1))
            _rgb3(w) = CInt(parts(2))

        Next

    End Sub

    ''' <summary>
    ''' These are filled by Load_Resolution: the icon path, the skin file name and the welcome flag
    ''' as read before it was reset.
    ''' </summary>
    Public ico_load As String, SettingsDataset As DataSet, img_load As String, welcome1 As Integer
    Public SkinFont As Font
End Module

<StructLayout(LayoutKind.Sequential)>
Public Class ProcessInfo
    Public Process As Integer
    Public Thread As Integer
    Public ProcessID As Integer
    Public ThreadID As Integer
End Class
