Imports System.Globalization

Namespace Global.MIDETRA.DTM.PrivateFunctions

    ''' <summary>
    ''' A DTM parameter as a function argument. Value, IntValue and DoubleValue are views of one
    ''' datum (numbers with "." as decimal mark). Functions get the DTM's own objects, so what they
    ''' change is the DTM's parameter set.
    ''' </summary>
    Public Class CFunctionArgument
        Implements IFunctionArgument

#Region "Members"

        ''' <summary>
        ''' Set only by the constructor; CopyFrom leaves it alone, so an argument keeps its key when
        ''' a panel's copy is merged back into it.
        ''' </summary>
        Private m_Id As String
        ''' <summary>
        ''' The one stored datum behind Value, IntValue and DoubleValue. It starts as the default
        ''' value, and the numeric setters replace it with invariant-culture text.
        ''' </summary>
        Private m_Value As String
        Private m_TreeItemFlags As TTreeItemFlags
        ''' <summary>
        ''' Not set by the constructor, so a new argument starts with no parameter flags (None, 0).
        ''' </summary>
        Private m_ParameterFlags As TParameterFlags
        ''' <summary>
        ''' Starts as an empty string, so a function that reports no error leaves "".
        ''' </summary>
        Private m_ErrorMessage As String = ""
        ''' <summary>
        ''' Kept whether or not the argument is connected: DeviceItem returns it as it is, and
        ''' CommunicationItem returns it only while Connected is True.
        ''' </summary>
        Private m_CommunicationItem As String
        Private m_DefaultValue As String
        Private m_Unit As String
        Private m_Name As String
        Private m_Range As String
        Private m_Comment As String
        ''' <summary>
        ''' False until the DTM sets it, so a new argument reports an empty CommunicationItem.
        ''' </summary>
        Private m_Connected As Boolean

#End Region

#Region "Constructor"

        Public Sub New(ByVal a_Id As String, ByVal a_Name As String, ByVal a_DefaultValue As String, ByVal a_Range As String, ByVal a_Unit As String, ByVal a_CommunicationItem As String, ByVal a_TreeItemFlags As TTreeItemFlags, ByVal a_Comment As String)
            m_Id = a_Id
            m_Name = a_Name
            m_DefaultValue = a_DefaultValue
            ' Value starts as the default. A later SetDefaultValue changes only the default, not
            ' the current Value.
            m_Value = a_DefaultValue
            m_Range = a_Range
            m_Unit = a_Unit
            m_CommunicationItem = a_CommunicationItem
            m_TreeItemFlags = a_TreeItemFlags
            m_Comment = a_Comment
        End Sub

#End Region

#Region "DTM side"

        ''' <summary>The parameter's key in the data model.</summary>
        Public ReadOnly Property Id() As String
            Get
                Return m_Id
            End Get
        End Property

        ''' <summary>Online the communication item is given out; offline it is empty.</summary>
        Public Property Connected() As Boolean
            Get
                Return m_Connected
            End Get
            Set(ByVal value As Boolean)
                m_Connected = value
            End Set
        End Property

        ''' <summary>The item the parameter is read and written by, online or not.</summary>
        Public ReadOnly Property DeviceItem() As String
            Get
                Return m_CommunicationItem
            End Get
        End Property

        ''' <summary>Set by the DTM from its range and default functions.</summary>
        Public Sub SetRange(ByVal a_Range As String)
            m_Range = a_Range
        End Sub

        Public Sub SetDefaultValue(ByVal a_DefaultValue As String)
            m_DefaultValue = a_DefaultValue
        End Sub

        ''' <summary>Set by the DTM for a unit that follows a unit parameter.</summary>
        Public Sub SetUnit(ByVal a_Unit As String)
            m_Unit = a_Unit
        End Sub

        ''' <summary>Copies what a function may change from another argument (one a panel put in its place).</summary>
        Public Sub CopyFrom(ByVal a_Other As IFunctionArgument)
            ' Only the value, both flag sets and the error message are taken. Id, Name, Range,
            ' Unit, DefaultValue, Comment and Connected stay as they are. The value is written
            ' straight to the field, not through the Value setter.
            m_Value = a_Other.Value
            m_TreeItemFlags = a_Other.TreeItemFlags
            m_ParameterFlags = a_Other.ParameterFlags
            m_ErrorMessage = a_Other.ErrorMessage
        End Sub

