Imports System.Drawing.Drawing2D
Imports System.IO

Public Class frmMain

    Private Monitors As List(Of GetMonitorInfo.MonitorInfo)
    ''' <summary>
    ''' Compared by reference when painting, so it must be one of the objects in Monitors; it stays
    ''' Nothing when no monitor is found.
    ''' </summary>
    Private SelectedMonitor As GetMonitorInfo.MonitorInfo
    Private DesktopColor As Color
    ' The rectangle that holds every monitor's Bounds.
    Private MonitorsBounds As Rectangle
    ' The list entry that the next monitor shows.
    Private NextPicture As Integer = 0
    ' Set while the resolution list is filled, so that filling it changes no mode.
    Private ListingResolutions As Boolean = False

    Private Sub frmMain_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        Monitors = GetMonitorInfo.GetMonitorDetails()
        DesktopColor = GetSpecialColors.getColor("Background")
        cboInterval.SelectedIndex = 0
        For Each monitor In Monitors
            ' The first monitor seeds the union because uniting with the empty (0,0,0,0) rectangle
            ' would pull in the origin. One monitor at (1024,0,800,600) would otherwise give
            ' (0,0,1824,600). Monitors at (0,0,1024,768) and (1024,0,800,600) give (0,0,1824,768).
            MonitorsBounds = If(MonitorsBounds.IsEmpty, monitor.Bounds, Rectangle.Union(MonitorsBounds, monitor.Bounds))
        Next
        If Monitors.Count > 0 Then SelectMonitor(Monitors(0))
        lblStatus.Text = String.Format("{0} monitor(s); virtual machine: {1}", Monitors.Count, _
                                       If(VirtualMachineDetector.detectVirtualMachine(), "yes", "no"))
    End Sub

    ''' <summary>
    ''' Where a monitor stands in the preview, scaled so that the desktop fits the panel.
    ''' </summary>
    Private Function PreviewRectangle(ByVal monitor As GetMonitorInfo.MonitorInfo) As RectangleF
        Dim all As Rectangle = MonitorsBounds
        ' One scale for both axes keeps the proportions, and the 4 pixels leave a 2-pixel margin
        ' on each side. Example: a 400x200 panel and a 1824x768 desktop give min(396/1824,
        ' 196/768) = 0.217. A monitor at X 1024 that is 800 wide then lands at 2 + 222.3 = 224.3
        ' and is 173.7 wide.
        Dim scale As Single = Math.Min((pnlMonitors.Width - 4) / all.Width, (pnlMonitors.Height - 4) / all.Height)
        Return New RectangleF(2 + (monitor.Bounds.X - all.X) * scale, 2 + (monitor.Bounds.Y - all.Y) * scale, _
                              monitor.Bounds.Width * scale, monitor.Bounds.Height * scale)
    End Function

    Private Sub pnlMonitors_Paint(ByVal sender As Object, ByVal e As PaintEventArgs) Handles pnlMonitors.Paint
        Using antiAlias As New UseAntiAlias(e.Graphics), clearType As New UseClearTypeGridFit(e.Graphics)
            For Each monitor In Monitors
                Dim area As RectangleF = PreviewRectangle(monitor)
                ' A fresh brush, pen and path are made and disposed for each monitor; the selected
                ' one gets a 3-pixel border in the toolstrip colour table's button border colour,
                ' the others ControlDark.
                Using desktop As New SolidBrush(DesktopColor), _
                      border As New Pen(If(monitor Is SelectedMonitor, tsrColorTable._buttonBorder, SystemColors.ControlDark), 3), _
                      outline As New GraphicsPath
                    e.Graphics.FillRectangle(desktop, area)
                    e.Graphics.DrawRectangle(border, area.X, area.Y, area.Width, area.Height)
                    outline.AddRectangle(area)
                    Using New UseClipping(e.Graphics, outline)
                        e.Graphics.DrawString(String.Format("{0}{1}{2}{1}{3}{1}{4} x {5}", monitor.DeviceName, vbCrLf, monitor.Model, _
                                                            monitor.SerialNumber, monitor.Resolution.Width, monitor.Resolution.Height), _
                                              Me.Font, Brushes.White, area)
                    End Using
                End Using
            Next
        End Using
    End Sub

    Private Sub pnlMonitors_MouseClick(ByVal sender As Object, ByVal e As MouseEventArgs) Handles pnlMonitors.MouseClick
        For Each monitor In Monitors
            ' Every monitor is tested, so if rectangles overlapped, the last hit in list order
            ' would end up selected; a click outside them all changes nothing.
            If PreviewRectangle(monitor).Contains(e.Location) Then SelectMonitor(monitor)
        Next
    End Sub

    Private Sub SelectMonitor(ByVal monitor As GetMonitorInfo.MonitorInfo)
        SelectedMonitor = monitor
        ListResolutions()
        pnlMonitors.Invalidate()
    End Sub

    ''' <summary>
    ''' Lists the selected monitor's modes, each width x height once, with the one in force selected.
    ''' </summary>
    Private Sub ListResolutions()
        Dim display As New DisplayMonitor
        Dim current As DevMode = display.GetDevMode(SelectedMonitor.DeviceName)
        ' Clearing and selecting both raise SelectedIndexChanged; the flag makes
        ' cboResolution_SelectedIndexChanged return at once instead of changing the mode.
        ListingResolutions = True
        cboResolution.Items.Clear()
        For Each mode In display.GetAllAvailableResolutions(SelectedMonitor.DeviceName)
            Dim size As String = mode.dmPelsWidth & " x " & mode.dmPelsHeight
            ' Modes that differ only in refresh rate collapse into one entry: 800x600 at 60 Hz and
            ' at 75 Hz give a single "800 x 600".
            If Not cboResolution.Items.Contains(size) Then cboResolution.Items.Add(size)
        Next
        cboResolution.SelectedItem = current.dmPelsWidth & " x " & current.dmPelsHeight
        ListingResolutions = False
    End Sub

    Private Sub cboResolution_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cboResolution.SelectedIndexChanged
        If ListingResolutions Then Return
        ' "800 x 600" splits into "800 " and " 600", and CInt accepts the surrounding spaces.
        Dim size As String() = cboResolution.Text.Split("x"c)
        Try
            Dim display As New DisplayMonitor
            display.ChangeResolution(CInt(size(0)), CInt(size(1)), SelectedMonitor.DeviceName)
        Catch ex As QualityNotSupportedException
            MessageBox.Show(String.Format("{0} does not support {1}.", SelectedMonitor.DeviceName, cboResolution.Text), _
                            Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
        ' Relisting puts the selection back on the mode actually in force, which after a refusal
        ' is the old one.
        ListResolutions()
    End Sub

    Private Sub btnAdd_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnAdd.Click
        If ofdPictures.ShowDialog(Me) = DialogResult.OK Then
            For Each file In ofdPictures.FileNames
                lvPictures.Items.Add(file)
            Next
        End If
    End Sub

    Private Sub btnRemove_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnRemove.Click
        Do While lvPictures.SelectedItems.Count > 0
            ' Removing an item drops it from SelectedItems, so index 0 is the next selected item
            ' until none are left.
            lvPictures.SelectedItems(0).Remove()
        Loop
    End Sub

    ''' <summary>
    ''' Makes one picture of the whole desktop, the next listed picture stretched over each
    ''' monitor, and sets it as the tiled wallpaper.
    ''' </summary>
    Private Sub btnNext_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnNext.Click, tmrSlideshow.Tick
        ' Runs for the button and for every slideshow timer tick; with an empty list, only the
        ' message is set and the wallpaper is left alone.
        If lvPictures.Items.Count = 0 Then
            lblMessage.Text = "No pictures listed."
            Return
        End If
        Dim all As Rectangle = MonitorsBounds
        Dim file As String = Path.Combine(Path.GetTempPath(), "WallSlideshow.bmp")
        Using wallpaper As New Bitmap(all.Width, all.Height), g As Graphics = Graphics.FromImage(wallpaper)
            ' This colour shows wherever no monitor covers the union, such as the bottom 168 rows
            ' under an 800x600 monitor beside a 768-tall one.
            g.Clear(DesktopColor)
            For Each monitor In Monitors
                ' Wrapping here also recovers when items were removed since the last change and
                ' the index now lies past the end.
                NextPicture = NextPicture Mod lvPictures.Items.Count
                Using picture As Image = Image.FromFile(lvPictures.Items(NextPicture).Text)
                    ' Windows tiles from the primary monitor's top-left corner, so a monitor's
                    ' part stands at its position modulo the picture's size, wrapping at the edges.
                    Dim x As Integer = ((monitor.Bounds.X Mod all.Width) + all.Width) Mod all.Width
                    Dim y As Integer = ((monitor.Bounds.Y Mod all.Height) + all.Height) Mod all.Height
                    ' Drawing again one width left, one height up and both shifted puts any part
                    ' that runs past the right or bottom edge back at the left or top.
                    For Each wrap In {New Point(0, 0), New Point(all.Width, 0), New Point(0, all.Height), New Point(all.Width, all.Height)}
                        g.DrawImage(picture, x - wrap.X, y - wrap.Y, monitor.Bounds.Width, monitor.Bounds.Height)
                    Next
                End Using
                ' The index carries over between changes: with three pictures and two monitors,
                ' the first change shows 0 and 1, and the next shows 2 and 0.
                NextPicture += 1
            Next
            wallpaper.Save(file, Imaging.ImageFormat.Bmp)
        End Using
        ChangeWallpaper.ChangeWallpaperBackgroundImage(file)
        lblMessage.Text = ""
    End Sub

    Private Sub btnStart_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnStart.Click
        If tmrSlideshow.Enabled Then
            tmrSlideshow.Stop()
            btnStart.Text = "Start"
        Else
            ' The interval is in minutes, so "5" gives 300000 ms; the first change comes only when
            ' the first interval ends.
            tmrSlideshow.Interval = CInt(cboInterval.Text) * 60000
            tmrSlideshow.Start()
            btnStart.Text = "Stop"
        End If
    End Sub

End Class
