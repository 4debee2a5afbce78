Imports System.IO
Imports Microsoft.Win32

Public Class ChangeWallpaperTests

    <Fact>
    Public Sub ChangeWallpaperBackgroundImageSetsATiledWallpaper()
        ' The opposite values are set first, so the asserts below prove that the call writes "1"
        ' to both.
        Using desktop = Registry.CurrentUser.OpenSubKey("Control Panel\Desktop", True)
            desktop.SetValue("WallpaperStyle", "2")
            desktop.SetValue("TileWallpaper", "0")
        End Using
        ChangeWallpaper.ChangeWallpaperBackgroundImage("/tmp/tiles.bmp")
        Assert.Equal("/tmp/tiles.bmp", StandInWallpaper())
        Using desktop = Registry.CurrentUser.OpenSubKey("Control Panel\Desktop")
            Assert.Equal("1", desktop.GetValue("WallpaperStyle"))
            Assert.Equal("1", desktop.GetValue("TileWallpaper"))
        End Using
    End Sub

    ''' <summary>
    ''' The wallpaper that the stand-in desktop records in its displays file.
    ''' </summary>
    Friend Shared Function StandInWallpaper() As String
        ' Reads the file that USER32_DISPLAYS names; Single throws unless exactly one line starts
        ' with "wallpaper;", and the text after that prefix is the path.
        Return File.ReadAllLines(Environment.GetEnvironmentVariable("USER32_DISPLAYS")) _
                   .Single(Function(line) line.StartsWith("wallpaper;")).Substring("wallpaper;".Length)
    End Function

End Class
