Partial Class CErrorTrendArea
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents C1Chart1 As C1.Win.C1Chart.C1Chart
    Friend WithEvents ContextMenu1 As System.Windows.Forms.ContextMenu
    Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem2 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem3 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem4 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem5 As System.Windows.Forms.MenuItem

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.C1Chart1 = New C1.Win.C1Chart.C1Chart
        Me.ContextMenu1 = New System.Windows.Forms.ContextMenu
        Me.MenuItem1 = New System.Windows.Forms.MenuItem
        Me.MenuItem2 = New System.Windows.Forms.MenuItem
        Me.MenuItem3 = New System.Windows.Forms.MenuItem
        Me.MenuItem4 = New System.Windows.Forms.MenuItem
        Me.MenuItem5 = New System.Windows.Forms.MenuItem
        CType(Me.C1Chart1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'C1Chart1
        '
        Me.C1Chart1.BackColor = System.Drawing.Color.White
        Me.C1Chart1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.C1Chart1.Interaction.Enabled = True
        Me.C1Chart1.Interaction.RotateData = "AxesXY;None;None"
        Me.C1Chart1.Interaction.ScaleData = "AxisY;None;None"
        Me.C1Chart1.Interaction.TranslationData = "AxisY;None;Left"
        Me.C1Chart1.Interaction.ZoomData = "AxesXY;None;Right"
        Me.C1Chart1.Location = New System.Drawing.Point(0, 0)
        Me.C1Chart1.Name = "C1Chart1"
        Me.C1Chart1.PropBag = "<?xml version=""1.0""?><Chart2DPropBag Version=""1.0.20063.16228""><StyleCollection>" & _
            "<NamedStyle Name=""PlotArea"" ParentName=""Area"" StyleData=""Border=None,Transparent,1;"" />" & _
            "<NamedStyle Name=""Legend"" ParentName=""Legend.default"" />" & _
            "<NamedStyle Name=""Footer"" ParentName=""Control"" StyleData=""Border=None,Transparent,1;"" />" & _
            "<NamedStyle Name=""Area"" ParentName=""Area.default"" StyleData=""Border=None,ControlDark,1;BackColor=White;Opaque=True;Wrap=True;AlignVert=Center;Font=Microsoft Sans Serif, 8.25pt;"" />" & _
            "<NamedStyle Name=""Control"" ParentName=""Control.default"" StyleData=""Border=Solid,ControlDark,1;BackColor=White;"" />" & _
            "<NamedStyle Name=""LabelStyleDefault.default"" ParentName=""Control"" StyleData=""Border=None,Transparent,1;BackColor=Transparent;"" />" & _
            "<NamedStyle Name=""AxisY2"" ParentName=""Area"" StyleData=""Rotation=Rotate0;AlignHorz=Center;AlignVert=Top;"" />" & _
            "<NamedStyle Name=""AxisX"" ParentName=""Area"" StyleData=""ForeColor=Black;AlignHorz=Near;Rotation=Rotate270;Font=Verdana, 8pt;AlignVert=Bottom;"" />" & _
            "<NamedStyle Name=""LabelStyleDefault"" ParentName=""LabelStyleDefault.default"" />" & _
            "<NamedStyle Name=""Legend.default"" ParentName=""Control"" StyleData=""Border=None,Transparent,1;Wrap=False;AlignVert=Top;"" />" & _
            "<NamedStyle Name=""AxisY"" ParentName=""Area"" StyleData=""Rotation=Rotate0;ForeColor=Black;AlignHorz=Center;Font=Microsoft Sans Serif, 8.25pt;AlignVert=Bottom;"" />" & _
            "<NamedStyle Name=""Header"" ParentName=""Control"" StyleData=""Border=None,Transparent,1;"" />" & _
            "<NamedStyle Name=""Control.default"" ParentName="""" StyleData=""ForeColor=ControlText;Border=None,Transparent,1;BackColor=Control;"" />" & _
            "<NamedStyle Name=""Area.default"" ParentName=""Control"" StyleData=""Border=None,Transparent,1;AlignVert=Top;"" />" & _
            "</StyleCollection><ChartGroupsCollection>" & _
            "<ChartGroup Name=""Group1"" Stacked=""True"" ChartType=""Bar"" Bar=""ClusterWidth=25"" Use3D=""False"" ShowOutline=""False""><DataSerializer DefaultSet=""True"" /></ChartGroup>" & _
            "<ChartGroup Name=""Group2"" Visible=""False""><DataSerializer /></ChartGroup></ChartGroupsCollection>" & _
            "<Header Compass=""North"" Visible=""False""><Text>Header text</Text></Header>" & _
            "<Footer Compass=""South"" Visible=""False""><Text>Footer text</Text></Footer>" & _
            "<Legend Compass=""East"" Visible=""False"" />" & _
            "<ChartArea Inverted=""True""><Margin Top=""0"" Left=""0"" Bottom=""0"" Right=""0"" /></ChartArea>" & _
            "<Axes><Axis Max=""3"" Min=""-1"" Reversed=""True"" UnitMajor=""1"" UnitMinor=""1"" AutoMajor=""False"" AutoMinor=""False"" AutoMax=""False"" AutoMin=""False"" TickMinor=""None"" AnnoMethod=""ValueLabels"" _onTop=""-1"" Compass=""West"" _Origin=""-0.5"" _AutoOrigin=""False"">" & _
            "<SB Buttons=""ScrollButtons"" Min=""-1"" Max=""3"" Visible=""True"" /><GridMajor Spacing=""1"" /></Axis>" & _
            "<Axis Max=""4.75"" Min=""-0.5"" AnnoFormat=""NumericManual"" UnitMajor=""1"" UnitMinor=""0.5"" AutoMajor=""True"" AutoMinor=""True"" AutoMax=""False"" AutoMin=""False"" TickMinor=""None"" AnnoMethod=""ValueLabels"" _onTop=""-1"" Compass=""South"">" & _
            "<SB Appearance=""Flat"" Scale=""0.5"" Step=""0.001"" Min=""-0.5"" Max=""10"" Visible=""True"" /><Text>Data Block</Text><GridMajor Spacing=""1"" /><GridMinor Spacing=""0.5"" />" & _
            "<ValueLabels><ValueLabel Appearance=""CustomMarker"" MarkerSize=""10"" GridLine=""True"" Text=""dummdi"" Value=""1"" /><ValueLabel MarkerSize=""0"" Text=""tammm"" /><ValueLabel MarkerSize=""0"" Text=""plimplam"" Value=""2"" /></ValueLabels></Axis>" & _
            "<Axis Max=""0"" Min=""0"" UnitMajor=""0"" UnitMinor=""0"" AutoMajor=""True"" AutoMinor=""True"" AutoMax=""True"" AutoMin=""True"" Compass=""North"" /></Axes></Chart2DPropBag>"
        Me.C1Chart1.Size = New System.Drawing.Size(424, 240)
        Me.C1Chart1.TabIndex = 1
        '
        'ContextMenu1
        '
        Me.ContextMenu1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem1, Me.MenuItem2, Me.MenuItem3, Me.MenuItem4, Me.MenuItem5})
        '
        'MenuItem1
        '
        Me.MenuItem1.Index = 0
        Me.MenuItem1.Text = "1:1"
        '
        'MenuItem2
        '
        Me.MenuItem2.Index = 1
        Me.MenuItem2.Text = "1:2"
        '
        'MenuItem3
        '
        Me.MenuItem3.Index = 2
        Me.MenuItem3.Text = "1:5"
        '
        'MenuItem4
        '
        Me.MenuItem4.Index = 3
        Me.MenuItem4.Text = "1:10"
        '
        'MenuItem5
        '
        Me.MenuItem5.DefaultItem = True
        Me.MenuItem5.Enabled = False
        Me.MenuItem5.Index = 4
        Me.MenuItem5.Text = "default"
        Me.MenuItem5.Visible = False
        '
        'CErrorTrendArea
        '
        Me.BackColor = System.Drawing.Color.White
        Me.Controls.Add(Me.C1Chart1)
        Me.Name = "CErrorTrendArea"
        Me.Size = New System.Drawing.Size(424, 240)
        CType(Me.C1Chart1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
End Class
