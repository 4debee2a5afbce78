Imports Microsoft.Win32
Imports System.Runtime.InteropServices
Public Class ChangeWallpaper

    ' Value indicating that the WallPaper is to be written to
    Private Const SPI_SETDESKWALLPAPER As Integer = 20
    ' Value used for specifying if a permanent change is to be applied and
    ' refreshed, and if and how to broadcast the new settings to Windows
    Private Const SPIF_UPDATEINIFILE As Integer = &H1
    ''' <summary>
    ''' The two flags are combined with Or so the change is both saved to the user profile and
    ''' broadcast to running windows.
    ''' </summary>
    Private Const SPIF_SENDWININICHANGE As Integer = &H2

    Public Shared Sub ChangeWallpaperBackgroundImage(ByVal filename As String)

        ' Opens the desktop settings key
        Dim regkey As RegistryKey
        ' Opened writable, as the second argument True allows, because the style values are
        ' written below.
        regkey = Registry.CurrentUser.OpenSubKey("Control Panel\Desktop", True)

        ' Sets the background style to 'Tile'
        regkey.SetValue("WallpaperStyle", "1")
        ' WallpaperStyle "1" together with TileWallpaper "1" selects tiling; both are stored as
        ' strings.
        regkey.SetValue("TileWallpaper", "1")
        regkey.Close()

        ' Sets the file supplied as the system wallpaper
        SystemParametersInfo(SPI_SETDESKWALLPAPER, 0, filename, _
            SPIF_UPDATEINIFILE Or SPIF_SENDWININICHANGE)

    End Sub

    ' imports a Windows DLL function
    <DllImport("user32.dll", EntryPoint:="SystemParametersInfo", CharSet:=CharSet.Auto)> _
    Private Shared Function SystemParametersInfo( _
        ByVal uAction As Integer, _
       ByVal uParam As Integer, _
       ByVal lpvParam As String, _
       ByVal fuWinIni As Integer) _
    As Integer
    End Function

End Class
