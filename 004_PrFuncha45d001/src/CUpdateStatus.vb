' Holds six status-byte values and feeds them back to the host through the argument array.
' UpdateDataToExternalControl takes the host's arguments and communication object, reloads the
' cached bytes from them and, on the first call that has communication, starts a group read of all
' six items; the Update button starts the same read. Each read event stores the returned value in
' the matching cached byte, clears m_DataFromExternalControlUpdated and raises the update event,
' after which UpdateDataFromExternalControl writes the cached bytes into the arguments.
<System.CLSCompliant(False)> _
Partial Public Class CUpdateStatus
    Inherits JALDETO.GUI.CJaldetoAuxPrivateGUIComm

#Region " Member Variables "
    Private m_args As IKS.DTM.PrivateFunctions.IFunctionArgument()
    Private m_env As IKS.DTM.PrivateFunctions.IAppEnvironment
    Private WithEvents m_ICommunication As IKS.DTM.PrivateFunctions.ICommunication
    ''' <summary>
    ''' One cached value per argument 0 to 5; these, not the current argument values, are what
    ''' UpdateDataFromExternalControl writes back.
    ''' </summary>
    Private StatusByte_0 As String
    Private StatusByte_1 As String
    Private StatusByte_2 As String
    Private StatusByte_3 As String
    Private StatusByte_4 As String
    Private StatusByte_5 As String
    ''' <summary>
    ''' Set only once a group read has actually been requested, so calls made while there is no
    ''' communication object leave it False and the read is tried again later.
    ''' </summary>
    Private isInitialReadingOperated As Boolean
    Private m_DataFromExternalControlUpdated As Boolean
#End Region

#Region " Constructor & Destructor "
    ''' <param name="a_args">* is both input and output parameter
    ''' <list type="bullet">
    ''' <item>
    ''' <description>0. StatusByte_0 - 8 bit coding (*)</description>
    ''' </item>
    ''' <item>
    ''' <description>1. StatusByte_1 - 8 bit coding (*)</description>
    ''' </item>
    ''' <item>
    ''' <description>2. StatusByte_2 - 8 bit coding (*)</description>
    ''' </item>
    ''' <item>
    ''' <description>3. StatusByte_3 - 8 bit coding (*)</description>
    ''' </item>
    ''' <item>
    ''' <description>4. StatusByte_4 - 8 bit coding (*)</description>
    ''' </item>
    ''' <item>
    ''' <description>5. StatusByte_5 - 8 bit coding (*)</description>
    ''' </item>
    ''' </list>
    ''' </param>
    Public Sub New(ByVal a_args() As IKS.DTM.PrivateFunctions.IFunctionArgument, ByVal a_env As IKS.DTM.PrivateFunctions.IAppEnvironment)
        MyBase.New(a_args, a_env)

        InitializeComponent()

        MyBase.BackColor = JALDETO.GUI.CStyleGuideColors.COLOR_BACK_APP_AREA
        Label2.BackColor = JALDETO.GUI.CStyleGuideColors.COLOR_BACK_ORIENTATION

        Me.Translator.RegisterCtrl(btnUpdate)

        isInitialReadingOperated = False

        m_args = a_args
        m_env = a_env

        ' The argument array needs at least six entries; with fewer, indexing here throws
        ' IndexOutOfRangeException.
        Me.StatusByte_0 = m_args(0).Value
        Me.StatusByte_1 = m_args(1).Value
        Me.StatusByte_2 = m_args(2).Value
        Me.StatusByte_3 = m_args(3).Value
        Me.StatusByte_4 = m_args(4).Value
        Me.StatusByte_5 = m_args(5).Value

        Translator.AddDictionaryFile("PrFunc_ha45d001")
        SetLanguage(a_env.Language)
    End Sub

#End Region

