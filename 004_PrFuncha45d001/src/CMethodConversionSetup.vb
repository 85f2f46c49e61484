' A wizard page that collects a length unit and a volume, mass or flow unit, gathers tank or flume
' dimensions, and builds a conversion table of up to 30 level/value rows that is shown in an
' editable grid and a chart and then written back into the function arguments. The integer
' m_ActualState picks which group of CParameter controls UpdateGUI shows. StateChanged moves
' between steps on the Next, Back and Cancel buttons and re-runs UpdateGUI each time. The
' constructor loads the stored table into m_InitialTable and m_ActualTable, and each edited
' parameter is written to FunctionArguments through ValueChangedByUser, which also converts stored
' values when a unit changes. The two Calculate routines overwrite m_ActualTable and the grid; the
' volume one first calls setValues, which fills the shared g_ geometry fields that
' performFullIntegral and its helpers read, so setValues must run before any integral is taken.
Partial Friend Class CMethodConversionSetup
    Inherits JALDETO.GUI.CJaldetoAuxGUIMethod

#Region "Internal Constants..."
    ''' <summary>
    ''' Wizard step numbers, used both as m_ActualState values and as indexes into
    ''' m_ActualStateInfo. STATE_CONVERSION_TABLE is the highest and sizes that array at six slots.
    ''' InitStatesInfo never adds parameters to STATE_INITIAL or STATE_LINEAR_FUNCTION, so their Prm
    ''' arrays stay Nothing and every loop over Prm has to check for that.
    ''' </summary>
    Private Const STATE_INITIAL As Integer = 0
    Private Const STATE_UNIT_SELECTION As Integer = 1
    Private Const STATE_VOLUME_FUNCTION As Integer = 2
    Private Const STATE_FLOW_FUNCTION As Integer = 3
    Private Const STATE_LINEAR_FUNCTION As Integer = 4
    Private Const STATE_CONVERSION_TABLE As Integer = 5

    Private Const NUMBER_OF_STEP As Integer = 5

    ''' <summary>
    ''' Grid column indexes. Column 0 holds the row number (the code addresses it with
    ''' PRM_LEN_UNIT_IDX), column 1 the level and column 2 the volume or flow. Table entry i is
    ''' always shown in grid row i + 1, which assumes a single fixed header row.
    ''' </summary>
    Private Const LEVEL_COLUMN_IDX As Integer = 1
    Private Const VOLUME_COLUMN_IDX As Integer = 2

    ''' <summary>
    ''' These slot numbers are used twice: as the first three positions of every argument array
    ''' passed to CUnitConversion.DoUnitConversion, and as positions in the STATE_CONVERSION_TABLE
    ''' parameter list, which holds the controls for arguments 0, 4 and 9 in that order.
    ''' </summary>
    Private Const PRM_LEN_UNIT_IDX As Integer = 0
    Private Const PRM_VOL_UNIT_IDX As Integer = 1
    Private Const PRM_FREE_UNIT_IDX As Integer = 2

    Private Const PRM_TABLE_SIZE_IDX As Integer = 2

    ''' <summary>
    ''' Pixel top used for the tank shape and flume type combo boxes and for the two shape arrow
    ''' buttons, so they all sit on one row above the parameter list.
    ''' </summary>
    Private Const TOP_FOR_CHOICE_PARAMETER As Integer = 50
    Private Const TOP_FOR_FLEX_GRID As Integer = 152
    Private Const BOTTOM_OFFSET_FOR_FLEX_GRID As Integer = 20

    ''' <summary>
    ''' Table values are kept in the function arguments as two blocks: X (level) at indexes 11 to 40
    ''' and Y at indexes 41 to 70, that is TABLE_HEADER_SIZE + i and TABLE_HEADER_SIZE +
    ''' MAX_TABLE_SIZE + i. CreateTable, UpdateUnits (which hard-codes 41), IsTableModified and the
    ''' finishing step of StateChanged all depend on this layout.
    ''' </summary>
    Private Const TABLE_HEADER_SIZE As Integer = 11
    Private Const MAX_TABLE_SIZE As Integer = 30

#End Region

#Region "Internal Data Types..."

    ''' <summary>
    ''' The numeric values line up with the header argument indexes the code reads elsewhere, for
    ''' example DisplayLengthFormat = 3 and DisplayVolumeFormat = 7 are the arguments read as
    ''' display formats, and TableSize = 8 is the argument read as the row count. UpdateUnits treats
    ''' LengthUnit as its level case and any other value as the volume case.
    ''' </summary>
    Private Enum eConversionTableHeader
        LengthUnit
        LengthUnitTable
        PreviousLengthUnit
        DisplayLengthFormat
        VolumeUnit
        VolumeUnitTable
        PreviousVolumeUnit
        DisplayVolumeFormat
        TableSize
        ConvUnitOnHMI
        ConvUnitHmiCode
    End Enum

    ''' <summary>
    ''' Chosen in StateChanged when leaving unit selection, from the selected volume unit code. It
    ''' decides which step Back returns to from the table step.
    ''' </summary>
    Private Enum eConversionType
        VolumeType
        FlowType
        LinearType
    End Enum


    ''' <summary>
    ''' The level/value table. CreateTable sizes both arrays 0..MAX_TABLE_SIZE, which is one spare
    ''' slot beyond the 30 usable rows. Only the first TableSize entries are meaningful, and NaN
    ''' marks a row inserted but not yet filled. IncreasingType records whether Y rises from row 0
    ''' to row 1; grid validation uses it to pick the allowed direction for volume edits.
    ''' </summary>
    Private Structure T_TABLE
        Public TableSize As Integer
        Public IncreasingType As Boolean
        Public X() As Double         'x=level
        Public Y() As Double         'y=Volume
    End Structure

    ''' <summary>
    ''' The CParameter controls that belong to one wizard step. AddParameterToStateInfo grows the
    ''' array one element at a time, and the element order fixes the Prm(n) index that UpdateGUI and
    ''' the calculations use.
    ''' </summary>
    Private Structure T_StateInfo
        Public Prm() As CParameter
    End Structure

    ''' <summary>
    ''' Tracks a grid row that was inserted and must be completed before the selection may leave it;
    ''' AfterRowColChange and ValidateEdit read it.
    ''' </summary>
    Private Structure T_INSERTED_ROW
        Public ActiveState As Boolean
        Public Row As Integer
        Public ActiveColumn As Integer
    End Structure

#End Region


#Region "Internal variables..."
    ''' <summary>
    ''' Field initializers run inside the constructor, so GetCurrentMethod here names the
    ''' constructor, and the caption becomes the class type name followed by the constructor's name.
    ''' It is used as the title of error message boxes.
    ''' </summary>
    Private m_Caption As String = System.Reflection.MethodInfo.GetCurrentMethod.ReflectedType.ToString & "." & System.Reflection.MethodInfo.GetCurrentMethod.Name
    Private m_Message As String
    ''' <summary>
    ''' m_InitialTable is the table as loaded from the arguments at construction, and m_ActualTable
    ''' is the copy the user edits or the calculations overwrite. UpdateUnits converts both whenever
    ''' a unit changes, so they stay in the same unit.
    ''' </summary>
    Private m_InitialTable As T_TABLE
    Private m_ActualTable As T_TABLE
    Private m_InsertedRow As T_INSERTED_ROW

    ''' <summary>
    ''' Declared with upper bound STATE_CONVERSION_TABLE, which gives six slots indexed 0 to 5, one
    ''' per wizard step.
    ''' </summary>
    Private m_ActualStateInfo(STATE_CONVERSION_TABLE) As T_StateInfo
    Private m_ActualState As Integer

    ''' <summary>
    ''' The parameter control that last reported a user change. UpdateGUI passes it False instead of
    ''' a_UseValueDB and gives it focus again afterwards. StateChanged clears it on every button
    ''' press.
    ''' </summary>
    Private m_SrcRaiseUpdate As CParameter

    ''' <summary>
    ''' Set when Next is pressed on the table step. While it is True, the initial page shows with
    ''' its Next, Back and Cancel buttons disabled. A failed device write clears it again.
    ''' </summary>
    Private m_DoNotExecuteSetupAnyMore As Boolean
    ''' <summary>
    ''' Raised by AddToSummaryInfo when any parameter added to the summary reports PrmModified, and
    ''' cleared by InitSummaryInfo.
    ''' </summary>
    Private m_ParameterFromSummaryChanged As Boolean

    ''' <summary>
    ''' Format strings from arguments 3 and 7, read again each time a function or table step is
    ''' shown. Every computed or edited value is passed through Functions.CUtils.GetFormattedValue
    ''' with these formats before it goes into the grid, so the grid holds rounded values.
    ''' </summary>
    Private m_DisplayLevelFormat As String
    Private m_DisplayVolumeFormat As String

    ''' <summary>
    ''' Column and axis titles. StateChanged switches m_VolumeText between the flow, level, mass and
    ''' volume dictionary entries according to the selected unit.
    ''' </summary>
    Private m_LevelText As String
    Private m_VolumeText As String

    Private m_ConversionType As eConversionType

    ''' <summary>
    ''' Degree-to-radian and radian-to-degree factors (pi/180 and 180/pi); setValues uses radian to
    ''' turn the tank tilt into radians.
    ''' </summary>
    Private Const radian As Double = 0.017453292519943295
    Private Const degree As Double = 57.29577951308232
    ''' <summary>
    ''' Bit flags for the mode argument of performIntegral: 1 takes the left end cap, 2 the cylinder
    ''' and 4 the right end cap, so mode 7 integrates the whole tank.
    ''' </summary>
    Private Const LEFTELLIPSE As Integer = 1
    Private Const CYLINDER As Integer = 2
    Private Const RIGHTELLIPSE As Integer = 4
    ''' <summary>
    ''' End cap shapes selected by an endCapMode value: ellipsoidal, conical or spherical. The shape
    ''' selection passes 0 for ellipsoidal heads and 2 for spherical ones.
    ''' </summary>
    Private Const ELLIPSEMODE As Integer = 0
    Private Const CONICMODE As Integer = 1
    Private Const SPHEREMODE As Integer = 2

    ''' <summary>
    ''' Geometry shared by the integration helpers and written only by setValues. g_R is the
    ''' cylinder radius, g_L the cylinder length, g_rL and g_rR the depths of the left and right
    ''' caps, and g_sa, g_ca and g_ta the sine, cosine and tangent of the tilt angle.
    ''' </summary>
    Private g_rL As Double
    Private g_rR As Double
    Private g_R As Double
    Private g_L As Double
    Private halfCylinder As Double
    Private angleDegrees As Double
    Private g_sa As Double
    Private g_ca As Double
    Private g_ta As Double
    ''' <summary>
    ''' Distances from the tank centre to its extreme on each side, from computeHalfHeight.
    ''' performFullIntegral subtracts leftTankHeight from the fill level so that a fill level of 0
    ''' means the bottom of the tank.
    ''' </summary>
    Private leftTankHeight As Double
    Private rightTankHeight As Double
    Private leftMajorSphereRadius As Double
    Private rightMajorSphereRadius As Double
    Private maxHeight As Double
    Private maxExtent As Double
    Private angleRadians As Double
    ''' <summary>
    ''' The cap modes that computeHalfHeight, endCapArea and tankVolumeForHeight read. The
    ''' integration path used by the volume table takes its cap modes as parameters instead.
    ''' </summary>
    Private leftEndCapMode As Integer
    Private rightEndCapMode As Integer
    ''' <summary>
    ''' Slice counts for the midpoint integration: 400 per end cap and 100 for a tilted cylinder. A
    ''' level cylinder uses a single slice because its cross-section does not change along the axis.
    ''' </summary>
    Private endCapIntegrationSteps As Integer = 400
    Private cylinderIntegrationSteps As Integer = 100
#End Region


#Region "Base class implementations..."
    ''' <summary>
    ''' Builds the page in a fixed order: the controls and layout, then the dictionary and
    ''' translated combo items, then both tables from a_args, then the parameter controls, and
    ''' finally a first UpdateGUI. SetLanguage runs before the parameter controls exist, and its own
    ''' Try ends it early at that point. UpdateGUI at the end has to come after InitStatesInfo,
    ''' because it indexes the Prm arrays of four steps.
    ''' </summary>
    Public Sub New(ByVal a_args() As IKS.DTM.PrivateFunctions.IFunctionArgument, ByVal a_env As IKS.DTM.PrivateFunctions.IAppEnvironment)
        MyBase.New(a_args, a_env)

        InitializeComponent()
        AutoScroll = True
        ' Below 650 x 470 pixels the page scrolls instead of clipping its controls.
        AutoScrollMinSize = New Size(650, 470)

        SepPanel.BackColor = JALDETO.GUI.CStyleGuideColors.COLOR_NAVIGATION

        ctlInfoPage.TextOnly = True

        With Me.fgTable
            ' The grid always has 30 data rows plus its fixed rows, whatever the table size.
            ' Column 0 is shaded and pre-numbered 1 to 30; UpdateFlexGrid later writes the same
            ' numbers again.
            .Rows.Count = MAX_TABLE_SIZE + .Rows.Fixed
            .Cols(PRM_LEN_UNIT_IDX).StyleDisplay.BackColor = Color.LightGray
            Dim index As Integer
            For index = 1 To MAX_TABLE_SIZE
                Me.fgTable.Item(index, PRM_LEN_UNIT_IDX) = index
            Next
        End With

        ' The export button, grid and chart are hidden here and shown only by UpdateGUI on the
        ' table step.
        Me.Export.Visible = False
        Me.fgTable.Visible = False
        Me.C1Chart1.Visible = False

        ' The dictionary has to be loaded before any GetEntry call below, or the combo items would
        ' not get their translated texts.
        Me.Translator.AddDictionaryFile("PrFunc_ha45d001")

        ' Both combo boxes sit at the same top-left spot. UpdateGUI shows at most one of them:
        ' shapes on the volume step, flume types on the flow step.
        Me.FlumeType.Visible = False
        Me.FlumeType.Items.Clear()
        Me.FlumeType.Left = 0
        Me.FlumeType.Top = TOP_FOR_CHOICE_PARAMETER
        Me.TankShape.Visible = False
        Me.TankShape.Items.Clear()
        Me.TankShape.Left = 0
        Me.TankShape.Top = TOP_FOR_CHOICE_PARAMETER

        ' The arrows are placed relative to SepPanel as it stands now, with Next at its left edge
        ' and Back 10 pixels further left. AddParameterToStateInfo moves SepPanel later, and the
        ' arrows are not placed again.
        Me.TankShapeSelectorNext.Left = Me.SepPanel.Left
        Me.TankShapeSelectorNext.Top = TOP_FOR_CHOICE_PARAMETER
        Me.TankShapeSelectorBack.Left = Me.SepPanel.Left - (Me.TankShapeSelectorBack.Width + 10)
        Me.TankShapeSelectorBack.Top = TOP_FOR_CHOICE_PARAMETER

        SetLanguage(a_env.Language)

        With Me.Translator
            ' The order of these six items is the flume index used by UpdateGUI and
            ' CalculateFlowConversionTable: 0 rectangular, 1 trapezoid, 2 U, 3 V-notch, 4
            ' rectangular notch, 5 Parshall. Reordering or inserting items changes which formula
            ' and which inputs each choice gets.
            Me.FlumeType.Items.Add(.GetEntry("Flume_VenturiRectangular"))
            Me.FlumeType.Items.Add(.GetEntry("Flume_VenturiTrapeze"))
            Me.FlumeType.Items.Add(.GetEntry("Flume_VenturiU"))
            Me.FlumeType.Items.Add(.GetEntry("Flume_Vnotch"))
            Me.FlumeType.Items.Add(.GetEntry("Flume_RectangularNotch"))
            Me.FlumeType.Items.Add(.GetEntry("Flume_Parshall"))

            ' The order of these ten items is the TankShape index that UpdateGUI,
            ' TankShape_SelectedIndexChanged and CalculateVolumeConversionTable test; each index
            ' also selects a bitmap of the same name.
            Me.TankShape.Items.Add(.GetEntry("V1_Cylindrical_Horizontal"))
            Me.TankShape.Items.Add(.GetEntry("V2_Cylindrical_Horizontal_Ellipsoidal_Ellipsoidal"))
            Me.TankShape.Items.Add(.GetEntry("V3_Cylindrical_Horizontal_Hemispherical_Hemispherical"))
            Me.TankShape.Items.Add(.GetEntry("V4_Cylindrical_Vertical"))
            Me.TankShape.Items.Add(.GetEntry("V5_Cylindrical_Vertical_Ellipsoidal_Ellipsoidal"))
            Me.TankShape.Items.Add(.GetEntry("V6_Cylindrical_Vertical_Spherical_Spherical"))
            Me.TankShape.Items.Add(.GetEntry("V7_Spherical"))
            Me.TankShape.Items.Add(.GetEntry("V8_Rectangular_Vertical_Flat_Flat"))
            Me.TankShape.Items.Add(.GetEntry("V9_Rectangular_Vertical_Flat_Conical"))
            Me.TankShape.Items.Add(.GetEntry("V10_Rectangular_Vertical_Flat_Slant"))
        End With

        ' Both tables start from the same argument data. m_InitialTable is never edited
        ' afterwards; it is only unit-converted by UpdateUnits, and IsTableModified uses its row
        ' count as a loop bound.
        CreateTable(m_InitialTable, a_args, a_env)
        CreateTable(m_ActualTable, a_args, a_env)
        InitStatesInfo(a_args, a_env)
        ' The flag starts cleared and the conversion type defaults to volume until the unit step
        ' decides otherwise.
        m_DoNotExecuteSetupAnyMore = False

        m_ConversionType = eConversionType.VolumeType

        ' m_ActualState is still 0 here, so the first screen is the STATE_INITIAL start text.
        UpdateGUI(True)
    End Sub

    ''' <summary>
    ''' Parameterless constructor, for the forms designer. It builds only the controls; no tables or
    ''' parameter controls exist afterwards.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Closing is allowed only on the initial step. There it unhooks every parameter's ValueChanged
    ''' from ValueChangedByUser, ignoring any error while doing so, disposes the page and lets the
    ''' base class close. On any other step it warns that the method is in progress and returns
    ''' False, so the caller keeps the page open.
    ''' </summary>
    Public Overrides Function Close() As Boolean
        If (m_ActualState = STATE_INITIAL) Then
            Try
                Dim iState As Integer
                Dim iPrm As Integer
                ' Covers all six state slots; the slots whose Prm is Nothing (steps 0 and 4) are
                ' skipped by the check below.
                For iState = 0 To m_ActualStateInfo.Length - 1
                    With m_ActualStateInfo(iState)
                        If Not .Prm Is Nothing Then
                            For iPrm = 0 To .Prm.Length - 1
                                RemoveHandler .Prm(iPrm).ValueChanged, AddressOf ValueChangedByUser
                            Next
                        End If
                    End With
                Next
            Catch ex As Exception

            End Try
            Me.Dispose(True)
            Return MyBase.Close()
        End If

        With Me.Translator
            Me.AppEnvironment.ShowMessage(.GetEntry("msg_MethodInProgress"), .GetEntry("Ctrl_ConversionSetup"), MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
        End With
        Return False
    End Function


    ''' <summary>
    ''' Re-translates the page: the base class first, then every parameter control, then the cached
    ''' level and volume texts and the grid captions, and finally a full refresh. The whole body is
    ''' in one Try, so a failure at any step silently skips everything after it, including
    ''' UpdateGUI; that happens during construction, where it is called before the parameter
    ''' controls exist.
    ''' </summary>
    Public Overrides Sub SetLanguage(ByVal a_lng As String)
        Try
            MyBase.SetLanguage(a_lng)


            If Not m_ActualStateInfo Is Nothing Then
                Dim iState As Integer
                Dim iPrm As Integer
                For iState = 0 To m_ActualStateInfo.Length - 1
                    With m_ActualStateInfo(iState)
                        If Not .Prm Is Nothing Then
                            For iPrm = 0 To .Prm.Length - 1
                                .Prm(iPrm).SetLanguage(Me.FunctionArguments, a_lng)
                            Next
                        End If
                    End With
                Next
            End If

            ' The level and volume texts are cached in fields because UpdateFlexGrid and
            ' UpdateChart build their captions from them without going back to the translator.
            If Not m_ActualStateInfo Is Nothing Then
                With Me.Translator
                    m_LevelText = .GetEntry("ConversionTable_Level")
                    m_VolumeText = .GetEntry("ConversionTable_Volume")
                    Me.fgTable.Cols(PRM_LEN_UNIT_IDX).Caption = .GetEntry("ConversionTable_Num")
                End With
            End If

            ' Captions are the cached text, four spaces and the unit in square brackets. Here the
            ' volume unit is the parameter's ValueAsText, while UpdateFlexGrid uses
            ' GetVolumeUnitText, which substitutes the free unit text for unit value 242.
            Me.fgTable.Cols(LEVEL_COLUMN_IDX).Caption = m_LevelText & "    [" & m_ActualStateInfo(STATE_CONVERSION_TABLE).Prm(PRM_LEN_UNIT_IDX).ValueAsText & "]"
            Me.fgTable.Cols(VOLUME_COLUMN_IDX).Caption = m_VolumeText & "    [" & m_ActualStateInfo(STATE_CONVERSION_TABLE).Prm(PRM_VOL_UNIT_IDX).ValueAsText & "]"


            UpdateGUI(True)
        Catch ex As Exception

        End Try
    End Sub


#End Region


#Region "Internal functionalities..."
    ''' <summary>
    ''' Copies m_ActualTable into the grid. Each number is formatted with the display format, the
    ''' decimal separator is normalized, and the string is parsed back with CDbl, so a cell holds
    ''' the rounded value and not the full-precision one kept in the table. NaN entries become empty
    ''' cells.
    ''' </summary>
    Private Sub UpdateFlexGrid()
        Me.fgTable.Cols(LEVEL_COLUMN_IDX).Caption = m_LevelText & "    [" & m_ActualStateInfo(STATE_CONVERSION_TABLE).Prm(PRM_LEN_UNIT_IDX).ValueAsText & "]"
        Me.fgTable.Cols(VOLUME_COLUMN_IDX).Caption = m_VolumeText & "    [" & GetVolumeUnitText() & "]"

        Dim sValue As String
        Dim iRow As Integer
        With Me.fgTable
            For iRow = 0 To m_ActualTable.TableSize - 1
                .Item(iRow + 1, PRM_LEN_UNIT_IDX) = iRow + 1
                If Double.IsNaN(m_ActualTable.X(iRow)) Then
                    .Item(iRow + 1, LEVEL_COLUMN_IDX) = Nothing
                Else
                    sValue = Functions.CUtils.GetFormattedValue(m_ActualTable.X(iRow), m_DisplayLevelFormat)
                    Functions.CUtils.SetDecimalSeparator(sValue)
                    .Item(iRow + 1, LEVEL_COLUMN_IDX) = CDbl(sValue)
                End If
                If Double.IsNaN(m_ActualTable.Y(iRow)) Then
                    .Item(iRow + 1, VOLUME_COLUMN_IDX) = Nothing
                Else
                    sValue = Functions.CUtils.GetFormattedValue(m_ActualTable.Y(iRow), m_DisplayVolumeFormat)
                    Functions.CUtils.SetDecimalSeparator(sValue)
                    .Item(iRow + 1, VOLUME_COLUMN_IDX) = CDbl(sValue)
                End If
            Next
            ' Rows beyond the table are renumbered and blanked. For example, with TableSize 10,
            ' grid rows 11 to 30 are cleared; without this, values left from a longer earlier
            ' table would stay visible.
            For iRow = m_ActualTable.TableSize + 1 To .Rows.Count - 1
                .Item(iRow, PRM_LEN_UNIT_IDX) = iRow
                .Item(iRow, LEVEL_COLUMN_IDX) = Nothing
                .Item(iRow, VOLUME_COLUMN_IDX) = Nothing
            Next
        End With
    End Sub

    ''' <summary>
    ''' Shows the chart only when there are at least two rows; otherwise it hides it and returns.
    ''' The axis titles follow the same pattern as the grid captions. Any failure shows a translated
    ''' error message instead of propagating.
    ''' </summary>
    Private Sub UpdateChart()
        With Me.C1Chart1
            Try
                If (m_ActualTable.TableSize < 2) Then
                    .Visible = False
                    Return
                End If

                .ChartArea.AxisX.Text = m_LevelText & "    [" & m_ActualStateInfo(STATE_CONVERSION_TABLE).Prm(PRM_LEN_UNIT_IDX).ValueAsText & "]"
                .ChartArea.AxisY.Text = m_VolumeText & "    [" & GetVolumeUnitText() & "]"

                UploadTableToChart()
                .Visible = True

            Catch exc As Exception
                m_Message = Me.Translator.GetEntry("ConversionTable_UpdateChartException")
                Me.AppEnvironment.ShowMessage(m_Message, m_Caption, MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            End Try
        End With

    End Sub

    ''' <summary>
    ''' Builds the chart series from the grid cells, not from m_ActualTable, so the chart plots the
    ''' rounded values the user sees. Empty cells become NaN points. It writes into the first series
    ''' of the first chart group, filling one buffer with the levels, handing it to X, then
    ''' refilling it with the Y values for Y.
    ''' </summary>
    Private Sub UploadTableToChart()
        Dim iRow As Integer
        Dim iTableSize As Integer
        Dim data() As Double
        Dim dataSerie As C1.Win.C1Chart.ChartDataSeries

        iTableSize = m_ActualTable.TableSize
        ' The buffer has exactly TableSize elements. UpdateChart guarantees at least two rows; the
        ' calculation routines call this only after filling all 30.
        ReDim data(0 To iTableSize - 1)

        dataSerie = Me.C1Chart1.ChartGroups(0).ChartData.SeriesList(0)
        For iRow = 0 To iTableSize - 1
            If Not IsNothing(Me.fgTable.Item(iRow + 1, LEVEL_COLUMN_IDX)) Then
                data(iRow) = Me.fgTable.Item(iRow + 1, LEVEL_COLUMN_IDX)
            Else
                data(iRow) = Double.NaN
            End If
        Next
        dataSerie.X.CopyDataIn(data)

        For iRow = 0 To iTableSize - 1
            If Not IsNothing(Me.fgTable.Item(iRow + 1, VOLUME_COLUMN_IDX)) Then
                data(iRow) = Me.fgTable.Item(iRow + 1, VOLUME_COLUMN_IDX)
            Else
                data(iRow) = Double.NaN
            End If
        Next
        dataSerie.Y.CopyDataIn(data)

    End Sub

    ''' <summary>
    ''' Converts stored values after the user changes a unit. For a length change it first passes
    ''' the flow and tank dimensions through CUnitConversion. Then, for either unit, it converts the
    ''' table column (X for length, Y for volume) of m_ActualTable and then of m_InitialTable, using
    ''' the table value arguments as carriers. Errors are reported in a message box and leave
    ''' whatever had been converted so far.
    ''' </summary>
    Private Sub UpdateUnits(ByVal a_unit As eConversionTableHeader)
        Try
            Dim lenUnitTableID As Integer
            Dim volUnitTableID As Integer
            Dim freeUnitTableID As Integer

            Dim initPrmID As Integer

            Dim tablePrmAddr As Double()
            Dim initPrmAddr As Double()
            Dim unitConvArgs() As IKS.DTM.PrivateFunctions.IFunctionArgument
            Dim arg As IKS.DTM.PrivateFunctions.IFunctionArgument
            Dim iUnitTableIndex As Integer

            Dim i As Integer

            ' Length-only pre-pass. The argument array has 31 slots: the three unit arguments
            ' first (argument 1 in slot 0, argument 0 in slot 1, argument 2 in slot 2), then flow
            ' parameters 0, 1, 3, 4 and 5, then volume parameters 0 to 7, then arguments 104 to
            ' 118 as they are. Each parameter argument first gets its control's current value, so
            ' the conversion also covers values typed but not yet finished with.
            If (a_unit = eConversionTableHeader.LengthUnit) Then
                lenUnitTableID = 1
                volUnitTableID = 0
                freeUnitTableID = 2

                ' Argument 2 is saved here and written back after the call, so it ends with the
                ' value it had before this pre-pass.
                iUnitTableIndex = Me.FunctionArguments(freeUnitTableID).IntValue

                ReDim unitConvArgs(30)
                unitConvArgs(PRM_LEN_UNIT_IDX) = Me.FunctionArguments(lenUnitTableID)
                unitConvArgs(PRM_VOL_UNIT_IDX) = Me.FunctionArguments(volUnitTableID)
                unitConvArgs(PRM_FREE_UNIT_IDX) = Me.FunctionArguments(freeUnitTableID)

                arg = Me.FunctionArguments(72)
                arg.DoubleValue = Convert.ToDouble(m_ActualStateInfo(STATE_FLOW_FUNCTION).Prm(0).Value)
                unitConvArgs(3) = arg
                arg = Me.FunctionArguments(74)
                arg.DoubleValue = Convert.ToDouble(m_ActualStateInfo(STATE_FLOW_FUNCTION).Prm(1).Value)
                unitConvArgs(4) = arg
                arg = Me.FunctionArguments(78)
                arg.DoubleValue = Convert.ToDouble(m_ActualStateInfo(STATE_FLOW_FUNCTION).Prm(3).Value)
                unitConvArgs(5) = arg
                arg = Me.FunctionArguments(80)
                arg.DoubleValue = Convert.ToDouble(m_ActualStateInfo(STATE_FLOW_FUNCTION).Prm(4).Value)
                unitConvArgs(6) = arg
                arg = Me.FunctionArguments(82)
                arg.DoubleValue = Convert.ToDouble(m_ActualStateInfo(STATE_FLOW_FUNCTION).Prm(5).Value)
                unitConvArgs(7) = arg

                arg = Me.FunctionArguments(88)
                arg.DoubleValue = Convert.ToDouble(m_ActualStateInfo(STATE_VOLUME_FUNCTION).Prm(0).Value)
                unitConvArgs(8) = arg
                arg = Me.FunctionArguments(90)
                arg.DoubleValue = Convert.ToDouble(m_ActualStateInfo(STATE_VOLUME_FUNCTION).Prm(1).Value)
                unitConvArgs(9) = arg
                arg = Me.FunctionArguments(92)
                arg.DoubleValue = Convert.ToDouble(m_ActualStateInfo(STATE_VOLUME_FUNCTION).Prm(2).Value)
                unitConvArgs(10) = arg
                arg = Me.FunctionArguments(94)
                arg.DoubleValue = Convert.ToDouble(m_ActualStateInfo(STATE_VOLUME_FUNCTION).Prm(3).Value)
                unitConvArgs(11) = arg
                arg = Me.FunctionArguments(96)
                arg.DoubleValue = Convert.ToDouble(m_ActualStateInfo(STATE_VOLUME_FUNCTION).Prm(4).Value)
                unitConvArgs(12) = arg
                arg = Me.FunctionArguments(98)
                arg.DoubleValue = Convert.ToDouble(m_ActualStateInfo(STATE_VOLUME_FUNCTION).Prm(5).Value)
                unitConvArgs(13) = arg
                arg = Me.FunctionArguments(100)
                arg.DoubleValue = Convert.ToDouble(m_ActualStateInfo(STATE_VOLUME_FUNCTION).Prm(6).Value)
                unitConvArgs(14) = arg
                arg = Me.FunctionArguments(102)
                arg.DoubleValue = Convert.ToDouble(m_ActualStateInfo(STATE_VOLUME_FUNCTION).Prm(7).Value)
                unitConvArgs(15) = arg

                unitConvArgs(16) = Me.FunctionArguments(104)
                unitConvArgs(17) = Me.FunctionArguments(105)
                unitConvArgs(18) = Me.FunctionArguments(106)
                unitConvArgs(19) = Me.FunctionArguments(107)
                unitConvArgs(20) = Me.FunctionArguments(108)
                unitConvArgs(21) = Me.FunctionArguments(109)
                unitConvArgs(22) = Me.FunctionArguments(110)
                unitConvArgs(23) = Me.FunctionArguments(111)
                unitConvArgs(24) = Me.FunctionArguments(112)
                unitConvArgs(25) = Me.FunctionArguments(113)
                unitConvArgs(26) = Me.FunctionArguments(114)
                unitConvArgs(27) = Me.FunctionArguments(115)
                unitConvArgs(28) = Me.FunctionArguments(116)
                unitConvArgs(29) = Me.FunctionArguments(117)
                unitConvArgs(30) = Me.FunctionArguments(118)

                JALDETO.Conversion.CUnitConversion.DoUnitConversion(unitConvArgs, Me.AppEnvironment)
                Me.FunctionArguments(freeUnitTableID).IntValue = iUnitTableIndex
            End If

            ' Chooses the header and carrier arguments for the table pass. Length uses unit
            ' arguments 1, 0 and 2 and carriers starting at 11 (the X block); volume uses 5, 4 and
            ' 6 and carriers starting at 41 (the Y block).
            If (a_unit = eConversionTableHeader.LengthUnit) Then
                lenUnitTableID = 1
                volUnitTableID = 0
                freeUnitTableID = 2

                initPrmID = TABLE_HEADER_SIZE

                tablePrmAddr = m_ActualTable.X
                initPrmAddr = m_InitialTable.X
            Else
                lenUnitTableID = 5
                volUnitTableID = 4
                freeUnitTableID = 6

                initPrmID = 41
                tablePrmAddr = m_ActualTable.Y
                initPrmAddr = m_InitialTable.Y

                ' Argument 9 is rewritten from argument 4 through ConvertInHmiUnit on every volume
                ' unit change; a code that mapping does not know leaves argument 9 as an empty
                ' string.
                Me.FunctionArguments(9).Value = ConvertInHmiUnit(Me.FunctionArguments(4).Value)            'Handling for the 2 datasets. Tablevolume is secondary Hmiunit is primary volumeunit
            End If
            iUnitTableIndex = Me.FunctionArguments(freeUnitTableID).IntValue

            If m_ActualTable.TableSize > 0 Then
                ' The upper bound 2 + TableSize gives TableSize + 3 slots: three unit arguments,
                ' then one slot per row. For example, 30 rows give 33 slots, with row i in slot i
                ' + 3.
                ReDim unitConvArgs(2 + m_ActualTable.TableSize - 1 + 1)
                unitConvArgs(PRM_LEN_UNIT_IDX) = Me.FunctionArguments(lenUnitTableID)
                unitConvArgs(PRM_VOL_UNIT_IDX) = Me.FunctionArguments(volUnitTableID)
                unitConvArgs(PRM_FREE_UNIT_IDX) = Me.FunctionArguments(freeUnitTableID)

                ' The table value arguments serve only as carriers: each receives a table value,
                ' the conversion runs, and the result is read back into the array. When both
                ' tables are converted, these arguments end up holding the converted
                ' m_InitialTable values, because that pass runs second.
                For i = 0 To m_ActualTable.TableSize - 1
                    arg = Me.FunctionArguments(initPrmID + i)
                    arg.DoubleValue = tablePrmAddr(i)
                    unitConvArgs(i + 3) = arg
                Next

                JALDETO.Conversion.CUnitConversion.DoUnitConversion(unitConvArgs, Me.AppEnvironment)

                For i = 0 To m_ActualTable.TableSize - 1
                    arg = Me.FunctionArguments(initPrmID + i)
                    tablePrmAddr(i) = arg.DoubleValue
                Next
            End If

            ' m_InitialTable is converted only when it holds at least two rows, while the actual
            ' table is converted whenever it has any. The saved argument index is restored into
            ' the free unit slot first, because the pass above may have changed it.
            If (m_InitialTable.TableSize >= 2) Then
                ReDim unitConvArgs(2 + m_InitialTable.TableSize - 1 + 1)
                unitConvArgs(PRM_LEN_UNIT_IDX) = Me.FunctionArguments(lenUnitTableID)
                unitConvArgs(PRM_VOL_UNIT_IDX) = Me.FunctionArguments(volUnitTableID)
                unitConvArgs(PRM_FREE_UNIT_IDX) = Me.FunctionArguments(freeUnitTableID)
                unitConvArgs(PRM_FREE_UNIT_IDX).IntValue = iUnitTableIndex

                For i = 0 To m_InitialTable.TableSize - 1
                    arg = Me.FunctionArguments(initPrmID + i)
                    arg.DoubleValue = initPrmAddr(i)
                    unitConvArgs(i + 3) = arg
                Next

                JALDETO.Conversion.CUnitConversion.DoUnitConversion(unitConvArgs, Me.AppEnvironment)

                For i = 0 To m_InitialTable.TableSize - 1
                    arg = Me.FunctionArguments(initPrmID + i)
                    initPrmAddr(i) = arg.DoubleValue
                Next
            End If
        Catch exc As Exception
            Me.AppEnvironment.ShowMessage("Unit coversion error:" + exc.Message, Me.Translator.GetEntry("Ctrl_ConversionTable"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    ''' <summary>
    ''' Returns the unit text shown next to volume values. When the volume unit parameter holds 242
    ''' (the code's custom-unit case), the free text of the third table-step parameter is shown
    ''' instead. A value that CInt cannot convert is caught, and the normal unit text is kept.
    ''' </summary>
    Private Function GetVolumeUnitText() As String
        Dim volumeUnit As String = m_ActualStateInfo(STATE_CONVERSION_TABLE).Prm(PRM_VOL_UNIT_IDX).ValueAsText
        Try
            If CInt((m_ActualStateInfo(STATE_CONVERSION_TABLE).Prm(PRM_VOL_UNIT_IDX).Value)) = 242 Then
                'custom Unit
                volumeUnit = m_ActualStateInfo(STATE_CONVERSION_TABLE).Prm(PRM_FREE_UNIT_IDX).Value
            End If
        Catch exc As Exception

        End Try

        Return volumeUnit
    End Function

    ''' <summary>
    ''' Loads a table from the arguments: the row count from argument 8, X from 11 + i and Y from 41
    ''' + i. The arrays are always sized to MAX_TABLE_SIZE + 1, even when the stored count is
    ''' rejected. Counts outside 2 to 30, such as 0, 1 or 31, give an empty table. IncreasingType is
    ''' set only when Y(0) &lt; Y(1), so equal or falling first values leave it False.
    ''' </summary>
    Private Sub CreateTable(ByRef a_Table As T_TABLE, ByVal a_args() As IKS.DTM.PrivateFunctions.IFunctionArgument, ByVal a_env As IKS.DTM.PrivateFunctions.IAppEnvironment)
        Dim iSize As Integer
        Dim iRow As Integer
        Try
            ReDim a_Table.X(MAX_TABLE_SIZE)
            ReDim a_Table.Y(MAX_TABLE_SIZE)

            iSize = a_args(8).IntValue
            If (iSize >= 2 And iSize <= MAX_TABLE_SIZE) Then
                a_Table.TableSize = iSize
                For iRow = 0 To a_Table.TableSize - 1
                    a_Table.X(iRow) = a_args(iRow + TABLE_HEADER_SIZE).DoubleValue
                    a_Table.Y(iRow) = a_args(iRow + TABLE_HEADER_SIZE + MAX_TABLE_SIZE).DoubleValue
                Next
                If a_Table.Y(0) < a_Table.Y(1) Then
                    a_Table.IncreasingType = True
                End If
            Else
                a_Table.TableSize = 0
            End If

        Catch ex As Exception
            m_Message = Me.Translator.GetEntry("ConversionTable_InitException")
            a_env.ShowMessage(m_Message, m_Caption, MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    ''' <summary>
    ''' Opens an empty row at a_index. Rows from a_index onward move down one place and the freed
    ''' row is set to NaN. For example, with 5 rows and index 2: the size becomes 6, rows 5, 4 and 3
    ''' take the values of rows 4, 3 and 2, and row 2 is blank. With a full table the size stays 30
    ''' and the last row is dropped. An index outside the table changes nothing, but the page is
    ''' still refreshed.
    ''' </summary>
    Private Sub InsertRowToTable(ByRef a_Table As T_TABLE, ByVal a_index As Integer)
        If (a_index >= 0 And a_index < a_Table.TableSize) Then
            Dim iRow As Integer

            a_Table.TableSize += 1
            If (a_Table.TableSize > MAX_TABLE_SIZE) Then a_Table.TableSize = MAX_TABLE_SIZE
            For iRow = a_Table.TableSize - 1 To a_index + 1 Step -1
                a_Table.X(iRow) = a_Table.X(iRow - 1)
                a_Table.Y(iRow) = a_Table.Y(iRow - 1)
            Next
            a_Table.X(a_index) = Double.NaN
            a_Table.Y(a_index) = Double.NaN
        End If
        UpdateGUI(False)
    End Sub
    ''' <summary>
    ''' Removes row a_index by moving every later row up one place. The last pass reads index
    ''' TableSize, which exists even for a full table of 30 rows because the arrays have the spare
    ''' slot at index 30. An index outside the table only refreshes the page.
    ''' </summary>
    Private Sub DeleteRowFromTable(ByRef a_Table As T_TABLE, ByVal a_index As Integer)
        If (a_index >= 0 And a_index < a_Table.TableSize) Then
            Dim iRow As Integer

            For iRow = a_index To a_Table.TableSize - 1
                a_Table.X(iRow) = a_Table.X(iRow + 1)
                a_Table.Y(iRow) = a_Table.Y(iRow + 1)
            Next
            a_Table.TableSize -= 1
        End If
        UpdateGUI(False)
    End Sub

    ''' <summary>
    ''' Tells whether m_ActualTable differs from the stored arguments. A different row count means
    ''' modified; two empty tables mean unmodified; otherwise X and Y are compared exactly, row by
    ''' row, for as many rows as m_InitialTable has.
    ''' </summary>
    Private Function IsTableModified() As Boolean
        If (Me.FunctionArguments(8).IntValue <> m_ActualTable.TableSize) Then
            Return True
        End If
        If (m_ActualTable.TableSize = 0 And Me.FunctionArguments(8).IntValue = 0) Then
            Return False
        End If

        Dim iRow As Integer

        For iRow = 0 To m_InitialTable.TableSize - 1 Step 1
            If (Me.FunctionArguments(iRow + TABLE_HEADER_SIZE).DoubleValue <> m_ActualTable.X(iRow)) Then Return True
            If (Me.FunctionArguments(iRow + TABLE_HEADER_SIZE + MAX_TABLE_SIZE).DoubleValue <> m_ActualTable.Y(iRow)) Then Return True
        Next
        Return False
    End Function

    ''' <summary>
    ''' Appends one CParameter control to a step. The control is bound to argument a_argIdx, added
    ''' to the form, and stacked at top 103 plus its height times its position, so the fourth
    ''' control of a step sits three heights below the first. Every step's controls share the same
    ''' column. SepPanel is moved to the right edge of the newest control, and the picture to 30
    ''' pixels right of SepPanel. The ValueChanged hook added here is the one Close removes. Any
    ''' error is swallowed.
    ''' </summary>
    Private Sub AddParameterToStateInfo(ByVal a_StateIndex As Integer, ByVal a_PrmType As PrFunc_ha45d001.LibTypesPublic.eParameterType, ByVal a_argIdx As Integer, ByVal a_args() As IKS.DTM.PrivateFunctions.IFunctionArgument, ByVal a_env As IKS.DTM.PrivateFunctions.IAppEnvironment, ByVal a_DisplayFormat As String)
        Dim iPrm As Integer
        Try
            If (m_ActualStateInfo(a_StateIndex).Prm Is Nothing) Then
                iPrm = 0
            Else
                iPrm = m_ActualStateInfo(a_StateIndex).Prm.Length
            End If
            ' The array grows by one with ReDim Preserve, starting from Nothing for the first
            ' control of a step.
            ReDim Preserve m_ActualStateInfo(a_StateIndex).Prm(0 To iPrm)
            With m_ActualStateInfo(a_StateIndex)
                .Prm(iPrm) = New CParameter(a_PrmType, a_argIdx, a_args, a_env, Me.Translator, a_DisplayFormat)
                .Prm(iPrm).BackColor = Color.Transparent
                Me.Controls.Add(.Prm(iPrm))
                .Prm(iPrm).Left = 0
                .Prm(iPrm).Top = 103 + .Prm(iPrm).Height * iPrm
                .Prm(iPrm).NameWidth = .Prm(iPrm).NameWidth
                Me.SepPanel.Left = .Prm(iPrm).Width
                Me.PictureBox1.Left = Me.SepPanel.Left + 30
                AddHandler .Prm(iPrm).ValueChanged, AddressOf ValueChangedByUser
            End With
        Catch exc As Exception

        End Try
    End Sub

    Private Sub InitStatesInfo(ByVal a_args() As IKS.DTM.PrivateFunctions.IFunctionArgument, ByVal a_env As IKS.DTM.PrivateFunctions.IAppEnvironment)
        'STATE_UNIT_SELECTION
        AddParameterToStateInfo(STATE_UNIT_SELECTION, PrFunc_ha45d001.LibTypesPublic.eParameterType.ComboBox, 0, a_args, a_env, "")
        ' The unit step and the table step each get their own controls for arguments 0, 4 and 9,
        ' so the same three arguments are edited through two separate controls. On the unit step
        ' the third control (argument 9) is always hidden by UpdateGUI.
        AddParameterToStateInfo(STATE_UNIT_SELECTION, PrFunc_ha45d001.LibTypesPublic.eParameterType.ComboBox, 4, a_args, a_env, "")
        AddParameterToStateInfo(STATE_UNIT_SELECTION, PrFunc_ha45d001.LibTypesPublic.eParameterType.ComboBox, 9, a_args, a_env, "")

        'STATE_CONVERSION_TABLE
        AddParameterToStateInfo(STATE_CONVERSION_TABLE, PrFunc_ha45d001.LibTypesPublic.eParameterType.ComboBox, 0, a_args, a_env, "")
        AddParameterToStateInfo(STATE_CONVERSION_TABLE, PrFunc_ha45d001.LibTypesPublic.eParameterType.ComboBox, 4, a_args, a_env, "")
        AddParameterToStateInfo(STATE_CONVERSION_TABLE, PrFunc_ha45d001.LibTypesPublic.eParameterType.ComboBox, 9, a_args, a_env, "")

        'STATE_FLOW_FUNCTION
        AddParameterToStateInfo(STATE_FLOW_FUNCTION, PrFunc_ha45d001.LibTypesPublic.eParameterType.Value, 72, a_args, a_env, "")
        ' Flow inputs are arguments 72 to 86 in steps of two, eight controls in all; their order
        ' here is the Prm(0) to Prm(7) numbering that CalculateFlowConversionTable reads.
        AddParameterToStateInfo(STATE_FLOW_FUNCTION, PrFunc_ha45d001.LibTypesPublic.eParameterType.Value, 74, a_args, a_env, "")
        AddParameterToStateInfo(STATE_FLOW_FUNCTION, PrFunc_ha45d001.LibTypesPublic.eParameterType.Value, 76, a_args, a_env, "")
        AddParameterToStateInfo(STATE_FLOW_FUNCTION, PrFunc_ha45d001.LibTypesPublic.eParameterType.Value, 78, a_args, a_env, "")
        AddParameterToStateInfo(STATE_FLOW_FUNCTION, PrFunc_ha45d001.LibTypesPublic.eParameterType.Value, 80, a_args, a_env, "")
        AddParameterToStateInfo(STATE_FLOW_FUNCTION, PrFunc_ha45d001.LibTypesPublic.eParameterType.Value, 82, a_args, a_env, "")
        AddParameterToStateInfo(STATE_FLOW_FUNCTION, PrFunc_ha45d001.LibTypesPublic.eParameterType.Value, 84, a_args, a_env, "")
        AddParameterToStateInfo(STATE_FLOW_FUNCTION, PrFunc_ha45d001.LibTypesPublic.eParameterType.Value, 86, a_args, a_env, "")

        'STATE_VOLUME_FUNCTION
        AddParameterToStateInfo(STATE_VOLUME_FUNCTION, PrFunc_ha45d001.LibTypesPublic.eParameterType.Value, 88, a_args, a_env, "")
        ' Tank inputs are arguments 88 to 102 in steps of two. CalculateVolumeConversionTable
        ' reads Prm(0) to Prm(7) in this order as level, lengthV, angleV, diameterW, lengthW,
        ' heightC, diameterV and diameterB.
        AddParameterToStateInfo(STATE_VOLUME_FUNCTION, PrFunc_ha45d001.LibTypesPublic.eParameterType.Value, 90, a_args, a_env, "")
        AddParameterToStateInfo(STATE_VOLUME_FUNCTION, PrFunc_ha45d001.LibTypesPublic.eParameterType.Value, 92, a_args, a_env, "")
        AddParameterToStateInfo(STATE_VOLUME_FUNCTION, PrFunc_ha45d001.LibTypesPublic.eParameterType.Value, 94, a_args, a_env, "")
        AddParameterToStateInfo(STATE_VOLUME_FUNCTION, PrFunc_ha45d001.LibTypesPublic.eParameterType.Value, 96, a_args, a_env, "")
        AddParameterToStateInfo(STATE_VOLUME_FUNCTION, PrFunc_ha45d001.LibTypesPublic.eParameterType.Value, 98, a_args, a_env, "")
        AddParameterToStateInfo(STATE_VOLUME_FUNCTION, PrFunc_ha45d001.LibTypesPublic.eParameterType.Value, 100, a_args, a_env, "")
        AddParameterToStateInfo(STATE_VOLUME_FUNCTION, PrFunc_ha45d001.LibTypesPublic.eParameterType.Value, 102, a_args, a_env, "")
    End Sub
    ''' <summary>
    ''' Shows a shape bitmap from the application's Resources\PrivateImages folder. Backslashes are
    ''' replaced with the platform directory separator. The old image is disposed only after the new
    ''' one is assigned, so the picture box never holds a disposed image. If the file cannot be
    ''' loaded, the picture box is hidden.
    ''' </summary>
    Private Sub LoadImage(ByVal a_FileName As String)
        Try
            Dim imagePath As String = Me.AppEnvironment.AppPath & "\Resources\PrivateImages\"
            Dim oldImage As System.Drawing.Image = Me.PictureBox1.Image
            Me.PictureBox1.Image = Image.FromFile((imagePath & a_FileName).Replace("\", IO.Path.DirectorySeparatorChar))
            If oldImage IsNot Nothing Then oldImage.Dispose()
            Me.PictureBox1.Visible = True
        Catch exc As Exception
            Me.PictureBox1.Visible = False
        End Try
    End Sub
    ''' <summary>
    ''' Adds one parameter to the summary list and appends it to the summary argument as
    ''' "name:value:unit;". Combo parameters show the display name of their value and get a single
    ''' space in place of the unit; value parameters are formatted with their own display format and
    ''' unit name.
    ''' </summary>
    Private Sub AddToSummaryInfo(ByVal a_Prm As CParameter, ByVal a_SetupSummary As IKS.DTM.PrivateFunctions.IFunctionArgument)
        If a_Prm.PrmModified Then m_ParameterFromSummaryChanged = True

        If (a_Prm.ParameterType = PrFunc_ha45d001.LibTypesPublic.eParameterType.ComboBox) Then
            Dim sText As String = CExtraction.GetNameTextFromValueList(a_Prm.ValueList, a_Prm.Value)
            ctlInfoPage.AddParameter(a_Prm.PrmName, sText, "")
            a_SetupSummary.Value = a_SetupSummary.Value & a_Prm.PrmName & ":" & sText & ": ;"
        Else
            Dim sText As String = Functions.CUtils.GetFormattedValue(a_Prm.Value, a_Prm.DisplayFormat)
            ctlInfoPage.AddParameter(a_Prm.PrmName, sText, a_Prm.UnitName)
            a_SetupSummary.Value = a_SetupSummary.Value & a_Prm.PrmName & ":" & sText & ":" & a_Prm.UnitName & ";"
        End If
    End Sub

    ''' <summary>
    ''' Prepares the summary page: a title, a block of blank lines that leaves room for the list
    ''' view, a closing prompt, and three columns for parameter, value and unit. It also clears the
    ''' summary-changed flag.
    ''' </summary>
    Private Sub InitSummaryInfo()
        Dim sTitle() As String

        Try
            With Me.Translator
                ctlInfoPage.SetText(ControlChars.CrLf & ControlChars.CrLf & "    " & .GetEntry("MethodConversionSetup_SummaryInfo") & _
                    ControlChars.CrLf & ControlChars.CrLf & ControlChars.CrLf & ControlChars.CrLf & ControlChars.CrLf & _
                    ControlChars.CrLf & ControlChars.CrLf & ControlChars.CrLf & ControlChars.CrLf & ControlChars.CrLf & _
                    ControlChars.CrLf & ControlChars.CrLf & ControlChars.CrLf & ControlChars.CrLf & ControlChars.CrLf & _
                    ControlChars.CrLf & ControlChars.CrLf & "    " & .GetEntry("MethodsSetup_PressFinish"))

                ReDim sTitle(0 To 2)
                sTitle(0) = .GetEntry("txt_Parameter")
                sTitle(1) = .GetEntry("txt_Value")
                sTitle(2) = .GetEntry("txt_Unit")
                ctlInfoPage.InitListView(sTitle)
            End With
            m_ParameterFromSummaryChanged = False
        Catch exc As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Central refresh, called after every navigation, selection or external update. It first hides
    ''' every parameter control and the shared panels, then reloads the current step's controls from
    ''' FunctionArguments, then shows what the current step needs and, on the table step, redraws
    ''' the grid and chart. a_UseValueDB is passed to every reload except for the control that
    ''' raised the change, which gets False.
    ''' </summary>
    Private Sub UpdateGUI(ByVal a_UseValueDB As Boolean)
        Dim i As Integer
        Dim iPrm As Integer

        ' If a step's Prm array were missing, the resulting exception would skip the remaining
        ' hide loops; the Catch lets the refresh carry on.
        Try
            For i = 0 To m_ActualStateInfo(STATE_UNIT_SELECTION).Prm.Length() - 1
                m_ActualStateInfo(STATE_UNIT_SELECTION).Prm(i).Visible = False
            Next

            For i = 0 To m_ActualStateInfo(STATE_CONVERSION_TABLE).Prm.Length - 1
                m_ActualStateInfo(STATE_CONVERSION_TABLE).Prm(i).Visible = False
            Next

            For i = 0 To m_ActualStateInfo(STATE_FLOW_FUNCTION).Prm.Length() - 1
                m_ActualStateInfo(STATE_FLOW_FUNCTION).Prm(i).Visible = False
            Next

            For i = 0 To m_ActualStateInfo(STATE_VOLUME_FUNCTION).Prm.Length - 1
                m_ActualStateInfo(STATE_VOLUME_FUNCTION).Prm(i).Visible = False
            Next
        Catch exc As Exception

        End Try


        Me.PictureBox1.Visible = False
        Me.ctlInfoPage.Visible = False
        Me.SepPanel.Visible = False
        Me.Export.Visible = False

        ' Steps 0 and 4 have no controls, so their reload loop is skipped by the Nothing check.
        With m_ActualStateInfo(m_ActualState)
            If (Not .Prm Is Nothing) Then
                For iPrm = 0 To .Prm.Length - 1
                    If Not m_SrcRaiseUpdate Is Nothing Then
                        If (m_SrcRaiseUpdate.ArgIndex = .Prm(iPrm).ArgIndex) Then
                            .Prm(iPrm).UpdateParameter(Me.FunctionArguments, Me.AppEnvironment, False)
                        Else
                            .Prm(iPrm).UpdateParameter(Me.FunctionArguments, Me.AppEnvironment, a_UseValueDB)
                        End If
                    Else
                        .Prm(iPrm).UpdateParameter(Me.FunctionArguments, Me.AppEnvironment, a_UseValueDB)
                    End If
                Next
            End If

            Select Case m_ActualState
                Case STATE_INITIAL
                    Me.ctlInfoPage.SetText(ControlChars.CrLf & Me.Translator.GetEntry("MethodConversionSetup_StartText"))
                    Me.ctlInfoPage.Visible = True
                    Me.ctlInfoPage.TextOnly = True
                    Me.CJaldetoProgressBar1.NextButtonEnabled = True

                    ' After the finishing Next on the table step, the start page comes back with
                    ' every navigation button disabled, so the wizard cannot be run again until a
                    ' write error clears the flag.
                    If (m_DoNotExecuteSetupAnyMore = True) Then
                        Me.CJaldetoProgressBar1.CancelButtonEnabled = False
                        Me.CJaldetoProgressBar1.BackButtonEnabled = False
                        Me.CJaldetoProgressBar1.NextButtonEnabled = False
                    End If

                    Me.TankShape.Visible = False
                    Me.FlumeType.Visible = False
                    Me.TankShapeSelectorNext.Visible = False
                    Me.TankShapeSelectorBack.Visible = False
                    Me.fgTable.Visible = False
                    Me.C1Chart1.Visible = False

                ' The unit step shows only the length and volume unit controls; the third
                ' (argument 9) stays hidden.
                Case STATE_UNIT_SELECTION
                    m_ActualStateInfo(STATE_UNIT_SELECTION).Prm(0).Visible = True
                    m_ActualStateInfo(STATE_UNIT_SELECTION).Prm(1).Visible = True
                    m_ActualStateInfo(STATE_UNIT_SELECTION).Prm(2).Visible = False
                    Me.TankShape.Visible = False
                    Me.TankShapeSelectorNext.Visible = False
                    Me.TankShapeSelectorBack.Visible = False
                    Me.FlumeType.Visible = False
                    Me.fgTable.Visible = False
                    Me.C1Chart1.Visible = False

                ' The display formats are read again here so that CalculateVolumeConversionTable,
                ' which runs when Next is pressed on this step, rounds with the current argument
                ' values.
                Case STATE_VOLUME_FUNCTION
                    m_DisplayLevelFormat = Me.FunctionArguments(3).Value
                    m_DisplayVolumeFormat = Me.FunctionArguments(7).Value

                    Me.TankShape.Visible = True
                    Me.TankShapeSelectorNext.Visible = True
                    Me.TankShapeSelectorBack.Visible = True
                    Me.FlumeType.Visible = False
                    Me.fgTable.Visible = False
                    Me.C1Chart1.Visible = False

                    ' Each shape shows only the inputs its formula reads. For example, shape 0
                    ' shows Prm(0) (used as the cylinder length) and Prm(3) (diameter), and the
                    ' shapes with heads add Prm(6) and Prm(7). The tests are separate Ifs, but at
                    ' most one index matches; a SelectedIndex of -1 shows no inputs and no image.
                    If (Me.TankShape.SelectedIndex = 0) Then
                        m_ActualStateInfo(STATE_VOLUME_FUNCTION).Prm(0).Visible = True
                        m_ActualStateInfo(STATE_VOLUME_FUNCTION).Prm(3).Visible = True

                        LoadImage("Conversion\V1_Cylindrical_Horizontal.bmp")
                    End If

                    If (Me.TankShape.SelectedIndex = 1) Then
                        m_ActualStateInfo(STATE_VOLUME_FUNCTION).Prm(0).Visible = True
                        m_ActualStateInfo(STATE_VOLUME_FUNCTION).Prm(3).Visible = True
                        m_ActualStateInfo(STATE_VOLUME_FUNCTION).Prm(6).Visible = True
                        m_ActualStateInfo(STATE_VOLUME_FUNCTION).Prm(7).Visible = True

                        LoadImage("Conversion\V2_Cylindrical_Horizontal_Ellipsoidal_Ellipsoidal.bmp")
                    End If

                    If (Me.TankShape.SelectedIndex = 2) Then
                        m_ActualStateInfo(STATE_VOLUME_FUNCTION).Prm(0).Visible = True
                        m_ActualStateInfo(STATE_VOLUME_FUNCTION).Prm(3).Visible = True
                        m_ActualStateInfo(STATE_VOLUME_FUNCTION).Prm(6).Visible = True
                        m_ActualStateInfo(STATE_VOLUME_FUNCTION).Prm(7).Visible = True

                        LoadImage("Conversion\V3_Cylindrical_Horizontal_Hemispherical_Hemispherical.bmp")
                    End If

                    If (Me.TankShape.SelectedIndex = 3) Then
                        m_ActualStateInfo(STATE_VOLUME_FUNCTION).Prm(0).Visible = True
                        m_ActualStateInfo(STATE_VOLUME_FUNCTION).Prm(3).Visible = True

                        LoadImage("Conversion\V4_Cylindrical_Vertical.bmp")
                    End If

                    If (Me.TankShape.SelectedIndex = 4) Then
                        m_ActualStateInfo(STATE_VOLUME_FUNCTION).Prm(0).Visible = True
                        m_ActualStateInfo(STATE_VOLUME_FUNCTION).Prm(3).Visible = True
                        m_ActualStateInfo(STATE_VOLUME_FUNCTION).Prm(6).Visible = True
                        m_ActualStateInfo(STATE_VOLUME_FUNCTION).Prm(7).Visible = True

                        LoadImage("Conversion\V5_Cylindrical_Vertical_Ellipsoidal_Ellipsoidal.bmp")
                    End If

                    If (Me.TankShape.SelectedIndex = 5) Then
                        m_ActualStateInfo(STATE_VOLUME_FUNCTION).Prm(0).Visible = True
                        m_ActualStateInfo(STATE_VOLUME_FUNCTION).Prm(3).Visible = True
                        m_ActualStateInfo(STATE_VOLUME_FUNCTION).Prm(6).Visible = True
                        m_ActualStateInfo(STATE_VOLUME_FUNCTION).Prm(7).Visible = True

                        LoadImage("Conversion\V6_Cylindrical_Vertical_Spherical_Spherical.bmp")
                    End If

                    ' The sphere shows only the diameter, Prm(3); its formula uses no other input.
                    If (Me.TankShape.SelectedIndex = 6) Then
                        m_ActualStateInfo(STATE_VOLUME_FUNCTION).Prm(3).Visible = True
                        LoadImage("Conversion\V7_Spherical.bmp")
                    End If

                    ' Rectangular shapes use Prm(0) to Prm(2). Shape 8 also shows Prm(3) to Prm(5)
                    ' for the sloped lower section, and shape 9 also shows Prm(3).
                    If (Me.TankShape.SelectedIndex = 7) Then
                        m_ActualStateInfo(STATE_VOLUME_FUNCTION).Prm(0).Visible = True
                        m_ActualStateInfo(STATE_VOLUME_FUNCTION).Prm(1).Visible = True
                        m_ActualStateInfo(STATE_VOLUME_FUNCTION).Prm(2).Visible = True

                        LoadImage("Conversion\V8_Rectangular_Vertical_Flat_Flat.bmp")
                    End If

                    If (Me.TankShape.SelectedIndex = 8) Then
                        m_ActualStateInfo(STATE_VOLUME_FUNCTION).Prm(0).Visible = True
                        m_ActualStateInfo(STATE_VOLUME_FUNCTION).Prm(1).Visible = True
                        m_ActualStateInfo(STATE_VOLUME_FUNCTION).Prm(2).Visible = True
                        m_ActualStateInfo(STATE_VOLUME_FUNCTION).Prm(3).Visible = True
                        m_ActualStateInfo(STATE_VOLUME_FUNCTION).Prm(4).Visible = True
                        m_ActualStateInfo(STATE_VOLUME_FUNCTION).Prm(5).Visible = True

                        LoadImage("Conversion\V9_Rectangular_Vertical_Flat_Conical.bmp")
                    End If

                    If (Me.TankShape.SelectedIndex = 9) Then
                        m_ActualStateInfo(STATE_VOLUME_FUNCTION).Prm(0).Visible = True
                        m_ActualStateInfo(STATE_VOLUME_FUNCTION).Prm(1).Visible = True
                        m_ActualStateInfo(STATE_VOLUME_FUNCTION).Prm(2).Visible = True
                        m_ActualStateInfo(STATE_VOLUME_FUNCTION).Prm(3).Visible = True

                        LoadImage("Conversion\V10_Rectangular_Vertical_Flat_Slant.bmp")
                    End If
                ' SepPanel is visible only on the flow step; every refresh hides it first.
                Case STATE_FLOW_FUNCTION
                    m_DisplayLevelFormat = Me.FunctionArguments(3).Value
                    m_DisplayVolumeFormat = Me.FunctionArguments(7).Value
                    Me.SepPanel.Visible = True
                    Me.FlumeType.Visible = True
                    Me.TankShape.Visible = False
                    Me.TankShapeSelectorNext.Visible = False
                    Me.TankShapeSelectorBack.Visible = False
                    Me.fgTable.Visible = False
                    Me.C1Chart1.Visible = False

                    ' Flume inputs per type: Parshall uses Prm(0) and Prm(1); V-notch uses Prm(0)
                    ' and the angle Prm(2); the rectangular and U types use Prm(0), 1, 3, 4 and 5;
                    ' the trapezoid adds Prm(6) and Prm(7); the rectangular notch uses Prm(0), 1,
                    ' 3 and 4.
                    If (Me.FlumeType.SelectedIndex = 5) Then
                        m_ActualStateInfo(STATE_FLOW_FUNCTION).Prm(0).Visible = True
                        m_ActualStateInfo(STATE_FLOW_FUNCTION).Prm(1).Visible = True

                        LoadImage("Conversion\Parshall.bmp")
                    End If

                    If (Me.FlumeType.SelectedIndex = 3) Then
                        m_ActualStateInfo(STATE_FLOW_FUNCTION).Prm(0).Visible = True
                        m_ActualStateInfo(STATE_FLOW_FUNCTION).Prm(2).Visible = True

                        LoadImage("Conversion\V_Notch.bmp")
                    End If

                    If (Me.FlumeType.SelectedIndex = 0) Then
                        m_ActualStateInfo(STATE_FLOW_FUNCTION).Prm(0).Visible = True
                        m_ActualStateInfo(STATE_FLOW_FUNCTION).Prm(1).Visible = True
                        m_ActualStateInfo(STATE_FLOW_FUNCTION).Prm(3).Visible = True
                        m_ActualStateInfo(STATE_FLOW_FUNCTION).Prm(4).Visible = True
                        m_ActualStateInfo(STATE_FLOW_FUNCTION).Prm(5).Visible = True

                        LoadImage("Conversion\Venturi-Rectangular.bmp")
                    End If

                    If (Me.FlumeType.SelectedIndex = 1) Then
                        m_ActualStateInfo(STATE_FLOW_FUNCTION).Prm(0).Visible = True
                        m_ActualStateInfo(STATE_FLOW_FUNCTION).Prm(1).Visible = True
                        m_ActualStateInfo(STATE_FLOW_FUNCTION).Prm(3).Visible = True
                        m_ActualStateInfo(STATE_FLOW_FUNCTION).Prm(4).Visible = True
                        m_ActualStateInfo(STATE_FLOW_FUNCTION).Prm(5).Visible = True
                        m_ActualStateInfo(STATE_FLOW_FUNCTION).Prm(6).Visible = True
                        m_ActualStateInfo(STATE_FLOW_FUNCTION).Prm(7).Visible = True

                        LoadImage("Conversion\Venturi-Trapezoidal.bmp")
                    End If

                    If (Me.FlumeType.SelectedIndex = 2) Then
                        m_ActualStateInfo(STATE_FLOW_FUNCTION).Prm(0).Visible = True
                        m_ActualStateInfo(STATE_FLOW_FUNCTION).Prm(1).Visible = True
                        m_ActualStateInfo(STATE_FLOW_FUNCTION).Prm(3).Visible = True
                        m_ActualStateInfo(STATE_FLOW_FUNCTION).Prm(4).Visible = True
                        m_ActualStateInfo(STATE_FLOW_FUNCTION).Prm(5).Visible = True
                        LoadImage("Conversion\Venturi-U.bmp")
                    End If

                    If (Me.FlumeType.SelectedIndex = 4) Then
                        m_ActualStateInfo(STATE_FLOW_FUNCTION).Prm(0).Visible = True
                        m_ActualStateInfo(STATE_FLOW_FUNCTION).Prm(1).Visible = True
                        m_ActualStateInfo(STATE_FLOW_FUNCTION).Prm(3).Visible = True
                        m_ActualStateInfo(STATE_FLOW_FUNCTION).Prm(4).Visible = True

                        LoadImage("Conversion\Rectangular_Notch.bmp")
                    End If

                Case STATE_LINEAR_FUNCTION
                    Me.TankShape.Visible = False
                    Me.TankShapeSelectorNext.Visible = False
                    Me.TankShapeSelectorBack.Visible = False
                    Me.FlumeType.Visible = False
                    Me.fgTable.Visible = False
                    Me.C1Chart1.Visible = False

                ' The table step shows the grid, the chart and the export button, and then redraws
                ' them from m_ActualTable.
                Case STATE_CONVERSION_TABLE
                    Me.TankShape.Visible = False
                    Me.FlumeType.Visible = False
                    Me.TankShapeSelectorNext.Visible = False
                    Me.TankShapeSelectorBack.Visible = False
                    Me.fgTable.Visible = True
                    Me.C1Chart1.Visible = True
                    Me.Export.Visible = True

                    m_DisplayLevelFormat = Me.FunctionArguments(3).Value
                    m_DisplayVolumeFormat = Me.FunctionArguments(7).Value
                    ' The direction is taken from the first two Y values. For an empty table these
                    ' are the zero-filled spare slots, so it comes out False.
                    m_ActualTable.IncreasingType = m_ActualTable.Y(0) < m_ActualTable.Y(1)

                    Me.UpdateFlexGrid()
                    Me.UpdateChart()
            End Select
        End With


        ' Returns focus to the control the user was editing, since the refresh may have moved it.
        If (Not m_SrcRaiseUpdate Is Nothing) Then
            m_SrcRaiseUpdate.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Both arguments are ignored; every call just raises the base class's update-data event.
    ''' </summary>
    Private Sub UpdateDB(ByVal a_WithUploadFromDB As Boolean, ByVal a_UpdateInfo As CLibTypes.eMethodUpdateInfo)
        Me.RaiseUpdateDataEvent()
    End Sub

#End Region


#Region "callback functions..."

    ''' <summary>
    ''' When the device write finishes, the page is enabled again and an update is raised.
    ''' </summary>
    Private Sub WriteOperationFinished() Handles MyBase.CommTransactionsFinished
        '******************************************************************************************************************************
        Me.Enabled = True
        '******************************************************************************************************************************

        UpdateDB(False, CLibTypes.eMethodUpdateInfo.TerminateFinish)
    End Sub

    ''' <summary>
    ''' When the write fails, the page is enabled again and the finished flag is cleared, so the
    ''' start page gets its buttons back and the wizard can be run again.
    ''' </summary>
    Private Sub WriteOperationFinishedWithError(ByVal a_args As IKS.DTM.PrivateFunctions.ICommunicationItemEventArgs) Handles MyBase.CommTransactionsFinishedWithError
        '******************************************************************************************************************************
        Me.Enabled = True
        '******************************************************************************************************************************

        m_DoNotExecuteSetupAnyMore = False
        UpdateGUI(True)
    End Sub

    ''' <summary>
    ''' Handler for every parameter control. It remembers the sender for UpdateGUI, stores the new
    ''' value in the sender's argument, converts the stored values when the sender is the length
    ''' unit (argument 0) or the volume unit (argument 4), and raises an update. The value is stored
    ''' before UpdateUnits runs, so the conversion reads the new unit from the argument. Errors are
    ''' swallowed.
    ''' </summary>
    Public Sub ValueChangedByUser(ByVal Sender As CParameter, ByVal Val As String)
        Try
            m_SrcRaiseUpdate = Sender

            With Me.FunctionArguments(Sender.ArgIndex)
                .Value = Val
            End With

            If (Sender.ArgIndex = 0) Then
                UpdateUnits(eConversionTableHeader.LengthUnit)
            End If
            If (Sender.ArgIndex = 4) Then
                UpdateUnits(eConversionTableHeader.VolumeUnit)
            End If

            UpdateDB(True, CLibTypes.eMethodUpdateInfo.StandardUpdate)
        Catch ex As Exception

        End Try
    End Sub

#End Region


#Region "CJaldetoAuxGUIMethod class implementations"

    Public Overrides Sub UpdateDataFromExternalControl(ByVal a_args() As IKS.DTM.PrivateFunctions.IFunctionArgument, ByVal a_env As IKS.DTM.PrivateFunctions.IAppEnvironment)
        MyBase.UpdateDataFromExternalControl(a_args, a_env)
    End Sub

    Private Sub WriteToDeviceBasicPrms()
        Dim args(2 - 1) As IKS.DTM.PrivateFunctions.IFunctionArgument

        args(0) = Me.FunctionArguments(5)

        Me.WriteToDevice(args)
    End Sub

    Public Overrides Sub UpdateDataToExternalControl(ByVal a_args() As IKS.DTM.PrivateFunctions.IFunctionArgument, ByVal a_env As IKS.DTM.PrivateFunctions.IAppEnvironment)
        MyBase.UpdateDataToExternalControl(a_args, a_env)
        UpdateGUI(True)
    End Sub

    ''' <summary>
    ''' Navigation handler for the wizard buttons, told apart by the button's Tag text. Cancel
    ''' restores inputs and returns to the start page. Next is refused while a visible control of
    ''' the current step is invalid. Otherwise the current step and the button pick the next step,
    ''' and Me.State is set to match so the progress bar follows. At the end m_ActualState takes
    ''' a_NewState and the page is refreshed; any exception is swallowed.
    ''' </summary>
    Protected Overrides Sub StateChanged(ByVal Sender As JALDETO.GUI.Controls.CJaldetoButton, ByVal a_NewState As Integer)
        Try
            If (Sender Is Nothing) Then Exit Sub

            Dim Btn As String
            Dim idxCol As Integer
            Dim idxPrm As Integer


            Dim prevState As T_StateInfo
            Dim prmChanged As CParameter

            ' Cleared so that the refresh after a step change reloads every control, with none
            ' treated as the one being edited.
            m_SrcRaiseUpdate = Nothing

            Btn = Sender.Tag
            If (Btn = "Cancel") Then
                'reset values of inputs
                For idxCol = 1 To m_ActualStateInfo.Length - 5
                    ' The outer bound is m_ActualStateInfo.Length - 5, which is 1 with six slots,
                    ' so this loop restores the arguments of the unit-step controls to their
                    ' InitialValue.
                    For idxPrm = 0 To m_ActualStateInfo(idxCol).Prm.Length - 1

                        With Me.FunctionArguments(m_ActualStateInfo(idxCol).Prm(idxPrm).ArgIndex)
                            .Value = m_ActualStateInfo(idxCol).Prm(idxPrm).InitialValue
                        End With
                    Next
                Next

                m_ActualState = STATE_INITIAL
                UpdateDB(False, CLibTypes.eMethodUpdateInfo.TerminateCancel)
                UpdateGUI(False)
                Exit Sub
            End If

            ' A copy of the step's structure, but its Prm array is the same array object, so the
            ' validity check sees the live controls.
            prevState = m_ActualStateInfo(m_ActualState)
            ' Next is refused while any shown parameter of the current state is invalid; Back and Cancel
            ' are not checked.
            If (Btn = "Next") AndAlso (Not prevState.Prm Is Nothing) Then
                For Each prmChanged In prevState.Prm
                    If (prmChanged.PrmInvalid) AndAlso prmChanged.Visible Then
                        Me.AppEnvironment.ShowMessage(Me.Translator.GetEntry("msg_InvalidParameter"), Me.Translator.GetEntry("Ctrl_ConversionSetup"), MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
                        ' Setting Me.State back to the current step keeps the progress bar from
                        ' advancing after a refused Next.
                        Me.State = m_ActualState
                        Exit Sub
                    End If
                Next
            End If

            Select Case m_ActualState
                Case STATE_UNIT_SELECTION
                    Select Case (Btn)
                        Case "Next"
                            ' Volume is the default. The selected volume unit code can override
                            ' it: "19" and "130" go to the flow step with Parshall preselected;
                            ' the length codes go straight to the table step as a linear
                            ' conversion, with no calculation; mass and volume codes stay on the
                            ' volume step with shape 1 preselected. Any other code stays on the
                            ' volume step with the current shape and titles.
                            a_NewState = STATE_VOLUME_FUNCTION
                            Me.State = a_NewState
                            m_ConversionType = eConversionType.VolumeType
                            Select Case m_ActualStateInfo(STATE_UNIT_SELECTION).Prm(1).Value
                                Case "19", "130"   'Cubic meter per hour, bbl per hour
                                    a_NewState = STATE_FLOW_FUNCTION
                                    Me.State = a_NewState
                                    m_ConversionType = eConversionType.FlowType
                                    ' Changing SelectedIndex raises the combo's
                                    ' SelectedIndexChanged handler, which calls UpdateGUI(False)
                                    ' while m_ActualState still names the unit step; the final
                                    ' refresh at the end of this method then shows the new step.
                                    Me.FlumeType.SelectedIndex = 5
                                    With Me.Translator
                                        m_VolumeText = .GetEntry("ConversionTable_Flow")
                                    End With

                                Case "44", "45", "47", "48", "49" 'Feet, Meter, Inches, Centimeter, Millimeter
                                    a_NewState = STATE_CONVERSION_TABLE
                                    Me.State = a_NewState
                                    m_ConversionType = eConversionType.LinearType
                                    With Me.Translator
                                        m_VolumeText = .GetEntry("ConversionTable_Level")
                                    End With

                                Case "61", "62", "64", "65"           'Kilogram, Kilopound, Millipound, pound 
                                    Me.TankShape.SelectedIndex = 1
                                    With Me.Translator
                                        m_VolumeText = .GetEntry("ConversionTable_Mass")
                                    End With

                                Case "40", "41", "42", "43", "46", "112" 'us gal, liter, us barrel, cubic meter, tonne, us barrel (TANK COMPATIBLE)
                                    Me.TankShape.SelectedIndex = 1
                                    With Me.Translator
                                        m_VolumeText = .GetEntry("ConversionTable_Volume")
                                    End With

                            End Select
                        Case Else

                    End Select

                Case STATE_VOLUME_FUNCTION
                    Select Case (Btn)
                        Case "Next"
                            a_NewState = STATE_CONVERSION_TABLE
                            Me.State = a_NewState
                            ' The table is computed after the step change is signalled but before
                            ' m_ActualState changes, using the display formats that UpdateGUI read
                            ' while the volume step was showing.
                            CalculateVolumeConversionTable()

                        Case "Back"
                            a_NewState = STATE_UNIT_SELECTION
                            Me.State = a_NewState

                    End Select

                Case STATE_FLOW_FUNCTION
                    Select Case (Btn)
                        Case "Next"
                            a_NewState = STATE_CONVERSION_TABLE
                            Me.State = a_NewState
                            CalculateFlowConversionTable()

                        Case "Back"
                            a_NewState = STATE_UNIT_SELECTION
                            Me.State = a_NewState

                        Case Else

                    End Select

                Case STATE_LINEAR_FUNCTION
                    Select Case (Btn)
                        Case "Next"
                            a_NewState = STATE_CONVERSION_TABLE
                            Me.State = a_NewState
                        Case "Back"
                            a_NewState = STATE_UNIT_SELECTION
                            Me.State = a_NewState
                    End Select
                Case STATE_INITIAL

                ' On the table step, Back returns to the step that produced the table: flow,
                ' volume, or the unit step for a linear conversion.
                Case STATE_CONVERSION_TABLE
                    Select Case (Btn)

                        Case "Back"
                            If (m_ConversionType = eConversionType.FlowType) Then
                                a_NewState = STATE_FLOW_FUNCTION
                                Me.State = a_NewState
                            End If
                            If (m_ConversionType = eConversionType.LinearType) Then
                                a_NewState = STATE_UNIT_SELECTION
                                Me.State = a_NewState
                            End If
                            If (m_ConversionType = eConversionType.VolumeType) Then
                                a_NewState = STATE_VOLUME_FUNCTION
                                Me.State = a_NewState
                            End If

                        Case "Next"
                            ' Pressing Next here marks the wizard as finished even when nothing
                            ' changed. The arguments and an update are written only when
                            ' IsTableModified finds a difference. m_ActualState then becomes
                            ' whatever a_NewState the caller supplied.
                            m_DoNotExecuteSetupAnyMore = True       'disable further access to this method

                            If (Me.IsTableModified) Then
                                ' Writes the table back in the layout CreateTable reads: the row
                                ' count in argument 8, X at 11 + i and Y at 41 + i. Arguments for
                                ' rows beyond the new size keep their old values.
                                Me.FunctionArguments(8).IntValue = m_ActualTable.TableSize
                                For idxPrm = 0 To m_ActualTable.TableSize - 1
                                    Me.FunctionArguments(idxPrm + TABLE_HEADER_SIZE).DoubleValue = m_ActualTable.X(idxPrm)
                                    Me.FunctionArguments(idxPrm + TABLE_HEADER_SIZE + MAX_TABLE_SIZE).DoubleValue = m_ActualTable.Y(idxPrm)
                                Next
                                UpdateDB(False, CLibTypes.eMethodUpdateInfo.TerminateFinish)
                            End If
                    End Select

            End Select

            m_ActualState = a_NewState
            UpdateGUI(True)

        Catch exc As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Builds a 30-row level-to-flow table for the selected flume type. Each input is rounded
    ''' through the display format, written back to its control's text, parsed, and converted to
    ''' meters. The level then runs from 0 to the maximum level Prm(0) in 29 equal steps. Each row
    ''' stores the level in the user's unit and the flow times 3600 (per hour, scaled again for unit
    ''' code "130") in both m_ActualTable and the grid, and the chart is refreshed at the end. An
    ''' unselected flume (-1) leaves the table unchanged.
    ''' </summary>
    Private Sub CalculateFlowConversionTable()
        Dim idxPrm As Integer
        Dim iRow As Integer
        Dim iLevelX As Double
        Dim iVolumeY As Double
        Dim sValueTemp1 As String
        Dim sValueTemp2 As String


        Dim x_Max As Double
        Dim x_Min As Double
        Dim x_Step As Double
        Dim level As Double
        Dim onePercent As Double

        Select Case Me.FlumeType.SelectedIndex
            ' Parshall flume: the flow is kVenturi * level ^ mVenturi, with both factors taken
            ' from the throat width Prm(1) in meters.
            Case 5
                ' Calculation of Parshall 
                sValueTemp1 = Functions.CUtils.GetFormattedValue(m_ActualStateInfo(STATE_FLOW_FUNCTION).Prm(1).Value, m_DisplayLevelFormat)
                Functions.CUtils.SetDecimalSeparator(sValueTemp1)
                m_ActualStateInfo(STATE_FLOW_FUNCTION).Prm(1).Text = sValueTemp1

                ' The input is parsed from the rounded text, so the calculation uses exactly the
                ' value the user now sees in the control and not the unrounded one.
                Dim BWidth As Double = Convert.ToDouble(sValueTemp1)
                sValueTemp1 = Functions.CUtils.GetFormattedValue(m_ActualStateInfo(STATE_FLOW_FUNCTION).Prm(0).Value, m_DisplayLevelFormat)
                Functions.CUtils.SetDecimalSeparator(sValueTemp1)
                m_ActualStateInfo(STATE_FLOW_FUNCTION).Prm(0).Text = sValueTemp1

                Dim cutthroatWidth As Double = Convert.ToDouble(sValueTemp1)     'length of the cutthroat 

                ' GetNewUnitValue returns 0 for any length code it does not list, which would make
                ' every dimension, and therefore every row, zero.
                BWidth = GetNewUnitValue(BWidth, Convert.ToInt16(m_ActualStateInfo(STATE_UNIT_SELECTION).Prm(0).Value))
                cutthroatWidth = GetNewUnitValue(cutthroatWidth, Convert.ToInt16(m_ActualStateInfo(STATE_UNIT_SELECTION).Prm(0).Value))

                Dim kVenturi As Double                           'Factor for calculating the flowrate
                Dim mVenturi As Double

                ' Width bands are half-open, lower bound included and upper excluded, and cover
                ' every width, so exactly one band sets the factors. For example, a width of 0.3 m
                ' falls in [0.275, 0.4) and gives k = 0.679, m = 1.521; at a level of 0.1 m the
                ' flow is 0.679 * 0.1 ^ 1.521, about 0.0205, which becomes about 73.7 after the
                ' per-hour scaling.
                If BWidth < 0.2 Then
                    kVenturi = 0.381
                    mVenturi = 1.58
                End If
                If (BWidth >= 0.2) And (BWidth < 0.275) Then
                    kVenturi = 0.561
                    mVenturi = 1.513
                End If
                If (BWidth >= 0.275) And (BWidth < 0.4) Then
                    kVenturi = 0.679
                    mVenturi = 1.521
                End If
                If (BWidth >= 0.4) And (BWidth < 0.525) Then
                    kVenturi = 1.038
                    mVenturi = 1.537
                End If
                If (BWidth >= 0.525) And (BWidth < 0.675) Then
                    kVenturi = 1.403
                    mVenturi = 1.548
                End If
                If (BWidth >= 0.675) And (BWidth < 0.825) Then
                    kVenturi = 1.772
                    mVenturi = 1.557
                End If
                If (BWidth >= 0.825) And (BWidth < 0.95) Then
                    kVenturi = 2.147
                    mVenturi = 1.565
                End If
                If (BWidth >= 0.95) And (BWidth < 1.1) Then
                    kVenturi = 2.397
                    mVenturi = 1.569
                End If
                If (BWidth >= 1.1) And (BWidth < 1.35) Then
                    kVenturi = 2.904
                    mVenturi = 1.577
                End If
                If (BWidth >= 1.35) And (BWidth < 1.65) Then
                    kVenturi = 3.668
                    mVenturi = 1.586
                End If
                If (BWidth >= 1.65) And (BWidth < 1.95) Then
                    kVenturi = 4.44
                    mVenturi = 1.593
                End If
                If (BWidth >= 1.95) And (BWidth < 2.25) Then
                    kVenturi = 5.222
                    mVenturi = 1.599
                End If
                If (BWidth >= 2.25) And (BWidth < 2.7) Then
                    kVenturi = 6.004
                    mVenturi = 1.605
                End If
                If (BWidth >= 2.7) And (BWidth < 3.3) Then
                    kVenturi = 7.463
                    mVenturi = 1.6
                End If
                If (BWidth >= 3.3) And (BWidth < 4.0) Then
                    kVenturi = 8.859
                    mVenturi = 1.6
                End If
                If (BWidth >= 4.0) And (BWidth < 5.25) Then
                    kVenturi = 10.96
                    mVenturi = 1.6
                End If
                If (BWidth >= 5.25) And (BWidth < 6.85) Then
                    kVenturi = 14.45
                    mVenturi = 1.6
                End If
                If (BWidth >= 6.85) And (BWidth < 8.35) Then
                    kVenturi = 17.94
                    mVenturi = 1.6
                End If
                If (BWidth >= 8.35) And (BWidth < 10.7) Then
                    kVenturi = 21.44
                    mVenturi = 1.6
                End If
                If (BWidth >= 10.7) And (BWidth < 13.7) Then
                    kVenturi = 28.43
                    mVenturi = 1.6
                End If
                If (BWidth >= 13.7) Then
                    kVenturi = 35.41
                    mVenturi = 1.6
                End If

                ' Dividing by 29 gives 30 rows that include both 0 and the maximum. For example, a
                ' maximum of 0.58 m gives rows 0, 0.02, ... 0.58.
                onePercent = cutthroatWidth / 29

                iRow = 0

                level = 0

                While (iRow < MAX_TABLE_SIZE)
                    ' Levels are computed in meters and converted back to the selected length unit
                    ' only for storage and display.
                    iLevelX = ConvertInUserUnitValue(level, Convert.ToInt16(m_ActualStateInfo(STATE_UNIT_SELECTION).Prm(0).Value))
                    m_ActualTable.X(iRow) = iLevelX
                    sValueTemp1 = Functions.CUtils.GetFormattedValue(m_ActualTable.X(iRow), m_DisplayLevelFormat)
                    Functions.CUtils.SetDecimalSeparator(sValueTemp1)
                    ' The grid receives the rounded value while m_ActualTable keeps full
                    ' precision; the chart is drawn from the grid.
                    Me.fgTable.Item(iRow + 1, LEVEL_COLUMN_IDX) = CDbl(sValueTemp1)

                    iVolumeY = kVenturi * Math.Pow(level, mVenturi)

                    iVolumeY = iVolumeY * 3600                'Flowrate per hour
                    If m_ActualStateInfo(STATE_UNIT_SELECTION).Prm(1).Value = "130" Then
                        iVolumeY = (iVolumeY * 35.31466672)
                    End If
                    m_ActualTable.Y(iRow) = iVolumeY
                    sValueTemp1 = Functions.CUtils.GetFormattedValue(m_ActualTable.Y(iRow), m_DisplayVolumeFormat)
                    Functions.CUtils.SetDecimalSeparator(sValueTemp1)
                    Me.fgTable.Item(iRow + 1, VOLUME_COLUMN_IDX) = CDbl(sValueTemp1)

                    iRow = iRow + 1
                    level += onePercent
                    ' TableSize is raised inside the loop, so it always equals the number of rows
                    ' written, and it ends at 30.
                    m_ActualTable.TableSize = iRow
                End While

                Me.UploadTableToChart()
            Case 3
                'V-Notch
                sValueTemp1 = Functions.CUtils.GetFormattedValue(m_ActualStateInfo(STATE_FLOW_FUNCTION).Prm(2).Value, "%3.2lf")
                ' V-notch: the notch angle Prm(2) is rounded with a fixed two-decimal format
                ' instead of the level format, and it is not unit-converted.
                Functions.CUtils.SetDecimalSeparator(sValueTemp1)
                m_ActualStateInfo(STATE_FLOW_FUNCTION).Prm(2).Text = sValueTemp1



                Dim alpha As Double = Convert.ToDouble(sValueTemp1)

                sValueTemp1 = Functions.CUtils.GetFormattedValue(m_ActualStateInfo(STATE_FLOW_FUNCTION).Prm(0).Value, m_DisplayLevelFormat)
                Functions.CUtils.SetDecimalSeparator(sValueTemp1)
                m_ActualStateInfo(STATE_FLOW_FUNCTION).Prm(0).Text = sValueTemp1

                Dim cutthroatWidth As Double = Convert.ToDouble(sValueTemp1)     'length of the cutthroat 

                cutthroatWidth = GetNewUnitValue(cutthroatWidth, Convert.ToInt16(m_ActualStateInfo(STATE_UNIT_SELECTION).Prm(0).Value))

                ' Two cubic polynomials in the angle give x_Max, scaled down by 1000 and then
                ' added to every level, and x_Min, used as a coefficient in the flow formula.
                x_Max = -0.00000322916667 * alpha ^ 3 + 0.0010151784 * alpha ^ 2 - 0.1074047 * alpha + 4.618
                x_Max /= 1000
                x_Min = -0.0000000244 * alpha ^ 3 + 1.0800000000000002E-05 * alpha ^ 2 - 0.00115 * alpha + 0.6120000000000001
                onePercent = cutthroatWidth / 29

                iRow = 0

                level = 0

                While (iRow < MAX_TABLE_SIZE)
                    iLevelX = ConvertInUserUnitValue(level, Convert.ToInt16(m_ActualStateInfo(STATE_UNIT_SELECTION).Prm(0).Value))
                    m_ActualTable.X(iRow) = iLevelX
                    sValueTemp1 = Functions.CUtils.GetFormattedValue(m_ActualTable.X(iRow), m_DisplayLevelFormat)
                    Functions.CUtils.SetDecimalSeparator(sValueTemp1)
                    Me.fgTable.Item(iRow + 1, LEVEL_COLUMN_IDX) = CDbl(sValueTemp1)

                    ' (alpha * PI) / 360 is half the notch angle in radians; for example, a 90
                    ' degree notch gives tan(pi / 4) = 1.
                    iVolumeY = (x_Min * (8 / 15) * Math.Tan((alpha * Math.PI) / 360) * 4.4294469180700204 * (level + x_Max) ^ (5 / 2))

                    iVolumeY = iVolumeY * 3600                'Flowrate per hour
                    If m_ActualStateInfo(STATE_UNIT_SELECTION).Prm(1).Value = "130" Then
                        iVolumeY = (iVolumeY * 35.31466672)
                    End If
                    m_ActualTable.Y(iRow) = iVolumeY
                    sValueTemp1 = Functions.CUtils.GetFormattedValue(m_ActualTable.Y(iRow), m_DisplayVolumeFormat)
                    Functions.CUtils.SetDecimalSeparator(sValueTemp1)
                    Me.fgTable.Item(iRow + 1, VOLUME_COLUMN_IDX) = CDbl(sValueTemp1)

                    iRow = iRow + 1
                    level += onePercent
                    m_ActualTable.TableSize = iRow
                End While

                Me.UploadTableToChart()
            Case 4
                'rectangular notch
                sValueTemp1 = Functions.CUtils.GetFormattedValue(m_ActualStateInfo(STATE_FLOW_FUNCTION).Prm(1).Value, m_DisplayLevelFormat)
                ' Rectangular notch: the flow uses a level-dependent coefficient kNotch and the
                ' notch width corrected by widthCorrection.
                Functions.CUtils.SetDecimalSeparator(sValueTemp1)
                m_ActualStateInfo(STATE_FLOW_FUNCTION).Prm(1).Text = sValueTemp1

                Dim weirLength As Double = Convert.ToDouble(sValueTemp1)     'length of the notch 
                sValueTemp1 = Functions.CUtils.GetFormattedValue(m_ActualStateInfo(STATE_FLOW_FUNCTION).Prm(4).Value, m_DisplayLevelFormat)
                Functions.CUtils.SetDecimalSeparator(sValueTemp1)
                m_ActualStateInfo(STATE_FLOW_FUNCTION).Prm(4).Text = sValueTemp1

                Dim heightWeirCrest As Double = Convert.ToDouble(sValueTemp1)
                sValueTemp1 = Functions.CUtils.GetFormattedValue(m_ActualStateInfo(STATE_FLOW_FUNCTION).Prm(3).Value, m_DisplayLevelFormat)
                Functions.CUtils.SetDecimalSeparator(sValueTemp1)
                m_ActualStateInfo(STATE_FLOW_FUNCTION).Prm(3).Text = sValueTemp1

                Dim radiusNotchFrom As Double = Convert.ToDouble(sValueTemp1)

                sValueTemp1 = Functions.CUtils.GetFormattedValue(m_ActualStateInfo(STATE_FLOW_FUNCTION).Prm(0).Value, m_DisplayLevelFormat)
                Functions.CUtils.SetDecimalSeparator(sValueTemp1)
                m_ActualStateInfo(STATE_FLOW_FUNCTION).Prm(0).Text = sValueTemp1

                Dim cutthroatWidth As Double = Convert.ToDouble(sValueTemp1)     'length of the cutthroat 

                cutthroatWidth = GetNewUnitValue(cutthroatWidth, Convert.ToInt16(m_ActualStateInfo(STATE_UNIT_SELECTION).Prm(0).Value))
                weirLength = GetNewUnitValue(weirLength, Convert.ToInt16(m_ActualStateInfo(STATE_UNIT_SELECTION).Prm(0).Value))
                heightWeirCrest = GetNewUnitValue(heightWeirCrest, Convert.ToInt16(m_ActualStateInfo(STATE_UNIT_SELECTION).Prm(0).Value))
                radiusNotchFrom = GetNewUnitValue(radiusNotchFrom, Convert.ToInt16(m_ActualStateInfo(STATE_UNIT_SELECTION).Prm(0).Value))

                Dim weirLengthDivByNotchLength As Double           'ratio used for the discharge coefficient
                Dim kNotch As Double                           'Factor for calculating the flowrate
                Dim widthCorrection As Double

                ' The ratio of Prm(1) to Prm(4) selects the coefficient band below and is also the
                ' input of the width correction polynomial.
                weirLengthDivByNotchLength = weirLength / heightWeirCrest

                ' The polynomial is scaled down by 1000. At a ratio of 0 the correction is 2.4 /
                ' 1000 = 0.0024; at a ratio of 1 the terms sum to about -0.896, giving about
                ' -0.0009.
                widthCorrection = -85.938 * weirLengthDivByNotchLength ^ 5 + 140.63 * weirLengthDivByNotchLength ^ 4 - 76.563 * weirLengthDivByNotchLength ^ 3 + 20.625 * weirLengthDivByNotchLength ^ 2 - 2.05 * weirLengthDivByNotchLength + 2.4
                widthCorrection /= 1000

                onePercent = cutthroatWidth / 29



                iRow = 0

                level = 0

                While (iRow < MAX_TABLE_SIZE)
                    iLevelX = ConvertInUserUnitValue(level, Convert.ToInt16(m_ActualStateInfo(STATE_UNIT_SELECTION).Prm(0).Value))
                    m_ActualTable.X(iRow) = iLevelX
                    sValueTemp1 = Functions.CUtils.GetFormattedValue(m_ActualTable.X(iRow), m_DisplayLevelFormat)
                    Functions.CUtils.SetDecimalSeparator(sValueTemp1)
                    Me.fgTable.Item(iRow + 1, LEVEL_COLUMN_IDX) = CDbl(sValueTemp1)

                    ' A zero Prm(3) is replaced by a tiny value so that the level /
                    ' radiusNotchFrom terms below never divide by zero.
                    If radiusNotchFrom = 0 Then
                        radiusNotchFrom = 0.00000001
                    End If

                    ' The ratio bands are half-open and cover every value, so kNotch is always
                    ' set. For example, a ratio of 0.5 gives 0.592 + 0.01 * level /
                    ' radiusNotchFrom.
                    If weirLengthDivByNotchLength >= 0.95 Then
                        kNotch = 0.602 + 0.075 * level / radiusNotchFrom
                    End If
                    If (weirLengthDivByNotchLength >= 0.85) And (weirLengthDivByNotchLength < 0.95) Then
                        kNotch = 0.598 + 0.064 * level / radiusNotchFrom
                    End If
                    If (weirLengthDivByNotchLength >= 0.75) And (weirLengthDivByNotchLength < 0.85) Then
                        kNotch = 0.596 + 0.045 * level / radiusNotchFrom
                    End If
                    If (weirLengthDivByNotchLength >= 0.65) And (weirLengthDivByNotchLength < 0.75) Then
                        kNotch = 0.594 + 0.03 * level / radiusNotchFrom
                    End If
                    If (weirLengthDivByNotchLength >= 0.55) And (weirLengthDivByNotchLength < 0.65) Then
                        kNotch = 0.593 + 0.018 * level / radiusNotchFrom
                    End If
                    If (weirLengthDivByNotchLength >= 0.45) And (weirLengthDivByNotchLength < 0.55) Then
                        kNotch = 0.592 + 0.01 * level / radiusNotchFrom
                    End If
                    If (weirLengthDivByNotchLength >= 0.3) And (weirLengthDivByNotchLength < 0.45) Then
                        kNotch = 0.591 + 0.0058 * level / radiusNotchFrom
                    End If
                    If (weirLengthDivByNotchLength >= 0.1) And (weirLengthDivByNotchLength < 0.3) Then
                        kNotch = 0.589 + 0.0018 * level / radiusNotchFrom
                    End If
                    If (weirLengthDivByNotchLength < 0.1) Then
                        kNotch = 0.587 + 0.0023 * level / radiusNotchFrom
                    End If

                    ' Adding 0.001 to the level makes even the first row, at level 0, yield a
                    ' small positive flow.
                    iVolumeY = (kNotch * (2 / 3) * 4.4294469180700204 * (weirLength + widthCorrection) * (level + 0.001) ^ 1.5)
                    iVolumeY = iVolumeY * 3600                'Flowrate per hour
                    If m_ActualStateInfo(STATE_UNIT_SELECTION).Prm(1).Value = "130" Then
                        iVolumeY = (iVolumeY * 35.31466672)
                    End If
                    m_ActualTable.Y(iRow) = iVolumeY
                    sValueTemp1 = Functions.CUtils.GetFormattedValue(m_ActualTable.Y(iRow), m_DisplayVolumeFormat)
                    Functions.CUtils.SetDecimalSeparator(sValueTemp1)
                    Me.fgTable.Item(iRow + 1, VOLUME_COLUMN_IDX) = CDbl(sValueTemp1)

                    iRow = iRow + 1
                    level += onePercent
                    m_ActualTable.TableSize = iRow
                End While

                Me.UploadTableToChart()

            Case 0
                'Rectangular Weir

                sValueTemp1 = Functions.CUtils.GetFormattedValue(m_ActualStateInfo(STATE_FLOW_FUNCTION).Prm(1).Value, m_DisplayLevelFormat)
                ' Rectangular case: the flow uses a velocity factor alpha and a correction factor
                ' Zaehler found by searching, for every level above 1 mm.
                Functions.CUtils.SetDecimalSeparator(sValueTemp1)
                m_ActualStateInfo(STATE_FLOW_FUNCTION).Prm(1).Text = sValueTemp1
                Dim weirLength As Double = Convert.ToDouble(sValueTemp1)                'length of the weir 

                sValueTemp1 = Functions.CUtils.GetFormattedValue(m_ActualStateInfo(STATE_FLOW_FUNCTION).Prm(4).Value, m_DisplayLevelFormat)
                Functions.CUtils.SetDecimalSeparator(sValueTemp1)
                m_ActualStateInfo(STATE_FLOW_FUNCTION).Prm(4).Text = sValueTemp1

                Dim heightWeirCrest As Double = Convert.ToDouble(sValueTemp1)

                sValueTemp1 = Functions.CUtils.GetFormattedValue(m_ActualStateInfo(STATE_FLOW_FUNCTION).Prm(3).Value, m_DisplayLevelFormat)
                Functions.CUtils.SetDecimalSeparator(sValueTemp1)
                m_ActualStateInfo(STATE_FLOW_FUNCTION).Prm(3).Text = sValueTemp1

                Dim radiusWeirFrom As Double = Convert.ToDouble(sValueTemp1)

                sValueTemp1 = Functions.CUtils.GetFormattedValue(m_ActualStateInfo(STATE_FLOW_FUNCTION).Prm(0).Value, m_DisplayLevelFormat)
                Functions.CUtils.SetDecimalSeparator(sValueTemp1)
                m_ActualStateInfo(STATE_FLOW_FUNCTION).Prm(0).Text = sValueTemp1
                Dim cutthroatWidth As Double = Convert.ToDouble(sValueTemp1)     'length of the cutthroat 

                sValueTemp1 = Functions.CUtils.GetFormattedValue(m_ActualStateInfo(STATE_FLOW_FUNCTION).Prm(5).Value, m_DisplayLevelFormat)
                Functions.CUtils.SetDecimalSeparator(sValueTemp1)
                m_ActualStateInfo(STATE_FLOW_FUNCTION).Prm(5).Text = sValueTemp1

                Dim cutthroatHeight As Double = Convert.ToDouble(sValueTemp1)     'height of the cutthroat
                cutthroatWidth = GetNewUnitValue(cutthroatWidth, Convert.ToInt16(m_ActualStateInfo(STATE_UNIT_SELECTION).Prm(0).Value))
                weirLength = GetNewUnitValue(weirLength, Convert.ToInt16(m_ActualStateInfo(STATE_UNIT_SELECTION).Prm(0).Value))
                heightWeirCrest = GetNewUnitValue(heightWeirCrest, Convert.ToInt16(m_ActualStateInfo(STATE_UNIT_SELECTION).Prm(0).Value))
                radiusWeirFrom = GetNewUnitValue(radiusWeirFrom, Convert.ToInt16(m_ActualStateInfo(STATE_UNIT_SELECTION).Prm(0).Value))
                cutthroatHeight = GetNewUnitValue(cutthroatHeight, Convert.ToInt16(m_ActualStateInfo(STATE_UNIT_SELECTION).Prm(0).Value))
                'Declaration for the big calculation of the rectangular weir
                Dim alpha As Double              'velocity coefficient 
                Dim average As Double
                Dim Zaehler As Double
                Dim value1 As Double
                Dim Value2 As Double
                Dim difference As Double
                Dim iterate As Boolean
                Dim counter As Double

                onePercent = cutthroatWidth / 29

                iRow = 0

                level = 0

                While (iRow < MAX_TABLE_SIZE)       'LOOP for calculating the flow rate
                    iLevelX = ConvertInUserUnitValue(level, Convert.ToInt16(m_ActualStateInfo(STATE_UNIT_SELECTION).Prm(0).Value))
                    m_ActualTable.X(iRow) = iLevelX
                    sValueTemp1 = Functions.CUtils.GetFormattedValue(m_ActualTable.X(iRow), m_DisplayLevelFormat)
                    Functions.CUtils.SetDecimalSeparator(sValueTemp1)
                    Me.fgTable.Item(iRow + 1, LEVEL_COLUMN_IDX) = CDbl(sValueTemp1)

                    ' Levels of 1 mm or less give zero flow; this also keeps the division by level
                    ' in alpha away from zero.
                    If level > 0.001 Then
                        alpha = (1 - 0.006 * cutthroatHeight / weirLength) * (1 - (0.003 * cutthroatHeight / level)) ^ (1.5)           'factor alpha

                        average = heightWeirCrest * (radiusWeirFrom + level)

                        Try
                            Zaehler = 1
                            ' The search runs only while level * weirLength * alpha / average is
                            ' below 0.93; otherwise Zaehler stays at its start value of 1.
                            If level * weirLength * alpha / average < 0.93 Then
                                iterate = True
                                counter = 0
                                ' A linear search for the Zaehler at which sqrt(Zaehler ^ (2/3) -
                                ' 1) matches the right-hand term to within 0.0001. It starts at 1,
                                ' where the left side is 0, and steps by 0.000001. It stops after
                                ' at most 100001 passes, so Zaehler never exceeds about 1.1.
                                While iterate
                                    value1 = (Zaehler ^ (2 / 3) - 1) ^ 0.5
                                    Value2 = 2 * weirLength * level * Zaehler * alpha / (5.196152422706632 * average)
                                    If value1 > Value2 Then
                                        difference = value1 - Value2
                                    Else
                                        difference = Value2 - value1
                                    End If
                                    If difference < 0.0001 Then
                                        iterate = False
                                    Else
                                        iterate = True
                                        Zaehler = Zaehler + 0.000001
                                    End If
                                    counter = counter + 1
                                    If counter > 100000 Then
                                        iterate = False
                                    End If
                                End While
                            End If
                        Catch ex As Exception
                            'for the moment nothing
                        End Try

                        ' Zaehler carries its last search value into the formula, even when the
                        ' search hit its pass limit.
                        iVolumeY = (weirLength * alpha * Zaehler * 3.132091952673165 * (2 * level / 3) ^ (3 / 2))       ' Calculation for the flowrate 
                    Else
                        iVolumeY = 0
                    End If

                    iVolumeY = iVolumeY * 3600                'Flowrate per hour

                    If m_ActualStateInfo(STATE_UNIT_SELECTION).Prm(1).Value = "130" Then
                        iVolumeY = iVolumeY * 35.31466672     'Convert to bbl per hour
                    End If
                    m_ActualTable.Y(iRow) = iVolumeY
                    sValueTemp1 = Functions.CUtils.GetFormattedValue(m_ActualTable.Y(iRow), m_DisplayVolumeFormat)
                    Functions.CUtils.SetDecimalSeparator(sValueTemp1)
                    Me.fgTable.Item(iRow + 1, VOLUME_COLUMN_IDX) = CDbl(sValueTemp1)

                    iRow = iRow + 1
                    level += onePercent
                    m_ActualTable.TableSize = iRow
                End While

                Me.UploadTableToChart()

            Case 1
                'Trapezoid Weir
                sValueTemp1 = Functions.CUtils.GetFormattedValue(m_ActualStateInfo(STATE_FLOW_FUNCTION).Prm(1).Value, m_DisplayLevelFormat)
                ' Trapezoid case: like the rectangular one, but with a side-slope factor, a flow
                ' area that widens with level, and an extra coefficient betaCoeff refined over
                ' four passes.
                Functions.CUtils.SetDecimalSeparator(sValueTemp1)
                m_ActualStateInfo(STATE_FLOW_FUNCTION).Prm(1).Text = sValueTemp1

                Dim weirLength As Double = Convert.ToDouble(sValueTemp1)

                sValueTemp1 = Functions.CUtils.GetFormattedValue(m_ActualStateInfo(STATE_FLOW_FUNCTION).Prm(4).Value, m_DisplayLevelFormat)
                Functions.CUtils.SetDecimalSeparator(sValueTemp1)
                m_ActualStateInfo(STATE_FLOW_FUNCTION).Prm(4).Text = sValueTemp1

                Dim heightWeirCrest As Double = Convert.ToDouble(sValueTemp1)

                sValueTemp1 = Functions.CUtils.GetFormattedValue(m_ActualStateInfo(STATE_FLOW_FUNCTION).Prm(3).Value, m_DisplayLevelFormat)
                Functions.CUtils.SetDecimalSeparator(sValueTemp1)
                m_ActualStateInfo(STATE_FLOW_FUNCTION).Prm(3).Text = sValueTemp1

                Dim radiusWeirFrom As Double = Convert.ToDouble(sValueTemp1)

                sValueTemp1 = Functions.CUtils.GetFormattedValue(m_ActualStateInfo(STATE_FLOW_FUNCTION).Prm(0).Value, m_DisplayLevelFormat)
                Functions.CUtils.SetDecimalSeparator(sValueTemp1)
                m_ActualStateInfo(STATE_FLOW_FUNCTION).Prm(0).Text = sValueTemp1

                Dim cutthroatWidth As Double = Convert.ToDouble(sValueTemp1)     'length of the cutthroat

                sValueTemp1 = Functions.CUtils.GetFormattedValue(m_ActualStateInfo(STATE_FLOW_FUNCTION).Prm(5).Value, m_DisplayLevelFormat)
                Functions.CUtils.SetDecimalSeparator(sValueTemp1)
                m_ActualStateInfo(STATE_FLOW_FUNCTION).Prm(5).Text = sValueTemp1

                Dim cutthroatHeight As Double = Convert.ToDouble(sValueTemp1)     'height of the cutthroat

                ' The two slope inputs Prm(6) and Prm(7) use a fixed three-decimal format and are
                ' not converted to meters, unlike the lengths.
                sValueTemp1 = Functions.CUtils.GetFormattedValue(m_ActualStateInfo(STATE_FLOW_FUNCTION).Prm(6).Value, "%3.3lf")
                Functions.CUtils.SetDecimalSeparator(sValueTemp1)
                m_ActualStateInfo(STATE_FLOW_FUNCTION).Prm(6).Text = sValueTemp1

                Dim alphaTrapez As Double = Convert.ToDouble(sValueTemp1)     'Angle for the Cutthroat

                sValueTemp1 = Functions.CUtils.GetFormattedValue(m_ActualStateInfo(STATE_FLOW_FUNCTION).Prm(7).Value, "%3.3lf")
                Functions.CUtils.SetDecimalSeparator(sValueTemp1)
                m_ActualStateInfo(STATE_FLOW_FUNCTION).Prm(7).Text = sValueTemp1

                Dim betaTrapez As Double = Convert.ToDouble(sValueTemp1)

                cutthroatWidth = GetNewUnitValue(cutthroatWidth, Convert.ToInt16(m_ActualStateInfo(STATE_UNIT_SELECTION).Prm(0).Value))
                weirLength = GetNewUnitValue(weirLength, Convert.ToInt16(m_ActualStateInfo(STATE_UNIT_SELECTION).Prm(0).Value))
                heightWeirCrest = GetNewUnitValue(heightWeirCrest, Convert.ToInt16(m_ActualStateInfo(STATE_UNIT_SELECTION).Prm(0).Value))
                radiusWeirFrom = GetNewUnitValue(radiusWeirFrom, Convert.ToInt16(m_ActualStateInfo(STATE_UNIT_SELECTION).Prm(0).Value))
                cutthroatHeight = GetNewUnitValue(cutthroatHeight, Convert.ToInt16(m_ActualStateInfo(STATE_UNIT_SELECTION).Prm(0).Value))
                'Declaration for the big calculation of the trapezoidal weir
                Dim slopeFactor As Double
                Dim value4 As Double             'velocity coefficient

                Dim value5 As Double             'the flow area

                Dim aCoefficient As Double

                Dim iIteration As Integer

                Dim betaCoeff As Double
                Dim relativeLevel As Double
                Dim value1 As Double
                Dim Value2 As Double
                Dim difference As Double
                Dim iterate As Boolean
                Dim counter As Double

                ' For example, alphaTrapez 0 gives a slopeFactor of 1, and alphaTrapez 3 gives
                ' sqrt(4) - 3 = -1.
                slopeFactor = (1 + alphaTrapez) ^ 0.5 - alphaTrapez

                onePercent = cutthroatWidth / 29
                iRow = 0

                level = 0

                While (iRow < MAX_TABLE_SIZE)
                    iLevelX = ConvertInUserUnitValue(level, Convert.ToInt16(m_ActualStateInfo(STATE_UNIT_SELECTION).Prm(0).Value))
                    m_ActualTable.X(iRow) = iLevelX
                    sValueTemp1 = Functions.CUtils.GetFormattedValue(m_ActualTable.X(iRow), m_DisplayLevelFormat)
                    Functions.CUtils.SetDecimalSeparator(sValueTemp1)
                    Me.fgTable.Item(iRow + 1, LEVEL_COLUMN_IDX) = CDbl(sValueTemp1)

                    If level > 0.001 Then
                        value4 = (1 - 0.006 * slopeFactor * cutthroatHeight / weirLength) * (1 - (0.003 * cutthroatHeight / level)) ^ (1.5)           'factor alpha
                        ' Flow area of the trapezoid at the water height radiusWeirFrom + level:
                        ' that height times the width Prm(4) plus betaTrapez times the height.
                        value5 = (radiusWeirFrom + level) * (heightWeirCrest + betaTrapez * (radiusWeirFrom + level))
                        aCoefficient = 1

                        iIteration = 0
                        ' Each of the four passes recomputes betaCoeff from the current
                        ' aCoefficient and resumes the search from where the previous pass
                        ' stopped. aCoefficient goes back to 1 only at the next row.
                        While (iIteration < 4)
                            iIteration = iIteration + 1
                            relativeLevel = alphaTrapez * level / weirLength * aCoefficient ^ (2 / 3)
                            ' betaCoeff comes from one of two cubic fits, split at relativeLevel
                            ' 2.
                            If relativeLevel < 2 Then
                                betaCoeff = -0.0477 * relativeLevel ^ 3 + 0.1546 * relativeLevel ^ 2 + 0.5959 * relativeLevel + 1.0095
                            Else
                                betaCoeff = 0.0192 * relativeLevel ^ 3 - 0.0666 * relativeLevel ^ 2 + 0.5749 * relativeLevel + 1.3937
                            End If

                            Try
                                If level * weirLength * betaCoeff / value5 < 0.93 Then
                                    iterate = True
                                    counter = 0
                                    While iterate
                                        value1 = (aCoefficient ^ (2 / 3) - 1) ^ 0.5
                                        Value2 = 2 * weirLength * level * aCoefficient * betaCoeff / (5.196152422706632 * value5)
                                        If value1 > Value2 Then
                                            difference = value1 - Value2
                                        Else
                                            difference = Value2 - value1
                                        End If
                                        If difference < 0.0001 Then
                                            iterate = False
                                        Else
                                            iterate = True
                                            aCoefficient = aCoefficient + 0.000001
                                        End If
                                        counter = counter + 1
                                        If counter > 100000 Then
                                            iterate = False
                                        End If
                                    End While
                                End If
                            Catch ex As Exception
                                'for the moment nothing
                            End Try
                        End While
                        ' The flow uses the last betaCoeff and aCoefficient from the four passes.
                        iVolumeY = (weirLength * value4 * betaCoeff * aCoefficient * 3.132091952673165 * (2 * level / 3) ^ (3 / 2))
                    Else
                        iVolumeY = 0
                    End If

                    iVolumeY = iVolumeY * 3600                                    'Flowrate per hour
                    If m_ActualStateInfo(STATE_UNIT_SELECTION).Prm(1).Value = "130" Then
                        iVolumeY = iVolumeY * 35.31466672
                    End If
                    m_ActualTable.Y(iRow) = iVolumeY
                    sValueTemp1 = Functions.CUtils.GetFormattedValue(m_ActualTable.Y(iRow), m_DisplayVolumeFormat)
                    Functions.CUtils.SetDecimalSeparator(sValueTemp1)
                    Me.fgTable.Item(iRow + 1, VOLUME_COLUMN_IDX) = CDbl(sValueTemp1)

                    iRow = iRow + 1
                    level += onePercent
                    m_ActualTable.TableSize = iRow
                End While

                Me.UploadTableToChart()

            Case 2
                'U - Section
                Dim cutthroatAreaMax As Double          ' Area of the cutthroat 
                ' U-section case: the flow area is a circular segment while the water is in the
                ' round bottom and a half circle plus a rectangle above it, refined the same way
                ' as the other weir shapes.
                Dim cutthroatArea As Double
                Dim alphaRad As Double
                Dim areaAlpha As Double          'Area Alpha
                Dim areaNew As Double

                sValueTemp1 = Functions.CUtils.GetFormattedValue(m_ActualStateInfo(STATE_FLOW_FUNCTION).Prm(1).Value, m_DisplayLevelFormat)
                Functions.CUtils.SetDecimalSeparator(sValueTemp1)
                m_ActualStateInfo(STATE_FLOW_FUNCTION).Prm(1).Text = sValueTemp1
                Dim weirLength As Double = Convert.ToDouble(sValueTemp1)

                sValueTemp1 = Functions.CUtils.GetFormattedValue(m_ActualStateInfo(STATE_FLOW_FUNCTION).Prm(4).Value, m_DisplayLevelFormat)
                Functions.CUtils.SetDecimalSeparator(sValueTemp1)
                m_ActualStateInfo(STATE_FLOW_FUNCTION).Prm(4).Text = sValueTemp1

                Dim heightWeirCrest As Double = Convert.ToDouble(sValueTemp1)

                sValueTemp1 = Functions.CUtils.GetFormattedValue(m_ActualStateInfo(STATE_FLOW_FUNCTION).Prm(3).Value, m_DisplayLevelFormat)
                Functions.CUtils.SetDecimalSeparator(sValueTemp1)
                m_ActualStateInfo(STATE_FLOW_FUNCTION).Prm(3).Text = sValueTemp1

                Dim radiusWeirFrom As Double = Convert.ToDouble(sValueTemp1)

                sValueTemp1 = Functions.CUtils.GetFormattedValue(m_ActualStateInfo(STATE_FLOW_FUNCTION).Prm(0).Value, m_DisplayLevelFormat)
                Functions.CUtils.SetDecimalSeparator(sValueTemp1)
                m_ActualStateInfo(STATE_FLOW_FUNCTION).Prm(0).Text = sValueTemp1

                Dim cutthroatWidth As Double = Convert.ToDouble(sValueTemp1)    'length of the square

                sValueTemp1 = Functions.CUtils.GetFormattedValue(m_ActualStateInfo(STATE_FLOW_FUNCTION).Prm(5).Value, m_DisplayLevelFormat)
                Functions.CUtils.SetDecimalSeparator(sValueTemp1)
                m_ActualStateInfo(STATE_FLOW_FUNCTION).Prm(5).Text = sValueTemp1

                Dim cutthroatHeight As Double = Convert.ToDouble(sValueTemp1)     'height of the cutthroat 

                ' All five lengths are converted to meters before the loop, because the area
                ' formulas mix them with the level, which is in meters.
                cutthroatWidth = GetNewUnitValue(cutthroatWidth, Convert.ToInt16(m_ActualStateInfo(STATE_UNIT_SELECTION).Prm(0).Value))   'Change the units into meters
                weirLength = GetNewUnitValue(weirLength, Convert.ToInt16(m_ActualStateInfo(STATE_UNIT_SELECTION).Prm(0).Value))
                heightWeirCrest = GetNewUnitValue(heightWeirCrest, Convert.ToInt16(m_ActualStateInfo(STATE_UNIT_SELECTION).Prm(0).Value))
                radiusWeirFrom = GetNewUnitValue(radiusWeirFrom, Convert.ToInt16(m_ActualStateInfo(STATE_UNIT_SELECTION).Prm(0).Value))
                cutthroatHeight = GetNewUnitValue(cutthroatHeight, Convert.ToInt16(m_ActualStateInfo(STATE_UNIT_SELECTION).Prm(0).Value))

                'Declaration for the big calculation of the cirular weir
                Dim alpha As Double              'velocity coefficient 
                Dim average As Double
                Dim iIteration As Integer
                Dim value1 As Double
                Dim Value2 As Double
                Dim difference As Double
                Dim iterate As Boolean
                Dim counter As Double

                ' Same 30-row stepping as the other flume types: Prm(0) is the maximum level and
                ' the step is one 29th of it.
                onePercent = cutthroatWidth / 29

                iRow = 0

                level = 0

                While (iRow < MAX_TABLE_SIZE)
                    iLevelX = ConvertInUserUnitValue(level, Convert.ToInt16(m_ActualStateInfo(STATE_UNIT_SELECTION).Prm(0).Value))
                    m_ActualTable.X(iRow) = iLevelX
                    sValueTemp1 = Functions.CUtils.GetFormattedValue(m_ActualTable.X(iRow), m_DisplayLevelFormat)
                    Functions.CUtils.SetDecimalSeparator(sValueTemp1)
                    Me.fgTable.Item(iRow + 1, LEVEL_COLUMN_IDX) = CDbl(sValueTemp1)

                    If level > 0.001 Then
                        alpha = (1 - 0.006 * cutthroatHeight / weirLength) * (1 - (0.003 * cutthroatHeight / level)) ^ (1.5)            'factor alpha
                        ' Water height radiusWeirFrom + level below half of Prm(4) means the water
                        ' is within the round bottom, so the area is the circular segment D^2/4 *
                        ' (theta - sin(theta) cos(theta)).
                        If radiusWeirFrom + level < heightWeirCrest / 2 Then
                            areaAlpha = Math.Acos((heightWeirCrest - 2 * (radiusWeirFrom + level)) / heightWeirCrest)
                            cutthroatAreaMax = heightWeirCrest ^ 2 / 4 * (areaAlpha - Math.Sin(areaAlpha) * Math.Cos(areaAlpha))  'Calculate area A
                        Else
                            ' Above mid-height the area is a half circle plus a rectangle. At
                            ' exactly mid-height both formulas agree: with D = 0.4 m the segment
                            ' gives 0.04 * pi / 2 and the half circle pi * 0.16 / 8, both about
                            ' 0.0628.
                            cutthroatAreaMax = Math.PI * heightWeirCrest ^ 2 / 8 + heightWeirCrest * (radiusWeirFrom + level - heightWeirCrest / 2)
                        End If

                        ' average starts at 1 for each row and is refined over four passes of the
                        ' same bounded search as the other weir shapes.
                        average = 1
                        iIteration = 0
                        While (iIteration < 4)
                            iIteration = iIteration + 1
                            alphaRad = level / weirLength * average ^ (2 / 3)            'Calculate Alpha
                            ' The coefficient areaNew comes from one of two cubic fits, split at
                            ' alphaRad 0.8.
                            If alphaRad < 0.8 Then                                               'Calculate Validation Coefficient
                                areaNew = 1.4318 * alphaRad ^ 3 - 2.6324 * alphaRad ^ 2 + 1.9944 * alphaRad + 0.1767
                            Else
                                areaNew = 0.0101 * alphaRad ^ 3 - 0.0857 * alphaRad ^ 2 + 0.2604 * alphaRad + 0.6605
                            End If
                            Try
                                If level * weirLength * areaNew / cutthroatAreaMax < 0.93 Then
                                    iterate = True
                                    counter = 0
                                    While iterate
                                        value1 = (average ^ (2 / 3) - 1) ^ 0.5
                                        Value2 = 2 * weirLength * level * average * areaNew / (5.196152422706632 * cutthroatAreaMax)
                                        If value1 > Value2 Then
                                            difference = value1 - Value2
                                        Else
                                            difference = Value2 - value1
                                        End If
                                        If difference < 0.0001 Then
                                            iterate = False
                                        Else
                                            iterate = True
                                            average = average + 0.000001
                                        End If
                                        counter = counter + 1
                                        If counter > 100000 Then
                                            iterate = False
                                        End If
                                    End While
                                End If
                            Catch ex As Exception
                            End Try
                        End While
                        iVolumeY = (weirLength * alpha * areaNew * average * 3.132091952673165 * (2 * level / 3) ^ (3 / 2))
                    Else
                        iVolumeY = 0
                    End If

                    iVolumeY = iVolumeY * 3600
                    If m_ActualStateInfo(STATE_UNIT_SELECTION).Prm(1).Value = "130" Then
                        iVolumeY = (iVolumeY * 35.31466672)
                    End If
                    m_ActualTable.Y(iRow) = iVolumeY
                    sValueTemp1 = Functions.CUtils.GetFormattedValue(m_ActualTable.Y(iRow), m_DisplayVolumeFormat)
                    Functions.CUtils.SetDecimalSeparator(sValueTemp1)
                    Me.fgTable.Item(iRow + 1, VOLUME_COLUMN_IDX) = CDbl(sValueTemp1)
                    iRow = iRow + 1
                    level += onePercent
                    m_ActualTable.TableSize = iRow
                End While
                Me.UploadTableToChart()

        End Select
    End Sub

    ''' <summary>
    ''' Builds a 30-row level-to-content table for the selected tank shape. Each of the eight tank
    ''' inputs is rounded, written back to its control, parsed, and converted to meters. For shapes
    ''' 0 to 5 the cylinder geometry is set up with setValues and every row integrates it with
    ''' performFullIntegral; shapes 6 to 9 use closed formulas. Each result, in cubic meters, is
    ''' scaled by a factor chosen from the selected unit code before it is stored in the table and
    ''' the grid.
    ''' </summary>
    Private Sub CalculateVolumeConversionTable()
        Dim volume As Double
        Dim iRow As Integer
        Dim iLevel As Double
        Dim stricOne As Double
        Dim onePercent As Double

        Dim iLevelX As Double
        Dim iVolumeY As Double
        Dim sValueTemp As String

        Dim level As Double
        Dim fillLevel As Double
        Dim diameterV As Double
        Dim lengthV As Double
        Dim heightC As Double
        Dim angleV As Double
        Dim diameterW As Double
        Dim lengthW As Double

        Dim diameterB As Double
        sValueTemp = Functions.CUtils.GetFormattedValue(m_ActualStateInfo(STATE_VOLUME_FUNCTION).Prm(0).Value, m_DisplayLevelFormat)
        Functions.CUtils.SetDecimalSeparator(sValueTemp)
        m_ActualStateInfo(STATE_VOLUME_FUNCTION).Prm(0).Text = sValueTemp        'Change the Text in the parameter to a changed Value

        level = Convert.ToDouble(sValueTemp)    'level
        sValueTemp = Functions.CUtils.GetFormattedValue(m_ActualStateInfo(STATE_VOLUME_FUNCTION).Prm(1).Value, m_DisplayLevelFormat)
        Functions.CUtils.SetDecimalSeparator(sValueTemp)
        m_ActualStateInfo(STATE_VOLUME_FUNCTION).Prm(1).Text = sValueTemp

        lengthV = Convert.ToDouble(sValueTemp)
        sValueTemp = Functions.CUtils.GetFormattedValue(m_ActualStateInfo(STATE_VOLUME_FUNCTION).Prm(2).Value, m_DisplayLevelFormat)
        Functions.CUtils.SetDecimalSeparator(sValueTemp)
        m_ActualStateInfo(STATE_VOLUME_FUNCTION).Prm(2).Text = sValueTemp

        angleV = Convert.ToDouble(sValueTemp)
        sValueTemp = Functions.CUtils.GetFormattedValue(m_ActualStateInfo(STATE_VOLUME_FUNCTION).Prm(3).Value, m_DisplayLevelFormat)
        Functions.CUtils.SetDecimalSeparator(sValueTemp)
        m_ActualStateInfo(STATE_VOLUME_FUNCTION).Prm(3).Text = sValueTemp

        diameterW = Convert.ToDouble(sValueTemp)     'Diameter of the tank 
        sValueTemp = Functions.CUtils.GetFormattedValue(m_ActualStateInfo(STATE_VOLUME_FUNCTION).Prm(4).Value, m_DisplayLevelFormat)
        Functions.CUtils.SetDecimalSeparator(sValueTemp)
        m_ActualStateInfo(STATE_VOLUME_FUNCTION).Prm(4).Text = sValueTemp

        lengthW = Convert.ToDouble(sValueTemp)
        sValueTemp = Functions.CUtils.GetFormattedValue(m_ActualStateInfo(STATE_VOLUME_FUNCTION).Prm(5).Value, m_DisplayLevelFormat)
        Functions.CUtils.SetDecimalSeparator(sValueTemp)
        m_ActualStateInfo(STATE_VOLUME_FUNCTION).Prm(5).Text = sValueTemp

        heightC = Convert.ToDouble(sValueTemp)
        sValueTemp = Functions.CUtils.GetFormattedValue(m_ActualStateInfo(STATE_VOLUME_FUNCTION).Prm(6).Value, m_DisplayLevelFormat)
        Functions.CUtils.SetDecimalSeparator(sValueTemp)
        m_ActualStateInfo(STATE_VOLUME_FUNCTION).Prm(6).Text = sValueTemp

        Dim cylinderMaxLevel As Double
        diameterV = Convert.ToDouble(sValueTemp)
        sValueTemp = Functions.CUtils.GetFormattedValue(m_ActualStateInfo(STATE_VOLUME_FUNCTION).Prm(7).Value, m_DisplayLevelFormat)
        Functions.CUtils.SetDecimalSeparator(sValueTemp)
        m_ActualStateInfo(STATE_VOLUME_FUNCTION).Prm(7).Text = sValueTemp

        diameterB = Convert.ToDouble(sValueTemp)


        ' Every input goes through the length conversion, including angleV, which the rectangular
        ' shapes use as a length.
        level = GetNewUnitValue(level, Convert.ToInt16(m_ActualStateInfo(STATE_UNIT_SELECTION).Prm(0).Value))    'Changethe Value into m
        lengthV = GetNewUnitValue(lengthV, Convert.ToInt16(m_ActualStateInfo(STATE_UNIT_SELECTION).Prm(0).Value))    'Changethe Value into m
        angleV = GetNewUnitValue(angleV, Convert.ToInt16(m_ActualStateInfo(STATE_UNIT_SELECTION).Prm(0).Value))
        diameterW = GetNewUnitValue(diameterW, Convert.ToInt16(m_ActualStateInfo(STATE_UNIT_SELECTION).Prm(0).Value))    'Changethe Value into m
        lengthW = GetNewUnitValue(lengthW, Convert.ToInt16(m_ActualStateInfo(STATE_UNIT_SELECTION).Prm(0).Value))
        heightC = GetNewUnitValue(heightC, Convert.ToInt16(m_ActualStateInfo(STATE_UNIT_SELECTION).Prm(0).Value))
        diameterV = GetNewUnitValue(diameterV, Convert.ToInt16(m_ActualStateInfo(STATE_UNIT_SELECTION).Prm(0).Value))
        diameterB = GetNewUnitValue(diameterB, Convert.ToInt16(m_ActualStateInfo(STATE_UNIT_SELECTION).Prm(0).Value))
        ' cylinderMaxLevel is the highest fill level of the table. For horizontal tanks it is the
        ' diameter; for vertical ones it is Prm(0) plus the two head depths.
        Select Case Me.TankShape.SelectedIndex

            Case 0    'Cylindrical_Horizontal
                cylinderMaxLevel = diameterW
                ' For shapes 0 to 5, Prm(0) is passed to setValues as the cylinder length L, and
                ' half of Prm(3) as the radius R.
                setValues(0, 0, 0, 0, diameterW / 2, level, 0)

            Case 1    'Elipsoide
                cylinderMaxLevel = diameterW
                ' Ellipsoidal heads: cap mode 0 with head depths Prm(6) and Prm(7).
                setValues(0, 0, diameterV, diameterB, diameterW / 2, level, 0)

            Case 2   'Spherical
                cylinderMaxLevel = diameterW
                ' Spherical heads: cap mode 2. setValues treats each head value at least as large
                ' as R as a sphere radius and anything smaller as a head depth.
                setValues(2, 2, diameterV, diameterB, diameterW / 2, level, 0)

            Case 3   'Cylindrical_Vertical_Cylinder
                cylinderMaxLevel = level
                ' A tilt of 90 degrees makes the cylinder stand upright, so the level runs along
                ' its axis.
                setValues(0, 0, 0, 0, diameterW / 2, level, 90)

            Case 4   'Cylindrical_Vertical_Elipsoide
                cylinderMaxLevel = level + diameterV + diameterB
                setValues(0, 0, diameterV, diameterB, diameterW / 2, level, 90)

            Case 5    'Cylindrical_Vertical_Spherical
                cylinderMaxLevel = level + diameterV + diameterB
                setValues(2, 2, diameterV, diameterB, diameterW / 2, level, 90)

            ' Shapes 6 to 9 do not call setValues, because their volumes below are closed
            ' formulas.
            Case 6    'Sphere
                cylinderMaxLevel = diameterW

            Case 7    'Rectangular Flat Flat
                cylinderMaxLevel = level

            Case 8    'Rectangular Vertical 

                cylinderMaxLevel = level + lengthV

            Case 9  'Angled Tank with Flat Flat

                cylinderMaxLevel = level

        End Select

        ' One 29th of the maximum, so the 30 rows run from an empty tank to cylinderMaxLevel
        ' inclusive.
        onePercent = cylinderMaxLevel / 29                 'step between two table rows
        iRow = 0
        fillLevel = 0
        While (iRow < MAX_TABLE_SIZE)
            iLevelX = ConvertInUserUnitValue(fillLevel, Convert.ToInt16(m_ActualStateInfo(STATE_UNIT_SELECTION).Prm(0).Value))
            m_ActualTable.X(iRow) = iLevelX
            sValueTemp = Functions.CUtils.GetFormattedValue(m_ActualTable.X(iRow), m_DisplayLevelFormat)
            Functions.CUtils.SetDecimalSeparator(sValueTemp)
            Me.fgTable.Item(iRow + 1, LEVEL_COLUMN_IDX) = CDbl(sValueTemp)

            '************************************************************************************************************
            Select Case TankShape.SelectedIndex
                ' The cap modes passed here must match those given to setValues above, because
                ' performIntegral uses these arguments and not the cap mode fields.
                Case 0
                    volume = performFullIntegral(fillLevel, 0, 0)            'integral of the first cylindrical Shape

                Case 1
                    volume = performFullIntegral(fillLevel, 0, 0)            'ellipsoidal cylinder shape

                Case 2
                    volume = performFullIntegral(fillLevel, 2, 2)            ' integral of the spherical shape

                Case 3
                    volume = performFullIntegral(fillLevel, 0, 0)            'cylindrical vertical filling

                Case 4
                    volume = performFullIntegral(fillLevel, 0, 0)            'cylindrical vertical filling with ellipsoidal head caps

                Case 5
                    volume = performFullIntegral(fillLevel, 2, 2)            'cylindrical vertical filling with spherical head caps

                Case 6    ' Sphere tank
                    ' Spherical cap volume pi/3 * h^2 * (3r - h) with r = D/2. For example, D = 2
                    ' and h = 1 give 2 * pi / 3, about 2.094, which is half of the full sphere.
                    volume = Math.PI / 3 * fillLevel ^ 2 * (1.5 * diameterW - fillLevel)

                Case 7
                    ' A flat-bottomed box: its base is Prm(1) by Prm(2) and the volume grows
                    ' linearly with fill.
                    volume = lengthV * angleV * fillLevel                'square tank case
                ' Below height lengthV the cross-section changes linearly from lengthW by heightC
                ' to diameterW by angleV, and the volume is the exact formula for a linearly
                ' changing rectangle. Above it, a full prism of angleV by diameterW is added. Both
                ' branches agree at fill = lengthV. For example, lengthW = heightC = lengthV = 1
                ' and diameterW = angleV = 2 give (4 + 10) / 6, about 2.33, at fill 1.
                Case 8
                    Dim a1 As Double
                    Dim b1 As Double
                    Dim a2 As Double
                    Dim b2 As Double
                    If fillLevel < lengthV Then
                        a1 = lengthW
                        b1 = heightC
                        a2 = lengthW + (diameterW - lengthW) * fillLevel / lengthV
                        b2 = heightC + (angleV - heightC) * fillLevel / lengthV
                        volume = fillLevel / 6 * ((2 * a1 + a2) * b1 + (2 * a2 + a1) * b2)
                    Else
                        volume = lengthV / 6 * ((2 * angleV + heightC) * diameterW + (2 * heightC + angleV) * lengthW) + (fillLevel - lengthV) * angleV * diameterW
                    End If
                Case 9
                    ' Clamping lengthV to Prm(0) keeps level - lengthV from going negative. When
                    ' they are equal, the first branch never applies, so its division by level -
                    ' lengthV is never reached.
                    If lengthV > level Then
                        lengthV = level
                    End If
                    ' Below the slanted section the cross-section is a triangle growing with the
                    ' fill, and above it the full wedge plus a prism. For example, level 2,
                    ' lengthV 1 and angleV = diameterW = 1 give 0.125 at fill 0.5 and 1.0 at fill
                    ' 1.5.
                    If fillLevel < level - lengthV Then
                        volume = fillLevel ^ 2 * angleV / (2 * (level - lengthV)) * diameterW
                    Else
                        volume = (level - lengthV) * angleV / 2 * diameterW + (fillLevel - (level - lengthV)) * angleV * diameterW
                    End If
            End Select
            ' Codes not listed here, for example "19", leave the value in cubic meters.
            Select Case m_ActualStateInfo(STATE_UNIT_SELECTION).Prm(1).Value
                Case "43"                     ' Cubic meter
                    volume = volume * 1
                Case "112"                    ' US Barrel
                    volume = volume * 35.31466672
                Case "46"                     'Tonne                             'ATTENTION: NOT TESTED
                    volume = volume * 6.28981077
                Case "42"
                    volume = volume * 219.9692483299
                Case "41"                     ' liter
                    volume = volume * 1000
                Case "40"                     ' us gallon
                    volume = volume * 264.172051242
                Case "65"
                    volume = volume * 0.984206536   '= pound 
                Case "64"
                    volume = volume * 1.10231707    '=Millipound
                Case "62"
                    volume = volume * 1.0           '= kilopond
                Case "61"
                    volume = volume * 1000          '= kilogram
            End Select
            m_ActualTable.Y(iRow) = volume
            sValueTemp = Functions.CUtils.GetFormattedValue(m_ActualTable.Y(iRow), m_DisplayVolumeFormat)
            Functions.CUtils.SetDecimalSeparator(sValueTemp)

            Me.fgTable.Item(iRow + 1, VOLUME_COLUMN_IDX) = CDbl(sValueTemp)
            iRow = iRow + 1
            fillLevel += onePercent
            m_ActualTable.TableSize = iRow
        End While
        ' The chart is refreshed from the grid cells just written.
        UploadTableToChart()

    End Sub

    ''' <summary>
    ''' Converts a length in the unit with the given code (meter, centimeter, millimeter, inch or
    ''' foot) to meters, for example 250 cm to 2.5. Any other code returns 0.
    ''' </summary>
    Private Function GetNewUnitValue(ByVal a_Value As Double, ByVal a_HartUnitCode As Integer) As Double
        Dim dReturn As Double
        Select Case a_HartUnitCode
            Case 45       'meter
                dReturn = a_Value
            Case 48        'centimeter
                dReturn = a_Value * 0.01
            Case 49        ' millimeter
                dReturn = a_Value * 0.001
            Case 47
                dReturn = a_Value * 0.0254        ' inches
            Case 44
                dReturn = a_Value * 0.3048      'feet
        End Select
        Return dReturn
    End Function

    ''' <summary>
    ''' The inverse of GetNewUnitValue, turning meters back into the selected unit, for example 2.5
    ''' m to 250 cm. An unknown code returns 0, so every level in the table would read 0.
    ''' </summary>
    Private Function ConvertInUserUnitValue(ByVal a_Value As Double, ByVal a_HartUnitCode As Integer) As Double
        Dim dReturn As Double
        Select Case a_HartUnitCode
            Case 45       'meter
                dReturn = a_Value
            Case 48        'centimeter
                dReturn = a_Value * 100
            Case 49        ' millimeter
                dReturn = a_Value * 1000
            Case 47
                dReturn = a_Value * 39.37007874        ' inches
            Case 44
                dReturn = a_Value * 3.2808399       'feet
        End Select
        Return dReturn
    End Function


    ''' <summary>
    ''' Maps a unit code string to the index string stored in argument 9; the codes cover volume,
    ''' mass, length and flow. Any other code gives an empty string.
    ''' </summary>
    Private Function ConvertInHmiUnit(ByVal a_IdCode As String) As String
        Select Case (a_IdCode)

            Case "43"       'cubicmeter m^3
                Return "0"

            Case "41"       'liter l
                Return "1"

            Case "40"       'us gallon 
                Return "2"

            Case "42"       'us barrel bbl 
                Return "3"

            Case "112"       'us tank barrel 
                Return "4"

            Case "46"       'tonne
                Return "5"

            Case "61"       'kilogramm
                Return "6"

            Case "62"       ' kilopound 
                Return "7"

            Case "64"       ' millipound
                Return "8"

            Case "65"       ' pound
                Return "9"

            Case "45"      'Meter, 
                Return "10"

            Case "48"      'Centimeter, 
                Return "11"

            Case "49"      'Millimeter, 
                Return "12"

            Case "47"      ' inch 
                Return "13"

            Case "44"       'foot 
                Return "14"


            Case "19"      'm^3per hour 
                Return "15"

            Case "130"      'barrel per hour 
                Return "16"


            Case Else   ' not defined
                Return ""
        End Select
    End Function

    ''' <summary>
    ''' Checks a grid edit before it is stored. Empty text clears the cell. A negative value is
    ''' rejected in the volume column. Level values must lie strictly between their neighbours.
    ''' Volume values must follow the direction in IncreasingType. A rejected value is reported and
    ''' the editor text is put back to the cell's old value. A parse failure is reported through the
    ''' Catch.
    ''' </summary>
    Private Sub fgTable_ValidateEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.ValidateEditEventArgs) Handles fgTable.ValidateEdit

        Try


            Dim dataValue As Single
            Dim limitDown As Single
            Dim limitUp As Single

            If fgTable.Editor.Text = "" Then
                fgTable.Item(e.Row, e.Col) = Nothing
                Exit Sub

            End If

            ' Single.Parse uses the current culture, so the decimal separator must be the one that
            ' culture expects.
            dataValue = Single.Parse(fgTable.Editor.Text)
            If ((dataValue < 0) And (e.Col = 2)) Then
                m_Message = Me.Translator.GetEntry("ConversionTable_ValueLessZero")
                Me.AppEnvironment.ShowMessage(m_Message, "Conversion Table", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
                fgTable.Editor.Text = fgTable.Item(e.Row, e.Col)
                Exit Sub
            End If

            ' Without a neighbour a side is unbounded. An empty neighbour cell reads as Nothing,
            ' which becomes 0 as a Single, so it acts as a bound of 0.
            limitDown = Single.MinValue
            limitUp = Single.MaxValue

            With Me.fgTable
                Select Case e.Col
                    ' For example, with levels 0, 5 and 10 in rows 1 to 3, row 2 accepts only
                    ' values strictly between 0 and 10. Row 1 has no lower bound, and the last
                    ' table row has no upper bound.
                    Case LEVEL_COLUMN_IDX                     'only relative to measurment limits
                        If (e.Row > 1) Then
                            limitDown = .Item(e.Row - 1, e.Col)
                        End If
                        If (e.Row < m_ActualTable.TableSize) Then
                            limitUp = .Item(e.Row + 1, e.Col)
                        End If

                    Case VOLUME_COLUMN_IDX
                        ' From row 3 on, the previous row is the lower bound in a rising table and
                        ' the upper bound in a falling one, and the next row is the other bound.
                        If (e.Row > 2) Then
                            If (m_ActualTable.IncreasingType = True) Then
                                limitDown = .Item(e.Row - 1, e.Col)
                                If (e.Row < m_ActualTable.TableSize) Then
                                    limitUp = .Item(e.Row + 1, e.Col)
                                End If
                            Else
                                limitUp = .Item(e.Row - 1, e.Col)
                                If (e.Row < m_ActualTable.TableSize) Then
                                    limitDown = .Item(e.Row + 1, e.Col)
                                End If
                            End If
                        ElseIf (m_InsertedRow.ActiveState Or m_ActualTable.TableSize > 2) Then
                            ' Rows 1 and 2 are bounded only when an inserted row is pending or the
                            ' table has more than two rows. With exactly two rows they are free,
                            ' so the user can reverse the direction, which AfterEdit then detects.
                            If (m_ActualTable.IncreasingType = True) Then
                                If (e.Row = 1) Then
                                    limitUp = .Item(e.Row + 1, e.Col)
                                ElseIf (e.Row = 2) Then
                                    limitDown = .Item(e.Row - 1, e.Col)
                                    If (e.Row < m_ActualTable.TableSize) Then
                                        limitUp = .Item(e.Row + 1, e.Col)
                                    End If
                                End If
                            Else
                                If (e.Row = 1) Then
                                    limitDown = .Item(e.Row + 1, e.Col)
                                ElseIf (e.Row = 2) Then
                                    limitUp = .Item(e.Row - 1, e.Col)
                                    If (e.Row < m_ActualTable.TableSize) Then
                                        limitDown = .Item(e.Row + 1, e.Col)
                                    End If
                                End If
                            End If
                        End If
                End Select
            End With

            ' The limits are strict, so a value equal to a neighbour is refused just like one
            ' beyond it.
            If (dataValue <= limitDown) Then
                m_Message = Me.Translator.GetEntry("ConversionTable_ValueIsSmall")
                Me.AppEnvironment.ShowMessage(m_Message & limitDown, "Conversion Table", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
                fgTable.Editor.Text = fgTable.Item(e.Row, e.Col)
            End If

            If (dataValue >= limitUp) Then
                m_Message = Me.Translator.GetEntry("ConversionTable_ValueIsLarge")
                Me.AppEnvironment.ShowMessage(m_Message & limitUp, "Conversion Table", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
                fgTable.Editor.Text = fgTable.Item(e.Row, e.Col)
            End If

        Catch exc As Exception
            Me.AppEnvironment.ShowMessage(exc.Message, "Function: fgTable_ValidateEdit", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try

    End Sub

    ''' <summary>
    ''' Stores a finished edit. The cell value goes into the table at row - 1, and the cell is
    ''' rewritten with the rounded form; the table keeps the value as entered. Filling both cells of
    ''' the first row after the table's end grows the table by one row. For example, with 5 rows,
    ''' completing grid row 6 makes TableSize 6.
    ''' </summary>
    Private Sub fgTable_AfterEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles fgTable.AfterEdit
        Dim iRow As Integer
        Dim iCol As Integer
        Dim sValueChanged As String = ""

        iRow = e.Row
        iCol = e.Col
        If Not IsNothing(Me.fgTable.Item(iRow, iCol)) Then
            If (iCol = LEVEL_COLUMN_IDX) Then
                m_ActualTable.X(iRow - 1) = Me.fgTable.Item(iRow, iCol)
                sValueChanged = Functions.CUtils.GetFormattedValue(m_ActualTable.X(iRow - 1), m_DisplayLevelFormat)
            ElseIf (iCol = VOLUME_COLUMN_IDX) Then
                m_ActualTable.Y(iRow - 1) = Me.fgTable.Item(iRow, iCol)
                sValueChanged = Functions.CUtils.GetFormattedValue(m_ActualTable.Y(iRow - 1), m_DisplayVolumeFormat)
            End If
            Functions.CUtils.SetDecimalSeparator(sValueChanged)
            Me.fgTable.Item(iRow, iCol) = CDbl(sValueChanged)
        End If
        If (e.Row = m_ActualTable.TableSize + 1 _
            AndAlso (Not IsNothing(Me.fgTable.Item(e.Row, 1)) And Not IsNothing(Me.fgTable.Item(e.Row, 2)))) Then
            m_ActualTable.TableSize = e.Row
        End If

        ' With exactly two rows the direction is taken from the two grid volumes. Larger tables
        ' keep the direction they already had.
        If m_ActualTable.TableSize = 2 Then
            If CDbl(fgTable.Item(1, 2)) < CDbl(fgTable.Item(2, 2)) Then
                m_ActualTable.IncreasingType = True

            Else
                m_ActualTable.IncreasingType = False

            End If
        End If
    End Sub

    ''' <summary>
    ''' Keeps the selection inside the usable area. If any table row has an empty cell, that cell
    ''' must be filled first, and the user is sent back to it. Otherwise the selection may go at
    ''' most one row past the end, and column 0 is moved to column 1. For example, with 5 rows,
    ''' clicking row 9 selects row 6.
    ''' </summary>
    Private Sub PreventWrongSelection()
        Dim errCol As Integer = 0
        Dim errRow As Integer
        Dim maxRowSelection As Integer
        Dim iRow As Integer

        maxRowSelection = m_ActualTable.TableSize + 1

        For iRow = 1 To m_ActualTable.TableSize
            If (IsNothing(Me.fgTable.Item(iRow, LEVEL_COLUMN_IDX))) Then
                errCol = LEVEL_COLUMN_IDX
                Exit For
            End If
            If (IsNothing(Me.fgTable.Item(iRow, VOLUME_COLUMN_IDX))) Then
                errCol = VOLUME_COLUMN_IDX
                Exit For
            End If
        Next
        ' After the loop ends without finding a gap, iRow is TableSize + 1; errRow is used only
        ' when a gap was found.
        errRow = iRow

        If (errCol <> 0) Then
            If ((Me.fgTable.Row <> errRow) Or (Me.fgTable.Col <> errCol)) Then
                Me.AppEnvironment.ShowMessage(Me.Translator.GetEntry("ConversionTable_PleaseFillCells"), "Conversion Table", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
                Me.fgTable.Select(errRow, errCol)
            End If
        Else
            If Me.fgTable.Row > maxRowSelection Then
                If Me.fgTable.Col = 0 Then
                    Me.fgTable.Select(maxRowSelection, 1)
                Else
                    Me.fgTable.Select(maxRowSelection, Me.fgTable.Col)
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Clicks, double-clicks and mouse presses on the grid all go through the same selection check.
    ''' </summary>
    Private Sub fgTable_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles fgTable.Click, fgTable.DoubleClick
        PreventWrongSelection()
    End Sub
    Private Sub fgTable_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles fgTable.MouseDown
        PreventWrongSelection()
    End Sub

    ''' <summary>
    ''' While an inserted row is pending, moving off it is undone until both its cells are filled;
    ''' once it is complete the pending mark is cleared. The chart is redrawn after every cell
    ''' change.
    ''' </summary>
    Private Sub fgTable_AfterRowColChange(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RangeEventArgs) Handles fgTable.AfterRowColChange
        If (m_InsertedRow.ActiveState = True AndAlso m_InsertedRow.Row <> Me.fgTable.Row) Then
            If IsNothing(Me.fgTable.Item(m_InsertedRow.Row, LEVEL_COLUMN_IDX)) Or IsNothing(Me.fgTable.Item(m_InsertedRow.Row, VOLUME_COLUMN_IDX)) Then
                Me.AppEnvironment.ShowMessage(Me.Translator.GetEntry("ConversionTable_PleaseFillCells"), "Conversion Table", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
                Me.fgTable.Select(m_InsertedRow.Row, LEVEL_COLUMN_IDX)
            Else
                m_InsertedRow.ActiveState = False
            End If
        End If
        UpdateChart()
    End Sub

    ''' <summary>
    ''' Loads the bitmap for the newly chosen shape and refreshes the page so the matching input
    ''' controls appear.
    ''' </summary>
    Private Sub TankShape_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TankShape.SelectedIndexChanged
        If (Me.TankShape.SelectedIndex = 0) Then
            LoadImage("Conversion\V1_Cylindrical_Horizontal.bmp")
        End If

        If (Me.TankShape.SelectedIndex = 1) Then
            LoadImage("Conversion\V2_Cylindrical_Horizontal_Ellipsoidal_Ellipsoidal.bmp")
        End If

        If (Me.TankShape.SelectedIndex = 2) Then
            LoadImage("Conversion\V3_Cylindrical_Horizontal_Hemispherical_Hemispherical.bmp")
        End If

        If (Me.TankShape.SelectedIndex = 3) Then
            LoadImage("Conversion\V4_Cylindrical_Vertical.bmp")
        End If

        If (Me.TankShape.SelectedIndex = 4) Then
            LoadImage("Conversion\V5_Cylindrical_Vertical_Ellipsoidal_Ellipsoidal.bmp")
        End If

        If (Me.TankShape.SelectedIndex = 5) Then
            LoadImage("Conversion\V6_Cylindrical_Vertical_Spherical_Spherical.bmp")
        End If

        If (Me.TankShape.SelectedIndex = 6) Then
            LoadImage("Conversion\V7_Spherical.bmp")
        End If

        If (Me.TankShape.SelectedIndex = 7) Then
            LoadImage("Conversion\V8_Rectangular_Vertical_Flat_Flat.bmp")
        End If

        If (Me.TankShape.SelectedIndex = 8) Then
            LoadImage("Conversion\V9_Rectangular_Vertical_Flat_Conical.bmp")
        End If

        If (Me.TankShape.SelectedIndex = 9) Then
            LoadImage("Conversion\V10_Rectangular_Vertical_Flat_Slant.bmp")
        End If
        UpdateGUI(False)
    End Sub

    Private Sub FlumeType_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles FlumeType.SelectedIndexChanged
        UpdateGUI(False)

    End Sub

    ''' <summary>
    ''' Steps to the next shape, wrapping from the last (9) back to 0. Changing SelectedIndex also
    ''' runs TankShape_SelectedIndexChanged, so the page is refreshed twice.
    ''' </summary>
    Private Sub TankShapeSelector_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TankShapeSelectorNext.Click
        If (Me.TankShape.SelectedIndex < Me.TankShape.Items.Count - 1) Then
            Me.TankShape.SelectedIndex += 1
        Else
            Me.TankShape.SelectedIndex = 0
        End If
        UpdateGUI(False)

    End Sub

    ''' <summary>
    ''' Steps to the previous shape, wrapping from 0 to the last.
    ''' </summary>
    Private Sub TankShapeSelectorBack_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TankShapeSelectorBack.Click
        If (Me.TankShape.SelectedIndex > 0) Then
            Me.TankShape.SelectedIndex -= 1
        Else
            Me.TankShape.SelectedIndex = Me.TankShape.Items.Count - 1
        End If
        UpdateGUI(False)
    End Sub

    '#########################################################################
    '#This part of the code computes the volume of a tank for a given fill  #
    '#level from the shape of its cylinder and its end caps.                #
    '#########################################################################

    Private Sub setValues(ByVal leftCapMode As Integer, ByVal rightCapMode As Integer, _
                          ByVal rL As Double, ByVal rR As Double, ByVal R As Double, _
                          ByVal L As Double, ByVal angleDeg As Double)
        '***************************************************************************************'
        'Check if leftCapMode=Sphere, if yes, MajorRadius=rL, MinorRadius=calculated             '
        'Otherwise MinorRadius=rL, MajorRadius=calculated                                        '
        'Same computation for rightCap too                                                       '
        '***************************************************************************************'
        angleDegrees = angleDeg
        ' Stores the tank geometry in the shared fields used by every integration helper. When a
        ' spherical head value is at least R, it is taken as the sphere radius and the head depth
        ' is derived from it; otherwise it is the head depth and the sphere radius is derived. The
        ' sine, cosine and tangent are cached before computeHalfHeight runs, because that function
        ' reads them.
        angleRadians = angleDeg * radian
        g_R = R
        g_L = L
        halfCylinder = g_L * 0.5
        ' Round trip for R = 1: a depth of 0.5 gives a sphere radius of (1 + 0.25) / 1 = 1.25, and
        ' a sphere radius of 1.25 gives a depth of 1.25 - sqrt(1.5625 - 1) = 0.5. A depth of 1
        ' gives a radius of 1, a hemisphere.
        If (leftCapMode = SPHEREMODE And rL >= g_R) Then
            leftMajorSphereRadius = rL
            g_rL = minorRadiusFromMajor(g_R, rL)
        Else
            g_rL = rL
            leftMajorSphereRadius = majorRadiusFromMinor(g_R, g_rL)
        End If
        If (rightCapMode = SPHEREMODE And rR >= g_R) Then
            rightMajorSphereRadius = rR
            g_rR = minorRadiusFromMajor(g_R, rR)
        Else
            g_rR = rR
            rightMajorSphereRadius = majorRadiusFromMinor(g_R, g_rR)
        End If
        ' The tilt is in degrees; 0 lays the cylinder flat and 90 stands it upright, as the shape
        ' cases use it.
        g_sa = Math.Sin(angleRadians)
        g_ca = Math.Cos(angleRadians)
        g_ta = Math.Tan(angleRadians)

        leftTankHeight = computeHalfHeight(True, leftEndCapMode, g_rL, leftMajorSphereRadius)
        rightTankHeight = computeHalfHeight(False, rightEndCapMode, g_rR, rightMajorSphereRadius)
        ' maxHeight is the total extent across the tilt, and maxExtent is the length along the
        ' axis including both heads.
        maxHeight = leftTankHeight + rightTankHeight
        maxExtent = g_L + g_rL + g_rR

    End Sub


    ''' <summary>
    ''' Volume of one whole end cap of depth r on the cylinder radius g_R. For R = r = 1 the
    ''' ellipsoidal and spherical formulas both give 2 * pi / 3, as a hemisphere should, and the
    ''' cone gives a third of pi.
    ''' </summary>
    Private Function endCapVolume(ByVal endCapMode As Integer, ByVal r As Double) As Double

        Dim volume As Double

        Select Case endCapMode
            Case ELLIPSEMODE
                volume = Math.PI * g_R * g_R * r * 2 / 3

            Case CONICMODE
                volume = Math.PI * g_R * g_R * r * 1 / 3

            Case SPHEREMODE
                volume = Math.PI / 6 * (3 * g_R * g_R + r * r) * r

            Case Else
                volume = Double.NaN

        End Select

        Return (volume)
    End Function

    ''' <summary>
    ''' Outer surface area of one end cap; unknown modes give NaN.
    ''' </summary>
    Private Function endCapArea2(ByVal endCapMode As Integer, ByVal R As Double, ByVal val_r As Double, _
                                 ByVal mr As Double) As Double
        Dim area As Double

        Select Case endCapMode
            Case ELLIPSEMODE
                area = (1.0 + val_r / R) * Math.PI * R * R

            Case CONICMODE
                area = Math.Sqrt(R * R + val_r * val_r) * R * Math.PI

            Case SPHEREMODE
                area = Math.PI * 2.0 * val_r * mr

            Case Else
                area = Double.NaN

        End Select

        Return area
    End Function

    ''' <summary>
    ''' Picks the left or right cap's stored depth, sphere radius and mode for endCapArea2.
    ''' </summary>
    Private Function endCapArea(ByVal leftCap As Boolean) As Double
        Dim area As Double
        If (leftCap) Then
            area = endCapArea2(leftEndCapMode, g_R, g_rL, leftMajorSphereRadius)
        Else
            area = endCapArea2(rightEndCapMode, g_R, g_rR, rightMajorSphereRadius)
        End If

        Return area
    End Function

    ''' <summary>
    ''' Full cylinder volume pi R^2 L; cylinderIntegral returns this directly when the water line
    ''' lies above the whole cylinder.
    ''' </summary>
    Private Function fullCylinderVolume() As Double
        Dim volume As Double
        volume = Math.PI * g_R * g_R * g_L
        Return volume
    End Function

    Private Function fullCylinderSurfaceArea() As Double
        Dim area As Double
        area = Math.PI * 2.0 * g_R * g_L
        Return area
    End Function

    ''' <summary>
    ''' Whole tank volume: the cylinder plus both caps.
    ''' </summary>
    Private Function fullTankVolume() As Double
        Dim volume As Double
        volume = fullCylinderVolume() + endCapVolume(leftEndCapMode, g_rL) + endCapVolume(rightEndCapMode, g_rR)
        Return volume
    End Function

    '#####################################################################'
    '*computes the area of the part of a circle with radius r which lies *
    '*below y, where y is measured from the center of the circle.         *
    '*(y must be between -r and +r, otherwise, trivial cases are assumed) *
    '*********************************************************************
    Private Function circleAreaMinusSegment(ByVal r As Double, ByVal y As Double) As Double
        Dim rr As Double

        ' Area below the line y of a circle of radius r, from r^2 acos(-y/r) + y sqrt(r^2 - y^2).
        ' At y = 0 this is pi r^2 / 2, half the circle; at y = -r it is 0. A radius of zero or
        ' less counts as empty.
        If (y < -r Or r <= 0) Then
            rr = 0.0
        ElseIf (y > r) Then
            rr = Math.PI * r * r
        Else
            rr = r * r * Math.Acos(-y / r) + y * Math.Sqrt(r * r - y * y)
        End If

        Return rr
    End Function

    ''' <summary>
    ''' Volume of water in one end cap, by the midpoint rule over endCapIntegrationSteps slices
    ''' along the tank axis. Each slice is a circle whose radius follows the cap shape; the water
    ''' line is offset by the tilt and divided by g_ca to put it in the slice's plane, and the area
    ''' below it comes from circleAreaMinusSegment. When the water line is above or below both ends
    ''' of the cap, the whole cap volume or 0 is returned without integrating.
    ''' </summary>
    Private Function endCapIntegral(ByVal ax As Double, ByVal bx As Double, ByVal rev As Boolean, ByVal y As Double, ByVal endCapMode As Integer, ByVal vg_r As Double, ByVal sphereRadius As Double) As Double
        'ax is the starting offset of capsule half from the tank center
        'bx is the end offset of the capsule half
        'rev means that this endcap half is the RightHalfCap (ax, bx are positive; rev=TRUE)

        Dim volume As Double
        Dim circleR As Double
        Dim circleY As Double
        Dim radiusSquared As Double
        Dim k As Integer
        Dim n_steps As Integer
        Dim inc As Double
        Dim a As Double
        Dim b As Double
        Dim temp As Double
        Dim offset As Double
        Dim vertOffset As Double
        Dim x As Double
        Dim centerDist As Double
        Dim radiusRatio As Double
        Dim disp As Double
        Dim sign As Double

        ' A cap of zero depth or zero length holds no volume.
        If (vg_r = 0 Or bx - ax = 0) Then
            Return (0)
        End If

        volume = 0
        sign = 1
        ' A negative depth is integrated as positive and the result negated.
        If (vg_r < 0) Then
            sign = -sign
            vg_r = -vg_r
        End If

        ' Water height relative to each end of the cap; comparing both with g_R gives the quick
        ' full and empty results.
        a = y - (g_sa * ax)              'Vertical offset at the left of the segment
        b = y - (g_sa * bx)              'Vertical offset at the right of the segment
        If (a >= g_R And b >= g_R) Then
            'This segment is full
            volume = endCapVolume(endCapMode, vg_r) * sign
            Return volume
        End If
        If (a <= -g_R And b <= -g_R) Then
            'This segment is empty
            Return 0
        End If

        n_steps = endCapIntegrationSteps
        ' The ends are put in increasing order so that the slice width is positive.
        If (ax > bx) Then
            temp = ax
            ax = bx
            bx = temp
        End If
        radiusRatio = g_R / vg_r
        ' Despite its name, this holds twice the cap depth, the far end of the distance measured
        ' from the cap tip.
        radiusSquared = vg_r * 2.0
        inc = bx - ax
        disp = inc / n_steps
        offset = disp * 0.5

        Select Case endCapMode
            ' The ellipsoidal slice radius is sqrt((2r - d) d) * R / r. For the left cap d grows
            ' from the tip, and for the right cap it starts at r, so the radius shrinks toward the
            ' far tip. For example, r = R = 1 at d = 0.5 gives about 0.866.
            Case ELLIPSEMODE
                If (rev = False) Then
                    vertOffset = 0
                Else
                    vertOffset = vg_r
                End If
                For k = 0 To n_steps - 1
                    x = offset + k * disp
                    centerDist = x + vertOffset

                    temp = radiusSquared - centerDist
                    circleR = Math.Sqrt(temp * centerDist) * radiusRatio
                    ' At 90 degrees g_ca is zero or close to it, so the division makes the offsets
                    ' very large and each slice counts as nearly all full or all empty.
                    circleY = y - g_sa * (x + ax)
                    volume += circleAreaMinusSegment(circleR, circleY / g_ca)
                Next

            Case CONICMODE
                If Not rev Then
                    vertOffset = 0
                Else
                    vertOffset = vg_r
                End If
                For k = 0 To n_steps - 1
                    x = offset + k * disp
                    centerDist = x + vertOffset
                    temp = radiusSquared - centerDist
                    ' The conical slice radius grows linearly, min(d, 2r - d) * R / r, reaching R
                    ' where the cap meets the cylinder.
                    If (temp < centerDist) Then
                        circleR = temp * radiusRatio
                    Else
                        circleR = centerDist * radiusRatio
                    End If
                    circleY = y - g_sa * (x + ax)
                    volume += circleAreaMinusSegment(circleR, circleY / g_ca)
                Next
            ' The spherical slice radius comes from the distance to the sphere centre. With the
            ' sphere radius from majorRadiusFromMinor, the slice at the cylinder joint has radius
            ' sqrt(2sr - r^2) = R, so the cap meets the cylinder without a step.
            Case SPHEREMODE
                If rev Then
                    vertOffset = sphereRadius - inc
                Else
                    vertOffset = -sphereRadius
                End If
                Dim sphereRadiusSquared As Double = sphereRadius * sphereRadius
                For k = 0 To n_steps - 1 Step 1
                    x = offset + k * disp
                    centerDist = x + vertOffset
                    circleR = Math.Sqrt(sphereRadiusSquared - centerDist * centerDist)
                    circleY = y - g_sa * (x + ax)
                    volume += circleAreaMinusSegment(circleR, circleY / g_ca)
                Next

        End Select
        ' The sum of slice areas times the slice width approximates the volume.
        volume *= disp * sign
        Return volume
    End Function

    ''' <summary>
    ''' Water volume in the cylinder between axis positions ax and bx. It takes quick full and empty
    ''' results first. At 90 degrees it is exact: pi R^2 times the water height clamped to the
    ''' segment. Otherwise it slices, with one slice when level (one is exact, since every
    ''' cross-section is the same) and 100 when tilted.
    ''' </summary>
    Private Function cylinderIntegral(ByVal ax As Double, ByVal bx As Double, ByVal y As Double) As Double
        Dim volume As Double
        Dim i As Integer
        Dim steps As Integer
        Dim temp As Double
        Dim n_steps As Integer
        Dim inc As Double
        Dim offset As Double
        Dim circleY As Double
        Dim a As Double
        Dim b As Double
        Dim x As Double
        Dim sign As Double

        volume = 0
        sign = 1
        If (g_L = 0 Or bx - ax = 0) Then
            volume = 0
        Else
            If (g_L < 0) Then
                sign = -sign
            End If
            If (ax > bx) Then
                temp = ax
                ax = bx
                bx = temp
            End If
            a = y - (g_sa * ax)
            b = y - (g_sa * bx)

            If (a >= g_R And b >= g_R) Then
                'This segment is full (cylinder)
                volume = fullCylinderVolume()
            ElseIf (a <= -g_R And b <= -g_R) Then
                'This segment is empty
                volume = 0
            ElseIf (angleDegrees = 90) Then
                'This segment is a one-variable expression
                y = Math.Min(y, bx)         'the level is limited to the segment
                ' Clamping the height to [ax, bx] keeps the result between empty and full. For
                ' example, R = 1 on the segment -2 to 2 with y = -1 gives pi * (-1 + 2) = pi.
                y = Math.Max(y, ax)
                volume = Math.PI * g_R * g_R * (y - ax)
            Else
                If (angleDegrees = 0) Then
                    steps = 1
                Else
                    steps = cylinderIntegrationSteps
                End If

                n_steps = steps
                inc = (bx - ax) / n_steps
                offset = inc * 0.5
                ' For example, with a level cylinder of R = 1 and L = 2, y = 0 gives one slice of
                ' area pi / 2 times a width of 2, which is pi, half of 2 pi.
                For i = 0 To n_steps - 1
                    x = offset + i * inc
                    circleY = y - (g_sa * (x + ax))
                    volume += circleAreaMinusSegment(g_R, circleY / g_ca)
                Next
                volume *= inc * sign
            End If
        End If
        cylinderIntegral = volume
    End Function

    ''' <summary>
    ''' Sums the parts chosen by the mode bits, with the tank centred on the axis origin: left cap
    ''' from -L/2 - g_rL to -L/2, cylinder from -L/2 to L/2, right cap from L/2 to L/2 + g_rR.
    ''' Inside this function the two cap mode names refer to the parameters, not the fields. A NaN
    ''' height is returned as it is.
    ''' </summary>
    Private Function performIntegral(ByVal mode As Integer, ByVal y As Double, ByVal leftEndCapMode As Integer, ByVal rightEndCapMode As Integer) As Double
        If (Double.IsNaN(y)) Then
            Return (y)
        End If
        Dim leftVolume As Double
        leftVolume = 0.0             'Volume found only for left cap
        Dim cylinderVolume As Double
        cylinderVolume = 0.0             'Volume only for the cylinder
        Dim rightVolume As Double
        rightVolume = 0.0              'Volume only for right cap

        If ((mode And 1) <> 0) Then
            'Check if calculating for left cap is needed using mode variable
            leftVolume = endCapIntegral(-halfCylinder - g_rL, -halfCylinder, False, y, leftEndCapMode, g_rL, leftMajorSphereRadius)
        End If

        If ((mode And 2) <> 0) Then
            'Check if calculating for cylinder is needed using mode variable
            cylinderVolume = cylinderIntegral(-halfCylinder, halfCylinder, y)
        End If

        If ((mode And 4) <> 0) Then
            'Check if calculating for right cap is needed using mode variable
            rightVolume = endCapIntegral(halfCylinder, (halfCylinder + g_rR), True, y, rightEndCapMode, g_rR, rightMajorSphereRadius)
        End If

        Return (leftVolume + cylinderVolume + rightVolume)
    End Function

    ''' <summary>
    ''' Whole-tank volume at a fill level measured from the bottom. Subtracting leftTankHeight turns
    ''' it into a height from the centre; for a level cylinder that is R, so a fill of 0 becomes y =
    ''' -R, which is empty.
    ''' </summary>
    Private Function performFullIntegral(ByVal y As Double, ByVal leftEndCapMode As Integer, ByVal rightEndCapMode As Integer) As Double
        Dim volume As Double
        volume = performIntegral(7, y - leftTankHeight, leftEndCapMode, rightEndCapMode)
        Return volume
    End Function

    '#########################################################'
    '*Compute the height of the end cap
    '#########################################################'
    Private Function computeHalfHeight(ByVal leftEnd As Boolean, ByVal endCapMode As Integer, ByVal vg_r As Double, ByVal majorSphereRadius As Double) As Double
        Dim hgt As Double

        ' Distance from the centre to the tank's extreme on one side: half the length plus the
        ' head depth when upright, the radius when level, and a shape-dependent combination of the
        ' projected half length and radius when tilted.
        If (angleDegrees = 90) Then
            hgt = halfCylinder + vg_r
        ElseIf (angleDegrees = 0) Then
            hgt = g_R
        Else
            Dim s2 As Double
            Dim s1 As Double
            ' s2 is the radius projected onto the vertical and s1 the half length projected by the
            ' tilt.
            s2 = g_R * g_ca
            s1 = halfCylinder * g_sa
            If (vg_r = 0) Then
                hgt = s1 + s2

            Else
                Dim x As Double           'make it here the height
                x = vg_r * g_sa

                Select Case endCapMode
                    Case ELLIPSEMODE
                        hgt = s1 + s2 + Math.Sqrt(s2 * s2 + x * x) - g_R * g_ca

                    Case CONICMODE
                        x = x - s2
                        If (x > 0) Then
                            hgt = s1 + s2 + x
                        Else
                            hgt = s1 + s2
                        End If

                    Case SPHEREMODE

                        Dim aboveLine As Boolean
                        ' Decides whether the sphere radius is shorter than the half cylinder,
                        ' which changes how the head adds to the height.
                        aboveLine = majorSphereRadius < halfCylinder
                        Dim critAngle As Double
                        ' Below this tilt angle the spherical head adds nothing beyond the
                        ' cylinder's own corner.
                        critAngle = Math.Atan(halfCylinder / g_R)
                        Dim h1 As Double
                        Dim h2 As Double
                        Dim h3 As Double
                        Dim cylinderContrib As Double

                        If Not aboveLine Then    'The critical sphere sector takes at least the entire half cylinder
                            If (angleRadians < critAngle) Then
                                hgt = s1 + s2

                            Else
                                h1 = vg_r * g_sa
                                h2 = g_R * g_ca
                                h3 = Math.Sqrt(h1 * h1 + h2 * h2)
                                hgt = s1 + h3
                            End If

                        Else
                            If (s2 > vg_r) Then
                                cylinderContrib = s2
                            Else
                                cylinderContrib = vg_r
                            End If
                            hgt = s1 + cylinderContrib
                        End If
                    Case Else
                        hgt = Double.NaN
                End Select
            End If
        End If
        Return hgt
    End Function

    ''' <summary>
    ''' Whole-tank volume at a fill level using the cap mode fields rather than explicit modes.
    ''' </summary>
    Private Function tankVolumeForHeight(ByVal y As Double) As Double
        Dim volume As Double
        volume = performFullIntegral(y, leftEndCapMode, rightEndCapMode)
        Return volume
    End Function

    Private Function volumeForHeightCore(ByVal y As Double) As Double
        Dim volume As Double
        volume = tankVolumeForHeight(y)
        Return volume
    End Function

    ''' <summary>
    ''' Sphere radius for a head depth vr on a cylinder of radius R, (R^2 + vr^2) / (2 vr). For
    ''' example, R = 1 and vr = 1 give 1. A depth of zero or less gives NaN.
    ''' </summary>
    Private Function majorRadiusFromMinor(ByVal R As Double, ByVal vr As Double) As Double
        Dim major As Double
        If (vr > 0) Then
            major = (R * R + vr * vr) / (2 * vr)
        Else
            major = Double.NaN
        End If
        Return (major)
    End Function
    ''' <summary>
    ''' Head depth for a sphere radius sr, sr - sqrt(sr^2 - R^2). A radius smaller than R makes the
    ''' square root NaN; setValues calls this only when sr is at least R.
    ''' </summary>
    Private Function minorRadiusFromMajor(ByVal R As Double, ByVal sr As Double) As Double
        Dim minor As Double
        minor = sr - Math.Sqrt(sr * sr - R * R)
        Return (minor)
    End Function

#End Region

    ''' <summary>
    ''' Exports the table as a semicolon-separated file when the environment allows private dialogs,
    ''' and otherwise shows a warning. It writes a header line, then one "level;value" line per
    ''' table row, taken from the grid cells as text, so the file holds the rounded values shown.
    ''' Errors during the export are swallowed.
    ''' </summary>
    Private Sub Export_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Export.Click
        Dim CsvFilePath As String = ""
        Dim CvsFile As IO.StreamWriter
        If Me.AppEnvironment.PrivateDialogEnabled Then
            Try
                SaveFileDialog1.InitialDirectory = Me.AppEnvironment.AppPath
                SaveFileDialog1.DefaultExt = "csv"
                SaveFileDialog1.Title = "Export Conversion Table"
                SaveFileDialog1.AddExtension = True
                SaveFileDialog1.Filter = "CSV files (*.csv)|*.csv"

                If (SaveFileDialog1.ShowDialog() = DialogResult.OK) Then
                    CsvFilePath = SaveFileDialog1.FileName
                    ' An existing file is deleted first, ignoring failure, and CreateText then
                    ' creates the file again.
                    If System.IO.File.Exists(CsvFilePath) Then
                        Try
                            System.IO.File.Delete(CsvFilePath)
                        Catch ex As Exception
                        End Try
                    End If

                    CvsFile = System.IO.File.CreateText(CsvFilePath)
                    CvsFile.WriteLine("Level;Conversion")

                    For i As Integer = 0 To m_ActualTable.TableSize - 1
                        CvsFile.WriteLine(Convert.ToString(Me.fgTable.Item(i + 1, 1)) & ";" & Convert.ToString(Me.fgTable.Item(i + 1, 2)))
                    Next
                    CvsFile.Close()
                End If
            Catch ex As Exception

            End Try
        Else
            Me.AppEnvironment.ShowMessage(Me.Translator.GetEntry("msg_PrivateDialogDisabled"), Me.Translator.GetEntry("Ctrl_ConversionSetup"), MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
        End If


    End Sub
End Class
