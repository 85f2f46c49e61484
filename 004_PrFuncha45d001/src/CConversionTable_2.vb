' Edits a two-column level/volume conversion table that is stored in a flat array of function
' arguments. Header values sit at indices 0 to 10, up to 30 X values start at index 11, up to 30 Y
' values start at index 41, and a separate output-function argument sits at 71. The constructor
' loads the stored table twice, into m_InitialTable and m_ActualTable; grid edits, Insert, Delete
' and CSV import change only m_ActualTable, and IsTableModified compares it against the arguments.
' Accept writes m_ActualTable back into the arguments, reloads m_InitialTable from them and calls
' UpdateDB, which raises the update event and waits for UpdateDataFromExternalControl to set
' m_DataFromExternalControlUpdated. Changing a unit combo converts the matching column of both
' tables through DoUnitConversion, and UpdateGUI refreshes the parameters, then the grid from
' m_ActualTable, then the chart from the grid.
Imports MIDETRA.DTM.PrivateFunctions
Imports C1.Win.C1FlexGrid
Imports JALDETO.GUI.Controls
Imports JALDETO.GUI
Imports PrFunc_ha45d001.Functions

''' <summary>
''' Keeps two copies of the table: m_InitialTable mirrors what was last loaded or accepted, and
''' m_ActualTable is the working copy behind the grid and chart. UpdateFlexGrid writes the grid
''' cells from m_ActualTable, while fgTable_AfterEdit and the import write edited values back into
''' it.
''' </summary>
Friend Class CConversionTable_2

