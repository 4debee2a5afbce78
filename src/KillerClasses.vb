' Gathers Windows Forms helpers: monitor identity read from registry EDID data and paired with
' screen geometry, user colours from the registry, a WMI BIOS serial check, a hand-cursor panel,
' and a flat tool strip look. The tool strip look is a chain: tsrManager installs tsrRenderer
' globally, and tsrRenderer draws with the shared colours of tsrColorTable. The three Use classes
' fit Using blocks. Each one changes a single Graphics setting when constructed and puts the saved
' value back on Dispose, so nested ones must be disposed in reverse order of creation. The groups
' share no state with each other.
Imports System.ComponentModel
Imports System.Text
Imports System.Drawing.Text
Imports System.Drawing.Drawing2D
Imports System.Management
Imports Microsoft.Win32

'Get EDID data to detect specific monitors
Public Class GetMonitorInfo
    ''' <summary>
    ''' Holder for one monitor's registry identity and screen geometry; every field is public and
    ''' set once by the constructor.
    ''' </summary>
    Public Class MonitorInfo
        ''' <summary>
        ''' Name of the instance subkey under the monitor's DISPLAY key, or "N/a" when the DISPLAY
        ''' key could not be opened.
        ''' </summary>
        Public PnPID As String
        ''' <summary>
        ''' Text of the EDID serial-number descriptor, left empty when no such descriptor was found.
        ''' </summary>
        Public SerialNumber As String
        Public Model As String
        ''' <summary>
        ''' Name of the DISPLAY subkey that the instance sits under.
        ''' </summary>
        Public MonitorID As String
        Public Resolution As Size
        Public DeviceName As String
        ''' <summary>
        ''' Taken from the DevMode position of the paired screen, so XPos and YPos always equal
        ''' Bounds.X and Bounds.Y.
        ''' </summary>
        Public XPos As Double
        Public YPos As Double
        ''' <summary>
        ''' Combines the DevMode position with the Screen's width and height; for example, a
        ''' 1920x1080 screen at DevMode position (1920, 0) gives Rectangle(1920, 0, 1920, 1080).
        ''' </summary>
        Public Bounds As Rectangle

        Public Sub New(mPnPid As String, mSerialNumber As String, mModel As String, mMonitorID As String, mResolution As Size, mDeviceName As String, mXPos As Double, mYPos As Double, mBounds As Rectangle)
            PnPID = mPnPid
            SerialNumber = mSerialNumber
            Model = mModel
            MonitorID = mMonitorID
            Resolution = mResolution
            DeviceName = mDeviceName
            XPos = mXPos
            YPos = mYPos
            Bounds = mBounds
        End Sub
    End Class

    ''' <summary>
    ''' Walks HKLM\SYSTEM\CurrentControlSet\Enum\DISPLAY two levels deep, first the monitor key and
    ''' then the instance key. It adds one MonitorInfo for each instance that has both a Control and
    ''' a Device Parameters subkey. The nth accepted instance is paired with Screen.AllScreens(n),
    ''' because the list count at the moment of adding is used as the screen index, so the result
    ''' assumes that registry order matches screen order. If the DISPLAY key cannot be opened, one
    ''' placeholder entry per screen is returned instead.
    ''' </summary>
    Public Shared Function GetMonitorDetails() As List(Of MonitorInfo)
        'This will hold all the information about each monitor we find.
        Dim _MonitorDetailList As New List(Of MonitorInfo)

        'Access the key.
        Dim displayClass As RegistryKey
        ' OpenSubKey returns Nothing when the key is absent, which the check below relies on.
        displayClass = Registry.LocalMachine.OpenSubKey("SYSTEM\CurrentControlSet\Enum\DISPLAY")

        If IsNothing(displayClass) = False Then ' if the OpenSubKey() function didn't fail
            For Each displayChildKeyName In displayClass.GetSubKeyNames()
                Dim displayChildKey As RegistryKey = displayClass.OpenSubKey(displayChildKeyName)
                If displayChildKey IsNot Nothing Then
                    For Each monitorSerialKeyname In displayChildKey.GetSubKeyNames()
                        Dim monitorSerialKey As RegistryKey = displayChildKey.OpenSubKey(monitorSerialKeyname)

                        If monitorSerialKey IsNot Nothing Then
                            Dim monitorSerialKeyNames As String() = monitorSerialKey.GetSubKeyNames()

                            ' Instances without a Control subkey are skipped entirely and use up
                            ' no screen index.
                            If monitorSerialKeyNames.Contains("Control") Then
                                If monitorSerialKeyNames.Contains("Device Parameters") Then
                                    Dim monitorSubKey As RegistryKey = monitorSerialKey.OpenSubKey("Device Parameters")
                                    Dim serialNumber As String = ""
                                    Dim model As String = ""
                                    ' Header of an EDID display descriptor: three zero bytes and
                                    ' then a tag. In the EDID standard, tag FF marks the serial
                                    ' number text and FC, on the next line, marks the product
                                    ' name.
                                    Dim matchTextSerialNumber As String = ChrW(0) & ChrW(0) & ChrW(0) & ChrW(&HFF)
                                    Dim matchTextModel As String = ChrW(0) & ChrW(0) & ChrW(0) & ChrW(&HFC)
                                    Dim valueNames As String() = monitorSubKey.GetValueNames()

                                    Dim EDID As Byte() = Nothing

                                    ' Takes the first value name ending in "EDID" and stops; if
                                    ' that value is not a byte array, TryCast leaves EDID as
                                    ' Nothing and no descriptors are read.
                                    For Each valueName In valueNames
                                        If valueName = "EDID" Or valueName.EndsWith("EDID") Then
                                            EDID = TryCast(monitorSubKey.GetValue(valueName), Byte())
                                            Exit For
                                        End If
                                    Next
                                    ' Only the EDID array read above is used from here on, so the
                                    ' subkey can be closed before parsing.
                                    monitorSubKey.Close()

                                    If EDID IsNot Nothing Then
                                        ' Slices the four 18-byte descriptor blocks at offsets 54,
                                        ' 72, 90 and 108 and decodes each one to text; the last
                                        ' block ends at byte 126, so a shorter EDID makes
                                        ' GetString throw.
                                        Dim edidParts = New String() {Encoding.Default.GetString(EDID, &H36, 18), Encoding.Default.GetString(EDID, &H48, 18), Encoding.Default.GetString(EDID, &H5A, 18), Encoding.Default.GetString(EDID, &H6C, 18)}
                                        For Each edidPart In edidParts
                                            If edidPart.Contains(matchTextSerialNumber) Then
                                                ' Substring(4) drops the three zero bytes and the
                                                ' tag, then removing nulls and trimming strips the
                                                ' remaining padding; if several blocks match, the
                                                ' last one wins.
                                                serialNumber = edidPart.Substring(4).Replace(ControlChars.NullChar, "").Trim()
                                            End If
                                            If edidPart.Contains(matchTextModel) Then
                                                model = edidPart.Substring(4).Replace(ControlChars.NullChar, "").Trim()
                                            End If
                                        Next
                                    End If
                                    ' The concatenation includes the four-character marker string,
                                    ' so this test passes for every instance that reaches it, even
                                    ' when serial and model stayed empty.
                                    If Not String.IsNullOrEmpty(monitorSerialKeyname & matchTextSerialNumber & model & displayChildKeyName) Then
                                        Dim DisplayMon As New DisplayMonitor
                                        ' The screen index is the current list count, so the first
                                        ' accepted instance uses screen 0, the second uses screen
                                        ' 1, and so on; an instance beyond the last screen throws
                                        ' IndexOutOfRangeException here.
                                        Dim DispMonDevMode As DevMode = DisplayMon.GetDevMode(Screen.AllScreens(_MonitorDetailList.Count).DeviceName)

                                        ' Resolution and the Bounds size come from the Screen,
                                        ' while the position comes from the DevMode, so Bounds
                                        ' mixes the two sources.
                                        _MonitorDetailList.Add(New MonitorInfo(monitorSerialKeyname, serialNumber, model, displayChildKeyName, Screen.AllScreens(_MonitorDetailList.Count).Bounds.Size _
                                                                                    , Screen.AllScreens(_MonitorDetailList.Count).DeviceName, DispMonDevMode.dmPositionX, DispMonDevMode.dmPositionY _
                                                                                    , New Rectangle(DispMonDevMode.dmPositionX, DispMonDevMode.dmPositionY _
                                                                                                    , Screen.AllScreens(_MonitorDetailList.Count).Bounds.Width, Screen.AllScreens(_MonitorDetailList.Count).Bounds.Height)))
                                    End If
                                End If
                            End If
                            ' Closed after the instance is handled, whether or not it qualified.
                            monitorSerialKey.Close()
                        End If
                    Next
                    displayChildKey.Close()
                End If
            Next
            displayClass.Close()
        Else
            ' if the OpenSubKey() function failed, fill in dummy monitors
            For i As Integer = 0 To Screen.AllScreens.Count() - 1
                Dim DisplayMon As New DisplayMonitor
                ' The list count equals i here, so screen i is paired with entry i and each screen
                ' is used once, in order.
                Dim DispMonDevMode As DevMode = DisplayMon.GetDevMode(Screen.AllScreens(_MonitorDetailList.Count).DeviceName)

                ' Placeholder entries carry "N/a" in all four identity fields but real screen
                ' geometry.
                _MonitorDetailList.Add(New MonitorInfo("N/a", "N/a", "N/a", "N/a", Screen.AllScreens(_MonitorDetailList.Count).Bounds.Size _
                                                            , Screen.AllScreens(_MonitorDetailList.Count).DeviceName, DispMonDevMode.dmPositionX, DispMonDevMode.dmPositionY _
                                                            , New Rectangle(DispMonDevMode.dmPositionX, DispMonDevMode.dmPositionY _
                                                                            , Screen.AllScreens(_MonitorDetailList.Count).Bounds.Width, Screen.AllScreens(_MonitorDetailList.Count).Bounds.Height)))
            Next i
        End If

        ' The list is empty when the DISPLAY key exists but no instance has both required subkeys.
        Return _MonitorDetailList
    End Function

