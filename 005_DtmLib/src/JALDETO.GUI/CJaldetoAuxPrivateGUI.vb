Imports MIDETRA.DTM.PrivateFunctions

Namespace Global.JALDETO.GUI

    ''' <summary>
    ''' Base of the DTM's function panels: holds the function's arguments, its app environment and
    ''' a translator, and trades the arguments with the DTM through IExternGUIControl.
    ''' </summary>
    Public Class CJaldetoAuxPrivateGUI
        Inherits UserControl
        Implements IExternGUIControl

#Region "Members"

        Private m_FunctionArguments As CFunctionArgumentList
        Private m_AppEnvironment As IAppEnvironment
        Private m_Translator As CJaldetoPrivateGUITranslator
        Private m_Locked As Boolean

        ''' <summary>Asks the DTM to take the arguments: it calls UpdateDataFromExternalControl before the raise returns.</summary>
        Public Event updateDataEvent As UpdateDataEventHandler Implements IExternGUIControl.updateDataEvent
        ''' <summary>The DTM has pushed arguments: FunctionArguments and AppEnvironment hold them.</summary>
        Public Event UpdateDataToExternalControlFinished()
        ''' <summary>The DTM has taken the panel's arguments.</summary>
        Public Event UpdateDataFromExternalControlFinished()

#End Region

#Region "Constructors"

        ''' <summary>For the designer: without arguments FunctionArguments is Nothing.</summary>
        Public Sub New()
            m_Translator = New CJaldetoPrivateGUITranslator()
        End Sub

        Public Sub New(ByVal a_args() As IFunctionArgument, ByVal a_env As IAppEnvironment)
            m_Translator = New CJaldetoPrivateGUITranslator(a_env)
            SetData(a_args, a_env)
        End Sub

#End Region

#Region "Properties"

        ''' <summary>The function's arguments; Nothing when the panel was made without them.</summary>
        Protected ReadOnly Property FunctionArguments() As CFunctionArgumentList
            Get
                Return m_FunctionArguments
            End Get
        End Property

        Protected ReadOnly Property AppEnvironment() As IAppEnvironment
            Get
                Return m_AppEnvironment
            End Get
        End Property

        Protected ReadOnly Property Translator() As CJaldetoPrivateGUITranslator
            Get
                Return m_Translator
            End Get
        End Property

        Public ReadOnly Property ExternControl() As Control Implements IExternGUIControl.ExternControl
            Get
                Return Me
            End Get
        End Property

        ''' <summary>A locked panel is disabled.</summary>
        Public Property Locked() As Boolean Implements IExternGUIControl.Locked
            Get
                Return m_Locked
            End Get
            Set(ByVal value As Boolean)
                m_Locked = value
                Enabled = Not value
            End Set
        End Property

#End Region

#Region "Public functions"

        ''' <summary>True when the panel can be closed. Derived panels may have disposed themselves before calling this.</summary>
        Public Overridable Function Close() As Boolean
            Return True
        End Function

        ''' <summary>Sets the translator's language and re-texts the controls registered with it.</summary>
        Public Overridable Sub SetLanguage(ByVal a_lng As String)
            m_Translator.RunTranslation(a_lng)
        End Sub

        ''' <summary>The DTM pushes arguments: they become FunctionArguments, then UpdateDataToExternalControlFinished is raised.</summary>
        Public Overridable Sub UpdateDataToExternalControl(ByVal a_args() As IFunctionArgument, ByVal a_env As IAppEnvironment) Implements IExternGUIControl.UpdateDataToExternalControl
            SetData(a_args, a_env)
            RaiseEvent UpdateDataToExternalControlFinished()
        End Sub

        ''' <summary>The DTM takes the panel's arguments: each element of a_args becomes the panel's argument object.</summary>
        Public Overridable Sub UpdateDataFromExternalControl(ByVal a_args() As IFunctionArgument, ByVal a_env As IAppEnvironment) Implements IExternGUIControl.UpdateDataFromExternalControl
            If a_args IsNot Nothing AndAlso m_FunctionArguments IsNot Nothing Then
                For i As Integer = 0 To Math.Min(a_args.Length, m_FunctionArguments.Length) - 1
                    a_args(i) = m_FunctionArguments(i)
                Next
            End If
            RaiseEvent UpdateDataFromExternalControlFinished()
        End Sub

#End Region

#Region "Protected functions"

        ''' <summary>Raises updateDataEvent; the DTM takes the arguments before this returns.</summary>
        Protected Sub RaiseUpdateDataEvent()
            RaiseEvent updateDataEvent(Me, EventArgs.Empty)
        End Sub

#End Region

#Region "Private functions"

        Private Sub SetData(ByVal a_args() As IFunctionArgument, ByVal a_env As IAppEnvironment)
            m_FunctionArguments = If(a_args Is Nothing, Nothing, New CFunctionArgumentList(a_args))
            If a_env IsNot Nothing Then m_AppEnvironment = a_env
        End Sub

#End Region

    End Class

    ''' <summary>A panel's arguments: indexed like the array the DTM passed, and usable where that array is expected.</summary>
    Public Class CFunctionArgumentList
        Implements IEnumerable(Of IFunctionArgument)

        Private m_Args() As IFunctionArgument

        Friend Sub New(ByVal a_args() As IFunctionArgument)
            m_Args = a_args
        End Sub

        Default Public ReadOnly Property Item(ByVal a_index As Integer) As IFunctionArgument
            Get
                Return m_Args(a_index)
            End Get
        End Property

        Public ReadOnly Property Length() As Integer
            Get
                Return m_Args.Length
            End Get
        End Property

        Public Shared Widening Operator CType(ByVal a_list As CFunctionArgumentList) As IFunctionArgument()
            Return If(a_list Is Nothing, Nothing, a_list.m_Args)
        End Operator

        Public Function GetEnumerator() As IEnumerator(Of IFunctionArgument) Implements IEnumerable(Of IFunctionArgument).GetEnumerator
            Return DirectCast(m_Args, IEnumerable(Of IFunctionArgument)).GetEnumerator()
        End Function

        Private Function GetEnumeratorUntyped() As IEnumerator Implements IEnumerable.GetEnumerator
            Return m_Args.GetEnumerator()
        End Function

    End Class

End Namespace