#Region "Constants"
    ''' <summary>
    ''' Lies right after the two 30-slot table blocks: X values use 11 to 40 and Y values use 41 to
    ''' 70, so 11 + 2 * 30 gives 71.
    ''' </summary>
    Private Const CURRENT_OUTPUT_FUNCTION_IDX As Integer = 71 ' process function, after the table
    ''' <summary>
    ''' Grid column 0 holds the row numbers 1 to 30; these two columns hold the table's X and Y
    ''' values.
    ''' </summary>
    Private Const LEVEL_COLUMN_IDX As Integer = 1 ' Table column with Level values
    Private Const VOLUME_COLUMN_IDX As Integer = 2   ' Table column with Volume values

    ''' <summary>
    ''' Slots in m_Prms: the constructor binds slot 0 to argument 0 (LengthUnit) and slot 1 to
    ''' argument 4 (VolumeUnit).
    ''' </summary>
    Private Const PRM_LEN_UNIT_IDX As Integer = 0
    Private Const PRM_VOL_UNIT_IDX As Integer = 1
    Private Const PRM_FREE_UNIT_IDX As Integer = 2
    Private Const PRM_TABLE_SIZE_IDX As Integer = 2

    ''' <summary>
    ''' Pixel layout: AddParameter stacks each parameter control one control height below the
    ''' previous one, starting at this top offset.
    ''' </summary>
    Private Const TOP_FOR_FIRST_PARAMETER As Integer = 53
    Private Const TOP_FOR_FLEX_GRID As Integer = 152
    Private Const BOTTOM_OFFSET_FOR_FLEX_GRID As Integer = 20

    Private Const TABLE_HEADER_SIZE As Integer = 11 ' Table arguments begin with 11-th argument in the "command line"
    ''' <summary>
    ''' Fixed capacity used for the grid's row count, the table arrays and the width of each
    ''' argument block. The Y block therefore starts 30 slots after the X block no matter how many
    ''' rows are in use.
    ''' </summary>
    Private Const MAX_TABLE_SIZE As Integer = 30
#End Region

#Region "Declarations"
    ''' <summary>
    ''' Caption for the message boxes, built from the reflected type and method names when the field
    ''' is initialised.
    ''' </summary>
    Private m_Caption As String = Reflection.MethodBase.GetCurrentMethod.ReflectedType.ToString + "." + Reflection.MethodBase.GetCurrentMethod.Name
    Private m_Message As String
    ''' <summary>
    ''' Table as loaded from the arguments by the constructor and reloaded after Accept; UpdateUnits
    ''' converts it alongside m_ActualTable.
    ''' </summary>
    Private m_InitialTable As T_TABLE
    ''' <summary>
    ''' Working copy shown in the grid and chart. Edits, inserts, deletes and imports change only
    ''' this copy until Accept copies it into FunctionArguments.
    ''' </summary>
    Private m_ActualTable As T_TABLE
    ''' <summary>
    ''' Set by btnInsert_Click. While ActiveState is True, fgTable_AfterRowColChange keeps returning
    ''' the selection to Row until both of its cells are filled, and fgTable_ValidateEdit also
    ''' checks rows 1 and 2 of the volume column.
    ''' </summary>
    Private m_InsertedRow As T_INSERTED_ROW

    ''' <summary>
    ''' Display formats read from arguments 3 and 7 in UpdateGUI; values are formatted with them
    ''' before being put into the grid.
    ''' </summary>
    Private m_DisplayLevelFormat As String
    Private m_DisplayVolumeFormat As String
    ''' <summary>
    ''' Column labels fetched in SetLanguage; m_VolumeText can hold the Level, Mass or Flow entry
    ''' depending on the volume unit code.
    ''' </summary>
    Private m_LevelText As String
    Private m_VolumeText As String


    ''' <summary>
    ''' Two elements, indices 0 and 1, filled by the constructor through AddParameter.
    ''' </summary>
    Private m_Prms(1) As CParameter

    ' when event UpdateData RaiseUpdateDataEvent is raised by CParameter that was pressed by user.
    ' It gives you the control that has been used when ValueChangedByUser is executed.
    Private m_SrcRaiseUpdate As CParameter
    ''' <summary>
    ''' Handshake flag: UpdateDB clears it before raising the update event, and the first
    ''' UpdateDataFromExternalControl call afterwards sets it.
    ''' </summary>
    Private m_DataFromExternalControlUpdated As Boolean
#End Region

#Region "Type Declarations"
    ''' <summary>
    ''' State of a row just inserted with btnInsert_Click; ActiveColumn is set to 1 there.
    ''' </summary>
    Private Structure T_INSERTED_ROW
        Public ActiveState As Boolean
        Public Row As Integer
        Public ActiveColumn As Integer
    End Structure

    ''' <summary>
    ''' In-memory table: CreateTable sizes X and Y to MAX_TABLE_SIZE + 1 elements (0 to 30), so only
    ''' the first TableSize entries carry data and index TableSize stays readable by
    ''' DeleteRowFromTable. NaN marks a cell left empty by an insert. IncreasingType tells whether Y
    ''' grows from row to row, which fgTable_ValidateEdit uses to pick the direction of its volume
    ''' checks.
    ''' </summary>
    Private Structure T_TABLE
        Dim TableSize As Integer
        Dim IncreasingType As Boolean
        Dim X() As Double
        Dim Y() As Double
    End Structure

    ''' <summary>
    ''' Positions of the header values at the start of the argument array; its 11 entries (0 to 10)
    ''' match TABLE_HEADER_SIZE, so the first X value sits at index 11.
    ''' </summary>
    Private Enum eConversionTableHeader As Integer
        LengthUnit = 0
        LengthUnitTable = 1
        PreviousLengthUnit = 2
        DisplayLengthFormat = 3
        VolumeUnit = 4
        VolumeUnitTable = 5
        PreviousVolumeUnit = 6
        DisplayVolumeFormat = 7
        TableSize = 8
        ConvUnitOnHMI = 9
        ConvUnitOnHmiTable = 10
    End Enum
#End Region

#Region "Constructors"
    ''' <summary>
    ''' Order matters here. The grid gets its rows before anything fills it, and the dictionary is
    ''' added before texts are read. The parameters exist before the tables and UpdateGUI use them,
    ''' and SetLanguage runs a second time once the parameters exist so the column captions can
    ''' include their unit texts.
    ''' </summary>
    Public Sub New(ByVal a_args() As IFunctionArgument, ByVal a_env As IAppEnvironment)
        MyBase.New(a_args, a_env)
        InitializeComponent()

        BackColor = CStyleGuideColors.COLOR_BACK_APP_AREA
        lblHeader.BackColor = CStyleGuideColors.COLOR_BACK_ORIENTATION
        Label2.BackColor = CStyleGuideColors.COLOR_BACK_ORIENTATION

        Translator.RegisterCtrl(btnInsert)
        Translator.RegisterCtrl(btnDelete)
        Translator.RegisterCtrl(ButtonImport)
        Translator.RegisterCtrl(btnAccept)
        Translator.RegisterCtrl(btn_DeleteTable)

        ' One data row per possible table entry (30) plus the grid's fixed header rows; column 0
        ' gets a grey background and the running numbers 1 to 30.
        With fgTable
            .Rows.Count = MAX_TABLE_SIZE + .Rows.Fixed
            .Cols(0).StyleDisplay.BackColor = System.Drawing.Color.LightGray

            Dim r As Integer
            For r = 1 To MAX_TABLE_SIZE
                fgTable(r, 0) = r
            Next r
        End With

        Translator.AddDictionaryFile("PrFunc_ha45d001")
        SetLanguage(a_env.Language)

        ' The two unit combos are bound to header arguments 0 and 4; AddParameter also hooks their
        ' ValueChanged events to ValueChangedByUser.
        AddParameter(PRM_LEN_UNIT_IDX, 0, LibTypesPublic.eParameterType.ComboBox)
        AddParameter(PRM_VOL_UNIT_IDX, 4, LibTypesPublic.eParameterType.ComboBox)

        ' Both tables are built from the same arguments, so right after construction they hold the
        ' same rows and IsTableModified returns False.
        CreateTable(m_InitialTable, a_args, a_env)
        CreateTable(m_ActualTable, a_args, a_env)
        SetLanguage(a_env.Language)
        UpdateGUI()
    End Sub

    ' VS 2003 Designer compatibility..
    Public Sub New()
        ' Parameterless path for the designer: no arguments, parameters or tables are set up here.
        MyBase.New()
        InitializeComponent()
    End Sub
#End Region

#Region "Overriden Functions"
    ''' <summary>
    ''' Returns False without closing when the table differs from the stored arguments and the user
    ''' answers No, which is the default button; on Yes the unsaved edits are dropped. Otherwise the
    ''' parameter handlers are detached, the control is disposed and the base Close result is
    ''' returned.
    ''' </summary>
    Public Overrides Function Close() As Boolean
        Dim Result As MsgBoxResult

        If IsTableModified() Then
            m_Message = Translator.GetEntry("ConversionTable_TableIsNotStored")
            Result = AppEnvironment.ShowMessage(m_Message, _
                                                m_Caption, _
                                                MessageBoxButtons.YesNo, _
                                                MessageBoxIcon.Exclamation, _
                                                MessageBoxDefaultButton.Button2)

            If Result = MsgBoxResult.No Then
                Close = False
                Exit Function
            End If

        End If

        ' Detaching ValueChangedByUser before Dispose keeps the parameter controls from calling
        ' back into this instance while it is torn down.
        Dim prm As CParameter
        For Each prm In m_Prms
            RemoveHandler prm.ValueChanged, AddressOf ValueChangedByUser
        Next
        Me.Dispose(True)

        Close = MyBase.Close
    End Function


    ''' <summary>
    ''' Any exception in this method is swallowed, so a failure part way through leaves the
    ''' remaining texts unchanged instead of failing the caller.
    ''' </summary>
    Public Overrides Sub SetLanguage(ByVal a_lng As String)
        Try
            MyBase.SetLanguage(a_lng)

            Dim prm As CParameter
            For Each prm In m_Prms
                If prm IsNot Nothing Then
                    ' Each parameter re-reads its texts from FunctionArguments in the new
                    ' language; slots not yet created are skipped.
                    prm.SetLanguage(FunctionArguments, a_lng)
                End If
            Next prm

            With Translator
                lblHeader.Text = "  " & .GetEntry("Ctrl_ConversionTable")

                m_LevelText = .GetEntry("ConversionTable_Level")
                m_VolumeText = .GetEntry("ConversionTable_Volume")

                ' Modify Volume or flow column from the beginning to avoid row recreation next time. 
                Select Case m_Prms(PRM_VOL_UNIT_IDX).Value
                    ' The listed volume-unit codes swap the second column's label to the Level,
                    ' Mass or Flow dictionary entry; any other code keeps the Volume entry fetched
                    ' above.
                    Case "44", "45", "47", "48", "49"
                        m_VolumeText = .GetEntry("ConversionTable_Level")
                    Case "61", "62", "64", "65"
                        m_VolumeText = .GetEntry("ConversionTable_Mass")
                    Case "19", "130"
                        m_VolumeText = .GetEntry("ConversionTable_Flow")
                End Select
                fgTable.Cols(0).Caption = .GetEntry("ConversionTable_Num")
                ' UpdateFlexGrid rebuilds these captions on every refresh, using GetVolumeUnitText
                ' for the second column.
                fgTable.Cols(1).Caption = m_LevelText + "    [" + m_Prms(PRM_LEN_UNIT_IDX).ValueAsText + "]"
                fgTable.Cols(2).Caption = m_VolumeText + "    [" + m_Prms(PRM_VOL_UNIT_IDX).ValueAsText + "]"
                btnInsert.Text = .GetEntry("btn_Insert")
                btnDelete.Text = .GetEntry("btn_Delete")
                btn_DeleteTable.Text = .GetEntry("btn_DeleteTable")
                btnAccept.Text = .GetEntry("btn_Accept")
                ButtonImport.Text = .GetEntry("btn_ImportCSV_File")

                ' The tooltip shows the layout ButtonImport_Click reads: a header line with the
                ' two labels separated by a semicolon, then one level;volume pair per line.
                ToolTip1.SetToolTip(ButtonImport, m_LevelText + " ; " + m_VolumeText + Chr(13) & Chr(10) & _
                                                  " 100    ;    1000" & Chr(13) & Chr(10) & _
                                                  " 200    ;    4000")
                ToolTip1.Active = True
                ToolTip1.ShowAlways = True

            End With
        Catch ex As Exception
        End Try
    End Sub
#End Region

#Region "Functions x each ConversionTable_2"
    ''' <summary>
    ''' Rebuilds a_Table from the argument array. ReDim gives X and Y 31 fresh elements, and only a
    ''' stored size from 2 to 30 is accepted; any other size leaves an empty table with size 0. For
    ''' size 3, X comes from arguments 11, 12 and 13 and Y from 41, 42 and 43. IncreasingType is set
    ''' True when Y(0) &lt; Y(1) and otherwise keeps its previous value. On an exception the table
    ''' stays as far as it was filled and an error message is shown.
    ''' </summary>
    Private Sub CreateTable(ByRef a_Table As T_TABLE, ByVal a_args() As IFunctionArgument, ByVal a_env As IAppEnvironment)
        Try
            ReDim a_Table.X(MAX_TABLE_SIZE)
            ReDim a_Table.Y(MAX_TABLE_SIZE)

            Dim tabSize As Integer
            Dim i As Integer

            tabSize = a_args(eConversionTableHeader.TableSize).IntValue

            If (tabSize >= 2) And (tabSize <= MAX_TABLE_SIZE) Then
                a_Table.TableSize = tabSize
                For i = 0 To (a_Table.TableSize - 1)
                    a_Table.X(i) = a_args(i + TABLE_HEADER_SIZE).DoubleValue
                    a_Table.Y(i) = a_args(i + TABLE_HEADER_SIZE + MAX_TABLE_SIZE).DoubleValue
                Next
                If (a_Table.Y(0) < a_Table.Y(1)) Then
                    a_Table.IncreasingType = True
                End If
            Else
                a_Table.TableSize = 0
            End If

        Catch ex As Exception
            m_Message = Translator.GetEntry("ConversionTable_InitException")
            a_env.ShowMessage(m_Message, _
                                m_Caption, _
                                MessageBoxButtons.OK, _
                                MessageBoxIcon.Error, _
                                MessageBoxDefaultButton.Button1)

        End Try
    End Sub

    ''' <summary>
    ''' Opens an empty row at a_index by shifting later rows down one place and putting NaN in both
    ''' columns. The size grows by one but is capped at 30, so on a full table the last row falls
    ''' off. Example: size 3 and index 1 give size 4, X(3) = X(2), X(2) = X(1), X(1) = NaN. An index
    ''' outside 0 to TableSize - 1 changes nothing; the GUI is refreshed either way.
    ''' </summary>
    Private Sub InsertRowToTable(ByRef a_Table As T_TABLE, ByVal a_index As Integer)
        If (a_index >= 0) And (a_index < a_Table.TableSize) Then
            a_Table.TableSize = a_Table.TableSize + 1
            If a_Table.TableSize > MAX_TABLE_SIZE Then
                a_Table.TableSize = MAX_TABLE_SIZE
            End If

            Dim i As Integer
            For i = (a_Table.TableSize - 1) To (a_index + 1) Step -1
                a_Table.X(i) = a_Table.X(i - 1)
                a_Table.Y(i) = a_Table.Y(i - 1)
            Next i
            a_Table.X(a_index) = Double.NaN
            a_Table.Y(a_index) = Double.NaN
        End If
        UpdateGUI()
    End Sub

    ''' <summary>
    ''' Removes row a_index by shifting later rows up one place. The loop reads X(TableSize), which
    ''' exists because the arrays have 31 elements. Example: size 3 and index 0 give X(0) = X(1),
    ''' X(1) = X(2), X(2) = X(3), then size 2. An index outside the table changes nothing; the GUI
    ''' is refreshed either way.
    ''' </summary>
    Private Sub DeleteRowFromTable(ByRef a_Table As T_TABLE, ByVal a_index As Integer)

        If (a_index >= 0) And (a_index < a_Table.TableSize) Then
            Dim i As Integer
            For i = a_index To (a_Table.TableSize - 1)
                a_Table.X(i) = a_Table.X(i + 1)
                a_Table.Y(i) = a_Table.Y(i + 1)
            Next i
            a_Table.TableSize = a_Table.TableSize - 1
        End If
        UpdateGUI()
    End Sub

    ''' <summary>
    ''' Compares m_ActualTable with what is stored in FunctionArguments, not with m_InitialTable:
    ''' first the sizes, then each X and Y pair with exact equality. A NaN left by an insert never
    ''' equals a stored value, so a row still being filled counts as a change.
    ''' </summary>
    Private Function IsTableModified() As Boolean
        IsTableModified = False

        If (FunctionArguments(eConversionTableHeader.TableSize).IntValue <> m_ActualTable.TableSize) Then
            IsTableModified = True
            Exit Function
        End If

        ' The sizes are equal at this point; when both are 0 there is nothing to compare.
        If (m_ActualTable.TableSize = 0) And (FunctionArguments(eConversionTableHeader.TableSize).IntValue = 0) Then
            IsTableModified = False
            Exit Function
        End If

        Dim i As Integer
        For i = 0 To (m_ActualTable.TableSize - 1)

            If (FunctionArguments(i + TABLE_HEADER_SIZE).DoubleValue <> m_ActualTable.X(i)) Then
                IsTableModified = True
                Exit Function
            End If

            If (FunctionArguments(i + TABLE_HEADER_SIZE + MAX_TABLE_SIZE).DoubleValue <> m_ActualTable.Y(i)) Then
                IsTableModified = True
                Exit Function
            End If
        Next
    End Function

    ''' <summary>
    ''' Creates a parameter control for argument a_argIdx, stores it in slot a_LocIdx and stacks it
    ''' below the header: slot 0 at top 53, slot 1 one control height lower. The control is disabled
    ''' and hidden, and its ValueChanged event is routed to ValueChangedByUser. An exception is
    ''' swallowed without a message, so the slot may stay empty or only partly set up.
    ''' </summary>
    Private Sub AddParameter(ByVal a_LocIdx As Integer, _
                             ByVal a_argIdx As Integer, _
                             ByVal a_PrmType As PrFunc_ha45d001.LibTypesPublic.eParameterType)
        Try
            m_Prms(a_LocIdx) = New CParameter(a_PrmType, a_argIdx, FunctionArguments, AppEnvironment, Translator, "")

            Me.Controls.Add(m_Prms(a_LocIdx))
            With m_Prms(a_LocIdx)
                .Left = 0
                .Top = TOP_FOR_FIRST_PARAMETER + m_Prms(a_LocIdx).Height * a_LocIdx
                .Width = Me.Width
                .Enabled = False
                .Visible = False
                AddHandler .ValueChanged, AddressOf ValueChangedByUser
            End With

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Common refresh: the parameters re-read the arguments, the display formats are reloaded, and
    ''' then the grid is rebuilt from m_ActualTable. The chart comes last because UploadTableToChart
    ''' reads its points from the grid cells, not from the table.
    ''' </summary>
    Private Sub UpdateGUI()

        Dim prm As CParameter
        For Each prm In m_Prms
            prm.UpdateParameter(FunctionArguments, AppEnvironment, True)
        Next

        m_DisplayLevelFormat = FunctionArguments(eConversionTableHeader.DisplayLengthFormat).Value
        m_DisplayVolumeFormat = FunctionArguments(eConversionTableHeader.DisplayVolumeFormat).Value

        UpdateFlexGrid()
        UpdateChart()
    End Sub

    ''' <summary>
    ''' Returns the volume combo text, except when the combo's code is 242; in that case the value
    ''' of the PRM_FREE_UNIT_IDX slot is tried instead. Any exception during that check, such as a
    ''' non-numeric code, leaves the combo text as the result.
    ''' </summary>
    Private Function GetVolumeUnitText() As String
        GetVolumeUnitText = m_Prms(PRM_VOL_UNIT_IDX).ValueAsText

        Try
            If CInt(m_Prms(PRM_VOL_UNIT_IDX).Value) = 242 Then
                GetVolumeUnitText = m_Prms(PRM_FREE_UNIT_IDX).Value
            End If
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Writes rows 1 to TableSize from m_ActualTable, with grid row idx + 1 holding table index
    ''' idx. Each value goes through GetFormattedValue and SetDecimalSeparator and is parsed back
    ''' with CDbl, so the grid holds the number as shown in the display format rather than the raw
    ''' double. NaN gives an empty cell.
    ''' </summary>
    Private Sub UpdateFlexGrid()

        fgTable.Cols(LEVEL_COLUMN_IDX).Caption = m_LevelText + "    [" + m_Prms(PRM_LEN_UNIT_IDX).ValueAsText + "]"

        fgTable.Cols(VOLUME_COLUMN_IDX).Caption = m_VolumeText + "    [" + GetVolumeUnitText() + "]"

        Dim idx As Integer
        For idx = 0 To (m_ActualTable.TableSize - 1)
            fgTable.Item(idx + 1, 0) = (idx + 1)

            If Double.IsNaN(m_ActualTable.X(idx)) Then
                fgTable.Item(idx + 1, LEVEL_COLUMN_IDX) = Nothing
            Else
                Dim ValueString As String
                ValueString = CUtils.GetFormattedValue(m_ActualTable.X(idx), m_DisplayLevelFormat)
                CUtils.SetDecimalSeparator(ValueString)

                fgTable.Item(idx + 1, LEVEL_COLUMN_IDX) = CDbl(ValueString)
            End If

            If Double.IsNaN(m_ActualTable.Y(idx)) Then
                fgTable.Item(idx + 1, VOLUME_COLUMN_IDX) = Nothing
            Else
                Dim ValueString As String
                ValueString = CUtils.GetFormattedValue(m_ActualTable.Y(idx), m_DisplayVolumeFormat)
                CUtils.SetDecimalSeparator(ValueString)

                fgTable.Item(idx + 1, VOLUME_COLUMN_IDX) = CDbl(ValueString)
            End If

        Next idx

        ' Removes the rest rows.
        For idx = (m_ActualTable.TableSize + 1) To (fgTable.Rows.Count - 1)
            ' Row numbers stay in column 0 for the unused rows, so the grid keeps counting from 1
            ' to 30.
            fgTable.Item(idx, 0) = idx
            fgTable.Item(idx, LEVEL_COLUMN_IDX) = Nothing
            fgTable.Item(idx, VOLUME_COLUMN_IDX) = Nothing
        Next idx

    End Sub

    ''' <summary>
    ''' Accept is enabled only when there are unsaved changes and at least 2 rows, the same minimum
    ''' CreateTable accepts; Delete table needs at least one row. With fewer than 2 rows the chart
    ''' is hidden and its data left as it was.
    ''' </summary>
    Private Sub UpdateChart()

        btnAccept.Enabled = IsTableModified() And (m_ActualTable.TableSize >= 2)
        btn_DeleteTable.Enabled = (m_ActualTable.TableSize > 0)

        With Me.C1Chart1
            Try
                If m_ActualTable.TableSize < 2 Then
                    .Visible = False
                    Return
                End If

                ' TableSize >= 2
                .ChartArea.AxisX.Text = m_LevelText + "    [" + m_Prms(PRM_LEN_UNIT_IDX).ValueAsText + "]"
                .ChartArea.AxisY.Text = m_VolumeText + "    [" + GetVolumeUnitText() + "]"

                ' Axis titles are set first, then the points are loaded from the grid; a failure
                ' shows a message and leaves the chart's visibility unchanged.
                UploadTableToChart()

                .Visible = True
            Catch ex As Exception
                m_Message = Translator.GetEntry("ConversionTable_UpdateChartException")
                AppEnvironment.ShowMessage(m_Message, _
                                           m_Caption, _
                                           MessageBoxButtons.OK, _
                                           MessageBoxIcon.Error, _
                                           MessageBoxDefaultButton.Button1)
            End Try
        End With
    End Sub

    ''' <summary>
    ''' Loads the chart's first series from grid columns 1 and 2 for rows 1 to TableSize, so the
    ''' chart shows the formatted values from the grid; an empty cell becomes NaN. One array is
    ''' filled for X, handed to the series, then refilled for Y.
    ''' </summary>
    Private Sub UploadTableToChart()
        Dim Vals(m_ActualTable.TableSize - 1) As Double
        Dim Series As C1.Win.C1Chart.ChartDataSeries
        Series = Me.C1Chart1.ChartGroups(0).ChartData.SeriesList(0)

        Dim idx As Integer
        For idx = 0 To (m_ActualTable.TableSize - 1)
            If Not IsNothing(fgTable.Item(idx + 1, 1)) Then
                Vals(idx) = CDbl(fgTable.Item(idx + 1, 1))
            Else
                Vals(idx) = Double.NaN
            End If
        Next
        Series.X.CopyDataIn(Vals)

        For idx = 0 To (m_ActualTable.TableSize - 1)
            If Not IsNothing(fgTable.Item(idx + 1, 2)) Then
                Vals(idx) = CDbl(fgTable.Item(idx + 1, 2))
            Else
                Vals(idx) = Double.NaN
            End If

        Next
        Series.Y.CopyDataIn(Vals)
    End Sub

    ''' <summary>
    ''' Converts one column of both tables after a unit change: X for LengthUnit, and the volume
    ''' column for any other value. The argument slots of that column's block carry the data. Each
    ''' value is written into its slot, and the slots are passed to DoUnitConversion after the
    ''' unit-table, new-unit and previous-unit arguments. The converted values are then read back.
    ''' Because arrays are reference types, TableX and OldTableX point at the tables' own arrays, so
    ''' writing to them updates the tables.
    ''' </summary>
    Private Sub UpdateUnits(ByVal a_unit As eConversionTableHeader)
        Dim TableX() As Double
        Dim FirstTableVarargIdx As Integer

        Dim OldTableX() As Double

        Dim unitSrcIdx As Integer
        Dim unitDstIdx As Integer
        Dim changeUnitOnHMI As Integer

        Try
            ' Because "Level" unit changing causes changes both "X" table(Level(in unit)-Volume(in Unit)) in 
            ' and value set in m_ActualTable.TableSize , the same may be said for "Volume" changing but 
            ' in this case "Y" table is concerned.

            If a_unit = eConversionTableHeader.LengthUnit Then
                unitSrcIdx = eConversionTableHeader.LengthUnitTable
                unitDstIdx = eConversionTableHeader.LengthUnit
                changeUnitOnHMI = eConversionTableHeader.PreviousLengthUnit

                FirstTableVarargIdx = TABLE_HEADER_SIZE
                TableX = m_ActualTable.X
                OldTableX = m_InitialTable.X

            Else
                unitSrcIdx = eConversionTableHeader.VolumeUnitTable
                unitDstIdx = eConversionTableHeader.VolumeUnit
                changeUnitOnHMI = eConversionTableHeader.PreviousVolumeUnit

                FirstTableVarargIdx = TABLE_HEADER_SIZE + MAX_TABLE_SIZE
                TableX = m_ActualTable.Y
                OldTableX = m_InitialTable.Y

            End If
            ' Captured before the first pass and written back before the second, so both
            ' conversions start from the same previous-unit value whatever the first pass leaves
            ' in that argument.
            Dim oldConvUnitOnHMI As Integer
            oldConvUnitOnHMI = FunctionArguments(changeUnitOnHMI).IntValue
            Dim idx As Integer

            If m_ActualTable.TableSize > 0 Then
                ' Convert ACTUAL TABLE
                ' Prepare arguments for conversion routine, see description of "DoUnitConversion" function. 
                Dim args(2 + m_ActualTable.TableSize) As IFunctionArgument
                ' args has TableSize + 3 elements: the three unit arguments, then one per row; for
                ' 4 rows that is args(0) to args(6).
                args(0) = FunctionArguments(unitSrcIdx)
                args(1) = FunctionArguments(unitDstIdx)
                args(2) = FunctionArguments(changeUnitOnHMI)

                Dim unit As IFunctionArgument

                For idx = 0 To (m_ActualTable.TableSize - 1)
                    unit = FunctionArguments(FirstTableVarargIdx + idx)
                    unit.DoubleValue = TableX(idx)
                    args(3 + idx) = unit
                Next idx

                JALDETO.Conversion.CUnitConversion.DoUnitConversion(args, AppEnvironment)
                For idx = 0 To (m_ActualTable.TableSize - 1)
                    unit = FunctionArguments(FirstTableVarargIdx + idx)
                    TableX(idx) = unit.DoubleValue
                Next idx

            End If

            ' The initial table is converted only when it holds at least 2 rows, the smallest size
            ' CreateTable keeps. This pass runs last, so its first m_InitialTable.TableSize
            ' argument slots end up holding the converted stored table, which IsTableModified then
            ' compares against the converted working copy.
            If m_InitialTable.TableSize >= 2 Then
                ' Convert INITIAL TABLE
                ' Prepare arguments for conversion routine, see description of "DoUnitConversion" function. 
                Dim args(2 + m_InitialTable.TableSize) As IFunctionArgument
                args(0) = FunctionArguments(unitSrcIdx)
                args(1) = FunctionArguments(unitDstIdx)
                args(2) = FunctionArguments(changeUnitOnHMI)
                args(2).IntValue = oldConvUnitOnHMI

                Dim unit As IFunctionArgument

                For idx = 0 To (m_InitialTable.TableSize - 1)
                    unit = FunctionArguments(FirstTableVarargIdx + idx)
                    unit.DoubleValue = OldTableX(idx)
                    args(3 + idx) = unit
                Next idx

                JALDETO.Conversion.CUnitConversion.DoUnitConversion(args, AppEnvironment)
                For idx = 0 To (m_InitialTable.TableSize - 1)
                    unit = FunctionArguments(FirstTableVarargIdx + idx)
                    OldTableX(idx) = unit.DoubleValue
                Next idx
            End If

        Catch ex As Exception
            ' If the second pass fails, the working copy stays converted while the initial table
            ' does not; the message carries the exception text.
            AppEnvironment.ShowMessage("Unit coversion error:" & ex.Message, _
                                        Translator.GetEntry("Ctrl_ConversionTable"), _
                                        MessageBoxButtons.OK, _
                                        MessageBoxIcon.Exclamation, _
                                        MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    ''' <summary>
    ''' Pushes the arguments out through RaiseUpdateDataEvent. With a_WithUploadFromDB, the empty
    ''' loop exits only once UpdateDataFromExternalControl has set m_DataFromExternalControlUpdated.
    ''' The event is then raised again, and because the flag is now True, a further
    ''' UpdateDataFromExternalControl call takes its second branch and refreshes the GUI. Without
    ''' upload, the GUI is refreshed here directly.
    ''' </summary>
    Private Sub UpdateDB(ByVal a_WithUploadFromDB As Boolean)
        m_DataFromExternalControlUpdated = False
        RaiseUpdateDataEvent()

        If a_WithUploadFromDB Then
            Do

            Loop While m_DataFromExternalControlUpdated = False

            RaiseUpdateDataEvent()
        Else
            UpdateGUI()
        End If
    End Sub

    ''' <summary>
    ''' The base class handles the arguments first, then parameters, grid and chart are redrawn from
    ''' them.
    ''' </summary>
    Public Overrides Sub UpdateDataToExternalControl(ByVal a_args() As IFunctionArgument, ByVal a_env As IAppEnvironment)
        MyBase.UpdateDataToExternalControl(a_args, a_env)

        UpdateGUI()
    End Sub

    ''' <summary>
    ''' The first call after UpdateDB clears the flag lets the base class take in the data and sets
    ''' the flag, which ends UpdateDB's wait. Later calls pass the arguments through the base
    ''' UpdateDataToExternalControl and refresh the GUI.
    ''' </summary>
    Public Overrides Sub UpdateDataFromExternalControl(ByVal a_args() As IFunctionArgument, ByVal a_env As IAppEnvironment)

        If m_DataFromExternalControlUpdated = False Then
            MyBase.UpdateDataFromExternalControl(a_args, a_env)
            m_DataFromExternalControlUpdated = True
        Else
            MyBase.UpdateDataToExternalControl(a_args, a_env)
            UpdateGUI()
        End If
    End Sub

    ''' <summary>
    ''' Handler for both unit combos. The new value is stored in the combo's argument before
    ''' UpdateUnits runs, because the conversion is handed that argument as the target unit. Only
    ''' arguments 0 and 4 trigger a conversion, and the result is then pushed out with
    ''' UpdateDB(True). Exceptions are swallowed.
    ''' </summary>
    Public Sub ValueChangedByUser(ByVal Sender As CParameter, ByVal Val As String)
        Try

            m_SrcRaiseUpdate = Sender
            With FunctionArguments(Sender.ArgIndex)
                .Value = Val
            End With

            If Sender.ArgIndex = eConversionTableHeader.LengthUnit Then
                UpdateUnits(eConversionTableHeader.LengthUnit)
            End If

            If Sender.ArgIndex = eConversionTableHeader.VolumeUnit Then
                UpdateUnits(eConversionTableHeader.VolumeUnit)
            End If

            UpdateDB(True) ' WithUploadFromDB
        Catch ex As Exception
        End Try
    End Sub

#End Region

#Region "Chart"
    ''' <summary>
    ''' On a left click, asks the chart group for the data point at the click using the Y
    ''' coordinate. When one is found and the Col output is below 10, it selects the grid row given
    ''' by the Row output plus the grid's fixed rows and focuses the grid.
    ''' </summary>
    Private Sub Chart_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles C1Chart1.MouseDown
        Dim Row As Integer
        Dim Col As Integer
        Dim Ind As Integer
        Dim Action As Boolean

        If e.Button = MouseButtons.Left Then
            Row = -1
            Col = -1
            Ind = -1
            Dim Group As C1.Win.C1Chart.ChartGroup
            Group = Me.C1Chart1.ChartGroups(0)
            Action = Group.CoordToDataIndex(e.X, e.Y, C1.Win.C1Chart.CoordinateFocusEnum.YCoord, Ind, Row, Col)

            If Action Then
                If Col < 10 Then
                    With fgTable
                        fgTable.Select(Row + fgTable.Rows.Fixed(), 0)
                        fgTable.Focus()
                    End With
                End If
            End If
        End If
    End Sub