#Region " IExternGUIControl Implementation "

    Public Overloads Overrides Function Close() As Boolean
        Me.m_ICommunication = Nothing

        'Dispose the External GUI controll (when closed by Jasal)
        Me.Dispose(True)

        Close = MyBase.Close()
    End Function

    Public Overloads Overrides Sub SetLanguage(ByVal a_lng As String)

        Try
            MyBase.SetLanguage(a_lng)

            With Translator

                btnUpdate.Text = .GetEntry("btn_DeviceStatusUpdate")

            End With
        Catch ex As Exception
            'Do nothing in case of error here
        End Try
    End Sub

    ''' <summary>
    ''' The flag picks the base-class direction: the first call after a read event pulls from the
    ''' host and sets the flag, later calls push to it. Either way the cached bytes are then written
    ''' into m_args, replacing what those arguments held, and the same argument objects are copied
    ''' into a_args.
    ''' </summary>
    Public Overloads Overrides Sub UpdateDataFromExternalControl(ByVal a_args() As IKS.DTM.PrivateFunctions.IFunctionArgument, ByVal a_env As IKS.DTM.PrivateFunctions.IAppEnvironment)


        If m_DataFromExternalControlUpdated = False Then
            MyBase.UpdateDataFromExternalControl(a_args, a_env)
            m_DataFromExternalControlUpdated = True
            'set status byte as well
        Else
            'if there is change from GUI then send it 
            MyBase.UpdateDataToExternalControl(a_args, a_env)
        End If

        m_args(0).Value = StatusByte_0
        m_args(1).Value = StatusByte_1
        m_args(2).Value = StatusByte_2
        m_args(3).Value = StatusByte_3
        m_args(4).Value = StatusByte_4
        m_args(5).Value = StatusByte_5

        ' a_args must be at least as long as m_args; when both are the same array, as after
        ' UpdateDataToExternalControl, each assignment leaves the entry unchanged.
        For i As Integer = 0 To m_args.Length - 1
            a_args(i) = m_args(i)
        Next


    End Sub

    ''' <summary>
    ''' Reassigning the WithEvents field moves ReadAsyncEvent to the current communication object or
    ''' detaches it. The cached bytes are reloaded from the arguments, so a host value replaces an
    ''' earlier read result.
    ''' </summary>
    Public Overloads Overrides Sub UpdateDataToExternalControl(ByVal a_args() As IKS.DTM.PrivateFunctions.IFunctionArgument, ByVal a_env As IKS.DTM.PrivateFunctions.IAppEnvironment)
        'Base class call 
        m_args = a_args
        m_env = a_env
        MyBase.UpdateDataToExternalControl(a_args, a_env)

        'If Connection is null call below    
        If m_env.Communication Is Nothing Then
            m_ICommunication = Nothing
        Else
            m_ICommunication = m_env.Communication
        End If

        StatusByte_0 = m_args(0).Value
        StatusByte_1 = m_args(1).Value
        StatusByte_2 = m_args(2).Value
        StatusByte_3 = m_args(3).Value
        StatusByte_4 = m_args(4).Value
        StatusByte_5 = m_args(5).Value

        If Not isInitialReadingOperated Then

            Dim m_custArrayofCommItems(5) As String

            m_custArrayofCommItems(0) = m_args(0).CommunicationItem
            m_custArrayofCommItems(1) = m_args(1).CommunicationItem
            m_custArrayofCommItems(2) = m_args(2).CommunicationItem
            m_custArrayofCommItems(3) = m_args(3).CommunicationItem
            m_custArrayofCommItems(4) = m_args(4).CommunicationItem
            m_custArrayofCommItems(5) = m_args(5).CommunicationItem

            ' Exiting here skips setting isInitialReadingOperated, so the initial read happens on
            ' the first call that finds a communication object.
            If m_ICommunication Is Nothing Then Exit Sub

            m_env.Communication.readAsyncGroup(m_custArrayofCommItems)

            isInitialReadingOperated = True
        End If

    End Sub

#End Region

#Region " Methods "
    Private Sub btnUpdate_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnUpdate.Click

        Dim ArrayofCommItems(5) As String

        ArrayofCommItems(0) = m_args(0).CommunicationItem
        ArrayofCommItems(1) = m_args(1).CommunicationItem
        ArrayofCommItems(2) = m_args(2).CommunicationItem
        ArrayofCommItems(3) = m_args(3).CommunicationItem
        ArrayofCommItems(4) = m_args(4).CommunicationItem
        ArrayofCommItems(5) = m_args(5).CommunicationItem


        ' Does nothing until UpdateDataToExternalControl has stored a communication object.
        If m_ICommunication Is Nothing Then Exit Sub

        m_env.Communication.readAsyncGroup(ArrayofCommItems)


    End Sub

    Private Sub m_ICommunication_ReadAsynEvent(ByVal a_args As IKS.DTM.PrivateFunctions.IReadItemEventArgs) Handles m_ICommunication.ReadAsyncEvent

        Dim result As String = a_args.Item

        ' Only the first Case whose item equals the reported one runs, so if two arguments share
        ' an item only the lower index is updated; an unknown item changes nothing but still
        ' raises the event. Example: an event reporting argument 3's item with Value "5" sets
        ' StatusByte_3 to "5", which the next UpdateDataFromExternalControl writes into m_args(3).
        Select Case result
            Case m_args(0).CommunicationItem

                Me.StatusByte_0 = a_args.Value

            Case m_args(1).CommunicationItem

                Me.StatusByte_1 = a_args.Value

            Case m_args(2).CommunicationItem

                Me.StatusByte_2 = a_args.Value

            Case m_args(3).CommunicationItem

                Me.StatusByte_3 = a_args.Value

            Case m_args(4).CommunicationItem

                Me.StatusByte_4 = a_args.Value

            Case m_args(5).CommunicationItem

                Me.StatusByte_5 = a_args.Value

        End Select


        ' Clearing the flag makes the next UpdateDataFromExternalControl take its pull branch
        ' before the bytes are written back.
        Me.m_DataFromExternalControlUpdated = False
        Me.RaiseUpdateDataEvent()

    End Sub
#End Region

End Class
