Imports System.Data
Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms
Imports IKS.DTM.FDT.Runtime
Imports MIDETRA.DTM.GUI.Controls
Imports MIDETRA.DTM.PrivateFunctions

Namespace Global.DtmMainLib.DtmMain

    ''' <summary>
    ''' The DTM object of a HART device. It loads its data model (XMLData/DTMDataModel.xml): the
    ''' parameter set, the function tree and the module functions with the moment each is called
    ''' at; it hands functions their arguments (the parameters themselves) and environment, shows
    ''' the panel of the chosen tree node, and owns the communication over the frame's HART channel.
    ''' </summary>
    Public Class CDtmMainPrototypeHART
        Inherits CRTInterfaceWrapper

#Region "Members"

        ' moments at which the data model's module functions are called (column Call)
        Public Const CALL_TREE As String = "Tree"
        Public Const CALL_BEFORE_WRITE As String = "BeforeWrite"
        Public Const CALL_AFTER_READ As String = "AfterRead"
        Public Const CALL_AFTER_WRITE As String = "AfterWrite"
        Public Const CALL_CHANGE As String = "Change"
        Public Const CALL_RANGE As String = "Range"
        Public Const CALL_DEFAULT As String = "Default"
        Public Const CALL_OPEN As String = "Open"
        Public Const CALL_CLOSE As String = "Close"

        Private m_InstallPath As String
        Private m_Locked As Boolean
        Private m_Env As CAppEnvironment
        Private m_DataModel As New DataSet()
        Private m_Parameters As New Dictionary(Of String, CFunctionArgument)
        Private m_Communication As CCommunication
        Private m_CommandItems As New HashSet(Of String)
        ' the items Write to device never sends: command items, and values only the device sets (column Write 0)
        Private m_UnwrittenItems As New HashSet(Of String)
        Private m_PendingReads As New HashSet(Of String)
        Private m_PendingWrites As New HashSet(Of String)
        Private m_FailedItems As New List(Of String)
        Private m_GUI As CDtmActiveXInterface
        Private WithEvents m_Tree As TreeView
        Private m_Panel As IExternGUIControl
        Private m_PanelArgs() As IFunctionArgument
        Private m_PanelFunction As String
        ' the panel's argument values as the DTM last had them: a panel changes its arguments before it raises its update
        Private m_PanelValues() As String
        ' the value of each item as the device last gave it (read) or took it (written)
        Private m_DeviceValues As New Dictionary(Of String, String)
        Private m_FillingTree As Boolean

#End Region

#Region "Constructor"

        Public Sub New(ByVal a_InstallPath As String, ByVal a_Locked As Boolean)
            m_InstallPath = a_InstallPath
            If Not m_InstallPath.EndsWith(Path.DirectorySeparatorChar) Then m_InstallPath &= Path.DirectorySeparatorChar
            m_Locked = a_Locked
            m_Env = New CAppEnvironment(m_InstallPath)
            m_Env.SetUserLevel(1)
            LoadDataModel()
            RefreshRules()
        End Sub

        Private Sub LoadDataModel()
            Dim folder As String = Path.Combine(m_InstallPath, "XMLData")
            m_DataModel.ReadXml(Path.Combine(folder, "DTMDataModel.xml"))
            Dim translator As New JALDETO.GUI.CJaldetoPrivateGUITranslator(m_Env)
            translator.AddDictionaryFile("DTMDataModel")
            For Each table As DataTable In m_DataModel.Tables
                For Each row As DataRow In table.Rows
                    For Each column As String In New String() {"Name", "Default"}
                        Dim text As String = Field(row, column)
                        If text.StartsWith("$") Then row(column) = translator.GetEntry(text)
                    Next
                Next
            Next
            For Each row As DataRow In m_DataModel.Tables("Parameter").Rows
                Dim flags As Integer = 0
                Integer.TryParse(Field(row, "Flags"), flags)
                If Field(row, "Read") = "0" Then m_CommandItems.Add(Field(row, "Item"))
                If Field(row, "Read") = "0" OrElse Field(row, "Write") = "0" Then m_UnwrittenItems.Add(Field(row, "Item"))
                m_Parameters(Field(row, "Id")) = New CFunctionArgument(Field(row, "Id"), Field(row, "Name"), Field(row, "Default"), Field(row, "Range"), Field(row, "Unit"), Field(row, "Item"), CType(flags, TTreeItemFlags), Field(row, "Comment"))
            Next
        End Sub

        Private Shared Function Field(ByVal a_Row As DataRow, ByVal a_Column As String) As String
            If Not a_Row.Table.Columns.Contains(a_Column) Then Return ""
            Return Convert.ToString(a_Row(a_Column)).Trim()
        End Function

