Imports System.IO

Public Class frmMainTests

    <Fact>
    Public Sub NextStretchesOnePicturePerMonitorOverTheWallpaper()
        Using form As New frmMain
            ' Showing the form runs its Load handler, which reads the monitors and selects the
            ' first one.
            form.Show()
            form.lvPictures.Items.Add(PlainPicture(Color.Red))
            form.lvPictures.Items.Add(PlainPicture(Color.Lime))
            ' PerformClick runs btnNext_Click once: the first monitor gets the red picture and the
            ' second gets the lime one.
            form.btnNext.PerformClick()
            Using wallpaper As New Bitmap(ChangeWallpaperTests.StandInWallpaper())
                ' 1824 x 768 is the union of the 1024x768 monitor at X 0 and the 800x600 one at X
                ' 1024.
                Assert.Equal(New Size(1824, 768), wallpaper.Size)
                Assert.Equal(Color.Red.ToArgb(), wallpaper.GetPixel(512, 384).ToArgb())
                ' (1424, 300) lies inside the second monitor, 400 pixels past its left edge.
                Assert.Equal(Color.Lime.ToArgb(), wallpaper.GetPixel(1424, 300).ToArgb())
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub NextWithoutPicturesLeavesTheWallpaper()
        ' A known wallpaper is set first so that the test can check it is left unchanged.
        ChangeWallpaper.ChangeWallpaperBackgroundImage("/tmp/before.bmp")
        Using form As New frmMain
            form.Show()
            form.btnNext.PerformClick()
            Assert.Equal("/tmp/before.bmp", ChangeWallpaperTests.StandInWallpaper())
            Assert.Equal("No pictures listed.", form.lblMessage.Text)
        End Using
    End Sub

    <Fact>
    Public Sub ChoosingAResolutionChangesTheSelectedDisplay()
        Using form As New frmMain
            form.Show()
            ' Any listed size other than the one shown; selecting it raises SelectedIndexChanged
            ' just as a user's choice would.
            Dim other As String = form.cboResolution.Items.Cast(Of String)().First(Function(mode) mode <> form.cboResolution.Text)
            form.cboResolution.SelectedItem = other
            Dim inForce As Size = DisplayMonitorTests.ModeInForce("Display 0")
            Assert.Equal(other, inForce.Width & " x " & inForce.Height)
            Assert.Equal(other, form.cboResolution.Text)
        End Using
    End Sub

    ''' <summary>
    ''' Writes a 64x48 PNG of one colour under a random name in the temp folder and returns its
    ''' path.
    ''' </summary>
    Private Shared Function PlainPicture(ByVal colour As Color) As String
        Dim file As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName() & ".png")
        Using picture As New Bitmap(64, 48), g As Graphics = Graphics.FromImage(picture)
            g.Clear(colour)
            picture.Save(file, Imaging.ImageFormat.Png)
        End Using
        Return file
    End Function

End Class
