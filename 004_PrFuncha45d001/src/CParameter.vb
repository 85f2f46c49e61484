' Shows one function argument as a single 22-pixel row: a name label, a status icon, a text box or
' combo box for the value, and a unit label. The full constructor copies the argument at its index
' from the argument array, then calls SetLanguage for captions and UpdateParameter to fill the
' editor. The argument after it supplies either the combo box value list or the image file. User
' edits and context menu choices raise ValueChanged. Programmatic refreshes are silenced through
' m_UpdateInProgress.
Imports JALDETO.GUI
Imports IKS.DTM.PrivateFunctions
Imports PrFunc_ha45d001.Functions

<CLSCompliant(False)> Public Class CParameter
    Inherits System.Windows.Forms.UserControl

    Private m_Translator As CJaldetoPrivateGUITranslator

    Private m_Language As String

    ''' <summary>
    ''' Translated captions loaded by SetLanguage and used for the context menu entries and the
    ''' status icon tooltips.
    ''' </summary>
    Private txt_DefaultValue As String
    Private txt_LowerValue As String
    Private txt_UpperValue As String
    Private txt_ParameterModified As String
    Private txt_ValueInvalid As String

    ''' <summary>
    ''' Rows parsed by CExtraction.ValueListToArray, where column 0 is the stored value, column 1
    ''' the display text and column 2 an image file; empty for non-combo types.
    ''' </summary>
    Private m_ValueList As String

    ''' <summary>
    ''' Captured once in the constructor; UpdateParameter never changes these two, so they keep the
    ''' state the control was created with.
    ''' </summary>
    Private m_InitialParameterFlags As TParameterFlags
    Private m_InitialValue As String
    Private m_DefaultValue As String
    Private m_MinValue As String
    Private m_MaxValue As String
    Private m_Range As String
    ''' <summary>
    ''' For Value parameters this is a number format passed to CUtils.GetFormattedValue; for text
    ''' parameters UpdateParameter parses it as an integer maximum length.
    ''' </summary>
    Private m_DisplayFormat As String = "%2.3lf"
    Private m_ValueFromDB As String
    Private m_CommunicationItem As String
    Private m_ImageFile As String

    Private m_ParameterType As LibTypesPublic.eParameterType
    Private m_ArgsIndex As Integer
    Private m_IconIndex As Integer

    ''' <summary>
    ''' While True, the TextChanged and SelectedIndexChanged handlers return at once, so values set
    ''' by code raise no ValueChanged.
    ''' </summary>
    Private m_UpdateInProgress As Boolean

    ' for display purposes
    Private m_PrmLocked As Boolean
    Private m_PrmInvalid As Boolean
    Private m_PrmModified As Boolean

    ''' <summary>
    ''' Created once and reused, so the WithEvents handlers stay bound; UpdateParameter only clears
    ''' the menu and re-adds the entries that apply.
    ''' </summary>
    Private WithEvents m_MenuItemDefault As MenuItem
    Private WithEvents m_MenuItemLower As MenuItem
    Private WithEvents m_MenuItemUpper As MenuItem

    Public Sub New(ByVal a_PrmType As LibTypesPublic.eParameterType, _
                   ByVal a_argIdx As Integer, _
                   ByVal a_args() As IFunctionArgument, _
                   ByVal a_env As IAppEnvironment, ByVal a_translator As JALDETO.GUI.CJaldetoPrivateGUITranslator, _
                   ByVal a_DisplayFormat As String)

        '
        ' This call is required by the Windows Form Designer.
        '
        InitializeComponent()

        ' Move the Textbox to the top of the control
        TextBox1.Top = 0

        m_MenuItemDefault = New MenuItem()
        m_MenuItemLower = New MenuItem()
        m_MenuItemUpper = New MenuItem()

        ' The constructor reads a_args at a_argIdx directly, and UpdateParameter also reads the
        ' entry at a_argIdx + 1, so the array must extend past this index.
        m_ArgsIndex = a_argIdx
        m_ParameterType = a_PrmType
        m_CommunicationItem = a_args(a_argIdx).CommunicationItem
        m_InitialParameterFlags = a_args(a_argIdx).ParameterFlags
        m_InitialValue = a_args(a_argIdx).Value
        m_DefaultValue = a_args(a_argIdx).DefaultValue
        m_DisplayFormat = a_DisplayFormat

        ' set translator for this class
        m_Translator = a_translator

        ' Order matters: SetLanguage loads the captions that UpdateParameter then puts into the
        ' menu and tooltips, and m_Translator must already be set.
        SetLanguage(a_args, a_env.Language)
        UpdateParameter(a_args, a_env, True)

    End Sub

    ''' <summary>
    ''' Builds only the designer controls; no argument is loaded and m_Translator stays Nothing, so
    ''' SetLanguage and UpdateParameter depend on the other constructor.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        '
        ' This call is required by the Windows Form Designer.
        '
        InitializeComponent()
    End Sub

    Public ReadOnly Property ValueAsText() As String
        Get
            ' For a combo box this returns column 1 of the selected row, the display text, while
            ' Value returns column 0.
            If m_ParameterType = LibTypesPublic.eParameterType.ComboBox Then

                Return GetSelectedItem(1)

            Else

                Return TextBox1.Text

            End If
        End Get
    End Property

    Public ReadOnly Property Value() As String
        Get
            If m_ParameterType = LibTypesPublic.eParameterType.ComboBox Then

                Return GetSelectedItem(0)

            Else

                Return TextBox1.Text

            End If
        End Get
    End Property

    Public ReadOnly Property InitialValue() As String
        Get
            Return m_InitialValue
        End Get
    End Property

    Public Property DisplayFormat() As String
        Get
            Return m_DisplayFormat
        End Get
        Set(ByVal Value As String)
            m_DisplayFormat = Value
        End Set
    End Property

    Public ReadOnly Property InitialParameterFlags() As TParameterFlags
        Get
            Return m_InitialParameterFlags
        End Get
    End Property

    Public ReadOnly Property PrmModified() As Boolean
        Get
            Return m_PrmModified
        End Get
    End Property

    Public ReadOnly Property PrmInvalid() As Boolean
        Get
            Return m_PrmInvalid
        End Get
    End Property

    Public ReadOnly Property ImageFile() As String
        Get
            Return m_ImageFile
        End Get
    End Property

    Public ReadOnly Property ArgIndex() As Integer
        Get
            Return m_ArgsIndex
        End Get
    End Property

    Public ReadOnly Property ValueList() As String
        Get
            Return m_ValueList
        End Get
    End Property

    Public ReadOnly Property ParameterType() As LibTypesPublic.eParameterType
        Get
            Return m_ParameterType
        End Get
    End Property

    ''' <summary>
    ''' Lays the row out left to right with 10-pixel gaps. For example, a label at Left 0 with Width
    ''' 120 puts the icon at 130, and the text box follows the icon plus 10; the control width ends
    ''' at the unit label's right edge.
    ''' </summary>
    Public Property NameWidth() As Integer
        Get
            Return lblPrmName.Width
        End Get
        Set(ByVal Value As Integer)
            lblPrmName.Width = Value
            PictureBox2.Left = lblPrmName.Left + lblPrmName.Width + 10
            TextBox1.Left = PictureBox2.Left + PictureBox2.Width + 10
            ComboBox1.Left = TextBox1.Left

            lblUnitText.Left = TextBox1.Left + TextBox1.Width + 10
            Me.Width = lblUnitText.Left + lblUnitText.Width
        End Set
    End Property

    Public Property ValueWidth() As Integer
        Get
            Return TextBox1.Width
        End Get
        Set(ByVal Value As Integer)
            TextBox1.Width = Value
            ComboBox1.Width = Value

            lblUnitText.Left = TextBox1.Left + TextBox1.Width + 10
            Me.Width = lblUnitText.Left + lblUnitText.Width
        End Set
    End Property

    Public Property UnitWidth() As Integer
        Get
            Return lblUnitText.Width
        End Get
        Set(ByVal Value As Integer)

            lblUnitText.Width = Value
            Me.Width = lblUnitText.Left + lblUnitText.Width
        End Set
    End Property

    Public ReadOnly Property PrmName() As String
        Get
            Return lblPrmName.Text
        End Get
    End Property

    Public ReadOnly Property UnitName() As String
        Get
            Return lblUnitText.Text
        End Get
    End Property


    Public Sub SetLanguage(ByVal a_args() As IFunctionArgument, ByVal a_lng As String)

        ' Reads only the translator and the argument's name, unit and comment; a_lng does not take
        ' part in the lookup.
        txt_DefaultValue = m_Translator.GetEntry("txt_DefaultValue")
        txt_LowerValue = m_Translator.GetEntry("txt_LowerValue")
        txt_UpperValue = m_Translator.GetEntry("txt_UpperValue")
        txt_ParameterModified = m_Translator.GetEntry("txt_ParameterModified")
        txt_ValueInvalid = m_Translator.GetEntry("txt_ValueInvalid")

        Dim a_Arg As IFunctionArgument
        a_Arg = a_args(m_ArgsIndex)

        ToolTip1.SetToolTip(Me.lblPrmName, a_Arg.Comment)

        lblPrmName.Text = a_Arg.Name
        lblUnitText.Text = a_Arg.Unit

    End Sub

    ''' <summary>
    ''' Re-reads the argument from a_args and rebuilds the status icon, the editor contents and the
    ''' context menu. a_FormatValueDB chooses whether Value and TextDate parameters show the stored
    ''' value reformatted or leave the text untouched.
    ''' </summary>
    Public Sub UpdateParameter(ByVal a_args() As IFunctionArgument, _
                               ByVal a_env As IAppEnvironment, _
                               ByVal a_FormatValueDB As Boolean)

        Dim a_Arg As IFunctionArgument
        Dim a_NextArg As IFunctionArgument

        Dim a_SelStart As Integer

        ' Any exception ends the update silently. If a_args has no entry after this index, the
        ' read on the next line throws before anything visible has changed.
        Try
            ' to avoid endless loop while setting new text
            m_UpdateInProgress = True

            a_Arg = a_args(m_ArgsIndex)
            a_NextArg = a_args(m_ArgsIndex + 1)

            ' update context menu
            ContextMenu1.MenuItems.Clear()

            lblUnitText.Text = a_Arg.Unit
            m_Range = a_Arg.Range
            m_DefaultValue = a_Arg.DefaultValue
            m_ValueFromDB = a_Arg.Value

            ' Set flags to display modified, invalid parameters
            If (a_Arg.TreeItemFlags And FTreeItemFlags.ReadOnly) <> 0 Or (a_Arg.ParameterFlags And TParameterFlags.Locked) <> 0 Then
                m_PrmLocked = True
            Else
                m_PrmLocked = False
            End If

            If a_Arg.ParameterFlags And TParameterFlags.Invalid Then
                m_PrmInvalid = True
            Else
                m_PrmInvalid = False
            End If

            If a_Arg.ParameterFlags And TParameterFlags.Modified Then
                m_PrmModified = True
            Else
                m_PrmModified = False
            End If

            ' Invalid takes precedence over Modified, so only one icon shows at a time: image 5
            ' with the invalid tooltip, else image 0 with the modified tooltip.
            If m_PrmInvalid Then
                Me.PictureBox2.Image = Me.ImageList1.Images.Item(5)
                Me.PictureBox2.Visible = True
                Me.ToolTip1.SetToolTip(PictureBox2, txt_ValueInvalid)
            ElseIf m_PrmModified Then
                Me.PictureBox2.Image = Me.ImageList1.Images.Item(0)
                Me.PictureBox2.Visible = True
                Me.ToolTip1.SetToolTip(PictureBox2, txt_ParameterModified)
            Else
                Me.PictureBox2.Visible = False
            End If

            If m_ParameterType = LibTypesPublic.eParameterType.ComboBox Then

                Me.TextBox1.Visible = False
                Me.ComboBox1.Visible = True

                ' The following argument's value is the source of the choice list. It is cut down
                ' to this argument's range before the combo box is filled, and column 2 of the
                ' selected row becomes m_ImageFile.
                m_ValueList = CExtraction.GetValueList(a_NextArg.Value, a_env)
                m_ValueList = CExtraction.ReduceValueListToRange(m_ValueList, m_Range)
                SetComboBoxList(m_ValueList, a_Arg.Value)
                m_ImageFile = GetSelectedItem(2)

                m_MenuItemDefault.Text = txt_DefaultValue & " = " _
                                     & CExtraction.GetNameTextFromValueList(m_ValueList, a_Arg.DefaultValue)
                ContextMenu1.MenuItems.Add(m_MenuItemDefault)
                ComboBox1.Enabled = Not m_PrmLocked
            Else

                ' The caret position is saved before the text is replaced, so it can be put back
                ' where the user was typing; -1 is clamped to 0.
                a_SelStart = TextBox1.SelectionStart
                If (a_SelStart < 0) Then
                    a_SelStart = 0
                End If

                Me.TextBox1.Visible = True
                Me.ComboBox1.Visible = False

                m_ValueList = String.Empty
                ' For non-combo types the following argument's value is taken directly as the
                ' image file.
                m_ImageFile = a_NextArg.Value


                If (m_ParameterType = LibTypesPublic.eParameterType.Value) Then

                    If a_FormatValueDB Then
                        ' Reformatting happens only when asked, so a refresh during typing can
                        ' keep the user's unformatted text.
                        TextBox1.Text = CUtils.GetFormattedValue(m_ValueFromDB, m_DisplayFormat)
                    End If

                    TextBox1.SelectionLength = 0
                    TextBox1.SelectionStart = a_SelStart

                    ' Each of the default, lower and upper entries is added only when its text is
                    ' numeric and differs from the text of Double.NaN, so a missing bound yields
                    ' no menu entry.
                    If IsNumeric(a_Arg.DefaultValue) And a_Arg.DefaultValue <> Double.NaN.ToString Then
                        m_MenuItemDefault.Text = txt_DefaultValue & " = " _
                                        & CUtils.GetFormattedValue(a_Arg.DefaultValue, m_DisplayFormat)
                        Me.ContextMenu1.MenuItems.Add(m_MenuItemDefault)
                    End If

                    ' Splits the range text into m_MinValue and m_MaxValue, which the Lower and
                    ' Upper menu entries later copy into the text box.
                    CRanges.SplitRange(a_Arg.Range, m_MinValue, m_MaxValue)
                    If IsNumeric(m_MinValue) And m_MinValue <> Double.NaN.ToString Then
                        m_MenuItemLower.Text = txt_LowerValue & " = " _
                                            & CUtils.GetFormattedValue(m_MinValue, m_DisplayFormat)
                        Me.ContextMenu1.MenuItems.Add(m_MenuItemLower)
                    End If

                    If IsNumeric(m_MaxValue) And m_MaxValue <> Double.NaN.ToString Then
                        m_MenuItemUpper.Text = txt_UpperValue & " = " _
                                             & CUtils.GetFormattedValue(m_MaxValue, m_DisplayFormat)
                        Me.ContextMenu1.MenuItems.Add(m_MenuItemUpper)
                    End If
                Else

                    ' Dates are converted with CUtils.GetValueAsDate only when formatting from the
                    ' stored value; otherwise the raw argument value is shown.
                    If (m_ParameterType = LibTypesPublic.eParameterType.TextDate) Then
                        If a_FormatValueDB Then
                            TextBox1.Text = CUtils.GetValueAsDate(m_ValueFromDB)
                        Else
                            TextBox1.Text = a_Arg.Value
                        End If
                    Else
                        TextBox1.Text = a_Arg.Value
                        TextBox1.SelectionLength = 0
                        TextBox1.SelectionStart = a_SelStart
                    End If

                    ' Text parameters always get a default entry, even when the default is empty.
                    m_MenuItemDefault.Text = txt_DefaultValue & " = " & a_Arg.DefaultValue
                    Me.ContextMenu1.MenuItems.Add(m_MenuItemDefault)
                    ' The display format acts as a character limit here, for example "20" allows
                    ' at most 20 characters, so for text parameters it must hold a plain integer.
                    TextBox1.MaxLength = Integer.Parse(m_DisplayFormat)
                End If

                TextBox1.Enabled = Not m_PrmLocked
            End If

        Catch ex As Exception
            m_UpdateInProgress = False
        End Try

        ' Reset on both paths, so a failed update never leaves change events suppressed.
        m_UpdateInProgress = False
    End Sub

    ''' <summary>
    ''' Rebuilds the items from display texts (column 1) and selects the row whose value (column 0)
    ''' equals a_Value. If several rows match the last one wins; if none match, no item is selected
    ''' after the clear.
    ''' </summary>
    Private Sub SetComboBoxList(ByVal a_ValueList As String, ByVal a_Value As String)
        Dim a_List As ArrayList
        a_List = CExtraction.ValueListToArray(a_ValueList)

        Dim I As Integer

        ComboBox1.Items.Clear()

        For I = 0 To a_List.Count - 1
            ComboBox1.Items.Add(CType(a_List.Item(I), String())(1))
            If CType(a_List.Item(I), String())(0) = a_Value Then
                ComboBox1.SelectedIndex = I
            End If
        Next I

    End Sub

    ''' <summary>
    ''' Parses m_ValueList again on every call and returns the requested column of the selected row.
    ''' With no selection the index is -1, the lookup throws, and "" is returned, as it is for any
    ''' other failure.
    ''' </summary>
    Private Function GetSelectedItem(ByVal Column As Integer) As String
        Try

            Dim a_List As ArrayList
            Dim a_Row(2) As String
            a_List = CExtraction.ValueListToArray(m_ValueList)

            a_Row = a_List.Item(ComboBox1.SelectedIndex)
            Return a_Row(Column)
        Catch ex As Exception
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Selects the last row whose value column equals Value; the selection is unchanged when no row
    ''' matches.
    ''' </summary>
    Private Sub SetSelectedValue(ByVal Value As String)
        Dim a_List As ArrayList
        a_List = CExtraction.ValueListToArray(m_ValueList)

        Dim a_Row(2) As String
        Dim I As Integer

        For I = 0 To a_List.Count - 1
            a_Row = a_List.Item(I)
            If a_Row(0) = Value Then
                ComboBox1.SelectedIndex = I
            End If
        Next
    End Sub

    Private Sub OnResizeEvent(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        ' Pins the height to 22 whatever size the parent sets, so each instance is one
        ' fixed-height row.
        Me.Height = 22
    End Sub

    Private Sub ComboBox1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox1.SelectedIndexChanged
        If m_UpdateInProgress Then Exit Sub

        Try
            ' Reports the stored value (column 0), not the display text.
            RaiseEvent ValueChanged(Me, GetSelectedItem(0))
        Catch ex As Exception
        End Try
    End Sub

    Private Sub TextBox1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox1.TextChanged
        If m_UpdateInProgress Then Exit Sub

        Dim a_SelStart As Integer
        Dim a_DecSep As String
        Dim a_InVal As String

        ' Only Value parameters are checked; text and date parameters pass every edit through.
        If m_ParameterType = LibTypesPublic.eParameterType.Value Then
            a_DecSep = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
            ' A dot is accepted as the decimal separator whatever the culture. For example, with a
            ' comma culture "1.5" is checked as "1,5" and accepted, while "1.5x" is rejected. The
            ' event still carries the text as typed.
            a_InVal = TextBox1.Text.Replace(".", a_DecSep)
            If Not IsNumeric(a_InVal) And a_InVal <> "" Then
                ' A rejected edit is undone and the caret moved back one place, and no
                ' ValueChanged is raised. An empty box counts as accepted.
                If Me.TextBox1.CanUndo Then
                    a_SelStart = Me.TextBox1.SelectionStart - 1
                    If a_SelStart < 0 Then a_SelStart = 0
                    Me.TextBox1.Undo()
                    Me.TextBox1.SelectionStart = a_SelStart
                End If

                Exit Sub
            End If
        End If

        ' Clearing the undo buffer after each accepted change limits Undo to reverting only the
        ' latest edit.
        Me.TextBox1.ClearUndo()
        RaiseEvent ValueChanged(Me, Me.TextBox1.Text)
    End Sub

    Public Event ValueChanged(ByVal Sender As CParameter, ByVal Val As String)

    Private Sub ContextMenuExecuted(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles m_MenuItemDefault.Click, m_MenuItemLower.Click, m_MenuItemUpper.Click

        Try
            ' The clicked item is matched by reference, so each entry sets its own value whichever
            ' of the items UpdateParameter added.
            Select Case True

                Case sender Is m_MenuItemDefault

                    If m_ParameterType = LibTypesPublic.eParameterType.ComboBox Then
                        ' For a combo box the default is applied by rebuilding the list with the
                        ' default value selected. Events are not suppressed here, so the selection
                        ' change raises ValueChanged.
                        SetComboBoxList(m_ValueList, m_DefaultValue)
                    ElseIf m_ParameterType = LibTypesPublic.eParameterType.Value Then
                        ' The raw default text is written, not the formatted one shown in the
                        ' menu, and TextChanged then validates it and raises ValueChanged.
                        Me.TextBox1.Text = m_DefaultValue
                    Else
                        Me.TextBox1.Text = m_DefaultValue
                    End If

                Case sender Is m_MenuItemLower

                    Me.TextBox1.Text = m_MinValue

                Case sender Is m_MenuItemUpper

                    Me.TextBox1.Text = m_MaxValue

            End Select
        Catch ex As Exception
        End Try
    End Sub

End Class