End Class


Public Class GetSpecialColors
    ''' <summary>
    ''' Reads a value such as "0 120 215" from HKCU\Control Panel\Colors and builds
    ''' Color.FromArgb(0, 120, 215) from the first three space-separated numbers, ignoring any extra
    ''' parts. Any failure falls into the Catch and returns White. That includes a missing key or
    ''' value, fewer than three parts, or a number outside 0 to 255.
    ''' </summary>
    Public Shared Function getColor(ByVal name As String) As Color
        ' Opened read-only; if it is Nothing, the next line raises an exception that the Catch
        ' turns into White.
        Dim Key As RegistryKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Control Panel\Colors", False)
        Try
            Dim returnValue() As String = Split(Key.GetValue(name), " ")
            Return Color.FromArgb(returnValue(0), returnValue(1), returnValue(2))
        Catch ex As Exception
            Return Color.White
        Finally
            ' Guarded because the key is Nothing when the subkey is missing.
            If Key IsNot Nothing Then Key.Close()
        End Try
    End Function
End Class


Public Class VirtualMachineDetector
    ''' <summary>
    ''' Runs SELECT * FROM Win32_BIOS through WMI and tests whether the SerialNumber text contains
    ''' "VMware", case-sensitively. Each row overwrites the result, so only the last row counts, and
    ''' a query that returns no rows gives the initial True. A row whose SerialNumber is Nothing
    ''' makes ToString throw, and that exception is not caught here.
    ''' </summary>
    Public Shared Function detectVirtualMachine() As Boolean
        Dim VMware As Boolean = True
        Dim mySearcher As New ManagementObjectSearcher("root\CIMV2", "SELECT * FROM Win32_BIOS")
        Dim myObject As ManagementObject

        For Each myObject In mySearcher.Get()
            VMware = myObject.GetPropertyValue("SerialNumber").ToString().Contains("VMware")
        Next
        Return VMware
    End Function
