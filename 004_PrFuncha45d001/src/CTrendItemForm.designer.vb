<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class CTrendItemForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents Splitter1 As System.Windows.Forms.Splitter
    Friend WithEvents pnl_Toolbar As System.Windows.Forms.Panel
    Friend WithEvents pnl_TrendControl As System.Windows.Forms.Panel
    Friend WithEvents ToolbarIcons As System.Windows.Forms.ImageList

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    Friend WithEvents pnl_ConfigControl As System.Windows.Forms.Panel
    Friend WithEvents cbx_LegendVisible As System.Windows.Forms.CheckBox

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(CTrendItemForm))
        Me.pnl_Toolbar = New System.Windows.Forms.Panel
        Me.cbx_LegendVisible = New System.Windows.Forms.CheckBox
        Me.ToolbarIcons = New System.Windows.Forms.ImageList(Me.components)
        Me.pnl_ConfigControl = New System.Windows.Forms.Panel
        Me.Splitter1 = New System.Windows.Forms.Splitter
        Me.pnl_TrendControl = New System.Windows.Forms.Panel
        Me.pnl_Toolbar.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnl_Toolbar
        '
        Me.pnl_Toolbar.BackColor = System.Drawing.SystemColors.Control
        Me.pnl_Toolbar.Controls.Add(Me.cbx_LegendVisible)
        Me.pnl_Toolbar.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnl_Toolbar.Location = New System.Drawing.Point(0, 0)
        Me.pnl_Toolbar.Name = "pnl_Toolbar"
        Me.pnl_Toolbar.Size = New System.Drawing.Size(448, 32)
        Me.pnl_Toolbar.TabIndex = 0
        '
        'cbx_LegendVisible
        '
        Me.cbx_LegendVisible.Appearance = System.Windows.Forms.Appearance.Button
        Me.cbx_LegendVisible.BackColor = System.Drawing.Color.White
        Me.cbx_LegendVisible.ImageAlign = System.Drawing.ContentAlignment.BottomRight
        Me.cbx_LegendVisible.ImageIndex = 3
        Me.cbx_LegendVisible.ImageList = Me.ToolbarIcons
        Me.cbx_LegendVisible.Location = New System.Drawing.Point(8, 4)
        Me.cbx_LegendVisible.Name = "cbx_LegendVisible"
        Me.cbx_LegendVisible.Size = New System.Drawing.Size(24, 24)
        Me.cbx_LegendVisible.TabIndex = 0
        '
        'ToolbarIcons
        '
        Me.ToolbarIcons.ImageSize = New System.Drawing.Size(16, 16)
        Me.ToolbarIcons.ImageStream = CType(resources.GetObject("ToolbarIcons.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ToolbarIcons.TransparentColor = System.Drawing.Color.Transparent
        '
        'pnl_ConfigControl
        '
        Me.pnl_ConfigControl.BackColor = System.Drawing.Color.White
        Me.pnl_ConfigControl.Dock = System.Windows.Forms.DockStyle.Right
        Me.pnl_ConfigControl.Location = New System.Drawing.Point(296, 32)
        Me.pnl_ConfigControl.Name = "pnl_ConfigControl"
        Me.pnl_ConfigControl.Size = New System.Drawing.Size(152, 245)
        Me.pnl_ConfigControl.TabIndex = 1
        '
        'Splitter1
        '
        Me.Splitter1.Dock = System.Windows.Forms.DockStyle.Right
        Me.Splitter1.Enabled = False
        Me.Splitter1.Location = New System.Drawing.Point(293, 32)
        Me.Splitter1.Name = "Splitter1"
        Me.Splitter1.Size = New System.Drawing.Size(3, 245)
        Me.Splitter1.TabIndex = 2
        Me.Splitter1.TabStop = False
        '
        'pnl_TrendControl
        '
        Me.pnl_TrendControl.BackColor = System.Drawing.Color.White
        Me.pnl_TrendControl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnl_TrendControl.Location = New System.Drawing.Point(0, 32)
        Me.pnl_TrendControl.Name = "pnl_TrendControl"
        Me.pnl_TrendControl.Size = New System.Drawing.Size(293, 245)
        Me.pnl_TrendControl.TabIndex = 3
        '
        'CTrendItemForm
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(448, 277)
        Me.Controls.Add(Me.pnl_TrendControl)
        Me.Controls.Add(Me.Splitter1)
        Me.Controls.Add(Me.pnl_ConfigControl)
        Me.Controls.Add(Me.pnl_Toolbar)
        Me.MinimumSize = New System.Drawing.Size(456, 304)
        Me.Name = "CTrendItemForm"
        Me.Text = "CTrendItemForm"
        Me.pnl_Toolbar.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
