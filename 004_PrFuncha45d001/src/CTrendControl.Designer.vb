<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CTrendControl
    Inherits System.Windows.Forms.UserControl

    'UserControl reemplaza a Dispose para limpiar la lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    Friend WithEvents C1Chart1 As C1.Win.C1Chart.C1Chart
    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.C1Chart1 = New C1.Win.C1Chart.C1Chart
        CType(Me.C1Chart1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'C1Chart1
        '
        Me.C1Chart1.BackColor = System.Drawing.Color.White
        Me.C1Chart1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.C1Chart1.Interaction.Enabled = True
        Me.C1Chart1.Interaction.RotateData = "AxesXY;Control;Right"
        Me.C1Chart1.Interaction.ScaleData = "AxesXY;Control;Left"
        Me.C1Chart1.Interaction.TranslationData = "AxesXY;None;Left"
        Me.C1Chart1.Interaction.ZoomData = "AxesXY;None;Right"
        Me.C1Chart1.Location = New System.Drawing.Point(0, 0)
        Me.C1Chart1.Name = "C1Chart1"
        Me.C1Chart1.PropBag = "<?xml version=""1.0""?><Chart2DPropBag Version=""1.0.20063.16228""><StyleCollectio" & _
            "n><NamedStyle Name=""PlotArea"" ParentName=""Area"" StyleData=""Border=None,ControlTe" & _
            "xt,1;"" /><NamedStyle Name=""Legend"" ParentName=""Legend.default"" /><NamedStyle Name=" & _
            """Footer"" ParentName=""Control"" StyleData=""Border=None,Transparent,1;"" /><NamedStyl" & _
            "e Name=""Area"" ParentName=""Area.default"" StyleData=""ForeColor=ControlText;Border=No" & _
            "ne,ControlDark,1;BackColor=White;Rounding=10 10 10 10;"" /><NamedStyle Name=""Contro" & _
            "l"" ParentName=""Control.default"" StyleData=""Border=None,ControlDark,1;BackColor=Whit" & _
            "e;"" /><NamedStyle Name=""LabelStyleDefault.default"" ParentName=""Control"" StyleData=" & _
            """Border=None,Transparent,1;BackColor=Transparent;"" /><NamedStyle Name=""AxisY"" Paren" & _
            "tName=""Area"" StyleData=""ForeColor=ControlDarkDark;AlignHorz=Near;Rotation=Rotate27" & _
            "0;AlignVert=Center;"" /><NamedStyle Name=""AxisX"" ParentName=""Area"" StyleData=""Fore" & _
            "Color=ControlDarkDark;AlignHorz=Center;Rotation=Rotate0;AlignVert=Bottom;"" /><Named" & _
            "Style Name=""LabelStyleDefault"" ParentName=""LabelStyleDefault.default"" /><NamedStyl" & _
            "e Name=""Legend.default"" ParentName=""Control"" StyleData=""Border=None,Transparent,1;" & _
            "Wrap=False;AlignVert=Top;"" /><NamedStyle Name=""Header"" ParentName=""Control"" StyleDa" & _
            "ta=""Border=None,Transparent,1;"" /><NamedStyle Name=""Control.default"" ParentName="""" S" & _
            "tyleData=""ForeColor=ControlText;Border=None,Transparent,1;BackColor=Control;"" /><Nam" & _
            "edStyle Name=""AxisY2"" ParentName=""Area"" StyleData=""Rotation=Rotate90;AlignHorz=Far;" & _
            "AlignVert=Center;"" /><NamedStyle Name=""Area.default"" ParentName=""Control"" StyleData" & _
            "=""Border=None,Transparent,1;AlignVert=Top;"" /></StyleCollection><ChartGroupsCollecti" & _
            "on><ChartGroup Name=""Group1"" Use3D=""False""><DataSerializer DefaultSet=""True""><Dat" & _
            "aSeriesCollection><DataSeriesSerializer><LineStyle Color=""LightPink"" /><SymbolStyle " & _
            "Color=""LightPink"" OutlineColor=""DeepPink"" Shape=""Box"" /><SeriesLabel>series 0</Serie" & _
            "sLabel><DataTypes>Single;Single;Double;Double;Double</DataTypes></DataSeriesSerial" & _
            "izer></DataSeriesCollection></DataSerializer></ChartGroup><ChartGroup Name=""Group2""" & _
            "><DataSerializer /></ChartGroup></ChartGroupsCollection><Header Compass=""North"" Vis" & _
            "ible=""False"" /><Footer Compass=""South"" Visible=""False"" /><Legend Compass=""East"" Vis" & _
            "ible=""False"" /><ChartArea><Margin Top=""0"" Left=""0"" Bottom=""0"" Right=""0"" /></Chart" & _
            "Area><Axes><Axis Max=""3"" Min=""0"" UnitMajor=""1"" UnitMinor=""0.5"" AutoMajor=""True"" Au" & _
            "toMinor=""True"" AutoMax=""False"" AutoMin=""False"" TickMinor=""None"" _onTop=""-1"" Compas" & _
            "s=""South""><SB Max=""3"" Visible=""True"" /><Text>Axis X</Text><GridMajor Visible=""True" & _
            """ Spacing=""1"" /></Axis><Axis Max=""5"" Min=""0"" UnitMajor=""1"" UnitMinor=""0.5"" AutoM" & _
            "ajor=""True"" AutoMinor=""True"" AutoMax=""False"" AutoMin=""False"" Compass=""West""><SB M" & _
            "ax=""5"" Visible=""True"" /><Text>Axis Y</Text><GridMajor Visible=""True"" Spacing=""1"" /" & _
            "></Axis><Axis Max=""0"" Min=""0"" UnitMajor=""0"" UnitMinor=""0"" AutoMajor=""True"" AutoMin" & _
            "or=""True"" AutoMax=""True"" AutoMin=""True"" Compass=""East"" /></Axes></Chart2DPropBag>"
        Me.C1Chart1.Size = New System.Drawing.Size(384, 264)
        Me.C1Chart1.TabIndex = 0
        Me.C1Chart1.ToolTip.Enabled = True
        '
        'CTrendControl
        '
        Me.Controls.Add(Me.C1Chart1)
        Me.Name = "CTrendControl"
        Me.Size = New System.Drawing.Size(384, 264)
        CType(Me.C1Chart1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