End Class


''' <summary>
''' Panel that always shows the system hand cursor and paints with double buffering.
''' </summary>
Public Class panelHandCursorFixed
    Inherits Panel

    ''' <summary>
    ''' WM_SETCURSOR, which Windows sends when the cursor is over the window and its shape must be
    ''' set.
    ''' </summary>
    Private WM_SETCURSOR As Integer = &H20
    ''' <summary>
    ''' IDC_HAND, the predefined system hand cursor ID, passed to LoadCursor with a zero instance
    ''' handle.
    ''' </summary>
    Private IDC_HAND As Integer = 32649

    Declare Function LoadCursor Lib "user32.dll" Alias "LoadCursorA" (ByVal hInstance As Integer, ByVal lpCursorName As Integer) As Integer
    Declare Function SetCursor Lib "user32.dll" Alias "SetCursor" (ByVal hCursor As Integer) As Integer

    ''' <summary>
    ''' Answering WM_SETCURSOR here without calling the base stops the default handling from
    ''' resetting the cursor, so the hand shows over the panel whatever its Cursor property says.
    ''' All other messages go to the base as usual.
    ''' </summary>
    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        If m.Msg = WM_SETCURSOR Then
            SetCursor(LoadCursor(0, Me.IDC_HAND))
            ' Nothing converts to a zero result.
            m.Result = Nothing
        Else
            MyBase.WndProc(m)
        End If
    End Sub

    Public Sub New()
        ' Double buffering with all painting done in WM_PAINT reduces flicker when the panel is
        ' redrawn.
        Me.SetStyle(ControlStyles.OptimizedDoubleBuffer _
                    Or ControlStyles.AllPaintingInWmPaint _
                    Or ControlStyles.UserPaint, True)
    End Sub