#End Region

#Region "Actions"
    ''' <summary>
    ''' Inserts an empty row above the selected grid row. Grid row Row maps to table index Row - 1,
    ''' so with row 3 selected the new blank row becomes row 3. Only rows inside the table are
    ''' accepted. The level cell of the new row is selected, and m_InsertedRow is armed so leaving
    ''' the row is blocked until both cells are filled.
    ''' </summary>
    Private Sub btnInsert_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnInsert.Click
        Dim Row As Integer

        Row = fgTable.Row

        If (Row < 1) Or (Row > m_ActualTable.TableSize) Then Exit Sub

        InsertRowToTable(m_ActualTable, (Row - 1))
        UpdateGUI()
        fgTable.Select(Row, 1)

        m_InsertedRow.ActiveState = True
        m_InsertedRow.Row = Row
        m_InsertedRow.ActiveColumn = 1
    End Sub

    ''' <summary>
    ''' Deletes the table row behind the selected grid row, using the same Row - 1 mapping and range
    ''' check as btnInsert_Click.
    ''' </summary>
    Private Sub btnDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDelete.Click
        Dim Row As Integer

        Row = fgTable.Row

        If (Row < 1) Or (Row > m_ActualTable.TableSize) Then Exit Sub

        DeleteRowFromTable(m_ActualTable, (Row - 1))
        UpdateGUI()
    End Sub

    ''' <summary>
    ''' Copies the working table into the arguments: the size at index 8, X values from 11 and Y
    ''' values from 41. Slots past the new size keep their old values but are not read, since
    ''' CreateTable and IsTableModified stop at the stored size. m_InitialTable is then rebuilt from
    ''' these arguments before UpdateDB pushes them out.
    ''' </summary>
    Private Sub btnAccept_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAccept.Click
        If IsTableModified() = False Then Exit Sub

        FunctionArguments(eConversionTableHeader.TableSize).IntValue = m_ActualTable.TableSize

        Dim i As Integer
        For i = 0 To (m_ActualTable.TableSize - 1)
            FunctionArguments(i + TABLE_HEADER_SIZE).DoubleValue = m_ActualTable.X(i)
            FunctionArguments(i + TABLE_HEADER_SIZE + MAX_TABLE_SIZE).DoubleValue = m_ActualTable.Y(i)
        Next
        CreateTable(m_InitialTable, FunctionArguments, AppEnvironment)

        UpdateDB(True) ' WithUploadFromDB
    End Sub

    ''' <summary>
    ''' Empties the table by setting the stored and working sizes to 0; the stored values stay in
    ''' their slots but are not read at size 0. When argument 71 holds 3 or 4, the user is warned
    ''' and it is set to 1 before the table is cleared. Exceptions are swallowed.
    ''' </summary>
    Private Sub btnDeleteTable_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_DeleteTable.Click
        Try

            If (FunctionArguments(CURRENT_OUTPUT_FUNCTION_IDX).IntValue = 3) Or _
               (FunctionArguments(CURRENT_OUTPUT_FUNCTION_IDX).IntValue = 4) Then

                With Translator
                    AppEnvironment.ShowMessage(.GetEntry("ConversionTable_CurrOutFunctionBecamesInconsistent"), _
                                        .GetEntry("Ctrl_ConversionTable"), _
                                        MessageBoxButtons.OK, _
                                        MessageBoxIcon.Exclamation, _
                                        MessageBoxDefaultButton.Button1)
                End With

                FunctionArguments(CURRENT_OUTPUT_FUNCTION_IDX).IntValue = 1
            End If

            FunctionArguments(eConversionTableHeader.TableSize).IntValue = 0
            m_ActualTable.TableSize = 0

            m_InsertedRow.ActiveState = False
            UpdateDB(True) ' WithUploadFromDB

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Imports level;volume pairs from a semicolon-separated file, and only when the environment
    ''' allows private dialogs. The first line is skipped as a header, and at most 30 further lines
    ''' are read. Line n overwrites grid row n and table index n - 1, starting at row 1, so
    ''' importing 3 lines into a 5-row table replaces rows 1 to 3 and keeps size 5. The Finally
    ''' block closes both streams on every exit, including the Exit Sub statements inside the loop.
    ''' </summary>
    Private Sub ButtonImport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonImport.Click

        Dim FName As String = ""
        Dim Fsize As Integer
        Dim readerStream As System.IO.FileStream = Nothing
        Dim sr As System.IO.StreamReader = Nothing
        Dim ValueString As String
        Dim row As Integer

        row = 0

        If AppEnvironment.PrivateDialogEnabled Then
            Try

                OpenFileDialog1.InitialDirectory = AppEnvironment.AppPath

                If OpenFileDialog1.ShowDialog() = DialogResult.OK Then
                    FName = OpenFileDialog1.FileName
                    If System.IO.File.Exists(FName) = False Then
                        AppEnvironment.ShowMessage("File not found.", _
                                                    Translator.GetEntry("Ctrl_ExportImport"), _
                                                    MessageBoxButtons.OK, _
                                                    MessageBoxIcon.Exclamation, _
                                                    MessageBoxDefaultButton.Button1)
                        FName = ""
                    Else

                        ' The FileStream is opened only to read the file length; a separate
                        ' StreamReader on the same path reads the lines, and an empty file reads
                        ' nothing.
                        readerStream = System.IO.File.OpenRead(FName)
                        Fsize = CInt(readerStream.Length)

                        If Fsize > 0 Then

                            ' Create a StreamReader for the FileStream.
                            sr = New System.IO.StreamReader(FName)
                            Dim line As String
                            Dim tbl() As String

                            ' skip first line
                            line = sr.ReadLine()
                            sr.Peek()

                            While ((sr.Peek <> -1) And row < MAX_TABLE_SIZE)

                                line = sr.ReadLine()

                                row = row + 1

                                tbl = line.Split(";"c)
                                ' Both "." and "," become the current culture separator so that
                                ' CDbl reads either form. A line with fewer than two fields
                                ' throws, and the catch below ends the import with a message.
                                tbl(0) = tbl(0).Replace(".", System.Globalization.CultureInfo.CurrentCulture.NumberFormat.CurrencyDecimalSeparator)
                                tbl(0) = tbl(0).Replace(",", System.Globalization.CultureInfo.CurrentCulture.NumberFormat.CurrencyDecimalSeparator)

                                tbl(1) = tbl(1).Replace(".", System.Globalization.CultureInfo.CurrentCulture.NumberFormat.CurrencyDecimalSeparator)
                                tbl(1) = tbl(1).Replace(",", System.Globalization.CultureInfo.CurrentCulture.NumberFormat.CurrencyDecimalSeparator)

                                If Not IsNothing(tbl(0)) Then
                                    m_ActualTable.X(row - 1) = CDbl(tbl(0))
                                    ValueString = CUtils.GetFormattedValue(m_ActualTable.X(row - 1), m_DisplayLevelFormat)
                                    CUtils.SetDecimalSeparator(ValueString)
                                    fgTable.Item(row, LEVEL_COLUMN_IDX) = CDbl(ValueString)

                                End If
                                If Not IsNothing(tbl(1)) Then
                                    m_ActualTable.Y(row - 1) = CDbl(tbl(1))
                                    ValueString = CUtils.GetFormattedValue(m_ActualTable.Y(row - 1), m_DisplayVolumeFormat)
                                    CUtils.SetDecimalSeparator(ValueString)
                                    fgTable.Item(row, VOLUME_COLUMN_IDX) = CDbl(ValueString)
                                End If

                                If row > 1 Then

                                    If (m_ActualTable.Y(row - 1) < m_ActualTable.Y(row - 2)) Or (m_ActualTable.Y(row - 1) < 0) Then
                                        fgTable.Item(row, VOLUME_COLUMN_IDX) = Nothing
                                        fgTable.Item(row, LEVEL_COLUMN_IDX) = Nothing
                                        Exit Sub
                                    End If
                                    If (m_ActualTable.X(row - 1) < m_ActualTable.X(row - 2)) Or (m_ActualTable.X(row - 1) < 0) Then
                                        fgTable.Item(row, LEVEL_COLUMN_IDX) = Nothing
                                        fgTable.Item(row, VOLUME_COLUMN_IDX) = Nothing
                                        Exit Sub
                                    End If
                                End If

                                ' The table grows only when the line lands on the first row past
                                ' it and both cells are filled, so importing into an empty table
                                ' raises the size by one per line: 1, 2, 3 and so on.
                                If (row = (m_ActualTable.TableSize + 1)) Then
                                    If Not IsNothing(fgTable.Item(row, LEVEL_COLUMN_IDX)) And Not IsNothing(fgTable.Item(row, VOLUME_COLUMN_IDX)) Then
                                        m_ActualTable.TableSize = row
                                    End If
                                End If

                                ' IncreasingType is recomputed from grid cells (1, 2) and (2, 2)
                                ' only while the size is exactly 2, the same rule as in
                                ' fgTable_AfterEdit.
                                If (m_ActualTable.TableSize = 2) Then
                                    If (CDbl(fgTable.Item(1, 2)) < CDbl(fgTable.Item(2, 2))) Then
                                        m_ActualTable.IncreasingType = True
                                    Else
                                        m_ActualTable.IncreasingType = False
                                    End If
                                End If

                                ' Chart and GUI are refreshed after each line, so UpdateFlexGrid
                                ' rewrites the grid from m_ActualTable, including the new size.
                                UploadTableToChart()
                                UpdateGUI()

                            End While

                            sr.Close()
                        End If
                    End If
                    readerStream.Close()
                End If

            Catch ex As Exception
                AppEnvironment.ShowMessage(ex.Message, _
                                            Translator.GetEntry("Ctrl_ExportImport"), _
                                            MessageBoxButtons.OK, _
                                            MessageBoxIcon.Exclamation, _
                                            MessageBoxDefaultButton.Button1)
            Finally
                If sr IsNot Nothing Then sr.Close()
                If readerStream IsNot Nothing Then readerStream.Close()
            End Try
        Else
            AppEnvironment.ShowMessage(Translator.GetEntry("msg_PrivateDialogDisabled"), _
                                        Translator.GetEntry("Ctrl_ConversionSetup"), _
                                        MessageBoxButtons.OK, _
                                        MessageBoxIcon.Exclamation, _
                                        MessageBoxDefaultButton.Button1)
        End If
    End Sub
