Imports System.IO
Imports MIDETRA.DTM.PrivateFunctions

Namespace Global.JALDETO.GUI

    ''' <summary>
    ''' Texts from the DTM's dictionaries, XMLData/&lt;name&gt;_&lt;language&gt;.xml (falling back to
    ''' _eng.xml): rows of Id and Name. GetEntry returns the key itself when no dictionary holds it.
    ''' </summary>
    Public Class CJaldetoPrivateGUITranslator

#Region "Members"

        ''' <summary>Dictionary files already read, by path.</summary>
        Private Shared s_Files As New Dictionary(Of String, Dictionary(Of String, String))(StringComparer.OrdinalIgnoreCase)

        Private m_AppPath As String
        Private m_Language As String
        Private m_Names As New List(Of String)
        Private m_Entries As New Dictionary(Of String, String)
        ''' <summary>Registered controls and the key of their text.</summary>
        Private m_Ctrls As New Dictionary(Of Control, String)

#End Region

        ''' <summary>Dictionaries come from a_env.AppPath in a_env.Language.</summary>
        Public Sub New(ByVal a_env As IAppEnvironment)
            If a_env IsNot Nothing Then
                m_AppPath = a_env.AppPath
                m_Language = a_env.Language
            End If
            If String.IsNullOrEmpty(m_AppPath) Then m_AppPath = DtmMainLib.Tools.CXML.InstallPath
            If String.IsNullOrEmpty(m_Language) Then m_Language = "eng"
        End Sub

        ''' <summary>Dictionaries come from the DTM's install folder, in English.</summary>
        Public Sub New()
            Me.New(Nothing)
        End Sub

#Region "Public functions"

        Public Sub AddDictionaryFile(ByVal a_name As String)
            If m_Names.Contains(a_name) Then Return
            m_Names.Add(a_name)
            Merge(a_name)
        End Sub

        ''' <summary>Switches to language a_lng and re-texts the registered controls.</summary>
        Public Sub RunTranslation(ByVal a_lng As String)
            If Not String.IsNullOrEmpty(a_lng) AndAlso a_lng <> m_Language Then
                m_Language = a_lng
                m_Entries.Clear()
                For Each name As String In m_Names
                    Merge(name)
                Next
            End If
            For Each pair As KeyValuePair(Of Control, String) In m_Ctrls
                If m_Entries.ContainsKey(pair.Value) Then pair.Key.Text = m_Entries(pair.Value)
            Next
        End Sub

        Public Function GetEntry(ByVal a_key As String) As String
            If a_key Is Nothing Then Return ""
            Dim text As String = Nothing
            If m_Entries.TryGetValue(a_key.Replace("$", ""), text) Then Return text
            Return a_key
        End Function

        ''' <summary>
        ''' Registers a control whose TranslatorKey (CJaldetoButton) or else Text is a key; its text
        ''' is set now and on every RunTranslation.
        ''' </summary>
        Public Sub RegisterCtrl(ByVal a_ctrl As Control)
            Dim key As String = a_ctrl.Text
            Dim btn As Controls.CJaldetoButton = TryCast(a_ctrl, Controls.CJaldetoButton)
            If btn IsNot Nothing AndAlso Not String.IsNullOrEmpty(btn.TranslatorKey) Then key = btn.TranslatorKey
            If String.IsNullOrEmpty(key) Then Return
            m_Ctrls(a_ctrl) = key
            If m_Entries.ContainsKey(key) Then a_ctrl.Text = m_Entries(key)
        End Sub

#End Region

#Region "Private functions"

        Private Sub Merge(ByVal a_name As String)
            For Each pair As KeyValuePair(Of String, String) In Load(a_name)
                m_Entries(pair.Key) = pair.Value
            Next
        End Sub

        Private Function Load(ByVal a_name As String) As Dictionary(Of String, String)
            Dim folder As String = Path.Combine(m_AppPath, "XMLData")
            Dim file As String = Path.Combine(folder, a_name & "_" & m_Language & ".xml")
            If Not IO.File.Exists(file) Then file = Path.Combine(folder, a_name & "_eng.xml")
            SyncLock s_Files
                Dim entries As Dictionary(Of String, String) = Nothing
                If s_Files.TryGetValue(file, entries) Then Return entries
                entries = New Dictionary(Of String, String)
                If Not IO.File.Exists(file) Then Return entries
                Dim ds As New DataSet()
                ds.ReadXml(file)
                If ds.Tables.Count > 0 AndAlso ds.Tables(0).Columns.Contains("Name") Then
                    For Each row As DataRow In ds.Tables(0).Rows
                        If Not row.IsNull(0) Then entries(CStr(row(0))) = If(row.IsNull("Name"), "", CStr(row("Name")))
                    Next
                End If
                s_Files(file) = entries
                Return entries
            End SyncLock
        End Function

#End Region

    End Class

End Namespace