#End Region

#Region "Properties"

        Public ReadOnly Property Environment() As CAppEnvironment
            Get
                Return m_Env
            End Get
        End Property

        ''' <summary>A parameter of the DTM's parameter set.</summary>
        Public ReadOnly Property Parameter(ByVal a_Id As String) As CFunctionArgument
            Get
                Return m_Parameters(a_Id)
            End Get
        End Property

        ''' <summary>The panel shown in the application area, or Nothing.</summary>
        Public ReadOnly Property OpenPanel() As IExternGUIControl
            Get
                Return m_Panel
            End Get
        End Property

        ''' <summary>Connects the DTM to the frame's HART channel (none = offline).</summary>
        Public Overrides Property RTContext() As CRTContext
            Get
                Return MyBase.RTContext
            End Get
            Set(ByVal value As CRTContext)
                MyBase.RTContext = value
                If m_Communication IsNot Nothing Then
                    RemoveHandler m_Communication.ReadAsyncEvent, AddressOf StoreReadValue
                    RemoveHandler m_Communication.WriteAsyncEvent, AddressOf DeviceAnswered
                    RemoveHandler m_Communication.ErrorAsyncEvent, AddressOf DeviceAnswered
                End If
                m_Communication = Nothing
                If value IsNot Nothing AndAlso value.Channel IsNot Nothing Then
                    m_Communication = New CCommunication(AddressOf value.Channel.Transfer, AddressOf CheckWrite, AddressOf DeviceItems)
                    AddHandler m_Communication.ReadAsyncEvent, AddressOf StoreReadValue
                    AddHandler m_Communication.WriteAsyncEvent, AddressOf DeviceAnswered
                    AddHandler m_Communication.ErrorAsyncEvent, AddressOf DeviceAnswered
                End If
                m_Env.SetCommunication(m_Communication)
                For Each prm As CFunctionArgument In m_Parameters.Values
                    prm.Connected = m_Communication IsNot Nothing
                Next
                If m_Panel IsNot Nothing Then m_Panel.UpdateDataToExternalControl(m_PanelArgs, m_Env)
                ShowIdentification()
            End Set
        End Property

        Public ReadOnly Property UserLevel() As Integer
            Get
                Return m_Env.UserLevel
            End Get
        End Property

#End Region

#Region "Frame functions"

        Public Overridable Sub AboutDialog()
        End Sub

        ''' <summary>Joins the DTM's window to the DTM: fills its identification and function tree.</summary>
        Public Overridable Sub AttachGUI(ByVal a_GUI As CDtmActiveXInterface)
            m_GUI = a_GUI
            m_Tree = a_GUI.NavigationArea.TreeView
            FillTree()
            ShowIdentification()
        End Sub

        ''' <summary>Reads every parameter that has a communication item from the device.</summary>
        Public Sub ReadFromDevice()
            If m_Communication Is Nothing Then Return
            Dim items() As String = DeviceItems()
            m_PendingReads.UnionWith(items)
            m_Communication.readAsyncGroup(items)
        End Sub

        ''' <summary>Writes the parameters changed since the last read or write to the device.</summary>
        Public Sub WriteToDevice()
            If m_Communication Is Nothing Then Return
            Dim items As New List(Of String)
            Dim values As New List(Of String)
            For Each prm As CFunctionArgument In m_Parameters.Values
                If prm.CommunicationItem <> "" AndAlso Not m_UnwrittenItems.Contains(prm.CommunicationItem) AndAlso (prm.ParameterFlags And TParameterFlags.Modified) <> 0 Then
                    items.Add(prm.CommunicationItem)
                    values.Add(prm.Value)
                End If
            Next
            m_PendingWrites.UnionWith(items)
            If items.Count > 0 Then m_Communication.writeAsyncGroup(items.ToArray(), values.ToArray())
        End Sub

