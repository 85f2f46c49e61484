Partial Class CMeasurementValues
    Inherits System.Windows.Forms.UserControl

	'UserControl überschreibt den Löschvorgang zum Bereinigen der Komponentenliste.
	Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
		If disposing Then
			If Not (components Is Nothing) Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(disposing)

        If Not m_TrendContainer Is Nothing Then
            m_TrendContainer.OnControlClosed(MY_NAME)
            m_TrendContainer = Nothing
        End If
    End Sub

#Region "Windows-Formular-Designer"

    Friend WithEvents C1Chart1 As C1.Win.C1Chart.C1Chart
    Private components As System.ComponentModel.IContainer
	'HINWEIS: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
	'Das Bearbeiten ist mit dem Windows Form-Designer möglich.
	'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.C1Chart1 = New C1.Win.C1Chart.C1Chart()
        CType(Me.C1Chart1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'C1Chart1
        '
        Me.C1Chart1.BackColor = System.Drawing.Color.White
        Me.C1Chart1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.C1Chart1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.C1Chart1.ForeColor = System.Drawing.Color.Black
        Me.C1Chart1.Location = New System.Drawing.Point(0, 0)
        Me.C1Chart1.Name = "C1Chart1"
        Me.C1Chart1.PropBag = "<?xml version=""1.0""?><Chart2DPropBag Version=""1.0.20063.16228""><StyleCollection><NamedStyle Name=""Style5"" ParentName=""LabelStyleDefault"" StyleData=""Font=Microsoft Sans Serif, 8.25pt, style=Bold;"" /><NamedStyle Name=""Style4"" ParentName=""LabelStyleDefault"" StyleData=""Font=Microsoft Sans Serif, 8.25pt, style=Bold;"" /><NamedStyle Name=""Style7"" ParentName=""LabelStyleDefault"" StyleData=""Font=Microsoft Sans Serif, 8.25pt, style=Bold;"" /><NamedStyle Name=""Area.default"" ParentName=""Control"" StyleData=""Border=None,Transparent,1;AlignVert=Top;"" /><NamedStyle Name=""Style3"" ParentName=""LabelStyleDefault"" StyleData=""Font=Microsoft Sans Serif, 8.25pt, style=Bold;"" /><NamedStyle Name=""Style2"" ParentName=""LabelStyleDefault"" StyleData=""Font=Microsoft Sans Serif, 8.25pt, style=Bold;"" /><NamedStyle Name=""Control"" ParentName=""Control.default"" StyleData=""Font=Microsoft Sans Serif, 8.25pt;AlignVert=Center;Opaque=True;Rotation=Rotate0;ForeColor=Black;Border=None,White,1;HatchStyle=None;Wrap=True;BackColor=White;"" /><NamedStyle Name=""AxisY2"" ParentName=""Area"" StyleData=""Rotation=Rotate0;AlignHorz=Center;AlignVert=Top;"" /><NamedStyle Name=""Footer"" ParentName=""Control"" StyleData=""Border=None,Transparent,1;"" /><NamedStyle Name=""Header"" ParentName=""Control"" StyleData=""Border=None,Transparent,1;"" /><NamedStyle Name=""Legend"" ParentName=""Legend.default"" /><NamedStyle Name=""Area"" ParentName=""Area.default"" StyleData=""Border=None,ControlDark,1;BackColor=White;Rounding=10 10 10 10;"" /><NamedStyle Name=""LabelStyleDefault"" ParentName=""LabelStyleDefault.default"" StyleData=""Opaque=True;"" /><NamedStyle Name=""LabelStyleDefault.default"" ParentName=""Control"" StyleData=""Border=None,Transparent,1;BackColor=Transparent;"" /><NamedStyle Name=""PlotArea"" ParentName=""Area"" StyleData=""GradientStyle=None;Border=None,ControlText,1;BackColor2=;BackColor=White;Opaque=True;HatchStyle=None;"" /><NamedStyle Name=""Control.default"" ParentName="""" StyleData=""ForeColor=ControlText;Border=None,Transparent,1;BackColor=Control;"" /><NamedStyle Name=""Legend.default"" ParentName=""Control"" StyleData=""Border=None,Transparent,1;Wrap=False;AlignVert=Top;"" /><NamedStyle Name=""AxisY"" ParentName=""Area"" StyleData=""ForeColor=ControlDarkDark;AlignHorz=Center;Rotation=Rotate0;Font=Microsoft Sans Serif, 8.25pt;AlignVert=Bottom;"" /><NamedStyle Name=""Style6"" ParentName=""LabelStyleDefault"" StyleData=""Font=Microsoft Sans Serif, 8.25pt, style=Bold;"" /><NamedStyle Name=""AxisX"" ParentName=""Area"" StyleData=""Rotation=Rotate270;ForeColor=ControlDarkDark;AlignHorz=Near;Font=Microsoft Sans Serif, 8.25pt, style=Bold;AlignVert=Center;"" /></StyleCollection><ChartGroupsCollection><ChartGroup Name=""Group1"" Stacked=""True"" ChartType=""Bar"" Use3D=""False""><DataSerializer DefaultSet=""True""><DataSeriesCollection><DataSeriesSerializer><LineStyle Color=""LightSkyBlue"" /><SymbolStyle Color=""LightPink"" OutlineColor=""DeepPink"" Shape=""Box"" /><SeriesLabel>series 0</SeriesLabel><X>1;2;3;4;5;6</X><Y>100;100;100;100;100;100</Y><DataTypes>Single;Single;Double;Double;Double</DataTypes></DataSeriesSerializer></DataSeriesCollection></DataSerializer></ChartGroup><ChartGroup Name=""Group2""><DataSerializer /></ChartGroup></ChartGroupsCollection><Header Compass=""North"" Visible=""False"" /><Footer Compass=""South"" Visible=""False"" /><Legend Compass=""East"" Visible=""False"" /><ChartArea Inverted=""True"" Depth=""20"" Rotation=""45"" Elevation=""45""><Margin Top=""0"" Left=""0"" Bottom=""0"" Right=""0"" /></ChartArea><Axes><Axis Max=""6.5"" Min=""0.5"" Reversed=""True"" UnitMajor=""1"" UnitMinor=""0.5"" AutoMajor=""True"" AutoMinor=""True"" AutoMax=""True"" AutoMin=""True"" AnnoMethod=""ValueLabels"" _onTop=""-1"" Compass=""West"" Visible=""False""><GridMajor Visible=""True"" Spacing=""1"" /><ValueLabels><ValueLabel Appearance=""TriangleMarker"" /></ValueLabels></Axis><Axis Max=""100"" Min=""0"" UnitMajor=""20"" UnitMinor=""10"" AutoMajor=""True"" AutoMinor=""True"" AutoMax=""False"" AutoMin=""False"" _onTop=""-1"" Compass=""South""><GridMajor Visible=""True"" Spacing=""20"" /></Axis><Axis Max=""0"" Min=""0"" UnitMajor=""0"" UnitMinor=""0"" AutoMajor=""True"" AutoMinor=""True"" AutoMax=""True"" AutoMin=""True"" Compass=""North"" /></Axes><LabelsCollection><Label AttachMethod=""DataIndexY"" Connected=""False"" Offset=""0"" Compass=""East"" StyleName=""Style2"" Name=""Label0"" Visible=""True""><AttachMethodData>GroupIndex=0,PointIndex=0,SeriesIndex=0,X=-1,Y=1</AttachMethodData><Text>Level</Text><TooltipText /></Label><Label AttachMethod=""DataIndexY"" Connected=""False"" Offset=""0"" Compass=""East"" StyleName=""Style3"" Name=""Label1"" Visible=""True""><AttachMethodData>GroupIndex=0,PointIndex=1,SeriesIndex=0,X=-1,Y=1</AttachMethodData><Text>Distance</Text><TooltipText /></Label><Label AttachMethod=""DataIndexY"" Connected=""False"" Offset=""0"" Compass=""East"" StyleName=""Style4"" Name=""Label2"" Visible=""True""><AttachMethodData>GroupIndex=0,PointIndex=2,SeriesIndex=0,X=-1,Y=1</AttachMethodData><Text>Level volume</Text><TooltipText /></Label><Label AttachMethod=""DataIndexY"" Connected=""False"" Offset=""0"" Compass=""East"" StyleName=""Style5"" Name=""Label3"" Visible=""True""><AttachMethodData>GroupIndex=0,PointIndex=3,SeriesIndex=0,X=-1,Y=1</AttachMethodData><Text>Ullage Volume</Text><TooltipText /></Label><Label AttachMethod=""DataIndexY"" Connected=""False"" Offset=""0"" Compass=""East"" StyleName=""Style6"" Name=""Label4"" Visible=""True""><AttachMethodData>GroupIndex=0,PointIndex=4,SeriesIndex=0,X=-1,Y=1</AttachMethodData><Text>Reflection</Text><TooltipText /></Label><Label AttachMethod=""DataIndexY"" Connected=""False"" Offset=""0"" Compass=""East"" StyleName=""Style7"" Name=""Label5"" Visible=""True""><AttachMethodData>GroupIndex=0,PointIndex=5,SeriesIndex=0,X=-1,Y=1</AttachMethodData><Text>Current Output 1</Text><TooltipText /></Label></LabelsCollection></Chart2DPropBag>"
        Me.C1Chart1.Size = New System.Drawing.Size(293, 245)
        Me.C1Chart1.TabIndex = 0
        '
        'CMeasurementValues
        '
        Me.AutoScroll = True
        Me.AutoScrollMinSize = New System.Drawing.Size(293, 245)
        Me.Controls.Add(Me.C1Chart1)
        Me.Name = "CMeasurementValues"
        Me.Size = New System.Drawing.Size(293, 245)
        CType(Me.C1Chart1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
