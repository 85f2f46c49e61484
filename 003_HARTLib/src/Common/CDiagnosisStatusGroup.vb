Imports System.IO
Imports System.Xml
Imports System.Globalization

Namespace Common

''' <summary>
''' One group of the device's diagnosis statuses: a status value whose bits are described by a
''' table of the data model (Bit, Text, Description, Measures, Category; texts starting with "$"
''' come from the data model's language file). It turns a value into a tree node of its active bits.
''' </summary>
Public Class CDiagnosisStatusGroup

#Region "Private Variables"
    Private m_DataModelFile As String
    Private m_TableName As String
    Private m_GroupName As String
    Private m_Translator As JALDETO.GUI.CJaldetoPrivateGUITranslator
    Private m_Statuses As New SortedDictionary(Of Integer, CDiagnosisSingleStatus)
#End Region

#Region "Constructor"

    Public Sub New(ByVal a_DataModelFile As String, ByVal a_TableName As String, ByVal a_GroupName As String, _
                   ByVal a_env As MIDETRA.DTM.PrivateFunctions.IAppEnvironment)
        m_DataModelFile = a_DataModelFile
        m_TableName = a_TableName
        m_GroupName = a_GroupName
        m_Translator = New JALDETO.GUI.CJaldetoPrivateGUITranslator(a_env)
        m_Translator.AddDictionaryFile(Path.GetFileNameWithoutExtension(a_DataModelFile.Replace("\"c, Path.DirectorySeparatorChar)))
        SetLanguage(a_env.Language)
    End Sub

#End Region

#Region "Public Methods"

    ''' <summary>Loads the group's status definitions with the texts of a language.</summary>
    Public Sub SetLanguage(ByVal a_Language As String)
        m_Translator.RunTranslation(a_Language)
        m_Statuses.Clear()
        For Each row As XmlNode In LoadXml(m_DataModelFile).DocumentElement.SelectNodes(m_TableName)
            m_Statuses(CInt(row.SelectSingleNode("Bit").InnerText)) = New CDiagnosisSingleStatus( _
                GetText(row, "Text"), GetText(row, "Description"), GetText(row, "Measures"), _
                CType(CInt(row.SelectSingleNode("Category").InnerText), CGlobals.eErrorCategory))
        Next
    End Sub

    ''' <summary>The group's node; its children are the statuses whose bit is set in a_RawValue.</summary>
    Public Function GetDiagnosisTreeNode(ByVal a_RawValue As String) As TreeNode
        Dim value As Double
        Double.TryParse(a_RawValue, NumberStyles.Float, CultureInfo.InvariantCulture, value)
        Dim bits As Long = CLng(value)
        Dim category As CGlobals.eErrorCategory = CGlobals.eErrorCategory.ecInformation
        Dim group As New TreeNode(m_GroupName)

        For Each bit As Integer In m_Statuses.Keys
            If ((bits >> bit) And 1) <> 0 Then
                Dim status As CDiagnosisSingleStatus = m_Statuses(bit)
                group.Nodes.Add(New TreeNode(status.DiagText, status.IconIndex, status.IconIndex) With {.Tag = status})
                If status.IconIndex > category Then category = status.IconIndex
            End If
        Next

        ' the group shows the most severe category of its active statuses
        group.Tag = category
        group.ImageIndex = category
        group.SelectedImageIndex = category
        Return group
    End Function

#End Region

#Region "Private Methods"

    Private Shared Function LoadXml(ByVal a_File As String) As XmlDocument
        Dim doc As New XmlDocument()
        Using stream As FileStream = File.OpenRead(a_File)
            doc.Load(stream)
        End Using
        Return doc
    End Function

    Private Function GetText(ByVal a_Row As XmlNode, ByVal a_Column As String) As String
        Dim node As XmlNode = a_Row.SelectSingleNode(a_Column)
        If node Is Nothing Then Return ""
        Dim text As String = node.InnerText.Trim()
        If text.StartsWith("$") Then Return m_Translator.GetEntry(text)
        Return text
    End Function

#End Region

End Class

End Namespace