#End Region

#Region "FlexGrid"

    ''' <summary>
    ''' Checks a typed value before the grid accepts it. An empty editor clears the cell; otherwise
    ''' the text is parsed as Single, and a parse failure lands in the catch with the exception
    ''' message. Negative values are refused in the volume column only. MaxVal acts as the bound the
    ''' value must exceed and MinVal as the bound it must stay below; their starting extremes let a
    ''' side without a neighbour pass. A refused value shows a message and resets the editor text to
    ''' the cell's current value.
    ''' </summary>
    Private Sub fgTable_ValidateEdit(ByVal sender As System.Object, ByVal e As C1.Win.C1FlexGrid.ValidateEditEventArgs) Handles fgTable.ValidateEdit
        Try

            Dim CurVal As Single
            Dim MaxVal As Single
            Dim MinVal As Single

            If fgTable.Editor.Text = "" Then
                fgTable.Item(e.Row, e.Col) = Nothing
            Else
                CurVal = Single.Parse(fgTable.Editor.Text)

                If (CurVal < 0) And (e.Col = VOLUME_COLUMN_IDX) Then
                    m_Message = Translator.GetEntry("ConversionTable_ValueLessZero")
                    AppEnvironment.ShowMessage(m_Message, _
                                                "Conversion Table", _
                                                MessageBoxButtons.OK, _
                                                MessageBoxIcon.Error, _
                                                MessageBoxDefaultButton.Button1)
                    fgTable.Editor.Text = fgTable.Item(e.Row, e.Col)
                    Exit Sub
                End If

                MaxVal = Single.MinValue
                MinVal = Single.MaxValue

                ' Level must rise strictly from row to row: above the previous row's value and
                ' below the next row's, with the next row counting only while it is inside the
                ' table.
                Select Case e.Col
                    Case LEVEL_COLUMN_IDX
                        If (e.Row > 1) Then
                            MaxVal = CType(fgTable.Item(e.Row - 1, e.Col), Single)
                        End If

                        If (e.Row < m_ActualTable.TableSize) Then
                            MinVal = CType(fgTable.Item(e.Row + 1, e.Col), Single)
                        End If

                    ' Volume rows from 3 onward are checked against their neighbours in the
                    ' direction given by IncreasingType. Example, increasing with rows 10, 20, 30,
                    ' 40: editing row 3 sets MaxVal to 20 and MinVal to 40, so 35 passes and 45 is
                    ' refused with 40 in the message.
                    Case VOLUME_COLUMN_IDX
                        If (e.Row > 2) Then
                            If (m_ActualTable.IncreasingType = True) Then
                                MaxVal = CType(fgTable.Item(e.Row - 1, e.Col), Single)
                                If (e.Row < m_ActualTable.TableSize) Then
                                    MinVal = CType(fgTable.Item(e.Row + 1, e.Col), Single)
                                End If
                            Else
                                MinVal = fgTable.Item(e.Row - 1, e.Col)
                                If (e.Row < m_ActualTable.TableSize) Then
                                    MaxVal = fgTable.Item(e.Row + 1, e.Col)
                                End If
                            End If
                        Else
                            ' Rows 1 and 2 are checked only while an inserted row is active or the
                            ' table has more than 2 rows. With exactly 2 rows, the edit may itself
                            ' set the direction that fgTable_AfterEdit recomputes.
                            If (m_InsertedRow.ActiveState = True) Or (m_ActualTable.TableSize > 2) Then
                                If m_ActualTable.IncreasingType = True Then
                                    If e.Row = 1 Then
                                        MinVal = fgTable.Item(e.Row + 1, e.Col)
                                    ElseIf e.Row = 2 Then
                                        MaxVal = fgTable.Item(e.Row - 1, e.Col)
                                        If (e.Row < m_ActualTable.TableSize) Then
                                            MinVal = fgTable.Item(e.Row + 1, e.Col)
                                        End If
                                    End If
                                Else ' decreasing type
                                    If e.Row = 1 Then
                                        MaxVal = fgTable.Item(e.Row + 1, e.Col)
                                    ElseIf e.Row = 2 Then
                                        MinVal = fgTable.Item(e.Row - 1, e.Col)
                                        If (e.Row < m_ActualTable.TableSize) Then
                                            MaxVal = fgTable.Item(e.Row + 1, e.Col)
                                        End If
                                    End If
                                End If
                            End If

                        End If

                End Select

                If CurVal <= MaxVal Then
                    m_Message = Translator.GetEntry("ConversionTable_ValueIsSmall")
                    AppEnvironment.ShowMessage(m_Message & CStr(MaxVal), _
                                                "Conversion Table", _
                                                MessageBoxButtons.OK, _
                                                MessageBoxIcon.Error, _
                                                MessageBoxDefaultButton.Button1)
                    fgTable.Editor.Text = fgTable.Item(e.Row, e.Col)
                End If

                If CurVal >= MinVal Then
                    m_Message = Translator.GetEntry("ConversionTable_ValueIsLarge")
                    AppEnvironment.ShowMessage(m_Message & CStr(MinVal), _
                                                "Conversion Table", _
                                                MessageBoxButtons.OK, _
                                                MessageBoxIcon.Error, _
                                                MessageBoxDefaultButton.Button1)
                    fgTable.Editor.Text = fgTable.Item(e.Row, e.Col)
                End If
            End If
        Catch ex As Exception
            AppEnvironment.ShowMessage(ex.Message, _
                                        "Function: fgTable_ValidateEdit", _
                                        MessageBoxButtons.OK, _
                                        MessageBoxIcon.Error, _
                                        MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    ''' <summary>
    ''' After a cell edit, the value is copied into m_ActualTable at index Row - 1 and the cell is
    ''' rewritten in its display format; an emptied cell leaves the array entry unchanged. When the
    ''' edited row is the first one past the table and both of its cells now hold values, the size
    ''' grows to that row. For example, size 2 becomes 3 once row 3 has both a level and a volume.
    ''' </summary>
    Private Sub fgTable_AfterEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles fgTable.AfterEdit
        Dim Row As Integer
        Dim Col As Integer
        Dim ValueString As String
        ValueString = ""

        Row = e.Row
        Col = e.Col

        If Not IsNothing(fgTable.Item(Row, Col)) Then
            If Col = LEVEL_COLUMN_IDX Then
                m_ActualTable.X(Row - 1) = CDbl(fgTable.Item(Row, Col))
                ValueString = CUtils.GetFormattedValue(m_ActualTable.X(Row - 1), m_DisplayLevelFormat)
            ElseIf Col = VOLUME_COLUMN_IDX Then
                m_ActualTable.Y(Row - 1) = CDbl(fgTable.Item(Row, Col))
                ValueString = CUtils.GetFormattedValue(m_ActualTable.Y(Row - 1), m_DisplayVolumeFormat)
            End If
            CUtils.SetDecimalSeparator(ValueString)
            fgTable.Item(Row, Col) = CDbl(ValueString)
        End If

        If (e.Row = m_ActualTable.TableSize + 1) Then
            If Not IsNothing(fgTable.Item(e.Row, LEVEL_COLUMN_IDX)) And Not IsNothing(fgTable.Item(e.Row, VOLUME_COLUMN_IDX)) Then
                m_ActualTable.TableSize = e.Row
            End If
        End If

        ' With exactly 2 rows, the direction of the volume column is taken from those two cells;
        ' at any other size IncreasingType keeps its value.
        If (m_ActualTable.TableSize = 2) Then
            If (CDbl(fgTable.Item(1, 2)) < CDbl(fgTable.Item(2, 2))) Then
                m_ActualTable.IncreasingType = True
            Else
                m_ActualTable.IncreasingType = False
            End If
        End If

    End Sub

    ''' <summary>
    ''' Keeps the selection on the cells that must be filled next. It looks for the first table row
    ''' with an empty cell, checking level before volume. If one is found and another cell is
    ''' selected, the user is warned and that cell is selected. Without gaps, a selection below the
    ''' first free row (TableSize + 1) is moved up to it, to column 1 when the number column was
    ''' clicked. Example: size 4 and a click on row 7, column 2 select row 5, column 2.
    ''' </summary>
    Private Sub PreventWrongSelection()
        Dim d As Integer
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer

        d = 0
        i = m_ActualTable.TableSize + 1 'Index of the first empty row

        For j = 1 To m_ActualTable.TableSize

            If IsNothing(fgTable.Item(j, 1)) Then
                d = LEVEL_COLUMN_IDX
                k = j
                Exit For
            End If

            If IsNothing(fgTable.Item(j, 2)) Then
                d = VOLUME_COLUMN_IDX
                k = j
                Exit For
            End If
        Next j

        If (d <> 0) Then

            If ((fgTable.Row <> k) Or (fgTable.Col <> d)) Then
                AppEnvironment.ShowMessage(Translator.GetEntry("ConversionTable_PleaseFillCells"), _
                                       "Conversion Table", _
                                       MessageBoxButtons.OK, _
                                       MessageBoxIcon.Error, _
                                       MessageBoxDefaultButton.Button1)
                fgTable.Select(k, d)
            End If
        Else
            If fgTable.Row > i Then

                If (fgTable.Col = 0) Then
                    fgTable.Select(i, 1)
                Else
                    fgTable.Select(i, fgTable.Col)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Click, double-click and mouse-down on the grid all run the same selection check.
    ''' </summary>
    Private Sub fgTable_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles fgTable.Click, fgTable.DoubleClick
        PreventWrongSelection()
    End Sub

    Private Sub fgTable_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles fgTable.MouseDown
        PreventWrongSelection()
    End Sub

    ''' <summary>
    ''' While an inserted row is active, moving off it with a level or volume cell still empty shows
    ''' a warning and selects its level cell again; once both cells are filled the row is released.
    ''' UpdateChart runs after every selection change, refreshing the Accept and Delete table
    ''' buttons and, with at least 2 rows, re-reading the chart points from the grid.
    ''' </summary>
    Private Sub fgTable_AfterRowColChange(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RangeEventArgs) Handles fgTable.AfterRowColChange

        If m_InsertedRow.ActiveState = True Then
            If (m_InsertedRow.Row <> fgTable.Row) Then
                If IsNothing(fgTable.Item(m_InsertedRow.Row, LEVEL_COLUMN_IDX)) Or _
                    IsNothing(fgTable.Item(m_InsertedRow.Row, VOLUME_COLUMN_IDX)) Then

                    AppEnvironment.ShowMessage(Translator.GetEntry("ConversionTable_PleaseFillCells"), _
                                        "Conversion Table", _
                                        MessageBoxButtons.OK, _
                                        MessageBoxIcon.Error, _
                                        MessageBoxDefaultButton.Button1)
                    fgTable.Select(m_InsertedRow.Row, LEVEL_COLUMN_IDX)
                Else
                    m_InsertedRow.ActiveState = False
                End If
            End If
        End If

        UpdateChart()
    End Sub

#End Region

End Class
