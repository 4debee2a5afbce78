' Reads and changes the mode of one display, named like \\.\DISPLAY1. ChangeResolution, GetDevMode
' and GetAllAvailableResolutions each find the device with GetDisplayDevices, skip it when its
' StateFlag is exactly 1, read its current mode with GetDisplaySetting, and then return it, list
' its indexed modes, or edit width and height and apply them through DisplayChange. The DevMode
' and DispDev properties supply freshly sized structures that the native calls need before they
' fill them.
Imports System.Runtime.InteropServices

Public Class DisplayMonitor

    ''' <summary>
    ''' Walks adapter indices 0, 1, 2 and on, stopping at the first whose DeviceName equals
    ''' DeviceName or once the native call returns 0; with no match DisplayDev keeps the blank
    ''' DispDev template.
    ''' </summary>
    Public Sub GetDisplayDevices(ByRef DisplayDev As DisplayDevice, ByVal DeviceName As String)
        Dim d As DisplayDevice = DispDev
        Dim Display_Device_Number As Integer = 0
        Dim Display_Device_Flag As Integer = 1
        DisplayDev = DispDev
        While Display_Device_Flag <> 0
            Display_Device_Flag = NativeMethods.EnumDisplayDevices(Nothing, Display_Device_Number, d, 0)
            If d.DeviceName = DeviceName Then
                DisplayDev = d
                Exit While
            End If
            Display_Device_Number += 1
        End While
    End Sub

    Public Sub GetDisplaySetting(ByRef Devmode As DevMode, ByVal NameDevice As String)
        NativeMethods.EnumDisplaySettings(NameDevice, NativeMethods.ENUM_CURRENT_SETTINGS, Devmode)
    End Sub

    Public Sub DisplayChange(ByVal devmode As DevMode, ByVal NameDevice As String)
        ' Updates the graphics mode for the NAME.
        Dim iRet As ReturnCodes

        ' Flag 1 is CDS_UPDATEREGISTRY, so the new mode is also stored in the registry.
        iRet = NativeMethods.ChangeDisplaySettingsEx(NameDevice, devmode, Nothing, 1, Nothing)

        ' if it's not successful, report the error
        If iRet <> ReturnCodes.DISP_CHANGE_SUCCESSFUL Then
            Debug.Print("Error : " + iRet.ToString())
            ' Any other result, DISP_CHANGE_RESTART included, ends in this exception.
            Throw New QualityNotSupportedException
        End If

    End Sub

    Public ReadOnly Property DevMode() As DevMode
        Get
            Dim myDevMode As DevMode

            With myDevMode
                ' The strings are preset to 32 characters to match their SizeConst, and dmSize
                ' tells the native calls the structure's size.
                .dmDeviceName = New [String](New Char(31) {})
                .dmFormName = New [String](New Char(31) {})
                .dmSize = CShort(Marshal.SizeOf(myDevMode))
            End With
            Return myDevMode
        End Get
    End Property

    Public ReadOnly Property DispDev() As DisplayDevice
        Get
            Dim d1 As New DisplayDevice()
            ' EnumDisplayDevices reads cb to learn the structure size, so it is set before any
            ' call.
            d1.cb = Marshal.SizeOf(d1)
            d1.DeviceName = New [String](New Char(31) {})
            d1.DeviceString = New [String](New Char(127) {})
            d1.DeviceID = New [String](New Char(127) {})
            d1.DeviceKey = New [String](New Char(127) {})
            Return d1
        End Get
    End Property
    ''' <summary>
    ''' Changes the screen resolution
    ''' </summary>
    ''' <param name="Width">Monitor dot per width</param>
    ''' <param name="Height">Monitor dot per height</param>
    ''' <param name="DisplayTag">Display to which apply the modification (default \\.\DISPLAY1)</param>
    Public Sub ChangeResolution(ByVal Width As Integer, ByVal Height As Integer, Optional ByVal DisplayTag As String = "\\.\DISPLAY1")
        Dim mode As DevMode = Me.DevMode
        Dim DisplayDev As New DisplayDevice
        GetDisplayDevices(DisplayDev, DisplayTag)
        If DisplayDev.StateFlag <> 1 Then
            ' Starting from the current mode keeps depth, frequency and dmFields, so a 1920x1080
            ' mode at 60 Hz asked for 1280x720 becomes 1280x720 at 60 Hz.
            GetDisplaySetting(mode, DisplayDev.DeviceName)
            mode.dmPelsWidth = Width
            mode.dmPelsHeight = Height
            DisplayChange(mode, DisplayDev.DeviceName)
        End If
    End Sub
    Public Function GetDevMode(ByVal DisplayTag As String) As DevMode
        Dim mode As DevMode = Me.DevMode
        Dim DisplayDev As New DisplayDevice
        GetDisplayDevices(DisplayDev, DisplayTag)
        If DisplayDev.StateFlag <> 1 Then
            GetDisplaySetting(mode, DisplayDev.DeviceName)
        End If
        ' When the device is skipped, this is the template with only dmSize and blank names set.
        Return mode
    End Function
    Public Function GetAllAvailableResolutions(Optional ByVal DisplayTag As String = "\\.\DISPLAY1") As List(Of DevMode)
        Dim AvailableModes As New List(Of DevMode)
        Dim mode As DevMode = Me.DevMode
        Dim DisplayDev As New DisplayDevice
        GetDisplayDevices(DisplayDev, DisplayTag)
        If DisplayDev.StateFlag <> 1 Then
            GetDisplaySetting(mode, DisplayDev.DeviceName)
            Dim i As Integer = 0
            ' Indices run from 0 until the call returns 0; each Add stores a copy of the
            ' structure, so refilling mode leaves earlier entries unchanged.
            While NativeMethods.EnumDisplaySettings(DisplayDev.DeviceName, i, mode) <> 0
                AvailableModes.Add(mode)
                i = i + 1
            End While

        End If
        Return AvailableModes
    End Function
End Class
