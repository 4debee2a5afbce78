Imports System.IO

' The tests share one process-wide renderer, one set of stand-in displays and one desktop.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Class KillerClassesTests

    <Fact>
    Public Sub TsrManagerThemesEveryToolStrip()
        ' Constructing the manager is enough: afterwards the process-wide
        ' ToolStripManager.Renderer must be a tsrRenderer that uses tsrColorTable.
        Dim manager As New tsrManager()
        Dim renderer = Assert.IsType(Of tsrRenderer)(ToolStripManager.Renderer)
        Assert.IsType(Of tsrColorTable)(renderer.ColorTable)
    End Sub

    <Fact>
    Public Sub GetMonitorDetailsFindsEachMonitorFromItsEdid()
        Dim monitors = GetMonitorInfo.GetMonitorDetails()
        Assert.Equal(2, monitors.Count)
        ' Serials and models are compared sorted, so only the Bounds, Resolution and XPos checks
        ' rely on list order.
        Assert.Equal({"WS15B0815", "WS17A0042"}, monitors.Select(Function(m) m.SerialNumber).OrderBy(Function(s) s))
        Assert.Equal({"WS View 15", "WS View 17"}, monitors.Select(Function(m) m.Model).OrderBy(Function(s) s))
        Assert.Equal(New Rectangle(0, 0, 1024, 768), monitors(0).Bounds)
        Assert.Equal(New Rectangle(1024, 0, 800, 600), monitors(1).Bounds)
        Assert.Equal(New Size(800, 600), monitors(1).Resolution)
        Assert.Equal(1024.0, monitors(1).XPos)
    End Sub

    <Fact>
    Public Sub PanelHandCursorFixedAnswersWmSetCursorWithTheHand()
        Using panel As New HandCursorProbe
            ' &H20 is WM_SETCURSOR; the probe passes it straight to WndProc, and the test then
            ' expects the shared SetCursor(0) to return 32649.
            panel.Send(Message.Create(panel.Handle, &H20, IntPtr.Zero, IntPtr.Zero))
            Assert.Equal(32649, panelHandCursorFixed.SetCursor(0))
        End Using
    End Sub

    ''' <summary>
    ''' Subclassing gives the test access to the protected WndProc.
    ''' </summary>
    Private Class HandCursorProbe : Inherits panelHandCursorFixed
        Public Sub Send(ByVal m As Message)
            WndProc(m)
        End Sub
    End Class

    <Fact>
    Public Sub GetColorReadsTheControlPanelAndFallsBackToWhite()
        Assert.Equal(Color.FromArgb(58, 110, 165), GetSpecialColors.getColor("Background"))
        ' An unknown colour name falls back to White instead of failing.
        Assert.Equal(Color.White, GetSpecialColors.getColor("NoSuchColour"))
    End Sub

    <Fact>
    Public Sub DetectVirtualMachineLooksForVMwareInTheBiosSerial()
        Dim firmware As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())).FullName
        ' The ManagementObjectSearcher in this program reads product_serial from the folder that
        ' WMI_DMI_PATH names, so a fresh temporary folder controls the BIOS serial.
        Environment.SetEnvironmentVariable("WMI_DMI_PATH", firmware)
        Try
            File.WriteAllText(Path.Combine(firmware, "product_serial"), "VMware-56 4d 8a 1c 2b 0e 91 7f" & vbLf)
            Assert.True(VirtualMachineDetector.detectVirtualMachine())
            ' Rewriting the same file between calls shows that the serial is read anew each time.
            File.WriteAllText(Path.Combine(firmware, "product_serial"), "PF2K4ZQ7" & vbLf)
            Assert.False(VirtualMachineDetector.detectVirtualMachine())
        Finally
            ' The variable is cleared and the folder removed even on failure, so later tests see
            ' the default firmware folder.
            Environment.SetEnvironmentVariable("WMI_DMI_PATH", Nothing)
            Directory.Delete(firmware, True)
        End Try
    End Sub

End Class
