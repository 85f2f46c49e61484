Option Strict On
Option Explicit On

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CTimeSignal
#Region " Windows Form Designer generated code "

    'UserControl1 overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
        If m_TrendContainer IsNot Nothing Then
            m_TrendContainer.OnControlClosed(MY_NAME)
            m_TrendContainer = Nothing
        End If
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents C1Chart1 As C1.Win.C1Chart.C1Chart
    Friend WithEvents Marker1 As System.Windows.Forms.PictureBox
    Friend WithEvents Marker2 As System.Windows.Forms.PictureBox
    Friend WithEvents CTrendControl1 As CTrendControl
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.C1Chart1 = New C1.Win.C1Chart.C1Chart
        Me.Marker1 = New System.Windows.Forms.PictureBox
        Me.Marker2 = New System.Windows.Forms.PictureBox
        CType(Me.C1Chart1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'C1Chart1
        '
        Me.C1Chart1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.C1Chart1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.C1Chart1.Interaction.Enabled = True
        Me.C1Chart1.Interaction.RotateData = "AxesAll;None;None"
        Me.C1Chart1.Interaction.ScaleData = "AxesAll;Control;Right"
        Me.C1Chart1.Interaction.TranslationData = "AxesAll;None;Left"
        Me.C1Chart1.Interaction.ZoomData = "AxesAll;None;Right"
        Me.C1Chart1.Location = New System.Drawing.Point(0, 0)
        Me.C1Chart1.Name = "C1Chart1"
        Me.C1Chart1.PropBag = "<?xml version=""1.0""?><Chart2DPropBag Version=""1.0.20063.16228""><StyleCollection>" & _
            "<NamedStyle Name=""PlotArea"" ParentName=""Area"" StyleData=""GradientStyle=None;Border=None,Transparent,1;BackColor2=;BackColor=White;Opaque=True;HatchStyle=None;"" />" & _
            "<NamedStyle Name=""Legend"" ParentName=""Legend.default"" StyleData=""AlignHorz=Center;AlignVert=Top;"" />" & _
            "<NamedStyle Name=""Footer"" ParentName=""Control"" StyleData=""Border=None,Transparent,1;"" />" & _
            "<NamedStyle Name=""Area"" ParentName=""Area.default"" StyleData=""Border=Solid,ControlDark,1;BackColor=White;Rounding=10 10 10 10;"" />" & _
            "<NamedStyle Name=""Control"" ParentName=""Control.default"" StyleData=""Border=Solid,ControlDark,1;BackColor=White;Font=Microsoft Sans Serif, 8.25pt;"" />" & _
            "<NamedStyle Name=""LabelStyleDefault.default"" ParentName=""Control"" StyleData=""Border=None,Transparent,1;BackColor=Transparent;"" />" & _
            "<NamedStyle Name=""AxisY"" ParentName=""Area"" StyleData=""ForeColor=ControlDarkDark;AlignHorz=Near;Rotation=Rotate270;Font=Microsoft Sans Serif, 8.25pt;AlignVert=Center;"" />" & _
            "<NamedStyle Name=""AxisX"" ParentName=""Area"" StyleData=""ForeColor=ControlDarkDark;AlignHorz=Center;Rotation=Rotate0;Font=Microsoft Sans Serif, 8.25pt;AlignVert=Bottom;"" />" & _
            "<NamedStyle Name=""LabelStyleDefault"" ParentName=""LabelStyleDefault.default"" />" & _
            "<NamedStyle Name=""Legend.default"" ParentName=""Control"" StyleData=""Border=None,Transparent,1;Wrap=False;AlignVert=Top;"" />" & _
            "<NamedStyle Name=""Header"" ParentName=""Control"" StyleData=""Border=None,Transparent,1;"" />" & _
            "<NamedStyle Name=""Control.default"" ParentName="""" StyleData=""ForeColor=ControlText;Border=None,Transparent,1;BackColor=Control;"" />" & _
            "<NamedStyle Name=""AxisY2"" ParentName=""Area"" StyleData=""ForeColor=ControlText;AlignHorz=Far;Rotation=Rotate90;Font=Microsoft Sans Serif, 8.25pt;AlignVert=Center;"" />" & _
            "<NamedStyle Name=""Area.default"" ParentName=""Control"" StyleData=""Border=None,Transparent,1;AlignVert=Top;"" />" & _
            "</StyleCollection><ChartGroupsCollection>" & _
            "<ChartGroup Name=""Group1"" Stacked=""True"" ChartType=""Bar"" Use3D=""False"" ShowOutline=""False""><DataSerializer DefaultSet=""True""><DataSeriesCollection><DataSeriesSerializer>" & _
            "<LineStyle Color=""Tomato"" /><SymbolStyle Color=""LightBlue"" OutlineColor=""DarkBlue"" Shape=""Dot"" /><SeriesLabel>Corrected Spectrum</SeriesLabel><DataTypes>Single;Single;Double;Double;Double</DataTypes>" & _
            "</DataSeriesSerializer></DataSeriesCollection></DataSerializer></ChartGroup>" & _
            "<ChartGroup Name=""Group2"" Use3D=""False""><DataSerializer><DataSeriesCollection><DataSeriesSerializer>" & _
            "<LineStyle Color=""Violet"" /><SymbolStyle Color=""Cornsilk"" Shape=""Tri"" /><SeriesLabel>series 0</SeriesLabel><DataTypes>Double;Double;Double;Double;Double</DataTypes>" & _
            "</DataSeriesSerializer></DataSeriesCollection></DataSerializer></ChartGroup>" & _
            "</ChartGroupsCollection><Header Compass=""North"" Visible=""False"" /><Footer Compass=""South"" Visible=""False""><Text>texte</Text></Footer>" & _
            "<Legend Compass=""East"" Visible=""False"" /><ChartArea Depth=""20"" Rotation=""45"" Elevation=""45"" /><Axes>" & _
            "<Axis Max=""511"" Min=""0"" UnitMajor=""100"" UnitMinor=""10"" AutoMajor=""False"" AutoMinor=""False"" AutoMax=""False"" AutoMin=""False"" _onTop=""-1"" Compass=""South"" _Origin=""0"" _AutoOrigin=""False"">" & _
            "<GridMajor Visible=""True"" Spacing=""100"" /><GridMinor Visible=""True"" Spacing=""10"" /></Axis>" & _
            "<Axis Max=""65535"" Min=""0"" UnitMajor=""10000"" UnitMinor=""5000"" AutoMajor=""False"" AutoMinor=""False"" AutoMax=""False"" AutoMin=""False"" _onTop=""-1"" Compass=""West"" _Origin=""1"" _AutoOrigin=""False"">" & _
            "<GridMajor Visible=""True"" Spacing=""10000"" AutoSpace=""False"" /><GridMinor Visible=""True"" Spacing=""1000"" AutoSpace=""False"" /></Axis>" & _
            "<Axis Max=""65535"" Min=""0"" UnitMajor=""10000"" UnitMinor=""5000"" AutoMajor=""False"" AutoMinor=""False"" AutoMax=""False"" AutoMin=""False"" _onTop=""-1"" Compass=""East"">" & _
            "<GridMajor Spacing=""10000"" /><GridMinor Spacing=""500"" AutoSpace=""False"" /></Axis></Axes></Chart2DPropBag>"
        Me.C1Chart1.Size = New System.Drawing.Size(744, 400)
        Me.C1Chart1.TabIndex = 0
        '
        'Marker1
        '
        Me.Marker1.Location = New System.Drawing.Point(752, 40)
        Me.Marker1.Name = "Marker1"
        Me.Marker1.Size = New System.Drawing.Size(10, 5)
        Me.Marker1.TabIndex = 1
        Me.Marker1.TabStop = False
        Me.Marker1.Visible = False
        '
        'Marker2
        '
        Me.Marker2.Location = New System.Drawing.Point(752, 64)
        Me.Marker2.Name = "Marker2"
        Me.Marker2.Size = New System.Drawing.Size(10, 5)
        Me.Marker2.TabIndex = 2
        Me.Marker2.TabStop = False
        Me.Marker2.Visible = False
        '
        'CTimeSignal
        '
        Me.BackColor = System.Drawing.Color.White
        Me.Controls.Add(Me.Marker2)
        Me.Controls.Add(Me.Marker1)
        Me.Controls.Add(Me.C1Chart1)
        Me.Name = "CTimeSignal"
        Me.Size = New System.Drawing.Size(776, 400)
        CType(Me.C1Chart1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub


#End Region

End Class
