Namespace Global.JALDETO.GUI

    ''' <summary>The communication items a panel still expects an answer for.</summary>
    Public Class CTransactionCounter

        Public Enum eTransactionType
            LastCommand
            ActualTransaction
        End Enum

        Private m_Items As New List(Of String)

        ''' <summary>Forgets every expected item.</summary>
        Public Sub Reset()
            m_Items.Clear()
        End Sub

        Public Sub Add(ByVal a_item As String, ByVal a_type As eTransactionType)
            m_Items.Add(Key(a_item, a_type))
        End Sub

        Public Sub Add(ByVal a_items() As String, ByVal a_type As eTransactionType)
            For Each item As String In a_items
                Add(item, a_type)
            Next
        End Sub

        ''' <summary>True when the item was expected (it no longer is); False means the answer is not ours.</summary>
        Public Function Remove(ByVal a_item As String, ByVal a_type As eTransactionType) As Boolean
            Return m_Items.Remove(Key(a_item, a_type))
        End Function

        Private Shared Function Key(ByVal a_item As String, ByVal a_type As eTransactionType) As String
            Return CInt(a_type).ToString() & "|" & a_item
        End Function

    End Class

End Namespace
