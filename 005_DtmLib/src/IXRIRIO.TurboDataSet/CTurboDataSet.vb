Imports System.Data

Namespace Global.IXRIRIO.TurboDataSet

    ''' <summary>Tables of an XML data file (DataSet format: each repeated element is a row of the table named after it).</summary>
    Public Class CTurboDataSet

        ''' <summary>
        ''' One DataSet lives as long as the object, and every readXml call reads into it, so a
        ''' second file adds to the tables already loaded.
        ''' </summary>
        Private m_DataSet As New DataSet()

        Public Sub readXml(ByVal a_FileName As String)
            m_DataSet.ReadXml(a_FileName)
        End Sub

        ''' <summary>
        ''' Each call makes a new wrapper over the same DataTable, so all wrappers share its rows.
        ''' </summary>
        Public Function getTable(ByVal a_Index As Integer) As CTurboDataTable
            Return New CTurboDataTable(m_DataSet.Tables(a_Index))
        End Function

        ''' <summary>
        ''' DataSet.Tables returns Nothing for an unknown name, and that Nothing is wrapped as it
        ''' is.
        ''' </summary>
        Public Function getTable(ByVal a_Name As String) As CTurboDataTable
            Return New CTurboDataTable(m_DataSet.Tables(a_Name))
        End Function

    End Class

    Public Class CTurboDataTable

        Private m_Table As DataTable

        Public Sub New(ByVal a_Table As DataTable)
            m_Table = a_Table
        End Sub

        ''' <summary>The first row whose column holds the value, or -1.</summary>
        Public Function findRowIndex(ByVal a_Column As Integer, ByVal a_Value As String) As Integer
            For i As Integer = 0 To m_Table.Rows.Count - 1
                ' Convert.ToString turns an empty (DBNull) cell into "", so a_Value "" matches the
                ' first empty cell.
                If Convert.ToString(m_Table.Rows(i)(a_Column)) = a_Value Then Return i
            Next
            Return -1
        End Function

        Public Function getItem(ByVal a_Column As String, ByVal a_Row As Integer) As String
            ' Column by name, row by index; an empty cell gives "".
            Return Convert.ToString(m_Table.Rows(a_Row)(a_Column))
        End Function

        Public Function containsColumn(ByVal a_Column As String) As Boolean
            Return m_Table.Columns.Contains(a_Column)
        End Function

        Public ReadOnly Property getRowCount() As Integer
            Get
                Return m_Table.Rows.Count
            End Get
        End Property

    End Class

End Namespace
