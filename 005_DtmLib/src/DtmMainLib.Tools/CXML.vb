Imports System.IO
Imports System.Xml

Namespace Global.DtmMainLib.Tools

    ''' <summary>
    ''' Reads single settings from the DTM's XML data files (XMLData beside the DTM's assemblies).
    ''' A table is an element under the root whose children hold Key and Value.
    ''' </summary>
    Public Class CXML

#Region "Public functions"

        Public Shared Function LoadBooleanFromXML(ByVal a_Folder As String, ByVal a_File As String, ByVal a_Table As String, ByVal a_Key As String) As Boolean
            Return Boolean.Parse(LoadStringFromXML(a_Folder, a_File, a_Table, a_Key))
        End Function

        Public Shared Function LoadIntegerFromXML(ByVal a_Folder As String, ByVal a_File As String, ByVal a_Table As String, ByVal a_Key As String) As Integer
            Return Integer.Parse(LoadStringFromXML(a_Folder, a_File, a_Table, a_Key))
        End Function

        ''' <summary>The folder the DTM is installed in: the one holding its assemblies.</summary>
        Public Shared ReadOnly Property InstallPath() As String
            Get
                Return Path.GetDirectoryName(New Uri(GetType(CXML).Assembly.CodeBase).LocalPath)
            End Get
        End Property

#End Region

#Region "Private functions"

        Private Shared Function LoadStringFromXML(ByVal a_Folder As String, ByVal a_File As String, ByVal a_Table As String, ByVal a_Key As String) As String
            Dim doc As New XmlDocument()
            doc.Load(Path.Combine(Path.Combine(InstallPath, a_Folder), a_File))
            For Each row As XmlNode In doc.DocumentElement.SelectNodes(a_Table)
                If row.SelectSingleNode("Key").InnerText = a_Key Then
                    Return row.SelectSingleNode("Value").InnerText.Trim()
                End If
            Next
            Throw New ArgumentException("Key " & a_Key & " not found in " & a_File)
        End Function

#End Region

    End Class

End Namespace
