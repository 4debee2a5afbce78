Imports System.Runtime.InteropServices

''' <summary>
''' Some interfaces to usual DLL functions
''' </summary>
Public Class NativeMethods
    ''' <summary>
    ''' Passed as the mode index to read the current mode instead of a listed one.
    ''' </summary>
    Public Const ENUM_CURRENT_SETTINGS As Integer = -1
    ''' <summary>
    ''' Ansi character set marshals string fields as single-byte text; ByRef lets the native call
    ''' fill the caller's structure.
    ''' </summary>
    <DllImportAttribute("user32.dll", EntryPoint:="EnumDisplaySettings", CharSet:=CharSet.Ansi)> _
           Public Shared Function EnumDisplaySettings(ByVal lpszDeviceName As String, ByVal iModeNum As Integer, ByRef lpDevMode As DevMode) As Integer
    End Function
    ''' <summary>
    ''' The result comes back as ReturnCodes so callers can compare it with DISP_CHANGE_SUCCESSFUL.
    ''' </summary>
    <DllImportAttribute("user32.dll", EntryPoint:="ChangeDisplaySettingsEx", CharSet:=CharSet.Ansi)> _
    Public Shared Function ChangeDisplaySettingsEx(ByVal lpszDeviceName As String, ByRef lpDevMode As DevMode, ByVal hdl As IntPtr, ByVal dwFlags As Integer, ByRef lParam As Long) As ReturnCodes

    End Function

    <DllImport("user32.dll", EntryPoint:="EnumDisplayDevices", CharSet:=CharSet.Ansi)> _
    Public Shared Function EnumDisplayDevices(ByVal lpDevice As String, ByVal iModeNum As Integer, ByRef lpDisplayDevice As DisplayDevice, ByVal dwFlag As Integer) As Integer
    End Function
End Class
