' Stand-in for the FDT runtime that an FDT frame application provides to a DTM over COM.
' There is no COM here: the registration goes into a catalogue in this process, which the frame
' stand-in (stubs/Frame) reads in place of the registry, and the runtime context carries the HART
' channel that the frame hands to the DTM.

Namespace Global.IKS.DTM.FDT.Runtime

    ''' <summary>
    ''' A HART channel at the level of communication items: a read returns the item's value, a write
    ''' sends one. The result is the HART response code and device status, Nothing when the channel
    ''' gives no answer.
    ''' </summary>
    Public Interface IHartChannel
        Function Transfer(ByVal a_Item As String, ByVal a_WriteValue As String, ByRef a_Value As String) As Byte()
    End Interface

    ''' <summary>The context the frame gives a DTM: its HART channel (Nothing = offline).</summary>
    Public Class CRTContext
        Private m_Channel As IHartChannel

        Public Sub New(ByVal a_Channel As IHartChannel)
            m_Channel = a_Channel
        End Sub

        Public ReadOnly Property Channel() As IHartChannel
            Get
                Return m_Channel
            End Get
        End Property
    End Class

    ''' <summary>Base of a DTM object: what the runtime knows of it.</summary>
    Public Class CRTInterfaceWrapper
        Private m_RTContext As CRTContext

        ''' <summary>Nothing until the frame connects the DTM.</summary>
        Public Overridable Property RTContext() As CRTContext
            Get
                Return m_RTContext
            End Get
            Set(ByVal value As CRTContext)
                m_RTContext = value
            End Set
        End Property
    End Class

    ''' <summary>Registers DTM classes for a protocol, in place of the COM and FDT registry.</summary>
    Public Class CRTRegisterServices

        Public Enum RTCommProtocolId
            HART
        End Enum

        Private Shared m_Catalogue As New Dictionary(Of Type, RTCommProtocolId)

        Public Shared Sub Register(ByVal a_Type As Type, ByVal a_Protocol As RTCommProtocolId)
            m_Catalogue(a_Type) = a_Protocol
        End Sub

        Public Shared Sub Unregister(ByVal a_Type As Type)
            m_Catalogue.Remove(a_Type)
        End Sub

        ''' <summary>The classes registered for a protocol.</summary>
        Public Shared Function GetRegisteredTypes(ByVal a_Protocol As RTCommProtocolId) As List(Of Type)
            Dim result As New List(Of Type)
            For Each entry As KeyValuePair(Of Type, RTCommProtocolId) In m_Catalogue
                If entry.Value = a_Protocol Then result.Add(entry.Key)
            Next
            Return result
        End Function

    End Class

End Namespace
