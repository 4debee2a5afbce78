''' <summary>
''' Checks DisplayMonitor on "Display 1": its modes are listed in a fixed order with refresh rates,
''' and ChangeResolution applies a listed size but throws QualityNotSupportedException for an
''' unlisted one. ModeInForce reads the current width and height back through GetDevMode and is also
''' used by frmMainTests.
''' </summary>
Public Class DisplayMonitorTests

    <Fact>
    Public Sub GetAllAvailableResolutionsListsTheDisplaysModes()
        Dim modes = New DisplayMonitor().GetAllAvailableResolutions("Display 1")
        Assert.Equal({"800x600@60", "800x600@75", "640x480@60"}, _
                     modes.Select(Function(m) m.dmPelsWidth & "x" & m.dmPelsHeight & "@" & m.dmDisplayFrequency))
    End Sub

    <Fact>
    Public Sub ChangeResolutionTakesAListedModeAndRefusesAnother()
        Dim display As New DisplayMonitor
        display.ChangeResolution(640, 480, "Display 1")
        Assert.Equal(New Size(640, 480), ModeInForce("Display 1"))
        Assert.Throws(Of QualityNotSupportedException)(Sub() display.ChangeResolution(1280, 1024, "Display 1"))
        ' A refused change leaves the earlier mode in force.
        Assert.Equal(New Size(640, 480), ModeInForce("Display 1"))
    End Sub

    Friend Shared Function ModeInForce(ByVal deviceName As String) As Size
        Dim mode As DevMode = New DisplayMonitor().GetDevMode(deviceName)
        Return New Size(mode.dmPelsWidth, mode.dmPelsHeight)
    End Function

End Class
