' Declares the user32 display functions and the ANSI structures and result codes they exchange.
' DisplayMonitor fills in a size field, passes the structure by reference, and the native side
' writes the rest, so field order and string lengths here must match the native layouts exactly.
Imports System.Runtime.InteropServices

''' <summary>
''' Some interfaces to usual DLL functions
''' </summary>
Public Class NativeMethods
    ''' <summary>
    ''' Given as the mode number, -1 asks for the mode in use instead of an entry from the indexed
    ''' list.
    ''' </summary>
    Public Const ENUM_CURRENT_SETTINGS As Integer = -1
    ''' <summary>
    ''' Returns nonzero when a mode exists for the index and 0 once the index passes the last mode.
    ''' </summary>
    <DllImportAttribute("user32.dll", EntryPoint:="EnumDisplaySettings", CharSet:=CharSet.Ansi)> _
           Public Shared Function EnumDisplaySettings(ByVal lpszDeviceName As String, ByVal iModeNum As Integer, ByRef lpDevMode As DevMode) As Integer
    End Function
    ''' <summary>
    ''' The result comes back as a ReturnCodes value; DisplayMonitor passes Nothing for hdl and
    ''' lParam.
    ''' </summary>
    <DllImportAttribute("user32.dll", EntryPoint:="ChangeDisplaySettingsEx", CharSet:=CharSet.Ansi)> _
    Public Shared Function ChangeDisplaySettingsEx(ByVal lpszDeviceName As String, ByRef lpDevMode As DevMode, ByVal hdl As IntPtr, ByVal dwFlags As Integer, ByRef lParam As Long) As ReturnCodes

    End Function

    ''' <summary>
    ''' With lpDevice set to Nothing, adapters are enumerated by index, and the call returns 0 past
    ''' the last one.
    ''' </summary>
    <DllImport("user32.dll", EntryPoint:="EnumDisplayDevices", CharSet:=CharSet.Ansi)> _
    Public Shared Function EnumDisplayDevices(ByVal lpDevice As String, ByVal iModeNum As Integer, ByRef lpDisplayDevice As DisplayDevice, ByVal dwFlag As Integer) As Integer
    End Function
End Class

''' <summary>
''' The Win32 DEVMODEA structure, with the display part of its unions.
''' </summary>
<StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Ansi)> _
Public Structure DevMode
    <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=32)> Public dmDeviceName As String
    Public dmSpecVersion As Short
    Public dmDriverVersion As Short
    ''' <summary>
    ''' Must hold the marshaled size of this structure before it is passed to a native call.
    ''' </summary>
    Public dmSize As Short
    Public dmDriverExtra As Short
    Public dmFields As Integer
    ''' <summary>
    ''' These four Integer fields hold the display view of the native union: position X and Y,
    ''' orientation and fixed output.
    ''' </summary>
    Public dmPositionX As Integer
    Public dmPositionY As Integer
    Public dmDisplayOrientation As Integer
    Public dmDisplayFixedOutput As Integer
    Public dmColor As Short
    Public dmDuplex As Short
    Public dmYResolution As Short
    Public dmTTOption As Short
    Public dmCollate As Short
    <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=32)> Public dmFormName As String
    Public dmLogPixels As Short
    Public dmBitsPerPel As Integer
    Public dmPelsWidth As Integer
    Public dmPelsHeight As Integer
    Public dmDisplayFlags As Integer
    Public dmDisplayFrequency As Integer
    Public dmICMMethod As Integer
    Public dmICMIntent As Integer
    Public dmMediaType As Integer
    Public dmDitherType As Integer
    Public dmReserved1 As Integer
    Public dmReserved2 As Integer
    Public dmPanningWidth As Integer
    Public dmPanningHeight As Integer
End Structure

''' <summary>
''' The Win32 DISPLAY_DEVICEA structure.
''' </summary>
<StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Ansi)> _
Public Structure DisplayDevice
    Public cb As Integer
    <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=32)> Public DeviceName As String
    <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=128)> Public DeviceString As String
    ''' <summary>
    ''' Bit flags for the device's state; DisplayMonitor skips a device whose value is exactly 1.
    ''' </summary>
    Public StateFlag As Integer
    <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=128)> Public DeviceID As String
    <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=128)> Public DeviceKey As String
End Structure

''' <summary>
''' The DISP_CHANGE_* results of ChangeDisplaySettingsEx.
''' </summary>
Public Enum ReturnCodes As Integer
    ''' <summary>
    ''' Only this value counts as success; any other code makes DisplayChange throw.
    ''' </summary>
    DISP_CHANGE_SUCCESSFUL = 0
    DISP_CHANGE_RESTART = 1
    DISP_CHANGE_FAILED = -1
    DISP_CHANGE_BADMODE = -2
    DISP_CHANGE_NOTUPDATED = -3
    DISP_CHANGE_BADFLAGS = -4
    DISP_CHANGE_BADPARAM = -5
    DISP_CHANGE_BADDUALVIEW = -6
End Enum
