Partial Class CEmptySpectrum
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents lbl_NoEmptySpectrum As System.Windows.Forms.Label
    Friend WithEvents C1Chart1 As C1.Win.C1Chart.C1Chart
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.lbl_NoEmptySpectrum = New System.Windows.Forms.Label
        Me.C1Chart1 = New C1.Win.C1Chart.C1Chart
        CType(Me.C1Chart1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lbl_NoEmptySpectrum
        '
        Me.lbl_NoEmptySpectrum.BackColor = System.Drawing.Color.White
        Me.lbl_NoEmptySpectrum.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbl_NoEmptySpectrum.Location = New System.Drawing.Point(72, 96)
        Me.lbl_NoEmptySpectrum.Name = "lbl_NoEmptySpectrum"
        Me.lbl_NoEmptySpectrum.Size = New System.Drawing.Size(208, 23)
        Me.lbl_NoEmptySpectrum.TabIndex = 1
        Me.lbl_NoEmptySpectrum.Text = "No valid empty spectrum available"
        Me.lbl_NoEmptySpectrum.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.lbl_NoEmptySpectrum.Visible = False
        '
        'C1Chart1
        '
        Me.C1Chart1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.C1Chart1.BackColor = System.Drawing.Color.White
        Me.C1Chart1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.C1Chart1.Interaction.Enabled = True
        Me.C1Chart1.Interaction.RotateData = "AxesAll;None;None"
        Me.C1Chart1.Interaction.ScaleData = "AxesAll;Control;Right"
        Me.C1Chart1.Interaction.TranslationData = "AxesAll;None;Left"
        Me.C1Chart1.Interaction.ZoomData = "AxesAll;None;Right"
        Me.C1Chart1.Location = New System.Drawing.Point(8, 8)
        Me.C1Chart1.Name = "C1Chart1"
        Me.C1Chart1.PropBag = "<?xml version=""1.0""?><Chart2DPropBag Version=""1.0.20063.16228""><StyleCollection>" & _
            "<NamedStyle Name=""Area.default"" ParentName=""Control"" StyleData=""Border=None,Transparent,1;AlignVert=Top;"" />" & _
            "<NamedStyle Name=""Control"" ParentName=""Control.default"" StyleData=""Border=Solid,ControlDark,1;BackColor=White;Font=Microsoft Sans Serif, 8.25pt;"" />" & _
            "<NamedStyle Name=""AxisY2"" ParentName=""Area"" StyleData=""ForeColor=ControlText;AlignHorz=Far;Rotation=Rotate90;Font=Microsoft Sans Serif, 8.25pt;AlignVert=Center;"" />" & _
            "<NamedStyle Name=""Footer"" ParentName=""Control"" StyleData=""Border=None,Transparent,1;"" />" & _
            "<NamedStyle Name=""Header"" ParentName=""Control"" StyleData=""Border=None,Transparent,1;"" />" & _
            "<NamedStyle Name=""Legend"" ParentName=""Legend.default"" StyleData=""AlignHorz=Center;AlignVert=Top;"" />" & _
            "<NamedStyle Name=""Area"" ParentName=""Area.default"" StyleData=""Border=Solid,ControlDark,1;BackColor=White;Rounding=10 10 10 10;"" />" & _
            "<NamedStyle Name=""LabelStyleDefault"" ParentName=""LabelStyleDefault.default"" />" & _
            "<NamedStyle Name=""LabelStyleDefault.default"" ParentName=""Control"" StyleData=""Border=None,Transparent,1;BackColor=Transparent;"" />" & _
            "<NamedStyle Name=""PlotArea"" ParentName=""Area"" StyleData=""GradientStyle=None;Border=None,Transparent,1;BackColor2=;BackColor=White;Opaque=True;HatchStyle=None;"" />" & _
            "<NamedStyle Name=""Control.default"" ParentName="""" StyleData=""ForeColor=ControlText;Border=None,Transparent,1;BackColor=Control;"" />" & _
            "<NamedStyle Name=""Legend.default"" ParentName=""Control"" StyleData=""Border=None,Transparent,1;Wrap=False;AlignVert=Top;"" />" & _
            "<NamedStyle Name=""AxisY"" ParentName=""Area"" StyleData=""Font=Microsoft Sans Serif, 8.25pt;AlignVert=Center;Rotation=Rotate270;ForeColor=ControlDarkDark;AlignHorz=Near;"" />" & _
            "<NamedStyle Name=""AxisX"" ParentName=""Area"" StyleData=""Font=Microsoft Sans Serif, 8.25pt;AlignVert=Bottom;Rotation=Rotate0;ForeColor=ControlDarkDark;AlignHorz=Center;"" />" & _
            "</StyleCollection><ChartGroupsCollection>" & _
            "<ChartGroup Name=""Group1"" Stacked=""True"" ChartType=""Bar"" Use3D=""False""><DataSerializer DefaultSet=""True""><DataSeriesCollection>" & _
            "<DataSeriesSerializer><LineStyle Color=""Khaki"" /><SymbolStyle Color=""LightPink"" OutlineColor=""DeepPink"" Shape=""Dot"" /><SeriesLabel>Power Spectrum</SeriesLabel><DataTypes>Single;Single;Double;Double;Double</DataTypes></DataSeriesSerializer>" & _
            "<DataSeriesSerializer><LineStyle Color=""Tomato"" /><SymbolStyle Color=""LightBlue"" OutlineColor=""DarkBlue"" Shape=""Dot"" /><SeriesLabel>Corrected Spectrum</SeriesLabel><DataTypes>Single;Single;Double;Double;Double</DataTypes></DataSeriesSerializer>" & _
            "<DataSeriesSerializer><LineStyle Color=""LightGreen"" /><SymbolStyle Color=""LightGreen"" OutlineColor=""DarkGreen"" Shape=""Dot"" /><SeriesLabel>Threshold</SeriesLabel><DataTypes>Single;Single;Double;Double;Double</DataTypes></DataSeriesSerializer>" & _
            "</DataSeriesCollection></DataSerializer></ChartGroup>" & _
            "<ChartGroup Name=""Group2"" ChartType=""Bar"" Use3D=""False""><DataSerializer><DataSeriesCollection>" & _
            "<DataSeriesSerializer><LineStyle Color=""DarkOrchid"" /><SymbolStyle Color=""DarkGoldenrod"" Shape=""HorizontalLine"" /><SeriesLabel>Plausible Win. Start</SeriesLabel><DataTypes>Double;Double;Double;Double;Double</DataTypes></DataSeriesSerializer>" & _
            "<DataSeriesSerializer><LineStyle Color=""DarkRed"" /><SymbolStyle Color=""DarkGray"" Shape=""Cross"" /><SeriesLabel>Plausible Win. End</SeriesLabel><DataTypes>Double;Double;Double;Double;Double</DataTypes></DataSeriesSerializer>" & _
            "<DataSeriesSerializer><LineStyle Color=""DarkSalmon"" /><SymbolStyle Color=""DarkGreen"" Shape=""DiagCross"" /><SeriesLabel>Block. Distance</SeriesLabel><DataTypes>Double;Double;Double;Double;Double</DataTypes></DataSeriesSerializer>" & _
            "<DataSeriesSerializer><LineStyle Color=""DarkSeaGreen"" /><SymbolStyle Color=""DarkKhaki"" Shape=""Circle"" /><SeriesLabel>Tank Height</SeriesLabel><DataTypes>Double;Double;Double;Double;Double</DataTypes></DataSeriesSerializer>" & _
            "</DataSeriesCollection></DataSerializer></ChartGroup></ChartGroupsCollection>" & _
            "<Header Compass=""North"" Visible=""False"" /><Footer Compass=""South"" Visible=""False"" /><Legend Compass=""East"" Visible=""False"" /><ChartArea Depth=""20"" Rotation=""45"" Elevation=""45"" />" & _
            "<Axes><Axis Max=""511"" Min=""0"" UnitMajor=""100"" UnitMinor=""10"" AutoMajor=""False"" AutoMinor=""False"" AutoMax=""False"" AutoMin=""False"" _onTop=""-1"" Compass=""South"" _Origin=""0"" _AutoOrigin=""False""><GridMajor Visible=""True"" Spacing=""100"" /><GridMinor Spacing=""10"" /></Axis>" & _
            "<Axis Max=""1"" Min=""0"" UnitMajor=""10000"" UnitMinor=""5000"" AutoMajor=""False"" AutoMinor=""False"" AutoMax=""True"" AutoMin=""False"" _onTop=""-1"" Compass=""West"" _Origin=""1"" _AutoOrigin=""False""><GridMajor Visible=""True"" Spacing=""10000"" /><GridMinor Spacing=""500"" AutoSpace=""False"" /></Axis>" & _
            "<Axis Max=""1"" Min=""0"" UnitMajor=""10000"" UnitMinor=""5000"" AutoMajor=""False"" AutoMinor=""False"" AutoMax=""True"" AutoMin=""False"" _onTop=""-1"" Compass=""East"" Visible=""False""><GridMajor Spacing=""1000"" AutoSpace=""False"" /><GridMinor Spacing=""500"" AutoSpace=""False"" /></Axis></Axes></Chart2DPropBag>"
        Me.C1Chart1.Size = New System.Drawing.Size(272, 232)
        Me.C1Chart1.TabIndex = 2
        '
        'CEmptySpectrum
        '
        Me.AutoScroll = True
        Me.AutoScrollMinSize = New System.Drawing.Size(293, 245)
        Me.Controls.Add(Me.C1Chart1)
        Me.Controls.Add(Me.lbl_NoEmptySpectrum)
        Me.Name = "CEmptySpectrum"
        Me.Size = New System.Drawing.Size(293, 245)
        CType(Me.C1Chart1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
