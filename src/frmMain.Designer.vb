<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMain
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.tsrManager1 = New WallSlideshow.tsrManager(Me.components)
        Me.tsMain = New System.Windows.Forms.ToolStrip()
        Me.btnAdd = New System.Windows.Forms.ToolStripButton()
        Me.btnRemove = New System.Windows.Forms.ToolStripButton()
        Me.btnNext = New System.Windows.Forms.ToolStripButton()
        Me.btnStart = New System.Windows.Forms.ToolStripButton()
        Me.cboInterval = New System.Windows.Forms.ToolStripComboBox()
        Me.cboResolution = New System.Windows.Forms.ToolStripComboBox()
        Me.ssMain = New System.Windows.Forms.StatusStrip()
        Me.lblStatus = New System.Windows.Forms.ToolStripStatusLabel()
        Me.lblMessage = New System.Windows.Forms.ToolStripStatusLabel()
        Me.pnlMonitors = New WallSlideshow.panelHandCursorFixed()
        Me.lvPictures = New WallSlideshow.UnBuggyListView()
        Me.tmrSlideshow = New System.Windows.Forms.Timer(Me.components)
        Me.ofdPictures = New System.Windows.Forms.OpenFileDialog()
        Me.tsMain.SuspendLayout()
        Me.ssMain.SuspendLayout()
        Me.SuspendLayout()
        '
        'tsMain
        '
        Me.tsMain.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btnAdd, Me.btnRemove, Me.btnNext, Me.btnStart, Me.cboInterval, Me.cboResolution})
        Me.tsMain.Location = New System.Drawing.Point(0, 0)
        Me.tsMain.Name = "tsMain"
        Me.tsMain.Size = New System.Drawing.Size(584, 25)
        Me.tsMain.TabIndex = 0
        '
        'btnAdd
        '
        Me.btnAdd.Name = "btnAdd"
        Me.btnAdd.Text = "Add"
        '
        'btnRemove
        '
        Me.btnRemove.Name = "btnRemove"
        Me.btnRemove.Text = "Remove"
        '
        'btnNext
        '
        Me.btnNext.Name = "btnNext"
        Me.btnNext.Text = "Next"
        '
        'btnStart
        '
        Me.btnStart.Name = "btnStart"
        Me.btnStart.Text = "Start"
        '
        'cboInterval
        '
        Me.cboInterval.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboInterval.Items.AddRange(New Object() {"1", "5", "15", "30", "60"})
        Me.cboInterval.Name = "cboInterval"
        Me.cboInterval.Size = New System.Drawing.Size(50, 25)
        Me.cboInterval.ToolTipText = "Minutes between pictures"
        '
        'cboResolution
        '
        Me.cboResolution.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboResolution.Name = "cboResolution"
        Me.cboResolution.Size = New System.Drawing.Size(110, 25)
        Me.cboResolution.ToolTipText = "Resolution of the selected monitor"
        '
        'ssMain
        '
        Me.ssMain.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.lblStatus, Me.lblMessage})
        Me.ssMain.Location = New System.Drawing.Point(0, 439)
        Me.ssMain.Name = "ssMain"
        Me.ssMain.Size = New System.Drawing.Size(584, 22)
        Me.ssMain.TabIndex = 1
        '
        'lblStatus
        '
        Me.lblStatus.Name = "lblStatus"
        '
        'lblMessage
        '
        Me.lblMessage.Name = "lblMessage"
        '
        'pnlMonitors
        '
        Me.pnlMonitors.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlMonitors.Location = New System.Drawing.Point(0, 25)
        Me.pnlMonitors.Name = "pnlMonitors"
        Me.pnlMonitors.Size = New System.Drawing.Size(584, 200)
        Me.pnlMonitors.TabIndex = 2
        '
        'lvPictures
        '
        Me.lvPictures.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lvPictures.Location = New System.Drawing.Point(0, 225)
        Me.lvPictures.Name = "lvPictures"
        Me.lvPictures.Size = New System.Drawing.Size(584, 214)
        Me.lvPictures.TabIndex = 3
        Me.lvPictures.View = System.Windows.Forms.View.List
        '
        'ofdPictures
        '
        Me.ofdPictures.Filter = "Pictures|*.bmp;*.gif;*.jpg;*.jpeg;*.png"
        Me.ofdPictures.Multiselect = True
        '
        'frmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(584, 461)
        Me.Controls.Add(Me.lvPictures)
        Me.Controls.Add(Me.pnlMonitors)
        Me.Controls.Add(Me.ssMain)
        Me.Controls.Add(Me.tsMain)
        Me.Name = "frmMain"
        Me.Text = "WallSlideshow"
        Me.tsMain.ResumeLayout(False)
        Me.tsMain.PerformLayout()
        Me.ssMain.ResumeLayout(False)
        Me.ssMain.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents tsrManager1 As WallSlideshow.tsrManager
    Friend WithEvents tsMain As System.Windows.Forms.ToolStrip
    Friend WithEvents btnAdd As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnRemove As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnNext As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnStart As System.Windows.Forms.ToolStripButton
    Friend WithEvents cboInterval As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents cboResolution As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents ssMain As System.Windows.Forms.StatusStrip
    Friend WithEvents lblStatus As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents lblMessage As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents pnlMonitors As WallSlideshow.panelHandCursorFixed
    Friend WithEvents lvPictures As WallSlideshow.UnBuggyListView
    Friend WithEvents tmrSlideshow As System.Windows.Forms.Timer
    Friend WithEvents ofdPictures As System.Windows.Forms.OpenFileDialog

End Class
