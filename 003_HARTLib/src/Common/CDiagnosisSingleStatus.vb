Namespace Common

''' <summary>One diagnosis status of the device: its texts and its category (the index of its icon).</summary>
Public Class CDiagnosisSingleStatus

#Region "Private Variables"
    ''' <summary>
    ''' Holds one diagnosis status as CDiagnosisStatusGroup.SetLanguage builds it from a data model
    ''' row. The Friend constructor sets its translated texts and its category once, and afterwards
    ''' they are only read, so a change of language creates new objects instead of updating these.
    ''' </summary>
    Private m_DiagText As String
    Private m_DiagDescription As String
    Private m_DiagMeasuresToSolve As String
    ''' <summary>
    ''' The category is also the image index of the status's tree node. Its group node shows the
    ''' highest category among its set bits.
    ''' </summary>
    Private m_IconIndex As CGlobals.eErrorCategory
#End Region

    Friend Sub New(ByVal a_Text As String, ByVal a_Description As String, ByVal a_Measures As String, ByVal a_Category As CGlobals.eErrorCategory)
        m_DiagText = a_Text
        m_DiagDescription = a_Description
        m_DiagMeasuresToSolve = a_Measures
        m_IconIndex = a_Category
    End Sub

#Region "Properties"

    Public ReadOnly Property DiagText() As String
        Get
            Return m_DiagText
        End Get
    End Property

    Public ReadOnly Property DiagDescription() As String
        Get
            Return m_DiagDescription
        End Get
    End Property

    Public ReadOnly Property DiagMeasuresToSolve() As String
        Get
            Return m_DiagMeasuresToSolve
        End Get
    End Property

    Public ReadOnly Property IconIndex() As CGlobals.eErrorCategory
        Get
            Return m_IconIndex
        End Get
    End Property

#End Region

End Class

End Namespace