#End Region

#Region "IFunctionArgument"

        Public Property Value() As String Implements IFunctionArgument.Value
            Get
                Return m_Value
            End Get
            Set(ByVal value As String)
                ' Nothing is stored as "", so after a set through this property Value never
                ' returns Nothing, and both numeric views then read 0.
                m_Value = If(value, "")
            End Set
        End Property

        Public Property IntValue() As Integer Implements IFunctionArgument.IntValue
            Get
                Dim d As Double
                ' The text is parsed as a Double first and then truncated toward zero: "3.9" gives
                ' 3, "-3.9" gives -3 and "1e2" gives 100. Text that is not a number gives 0. A
                ' number outside the Integer range makes CInt throw an OverflowException.
                If Double.TryParse(m_Value, NumberStyles.Float, CultureInfo.InvariantCulture, d) Then Return CInt(Math.Truncate(d))
                Return 0
            End Get
            Set(ByVal value As Integer)
                ' Writes invariant digits with no group separators. For example, 1234 becomes
                ' "1234", which reads back unchanged through either numeric view.
                m_Value = value.ToString(CultureInfo.InvariantCulture)
            End Set
        End Property

        Public Property DoubleValue() As Double Implements IFunctionArgument.DoubleValue
            Get
                Dim d As Double
                ' The Float style with the invariant culture accepts "2.5" and "1e-3". It rejects
                ' "2,5" and "1,000", which read as 0, the same as any other text that is not a
                ' number.
                If Double.TryParse(m_Value, NumberStyles.Float, CultureInfo.InvariantCulture, d) Then Return d
                Return 0
            End Get
            Set(ByVal value As Double)
                ' "R" writes enough digits for the text to parse back to the same Double. For
                ' example, 0.1 is stored as "0.1", while 1/3 keeps all of its digits.
                m_Value = value.ToString("R", CultureInfo.InvariantCulture)
            End Set
        End Property

        Public Property TreeItemFlags() As TTreeItemFlags Implements IFunctionArgument.TreeItemFlags
            Get
                Return m_TreeItemFlags
            End Get
            Set(ByVal value As TTreeItemFlags)
                m_TreeItemFlags = value
            End Set
        End Property

        Public Property ParameterFlags() As TParameterFlags Implements IFunctionArgument.ParameterFlags
            Get
                Return m_ParameterFlags
            End Get
            Set(ByVal value As TParameterFlags)
                m_ParameterFlags = value
            End Set
        End Property

        Public Property ErrorMessage() As String Implements IFunctionArgument.ErrorMessage
            Get
                Return m_ErrorMessage
            End Get
            Set(ByVal value As String)
                m_ErrorMessage = value
            End Set
        End Property

        Public ReadOnly Property CommunicationItem() As String Implements IFunctionArgument.CommunicationItem
            Get
                ' Offline this gives "", so a function can test for an empty item to tell it is
                ' not connected. DeviceItem gives the item in both cases.
                Return If(m_Connected, m_CommunicationItem, "")
            End Get
        End Property

        Public ReadOnly Property DefaultValue() As String Implements IFunctionArgument.DefaultValue
            Get
                Return m_DefaultValue
            End Get
        End Property

        Public ReadOnly Property Unit() As String Implements IFunctionArgument.Unit
            Get
                Return m_Unit
            End Get
        End Property

        Public ReadOnly Property Name() As String Implements IFunctionArgument.Name
            Get
                Return m_Name
            End Get
        End Property

        Public ReadOnly Property Range() As String Implements IFunctionArgument.Range
            Get
                Return m_Range
            End Get
        End Property

        Public ReadOnly Property Comment() As String Implements IFunctionArgument.Comment
            Get
                Return m_Comment
            End Get
        End Property

#End Region

    End Class

End Namespace