End Class


''' <summary>
''' Component whose construction, through either constructor, installs tsrRenderer as the
''' application-wide ToolStripManager renderer.
''' </summary>
Public Class tsrManager : Inherits Component

#Region "Construction and Private"

    ''' <summary>
    ''' Chains to the parameterless constructor first, so the renderer is installed before the
    ''' component joins the container that later disposes it.
    ''' </summary>
    Public Sub New(ByVal container As System.ComponentModel.IContainer)
        Me.New()
        If (container IsNot Nothing) Then
            container.Add(Me)
        End If
    End Sub

    Public Sub New()
        MyBase.New()
        Me.InitializeComponent()
        ' Replaces ToolStripManager.Renderer for the whole application, which affects every
        ' ToolStrip whose RenderMode is ManagerRenderMode; each new tsrManager installs another
        ' fresh renderer.
        UpdateManager()
    End Sub

    ''' <summary>
    ''' Disposes only the private components container; the installed renderer stays in place after
    ''' disposal.
    ''' </summary>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        components = New System.ComponentModel.Container()
    End Sub

    Private Sub UpdateManager()
        ToolStripManager.Renderer = New tsrRenderer
    End Sub

#End Region
End Class


''' <summary>
''' Professional renderer that draws with tsrColorTable.
''' </summary>
Public Class tsrRenderer : Inherits ToolStripProfessionalRenderer

    ''' <summary>
    ''' Hands a new tsrColorTable to the professional renderer, which takes its colours from that
    ''' table.
    ''' </summary>
    Public Sub New()
        MyBase.New(New tsrColorTable)
    End Sub
End Class


''' <summary>
''' Every override reads a shared Friend field, so changing a field elsewhere in the assembly
''' changes the colours for every instance and renderer that reads them afterwards. All gradients
''' except the content panel's use equal begin and end colours. For example, button hover draws
''' white to white, which gives a flat fill instead of a gradient.
''' </summary>
Public Class tsrColorTable : Inherits ProfessionalColorTable

    ''' <summary>
    ''' Follows the system Control colour as read when the class is first used.
    ''' </summary>
    Friend Shared _contextMenuBack As Color = SystemColors.Control
    Friend Shared _buttonPressedBegin As Color = Color.FromArgb(255, 255, 255)
    Friend Shared _buttonPressedEnd As Color = Color.FromArgb(255, 255, 255)
    Friend Shared _buttonPressedMiddle As Color = Color.FromArgb(255, 255, 255)
    Friend Shared _buttonSelectedBegin As Color = Color.FromArgb(255, 255, 255)
    Friend Shared _buttonSelectedEnd As Color = Color.FromArgb(255, 255, 255)
    Friend Shared _buttonSelectedMiddle As Color = Color.FromArgb(255, 255, 255)
    Friend Shared _menuItemSelectedBegin As Color = Color.FromArgb(255, 255, 255)
    Friend Shared _menuItemSelectedEnd As Color = Color.FromArgb(255, 255, 255)
    Friend Shared _checkBack As Color = Color.Transparent
    Friend Shared _gripDark As Color = Color.FromArgb(160, 160, 160)
    Friend Shared _gripLight As Color = Color.FromArgb(255, 255, 255)
    Friend Shared _imageMarginBegin As Color = Color.Transparent
    Friend Shared _imageMarginEnd As Color = Color.Transparent
    Friend Shared _menuBorder As Color = Color.FromArgb(160, 160, 160)
    Friend Shared _overflowBegin As Color = Color.FromArgb(255, 255, 255)
    Friend Shared _overflowEnd As Color = Color.FromArgb(255, 255, 255)
    Friend Shared _overflowMiddle As Color = Color.FromArgb(255, 255, 255)
    Friend Shared _menuToolBack As Color = SystemColors.Control
    Friend Shared _separatorDark As Color = Color.FromArgb(160, 160, 160)
    Friend Shared _separatorLight As Color = Color.Transparent
    Friend Shared _statusStripLight As Color = Color.FromArgb(255, 255, 255)
    Friend Shared _statusStripDark As Color = Color.FromArgb(255, 255, 255)
    Friend Shared _toolStripBorder As Color = Color.FromArgb(160, 160, 160)
    Friend Shared _toolStripContentEnd As Color = Color.FromArgb(255, 255, 255)
    Friend Shared _toolStripBegin As Color = Color.FromArgb(255, 255, 255)
    Friend Shared _toolStripEnd As Color = Color.FromArgb(255, 255, 255)
    Friend Shared _toolStripMiddle As Color = Color.FromArgb(255, 255, 255)
    ''' <summary>
    ''' The only border colour that is neither grey nor white; it outlines a selected button.
    ''' </summary>
    Friend Shared _buttonBorder As Color = Color.FromArgb(229, 195, 101)

#Region "Overrides"

    Public Overrides ReadOnly Property ButtonPressedGradientBegin() As System.Drawing.Color
        Get
            Return _buttonPressedBegin
        End Get
    End Property

    Public Overrides ReadOnly Property ButtonPressedGradientEnd() As System.Drawing.Color
        Get
            Return _buttonPressedEnd
        End Get
    End Property

    Public Overrides ReadOnly Property ButtonPressedGradientMiddle() As System.Drawing.Color
        Get
            Return _buttonPressedMiddle
        End Get
    End Property

    Public Overrides ReadOnly Property ButtonSelectedGradientBegin() As System.Drawing.Color
        Get
            Return _buttonSelectedBegin
        End Get
    End Property

    Public Overrides ReadOnly Property ButtonSelectedGradientEnd() As System.Drawing.Color
        Get
            Return _buttonSelectedEnd
        End Get
    End Property

    Public Overrides ReadOnly Property ButtonSelectedGradientMiddle() As System.Drawing.Color
        Get
            Return _buttonSelectedMiddle
        End Get
    End Property

    Public Overrides ReadOnly Property ButtonSelectedHighlightBorder() As System.Drawing.Color
        Get
            Return _buttonBorder
        End Get
    End Property

    Public Overrides ReadOnly Property CheckBackground() As System.Drawing.Color
        Get
            Return _checkBack
        End Get
    End Property

    Public Overrides ReadOnly Property GripDark() As System.Drawing.Color
        Get
            Return _gripDark
        End Get
    End Property

    Public Overrides ReadOnly Property GripLight() As System.Drawing.Color
        Get
            Return _gripLight
        End Get
    End Property

    Public Overrides ReadOnly Property ImageMarginGradientBegin() As System.Drawing.Color
        Get
            Return _imageMarginBegin
        End Get
    End Property

    Public Overrides ReadOnly Property ImageMarginGradientEnd() As System.Drawing.Color
        Get
            Return _imageMarginEnd
        End Get
    End Property

    Public Overrides ReadOnly Property MenuBorder() As System.Drawing.Color
        Get
            Return _menuBorder
        End Get
    End Property

    ''' <summary>
    ''' Pressed menu items reuse the tool strip gradient fields, so changing _toolStripBegin,
    ''' _toolStripEnd or _toolStripMiddle changes both looks at once.
    ''' </summary>
    Public Overrides ReadOnly Property MenuItemPressedGradientBegin() As System.Drawing.Color
        Get
            Return _toolStripBegin
        End Get
    End Property

    Public Overrides ReadOnly Property MenuItemPressedGradientEnd() As System.Drawing.Color
        Get
            Return _toolStripEnd
        End Get
    End Property

    Public Overrides ReadOnly Property MenuItemPressedGradientMiddle() As System.Drawing.Color
        Get
            Return _toolStripMiddle
        End Get
    End Property

    Public Overrides ReadOnly Property MenuItemSelectedGradientBegin() As System.Drawing.Color
        Get
            Return _menuItemSelectedBegin
        End Get
    End Property

    Public Overrides ReadOnly Property MenuItemSelectedGradientEnd() As System.Drawing.Color
        Get
            Return _menuItemSelectedEnd
        End Get
    End Property

    ''' <summary>
    ''' The menu strip, rafting container and tool strip panel gradients all return _menuToolBack at
    ''' both ends, giving them a flat Control-coloured background.
    ''' </summary>
    Public Overrides ReadOnly Property MenuStripGradientBegin() As System.Drawing.Color
        Get
            Return _menuToolBack
        End Get
    End Property

    Public Overrides ReadOnly Property MenuStripGradientEnd() As System.Drawing.Color
        Get
            Return _menuToolBack
        End Get
    End Property

    Public Overrides ReadOnly Property OverflowButtonGradientBegin() As System.Drawing.Color
        Get
            Return _overflowBegin
        End Get
    End Property

    Public Overrides ReadOnly Property OverflowButtonGradientEnd() As System.Drawing.Color
        Get
            Return _overflowEnd
        End Get
    End Property

    Public Overrides ReadOnly Property OverflowButtonGradientMiddle() As System.Drawing.Color
        Get
            Return _overflowMiddle
        End Get
    End Property

    Public Overrides ReadOnly Property RaftingContainerGradientBegin() As System.Drawing.Color
        Get
            Return _menuToolBack
        End Get
    End Property

    Public Overrides ReadOnly Property RaftingContainerGradientEnd() As System.Drawing.Color
        Get
            Return _menuToolBack
        End Get
    End Property

    Public Overrides ReadOnly Property SeparatorDark() As System.Drawing.Color
        Get
            Return _separatorDark
        End Get
    End Property

    Public Overrides ReadOnly Property SeparatorLight() As System.Drawing.Color
        Get
            Return _separatorLight
        End Get
    End Property

    Public Overrides ReadOnly Property StatusStripGradientBegin() As System.Drawing.Color
        Get
            Return _statusStripLight
        End Get
    End Property

    Public Overrides ReadOnly Property StatusStripGradientEnd() As System.Drawing.Color
        Get
            Return _statusStripDark
        End Get
    End Property

    Public Overrides ReadOnly Property ToolStripBorder() As System.Drawing.Color
        Get
            Return _toolStripBorder
        End Get
    End Property

    Public Overrides ReadOnly Property ToolStripContentPanelGradientBegin() As System.Drawing.Color
        Get
            ' Starts with _toolStripContentEnd, which is white, and ends with _menuToolBack,
            ' making this the one gradient here whose ends differ: white fading to the system
            ' Control colour.
            Return _toolStripContentEnd
        End Get
    End Property

    Public Overrides ReadOnly Property ToolStripContentPanelGradientEnd() As System.Drawing.Color
        Get
            Return _menuToolBack
        End Get
    End Property

    Public Overrides ReadOnly Property ToolStripDropDownBackground() As System.Drawing.Color
        Get
            Return _contextMenuBack
        End Get
    End Property

    Public Overrides ReadOnly Property ToolStripGradientBegin() As System.Drawing.Color
        Get
            Return _toolStripBegin
        End Get
    End Property

    Public Overrides ReadOnly Property ToolStripGradientEnd() As System.Drawing.Color
        Get
            Return _toolStripEnd
        End Get
    End Property

    Public Overrides ReadOnly Property ToolStripGradientMiddle() As System.Drawing.Color
        Get
            Return _toolStripMiddle
        End Get
    End Property

    Public Overrides ReadOnly Property ToolStripPanelGradientBegin() As System.Drawing.Color
        Get
            Return _menuToolBack
        End Get
    End Property

    Public Overrides ReadOnly Property ToolStripPanelGradientEnd() As System.Drawing.Color
        Get
            Return _menuToolBack
        End Get
    End Property

#End Region

End Class

''' <summary>
''' Sets Graphics.SmoothingMode to AntiAlias for the life of the object and restores the prior mode
''' on Dispose. If Dispose is never called, the Graphics keeps antialiasing on.
''' </summary>
Public Class UseAntiAlias
    Implements IDisposable

    Private _g As Graphics
    Private _old As SmoothingMode

    Sub New(ByVal g As Graphics)
        _g = g
        _old = _g.SmoothingMode
        _g.SmoothingMode = SmoothingMode.AntiAlias
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        _g.SmoothingMode = _old
    End Sub
End Class


''' <summary>
''' Same pattern for TextRenderingHint, switching to ClearTypeGridFit for text drawn inside the
''' Using block and restoring the prior hint on Dispose.
''' </summary>
Public Class UseClearTypeGridFit
    Implements IDisposable

    Private _g As Graphics
    Private _old As TextRenderingHint

    Sub New(ByVal g As Graphics)
        _g = g
        _old = _g.TextRenderingHint
        _g.TextRenderingHint = TextRenderingHint.ClearTypeGridFit
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        _g.TextRenderingHint = _old
    End Sub
End Class

''' <summary>
''' Narrows the clip to the intersection of the current clip and the given path or region, then
''' restores the earlier clip on Dispose.
''' </summary>
Public Class UseClipping
    Implements IDisposable

    Private _g As Graphics
    Private _old As Region

    Sub New(ByVal g As Graphics, ByVal path As GraphicsPath)
        _g = g
        _old = g.Clip
        ' Intersecting a clone leaves _old as the clip from before the call, ready for Dispose to
        ' put back; when the earlier clip is unbounded, the result is just the path.
        Dim reg As Region = _old.Clone
        reg.Intersect(path)
        _g.Clip = reg
    End Sub

    Sub New(ByVal g As Graphics, ByVal region As Region)
        _g = g
        _old = g.Clip
        Dim reg As Region = _old.Clone
        reg.Intersect(region)
        _g.Clip = reg
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Restoring also undoes any clip changes made to the Graphics inside the block after
        ' construction.
        _g.Clip = _old
    End Sub
End Class
