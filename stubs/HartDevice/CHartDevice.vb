' Stand-in for the HART radar level transmitter behind the frame's HART channel. It answers each
' communication item from its own table of values (Device.xml, beside the assembly), with HART
' response codes: 0 success, 7 a write in write protect mode, 23 a reset (DEVICE_RESET written: the
' table goes back to Device.xml's values), 64 an item it does not know, and no answer at all while it
' is disconnected. What the panels drive beyond plain reads and writes is
' added by the partial files beside this one, each registering the items it handles.
Imports System.Globalization
Imports System.IO
Imports System.Xml
Imports IKS.DTM.FDT.Runtime

Namespace Global.HartDevice

    Partial Public Class CHartDevice
        Implements IHartChannel

#Region "Members"

        Private Const RC_SUCCESS As Byte = 0
        Private Const RC_WRITE_PROTECTED As Byte = 7
        Private Const RC_NO_COMMAND_SPECIFIC_ERROR As Byte = 23
        Private Const RC_NOT_IMPLEMENTED As Byte = 64

        ''' <summary>Answers an item instead of the table: a_WriteValue is Nothing for a read.</summary>
        Protected Delegate Function ItemHandler(ByVal a_WriteValue As String, ByRef a_Value As String) As Byte

        Private m_Values As New Dictionary(Of String, String)
        Private m_Handlers As New Dictionary(Of String, ItemHandler)
        Private m_Connected As Boolean = True
        Private m_Status As Byte
        ''' <summary>The answer given last. The items of one command share its answer, so a handler may complete the answer of the item before it.</summary>
        Protected LastAnswer As Byte()

#End Region

#Region "Constructor"

        Public Sub New()
            LoadTable()
            Register("DEVICE_RESET", AddressOf Reset)
            RegisterCurrentOutput()
            RegisterDiagnosis()
            RegisterAccess()
            RegisterBlockTransfer()
        End Sub

        Private Sub LoadTable()
            Dim doc As New XmlDocument()
            doc.Load(Path.Combine(Path.GetDirectoryName(New Uri(GetType(CHartDevice).Assembly.CodeBase).LocalPath), "Device.xml"))
            For Each node As XmlNode In doc.DocumentElement.SelectNodes("Item")
                m_Values(node.Attributes("Id").Value) = node.InnerText
            Next
        End Sub

        ''' <summary>A write resets the device's table; the answer says no more than that.</summary>
        Private Function Reset(ByVal a_WriteValue As String, ByRef a_Value As String) As Byte
            a_Value = "0"
            If a_WriteValue Is Nothing Then Return RC_SUCCESS
            LoadTable()
            Return RC_NO_COMMAND_SPECIFIC_ERROR
        End Function

        Partial Private Sub RegisterCurrentOutput()
        End Sub

        Partial Private Sub RegisterDiagnosis()
        End Sub

        Partial Private Sub RegisterAccess()
        End Sub

        Partial Private Sub RegisterBlockTransfer()
        End Sub

#End Region

#Region "Device state"

        ''' <summary>False: the channel gives no answer (the cable is pulled).</summary>
        Public Property Connected() As Boolean
            Get
                Return m_Connected
            End Get
            Set(ByVal value As Boolean)
                m_Connected = value
            End Set
        End Property

        ''' <summary>An item's value in the device's own table, as a user sees it on the device.</summary>
        Public Property Value(ByVal a_Item As String) As String
            Get
                Return m_Values(a_Item)
            End Get
            Set(ByVal value As String)
                m_Values(a_Item) = value
            End Set
        End Property

        ''' <summary>The device status byte sent with every answer.</summary>
        Public Property Status() As Byte
            Get
                Return m_Status
            End Get
            Set(ByVal value As Byte)
                m_Status = value
            End Set
        End Property

        Protected Sub Register(ByVal a_Item As String, ByVal a_Handler As ItemHandler)
            m_Handlers(a_Item) = a_Handler
        End Sub

        Protected Function DoubleOf(ByVal a_Item As String) As Double
            Return Double.Parse(m_Values(a_Item), CultureInfo.InvariantCulture)
        End Function

#End Region

#Region "IHartChannel"

        Public Function Transfer(ByVal a_Item As String, ByVal a_WriteValue As String, ByRef a_Value As String) As Byte() Implements IHartChannel.Transfer
            If Not m_Connected Then Return Nothing
            Dim code As Byte
            If m_Handlers.ContainsKey(a_Item) Then
                code = m_Handlers(a_Item)(a_WriteValue, a_Value)
            ElseIf Not m_Values.ContainsKey(a_Item) Then
                code = RC_NOT_IMPLEMENTED
            ElseIf a_WriteValue Is Nothing Then
                a_Value = m_Values(a_Item)
                code = RC_SUCCESS
            ElseIf m_Values("WRITE_PROTECTION") = "1" Then
                code = RC_WRITE_PROTECTED
            Else
                m_Values(a_Item) = a_WriteValue
                a_Value = a_WriteValue
                code = RC_SUCCESS
            End If
            LastAnswer = New Byte() {code, m_Status}
            Return LastAnswer
        End Function

#End Region

    End Class

End Namespace