#End Region

#Region "Module functions"

        ''' <summary>The arguments of a function of the data model: its parameters, in the order it names them.</summary>
        Private Function Arguments(ByVal a_Function As DataRow) As IFunctionArgument()
            Dim ids() As String = Field(a_Function, "Args").Split(New Char() {","c}, StringSplitOptions.RemoveEmptyEntries)
            Dim args(ids.Length - 1) As IFunctionArgument
            For i As Integer = 0 To ids.Length - 1
                args(i) = m_Parameters(ids(i).Trim())
            Next
            Return args
        End Function

        ''' <summary>Calls a function of the data model: its shared method, or without one its (args, env) constructor.</summary>
        Private Function CallFunction(ByVal a_Function As DataRow, ByVal a_Args() As IFunctionArgument) As Object
            Dim t As Type = Type.GetType(Field(a_Function, "Class"), True)
            Dim callArgs() As Object = {a_Args, m_Env}
            Try
                If Field(a_Function, "Method") = "" Then
                    Return Activator.CreateInstance(t, BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic, Nothing, callArgs, Nothing)
                End If
                Return t.GetMethod(Field(a_Function, "Method"), BindingFlags.Static Or BindingFlags.Public Or BindingFlags.NonPublic).Invoke(Nothing, callArgs)
            Catch ex As TargetInvocationException
                Throw ex.InnerException
            End Try
        End Function

        ''' <summary>
        ''' Calls the module functions declared for a moment (and trigger). A String result becomes
        ''' the range, default or value of the function's target parameter; the result is False when
        ''' a Boolean function refused (the write checks stop at the first refusal).
        ''' </summary>
        Public Function RunCalls(ByVal a_Call As String, Optional ByVal a_Trigger As String = "") As Boolean
            Dim result As Boolean = True
            For Each fct As DataRow In m_DataModel.Tables("Function").Rows
                If Field(fct, "Call") <> a_Call OrElse Field(fct, "Trigger") <> a_Trigger Then Continue For
                Dim answer As Object = CallFunction(fct, Arguments(fct))
                If TypeOf answer Is Boolean Then
                    result = result And CBool(answer)
                    If Not result AndAlso a_Call = CALL_BEFORE_WRITE Then Exit For
                ElseIf TypeOf answer Is String AndAlso Field(fct, "Target") <> "" Then
                    Dim target As CFunctionArgument = m_Parameters(Field(fct, "Target"))
                    Select Case a_Call
                        Case CALL_RANGE : target.SetRange(CStr(answer))
                        Case CALL_DEFAULT : target.SetDefaultValue(CStr(answer))
                        Case Else : target.Value = CStr(answer)
                    End Select
                End If
            Next
            Return result
        End Function

        ''' <summary>Ranges, defaults and the tree's access rules, after the parameter set changed.</summary>
        Private Sub RefreshRules()
            RefreshUnits()
            RunCalls(CALL_RANGE)
            RunCalls(CALL_DEFAULT)
            RunCalls(CALL_TREE)
            If m_Tree IsNot Nothing Then FillTree()
        End Sub

        ''' <summary>A unit "List:Id" is the name of parameter Id's value in the value list List: the unit the value is in.</summary>
        Private Sub RefreshUnits()
            For Each row As DataRow In m_DataModel.Tables("Parameter").Rows
                Dim unit() As String = Field(row, "Unit").Split(":"c)
                If unit.Length <> 2 Then Continue For
                For Each item As DataRow In m_DataModel.Tables(unit(0)).Rows
                    If Field(item, "Value") = m_Parameters(unit(1)).Value Then m_Parameters(Field(row, "Id")).SetUnit(Field(item, "Name"))
                Next
                ' its default and range "min..max" are in the unit of Id's default, and follow Id's value
                Dim range() As String = Field(row, "Range").Split(New String() {".."}, StringSplitOptions.None)
                Dim bound As Func(Of String, IFunctionArgument) = Function(v) New CFunctionArgument("", "", v, "", "", "", Nothing, "")
                Dim args() As IFunctionArgument = {Nothing, m_Parameters(unit(1)), bound(m_Parameters(unit(1)).DefaultValue), bound(Field(row, "Default")), bound(range(0)), bound(range(range.Length - 1))}
                If Not JALDETO.Conversion.CUnitConversion.DoUnitConversion(args, m_Env) Then Continue For
                m_Parameters(Field(row, "Id")).SetDefaultValue(args(3).Value)
                If range.Length = 2 Then m_Parameters(Field(row, "Id")).SetRange(args(4).Value & ".." & args(5).Value)
            Next
        End Sub

        ''' <summary>The write checks, run before each write to the device; a refused write has said why.</summary>
        Private Function CheckWrite(ByVal a_Items() As String) As Boolean
            m_Env.SetCurrentAction(TCurrentAction.Write_Device)
            Dim allowed As Boolean = RunCalls(CALL_BEFORE_WRITE)
            For Each prm As CFunctionArgument In m_Parameters.Values
                ' a value back at its default (no table) needs no check of its own
                If allowed AndAlso Array.IndexOf(a_Items, prm.DeviceItem) >= 0 AndAlso prm.Value <> prm.DefaultValue Then allowed = RunCalls(CALL_BEFORE_WRITE, prm.Id)
            Next
            m_Env.SetCurrentAction(TCurrentAction.None)
            If Not allowed Then m_PendingWrites.ExceptWith(a_Items)
            Return allowed
        End Function

        Private Function DeviceItems() As String()
            Dim items As New List(Of String)
            For Each prm As CFunctionArgument In m_Parameters.Values
                If prm.DeviceItem <> "" AndAlso Not m_CommandItems.Contains(prm.DeviceItem) AndAlso Not items.Contains(prm.DeviceItem) Then items.Add(prm.DeviceItem)
            Next
            Return items.ToArray()
        End Function

        ''' <summary>Every value read from the device goes into the parameter set.</summary>
        Private Sub StoreReadValue(ByVal a_args As IReadItemEventArgs)
            If a_args.ResponseCodeClass <= TResponseCodeClass.tiWarning Then
                For Each prm As CFunctionArgument In m_Parameters.Values
                    If prm.DeviceItem <> a_args.Item Then Continue For
                    prm.Value = a_args.Value
                    ' a value read while a panel is open is no change made by the panel
                    For i As Integer = 0 To If(m_Panel Is Nothing, -1, m_PanelArgs.Length - 1)
                        If m_PanelArgs(i) Is prm Then m_PanelValues(i) = prm.Value
                    Next
                Next
            End If
            DeviceAnswered(a_args)
        End Sub

        ''' <summary>
        ''' An answer to an item of the DTM's own read or write: the parameter is no longer
        ''' modified, or on failure gets the response text as its error message. With all answers
        ''' in, the failures are shown (unless frame messages are suppressed), and after a read the
        ''' post-read rules run.
        ''' </summary>
        Private Sub DeviceAnswered(ByVal a_args As ICommunicationItemEventArgs)
            Dim own As Boolean = m_PendingReads.Contains(a_args.Item) OrElse m_PendingWrites.Contains(a_args.Item)
            If a_args.ResponseCodeClass <= TResponseCodeClass.tiWarning Then m_DeviceValues(a_args.Item) = CType(a_args, IReadItemEventArgs).Value
            For Each prm As CFunctionArgument In m_Parameters.Values
                If prm.DeviceItem <> a_args.Item Then Continue For
                If a_args.ResponseCodeClass <= TResponseCodeClass.tiWarning Then
                    prm.ParameterFlags = prm.ParameterFlags And Not TParameterFlags.Modified
                    prm.ErrorMessage = ""
                ElseIf own Then
                    prm.ErrorMessage = a_args.ResponseCodeText
                    m_FailedItems.Add(prm.Name & ": " & a_args.ResponseCodeText)
                End If
                If m_PendingWrites.Contains(a_args.Item) Then RunCalls(CALL_AFTER_WRITE, prm.Id)
            Next
            If Not own Then Return
            Dim readDone As Boolean = m_PendingReads.Remove(a_args.Item) AndAlso m_PendingReads.Count = 0
            Dim writeDone As Boolean = m_PendingWrites.Remove(a_args.Item) AndAlso m_PendingWrites.Count = 0
            If (readDone OrElse writeDone) AndAlso m_FailedItems.Count > 0 Then
                If m_Parameters("SUPPRESS_FRAME_MESSAGES").Value <> "1" Then
                    m_Env.ShowMessage(String.Join(ControlChars.CrLf, m_FailedItems.ToArray()), "Device communication", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
                End If
                m_FailedItems.Clear()
            End If
            If readDone Then
                m_Env.SetCurrentAction(TCurrentAction.Read_Device)
                RunCalls(CALL_AFTER_READ)
                m_Env.SetCurrentAction(TCurrentAction.None)
                RefreshRules()
                ShowIdentification()
                For Each prm As CFunctionArgument In m_Parameters.Values
                    If prm.DeviceItem <> "" Then CheckRange(prm)
                Next
            End If
        End Sub

#End Region

#Region "Window"

        ''' <summary>The identification lines of the data model, with {Id} replaced by the parameter's value.</summary>
        Private Sub ShowIdentification()
            If m_GUI Is Nothing OrElse m_DataModel.Tables("Identification") Is Nothing Then Return
            For Each row As DataRow In m_DataModel.Tables("Identification").Rows
                m_GUI.SetIdentification(CInt(Field(row, "Line")), Expand(Field(row, "Left")), Expand(Field(row, "Right")))
            Next
            m_GUI.StatusText = If(m_Communication Is Nothing, "Offline", "Online")
        End Sub

        Private Function Expand(ByVal a_Text As String) As String
            For Each prm As CFunctionArgument In m_Parameters.Values
                a_Text = a_Text.Replace("{" & prm.Id & "}", prm.Value)
            Next
            Return a_Text
        End Function

        ''' <summary>The tree of the functions with no Call column; a node's Enable parameter decides by its flags whether it is enabled or hidden.</summary>
        Private Sub FillTree()
            Dim selected As String = If(m_Tree.SelectedNode Is Nothing, "", CStr(m_Tree.SelectedNode.Tag))
            Dim expanded As New List(Of String)
            Dim nodes As New Dictionary(Of String, TreeNode)
            For Each fct As DataRow In m_DataModel.Tables("Function").Rows
                Dim found() As TreeNode = m_Tree.Nodes.Find(Field(fct, "Id"), True)
                If found.Length > 0 AndAlso found(0).IsExpanded Then expanded.Add(Field(fct, "Id"))
            Next
            m_FillingTree = True
            m_Tree.BeginUpdate()
            m_Tree.Nodes.Clear()
            For Each fct As DataRow In m_DataModel.Tables("Function").Rows
                If Field(fct, "Call") <> "" Then Continue For
                Dim flags As TTreeItemFlags = NodeFlags(fct)
                If (flags And TTreeItemFlags.TIF_FIRMWARE_DISABLED) <> 0 Then Continue For
                Dim node As New TreeNode(Field(fct, "Name")) With {.Tag = Field(fct, "Id"), .Name = Field(fct, "Id")}
                If (flags And TTreeItemFlags.TIF_ENABLED) = 0 Then node.ForeColor = SystemColors.GrayText
                Dim parent As String = Field(fct, "Parent")
                If nodes.ContainsKey(parent) Then nodes(parent).Nodes.Add(node) Else m_Tree.Nodes.Add(node)
                nodes(Field(fct, "Id")) = node
            Next
            For Each id As String In expanded
                If nodes.ContainsKey(id) Then nodes(id).Expand()
            Next
            If m_Tree.Nodes.Count > 0 Then m_Tree.Nodes(0).Expand()
            If nodes.ContainsKey(selected) Then m_Tree.SelectedNode = nodes(selected)
            m_Tree.EndUpdate()
            m_FillingTree = False
        End Sub

        ''' <summary>The flags of a tree node: enabled while it and each node above it are; hidden or read-only when one of them is.</summary>
        Private Function NodeFlags(ByVal a_Function As DataRow) As TTreeItemFlags
            Dim flags As TTreeItemFlags = TTreeItemFlags.TIF_ENABLED
            If Field(a_Function, "Enable") <> "" Then flags = m_Parameters(Field(a_Function, "Enable")).TreeItemFlags
            Dim parent As DataRow = FindFunction(Field(a_Function, "Parent"))
            If parent Is Nothing Then Return flags
            Dim above As TTreeItemFlags = NodeFlags(parent)
            Return (flags And above And TTreeItemFlags.TIF_ENABLED) Or ((flags Or above) And Not TTreeItemFlags.TIF_ENABLED)
        End Function

        Private Function FindFunction(ByVal a_Id As String) As DataRow
            For Each fct As DataRow In m_DataModel.Tables("Function").Rows
                If Field(fct, "Id") = a_Id Then Return fct
            Next
            Return Nothing
        End Function

        ''' <summary>Opens the function of a tree node (by its Id) in the application area.</summary>
        Public Sub OpenFunction(ByVal a_Id As String)
            Dim fct As DataRow = FindFunction(a_Id)
            If Not ClosePanel() OrElse fct Is Nothing OrElse Field(fct, "Class") = "" OrElse (NodeFlags(fct) And TTreeItemFlags.TIF_ENABLED) = 0 Then Return
            If Not RunCalls(CALL_OPEN, a_Id) Then Return
            m_PanelArgs = Arguments(fct)
            m_PanelValues = Array.ConvertAll(m_PanelArgs, Function(a) a.Value)
            m_Panel = TryCast(CallFunction(fct, m_PanelArgs), IExternGUIControl)
            If m_Panel Is Nothing Then Return
            m_PanelFunction = a_Id
            m_Panel.Locked = m_Locked OrElse (NodeFlags(fct) And CType(FTreeItemFlags.ReadOnly, TTreeItemFlags)) <> 0
            Dim ctrl As Control = m_Panel.ExternControl
            ctrl.Dock = DockStyle.Fill
            m_GUI.ApplicationArea.Controls.Add(ctrl)
            ctrl.BringToFront()
            m_Panel.UpdateDataToExternalControl(m_PanelArgs, m_Env)
            AddHandler m_Panel.updateDataEvent, AddressOf PanelUpdateData
        End Sub

        ''' <summary>Asks the open panel to close; it stays when its Close returns False.</summary>
        Public Function ClosePanel() As Boolean
            If m_Panel Is Nothing Then Return True
            Dim close As MethodInfo = m_Panel.GetType().GetMethod("Close", BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic, Nothing, Type.EmptyTypes, Nothing)
            If close IsNot Nothing AndAlso close.ReturnType Is GetType(Boolean) AndAlso Not CBool(close.Invoke(m_Panel, Nothing)) Then Return False
            RemoveHandler m_Panel.updateDataEvent, AddressOf PanelUpdateData
            m_GUI.ApplicationArea.Controls.Remove(m_Panel.ExternControl)
            m_Panel.ExternControl.Dispose()
            m_Panel = Nothing
            RunCalls(CALL_CLOSE, m_PanelFunction)
            Return True
        End Function

        ''' <summary>The panel's data changed: take it over at once, run the rules, and hand it back.</summary>
        Private Sub PanelUpdateData(ByVal sender As Object, ByVal e As EventArgs)
            Dim panel As IExternGUIControl = m_Panel
            Dim args() As IFunctionArgument = m_PanelArgs
            panel.UpdateDataFromExternalControl(args, m_Env)
            Dim ids As New List(Of String)
            Dim own() As IFunctionArgument = Arguments(FindFunction(m_PanelFunction))
            For i As Integer = 0 To args.Length - 1
                Dim prm As CFunctionArgument = CType(own(i), CFunctionArgument)
                If args(i) IsNot prm Then
                    prm.CopyFrom(args(i))
                    args(i) = prm
                End If
                If prm.Value <> m_PanelValues(i) Then
                    MarkChanged(prm)
                    ids.Add(prm.Id)
                End If
            Next
            Dim before As Dictionary(Of String, String) = m_Parameters.ToDictionary(Function(p) p.Key, Function(p) p.Value.Value)
            For Each id As String In ids
                RunCalls(CALL_CHANGE, id)
            Next
            ' a value with a device item that a rule changed is modified as the panel's own are
            For Each prm As CFunctionArgument In m_Parameters.Values
                If prm.DeviceItem <> "" AndAlso prm.Value <> before(prm.Id) Then MarkChanged(prm)
            Next
            If ids.Count > 0 Then
                RefreshRules()
                ShowIdentification()
            End If
            For Each prm As CFunctionArgument In own
                CheckRange(prm)
            Next
            m_PanelValues = Array.ConvertAll(args, Function(a) a.Value)
            If m_Panel Is panel Then panel.UpdateDataToExternalControl(args, m_Env)
        End Sub

        ''' <summary>A changed value is modified, unless it is set back to what the device last gave.</summary>
        Private Sub MarkChanged(ByVal a_Prm As CFunctionArgument)
            a_Prm.ParameterFlags = a_Prm.ParameterFlags Or TParameterFlags.Modified
            If m_DeviceValues.ContainsKey(a_Prm.DeviceItem) AndAlso m_DeviceValues(a_Prm.DeviceItem) = a_Prm.Value Then a_Prm.ParameterFlags = a_Prm.ParameterFlags And Not TParameterFlags.Modified
        End Sub

        ''' <summary>A number outside the parameter's range "min..max" marks it invalid.</summary>
        Private Shared Sub CheckRange(ByVal a_Prm As CFunctionArgument)
            Dim bounds() As String = a_Prm.Range.Split(New String() {".."}, StringSplitOptions.None)
            Dim value, low, high As Double
            Dim style As Globalization.NumberStyles = Globalization.NumberStyles.Float
            Dim inv As Globalization.CultureInfo = Globalization.CultureInfo.InvariantCulture
            If bounds.Length <> 2 OrElse Not Double.TryParse(a_Prm.Value, style, inv, value) OrElse Not Double.TryParse(bounds(0), style, inv, low) OrElse Not Double.TryParse(bounds(1), style, inv, high) Then Return
            If value < low OrElse value > high Then
                a_Prm.ParameterFlags = a_Prm.ParameterFlags Or TParameterFlags.Invalid
            Else
                a_Prm.ParameterFlags = a_Prm.ParameterFlags And Not TParameterFlags.Invalid
            End If
        End Sub

        Private Sub m_Tree_BeforeSelect(ByVal sender As Object, ByVal e As TreeViewCancelEventArgs) Handles m_Tree.BeforeSelect
            If m_FillingTree Then Return
            If e.Node.ForeColor = SystemColors.GrayText OrElse Not ClosePanel() Then
                e.Cancel = True
            ElseIf e.Node.TreeView Is Nothing Then
                ' the panel's last update rebuilt the tree: the chosen node is selected anew
                e.Cancel = True
                Dim id As String = CStr(e.Node.Tag)
                m_Tree.BeginInvoke(New MethodInvoker(Sub() m_Tree.SelectedNode = m_Tree.Nodes.Find(id, True).FirstOrDefault()))
            End If
        End Sub

        Private Sub m_Tree_AfterSelect(ByVal sender As Object, ByVal e As TreeViewEventArgs) Handles m_Tree.AfterSelect
            If Not m_FillingTree Then OpenFunction(CStr(e.Node.Tag))
        End Sub

#End Region

    End Class

End Namespace
