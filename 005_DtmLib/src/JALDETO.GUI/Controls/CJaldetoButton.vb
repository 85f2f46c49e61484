Namespace Global.JALDETO.GUI.Controls

    ''' <summary>The DTM's button. CJaldetoPrivateGUITranslator.RegisterCtrl re-texts it from TranslatorKey.</summary>
    Public Class CJaldetoButton
        Inherits Button

        Private m_ParentBackColorWhite As Boolean
        Private m_TranslatorKey As String = ""

        Public Sub New()
            ParentBackColorWhite = True
        End Sub

        ''' <summary>True (the default) for a button on the white application area: it then takes the orientation colour.</summary>
        Public Property ParentBackColorWhite() As Boolean
            Get
                Return m_ParentBackColorWhite
            End Get
            Set(ByVal value As Boolean)
                m_ParentBackColorWhite = value
                If value Then BackColor = CStyleGuideColors.COLOR_BACK_ORIENTATION
            End Set
        End Property

        ''' <summary>Dictionary key of the text; empty when the text is set by code.</summary>
        Public Property TranslatorKey() As String
            Get
                Return m_TranslatorKey
            End Get
            Set(ByVal value As String)
                m_TranslatorKey = If(value, "")
            End Set
        End Property

    End Class

End Namespace
