Partial Class CTankOverview
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)

        If Not m_TrendContainer Is Nothing Then
            m_TrendContainer.OnControlClosed(MY_NAME)
            m_TrendContainer = Nothing
        End If
    End Sub
    Friend WithEvents C1Chart1 As C1.Win.C1Chart.C1Chart

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    Friend WithEvents TankDiagram1 As PrFunc_ha45d001.ExternalControls.TankDiagram

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.C1Chart1 = New C1.Win.C1Chart.C1Chart
        Me.TankDiagram1 = New PrFunc_ha45d001.ExternalControls.TankDiagram
        CType(Me.C1Chart1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'C1Chart1
        '
        Me.C1Chart1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top _
                    Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.C1Chart1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.C1Chart1.Interaction.Enabled = True
        Me.C1Chart1.Interaction.RotateData = "AxesAll;None;None"
        Me.C1Chart1.Interaction.ScaleData = "AxesAll;Control;Right"
        Me.C1Chart1.Interaction.TranslationData = "AxesAll;None;Left"
        Me.C1Chart1.Interaction.ZoomData = "AxesAll;None;Right"
        Me.C1Chart1.Location = New System.Drawing.Point(216, 0)
        Me.C1Chart1.Name = "C1Chart1"
        Me.C1Chart1.PropBag = "<?xml version=""1.0""?><Chart2DPropBag Version=""1.0.20063.16228""><StyleCollection><NamedStyle Name=""Area.default"" ParentName=""Control"" StyleData=""Border=None,Transparent,1;AlignVert=Top;"" /><NamedStyle Name=""Control"" ParentName=""Control.default"" StyleData=""Border=Solid,ControlDark,1;BackColor=White;Font=Microsoft Sans Serif, 8.25pt;"" /><NamedStyle Name=""AxisY2"" ParentName=""Area"" StyleData=""ForeColor=ControlText;AlignHorz=Center;Rotation=Rotate0;Font=Microsoft Sans Serif, 8.25pt;AlignVert=Top;"" /><NamedStyle Name=""Footer"" ParentName=""Control"" StyleData=""Border=None,Transparent,1;"" /><NamedStyle Name=""Header"" ParentName=""Control"" StyleData=""Border=None,Transparent,1;"" /><NamedStyle Name=""Legend"" ParentName=""Legend.default"" StyleData=""AlignHorz=Center;AlignVert=Top;"" /><NamedStyle Name=""Area"" ParentName=""Area.default"" StyleData=""ForeColor=Transparent;Border=Solid,ControlDark,1;BackColor=White;Rounding=10 10 10 10;"" /><NamedStyle Name=""LabelStyleDefault"" ParentName=""LabelStyleDefault.default"" /><NamedStyle Name=""LabelStyleDefault.default"" ParentName=""Control"" StyleData=""Border=None,Transparent,1;BackColor=Transparent;"" /><NamedStyle Name=""PlotArea"" ParentName=""Area"" StyleData=""GradientStyle=None;Border=None,Transparent,1;BackColor2=;BackColor=White;Opaque=True;HatchStyle=None;"" /><NamedStyle Name=""Control.default"" ParentName="""" StyleData=""ForeColor=ControlText;Border=None,Transparent,1;BackColor=Control;"" /><NamedStyle Name=""Legend.default"" ParentName=""Control"" StyleData=""Border=None,Transparent,1;Wrap=False;AlignVert=Top;"" /><NamedStyle Name=""AxisY"" ParentName=""Area"" StyleData=""Font=Microsoft Sans Serif, 8.25pt;AlignVert=Bottom;AlignHorz=Center;ForeColor=ControlDarkDark;Rotation=Rotate0;"" /><NamedStyle Name=""AxisX"" ParentName=""Area"" StyleData=""ForeColor=ControlDarkDark;AlignHorz=Near;Rotation=Rotate270;Font=Microsoft Sans Serif, 8.25pt;AlignVert=Center;"" /></StyleCollection><ChartGroupsCollection><ChartGroup Name=""Group1"" Stacked=""True"" ChartType=""Bar"" Use3D=""False""><DataSerializer DefaultSet=""True""><DataSeriesCollection><DataSeriesSerializer><LineStyle Color=""Tomato"" /><SymbolStyle Color=""LightBlue"" OutlineColor=""DarkBlue"" Shape=""Dot"" /><SeriesLabel>Corrected Spectrum</SeriesLabel><DataTypes>Single;Single;Double;Double;Double</DataTypes></DataSeriesSerializer></DataSeriesCollection></DataSerializer></ChartGroup><ChartGroup Name=""Group2"" ChartType=""Area"" Use3D=""False""><DataSerializer><DataSeriesCollection><DataSeriesSerializer><LineStyle Color=""PapayaWhip"" /><SymbolStyle Color=""DarkGoldenrod"" Shape=""HorizontalLine"" /><SeriesLabel>Plausible Win. Start</SeriesLabel><DataTypes>Double;Double;Double;Double;Double</DataTypes><FillStyle GradientStyle=""Vertical"" /></DataSeriesSerializer><DataSeriesSerializer><LineStyle Color=""LightCoral"" /><SymbolStyle Color=""DarkGray"" Shape=""Cross"" /><SeriesLabel>TBF Win. Start</SeriesLabel><DataTypes>Double;Double;Double;Double;Double</DataTypes></DataSeriesSerializer><DataSeriesSerializer><LineStyle Color=""LightGray"" /><SymbolStyle Color=""DarkGreen"" Shape=""DiagCross"" /><SeriesLabel>Block. Distance</SeriesLabel><DataTypes>Double;Double;Double;Double;Double</DataTypes><FillStyle GradientStyle=""Vertical"" /></DataSeriesSerializer><DataSeriesSerializer><LineStyle Color=""DarkSeaGreen"" /><SymbolStyle Color=""DarkKhaki"" Shape=""Circle"" /><SeriesLabel>Tank Height</SeriesLabel><DataTypes>Double;Double;Double;Double;Double</DataTypes></DataSeriesSerializer></DataSeriesCollection></DataSerializer></ChartGroup></ChartGroupsCollection><Header Compass=""North"" Visible=""False"" /><Footer Compass=""South"" Visible=""False"" /><Legend Compass=""East"" Visible=""False"" /><ChartArea Inverted=""True"" Depth=""20"" Rotation=""45"" Elevation=""45"" /><Axes><Axis Max=""511"" Min=""0"" Reversed=""True"" UnitMajor=""100"" UnitMinor=""10"" AutoMajor=""False"" AutoMinor=""False"" AutoMax=""False"" AutoMin=""False"" _onTop=""-1"" Compass=""West"" Visible=""False"" _Origin=""0"" _AutoOrigin=""False""><GridMajor Visible=""True"" Spacing=""100"" /><GridMinor Spacing=""10"" /></Axis><Axis Max=""1"" Min=""0"" UnitMajor=""10000"" UnitMinor=""5000"" AutoMajor=""False"" AutoMinor=""False"" AutoMax=""True"" AutoMin=""False"" _onTop=""-1"" Compass=""South"" _Origin=""1"" _AutoOrigin=""False""><GridMajor Visible=""True"" Spacing=""10000"" /><GridMinor Spacing=""500"" AutoSpace=""False"" /></Axis><Axis Max=""1"" Min=""0"" UnitMajor=""10000"" UnitMinor=""5000"" AutoMajor=""False"" AutoMinor=""False"" AutoMax=""True"" AutoMin=""False"" _onTop=""-1"" Compass=""North"" Visible=""False""><GridMajor Spacing=""1000"" AutoSpace=""False"" /><GridMinor Spacing=""500"" AutoSpace=""False"" /></Axis></Axes></Chart2DPropBag>"
        Me.C1Chart1.Size = New System.Drawing.Size(552, 392)
        Me.C1Chart1.TabIndex = 0
        '
        'TankDiagram1
        '
        Me.TankDiagram1.ImagePath = ""
        Me.TankDiagram1.Location = New System.Drawing.Point(-8, 0)
        Me.TankDiagram1.Name = "TankDiagram1"
        Me.TankDiagram1.Size = New System.Drawing.Size(224, 392)
        Me.TankDiagram1.TabIndex = 1
        '
        'CTankOverview
        '
        Me.BackColor = System.Drawing.Color.White
        Me.Controls.Add(Me.TankDiagram1)
        Me.Controls.Add(Me.C1Chart1)
        Me.Name = "CTankOverview"
        Me.Size = New System.Drawing.Size(776, 400)
        CType(Me.C1Chart1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
End Class
