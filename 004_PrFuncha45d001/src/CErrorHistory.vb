' Shows an error history as fifteen rows, each pairing a read-only value field with a timestamp
' field to its right, plus one more parameter at index 30, all bound to the function arguments by
' index. The update button asks the communication object for one asynchronous group read of all 31
' argument items. Each reply arrives in the read event handler, which stores the value in the
' matching argument, shows or hides that row's timestamp and then starts an update cycle that ends
' in a GUI refresh. A user edit goes the other way: the new value is written into its argument,
' and UpdateDB raises the update event and then spins until the external control calls back
' through UpdateDataFromExternalControl. The communication object is cached, and its event hooked,
' only when UpdateDataToExternalControl runs, so the button does nothing before that call.
Option Strict Off
Option Explicit On

Imports System.Math
Imports IKS.DTM.PrivateFunctions

<System.CLSCompliant(False)> Public Class CErrorHistory
    Inherits JALDETO.GUI.CJaldetoAuxPrivateGUIComm

#Region "General declarations"

    Private Const TOP_FOR_FIRST_PARAMETER As Integer = 53                       'Top position for the first editField of the GUI

    ''' <summary>
    ''' Column where timestamp fields start and also the width of value fields, so each row is split
    ''' at this x position.
    ''' </summary>
    Private Const RIGHT_ALIGNED_PARAMETER As Integer = 400

    ''' <summary>
    ''' Matches the fifteen value/timestamp pairs built in the constructor at indices 0 to 29.
    ''' </summary>
    Private Const NUMBER_OF_ERRORS As Integer = 15
    ''' <summary>
    ''' Declared WithEvents, so assigning it attaches the ReadAsyncEvent handler below and assigning
    ''' Nothing detaches it.
    ''' </summary>
    Private WithEvents m_ICommunication As IKS.DTM.PrivateFunctions.ICommunication

    ''' <summary>
    ''' A field initializer runs inside the constructor, so GetCurrentMethod reports the constructor
    ''' and the text is the full class name followed by the constructor's name.
    ''' </summary>
    Private m_Caption As String = _
                    System.Reflection.MethodBase.GetCurrentMethod().ReflectedType.ToString & "." & _
                    System.Reflection.MethodBase.GetCurrentMethod().Name                'Identifies the caller in error messages

    Private m_Message As String

    'Private Members - GUI Components
    Private m_Prms(30) As CParameter

    ''' <summary>
    ''' Remembers the row whose edit started the most recent update cycle; set in
    ''' ValueChangedByUser.
    ''' </summary>
    Private m_SrcRaiseUpdate As CParameter
    ''' <summary>
    ''' Handshake flag: cleared by UpdateDB before it raises the update event and set by
    ''' UpdateDataFromExternalControl, which is what ends UpdateDB's wait loop.
    ''' </summary>
    Private m_DataFromExternalControlUpdated As Boolean

#End Region

#Region "Constructors"
    Public Sub New(ByVal a_args() As IKS.DTM.PrivateFunctions.IFunctionArgument, ByVal a_env As IKS.DTM.PrivateFunctions.IAppEnvironment)
        MyBase.New(a_args, a_env)

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Set the Common Colors
        Me.BackColor = JALDETO.GUI.CStyleGuideColors.COLOR_BACK_APP_AREA
        Me.lblHeader.BackColor = JALDETO.GUI.CStyleGuideColors.COLOR_BACK_ORIENTATION
        Me.Label2.BackColor = JALDETO.GUI.CStyleGuideColors.COLOR_BACK_ORIENTATION

        'Protokoll translation
        Me.Translator.RegisterCtrl(btnUpdate)   'Func. to the Link for Pop up


        'Dictionary file for protocoll and error handling
        Me.Translator.AddDictionaryFile( _
           "PrFunc_ha45d001")                       'DictionaryFile (Class-Name!)

        ' Runs before any row exists, so SetLanguage finds every m_Prms slot Nothing and
        ' translates only the header and the button here.
        Call Me.SetLanguage(a_env.Language)

        'Add Parameters
        Me.AddParameter(0, 0, LibTypesPublic.eParameterType.Value, False)
        ' Even indices are value fields on the left and odd indices are the timestamp of the same
        ' row on the right; local and argument index are equal in every call, so pair 2/3 is the
        ' second row.
        Me.AddParameter(1, 1, LibTypesPublic.eParameterType.TextDate, True)

        Me.AddParameter(2, 2, LibTypesPublic.eParameterType.Value, False)
        Me.AddParameter(3, 3, LibTypesPublic.eParameterType.TextDate, True)

        Me.AddParameter(4, 4, LibTypesPublic.eParameterType.Value, False)
        Me.AddParameter(5, 5, LibTypesPublic.eParameterType.TextDate, True)

        Me.AddParameter(6, 6, LibTypesPublic.eParameterType.Value, False)
        Me.AddParameter(7, 7, LibTypesPublic.eParameterType.TextDate, True)

        Me.AddParameter(8, 8, LibTypesPublic.eParameterType.Value, False)
        Me.AddParameter(9, 9, LibTypesPublic.eParameterType.TextDate, True)

        Me.AddParameter(10, 10, LibTypesPublic.eParameterType.Value, False)
        Me.AddParameter(11, 11, LibTypesPublic.eParameterType.TextDate, True)

        Me.AddParameter(12, 12, LibTypesPublic.eParameterType.Value, False)
        Me.AddParameter(13, 13, LibTypesPublic.eParameterType.TextDate, True)

        Me.AddParameter(14, 14, LibTypesPublic.eParameterType.Value, False)
        Me.AddParameter(15, 15, LibTypesPublic.eParameterType.TextDate, True)

        Me.AddParameter(16, 16, LibTypesPublic.eParameterType.Value, False)
        Me.AddParameter(17, 17, LibTypesPublic.eParameterType.TextDate, True)

        Me.AddParameter(18, 18, LibTypesPublic.eParameterType.Value, False)
        Me.AddParameter(19, 19, LibTypesPublic.eParameterType.TextDate, True)

        Me.AddParameter(20, 20, LibTypesPublic.eParameterType.Value, False)
        Me.AddParameter(21, 21, LibTypesPublic.eParameterType.TextDate, True)

        Me.AddParameter(22, 22, LibTypesPublic.eParameterType.Value, False)
        Me.AddParameter(23, 23, LibTypesPublic.eParameterType.TextDate, True)

        Me.AddParameter(24, 24, LibTypesPublic.eParameterType.Value, False)
        Me.AddParameter(25, 25, LibTypesPublic.eParameterType.TextDate, True)

        Me.AddParameter(26, 26, LibTypesPublic.eParameterType.Value, False)
        Me.AddParameter(27, 27, LibTypesPublic.eParameterType.TextDate, True)

        Me.AddParameter(28, 28, LibTypesPublic.eParameterType.Value, False)
        Me.AddParameter(29, 29, LibTypesPublic.eParameterType.TextDate, True)
        ' Index 30 goes through the non-timestamp branch of AddParameter, so it sits on the left
        ' under the last pair at Top 53 + 26 * 15 = 443.
        Me.AddParameter(30, 30, LibTypesPublic.eParameterType.TextDate, False)


        ' All thirty row fields are made read-only; index 30 is the only one left enabled.
        m_Prms(0).Enabled = False
        m_Prms(1).Enabled = False
        m_Prms(2).Enabled = False
        m_Prms(3).Enabled = False
        m_Prms(4).Enabled = False
        m_Prms(5).Enabled = False
        m_Prms(6).Enabled = False
        m_Prms(7).Enabled = False
        m_Prms(8).Enabled = False
        m_Prms(9).Enabled = False
        m_Prms(10).Enabled = False
        m_Prms(11).Enabled = False
        m_Prms(12).Enabled = False
        m_Prms(13).Enabled = False
        m_Prms(14).Enabled = False
        m_Prms(15).Enabled = False
        m_Prms(16).Enabled = False
        m_Prms(17).Enabled = False
        m_Prms(18).Enabled = False
        m_Prms(19).Enabled = False
        m_Prms(20).Enabled = False
        m_Prms(21).Enabled = False
        m_Prms(22).Enabled = False
        m_Prms(23).Enabled = False
        m_Prms(24).Enabled = False
        m_Prms(25).Enabled = False
        m_Prms(26).Enabled = False
        m_Prms(27).Enabled = False
        m_Prms(28).Enabled = False
        m_Prms(29).Enabled = False

        ' Timestamps start hidden and are shown only by the read event, when their row's value is
        ' greater than zero.
        m_Prms(1).Visible = False
        m_Prms(3).Visible = False
        m_Prms(5).Visible = False
        m_Prms(7).Visible = False
        m_Prms(9).Visible = False
        m_Prms(11).Visible = False
        m_Prms(13).Visible = False
        m_Prms(15).Visible = False
        m_Prms(17).Visible = False
        m_Prms(19).Visible = False
        m_Prms(21).Visible = False
        m_Prms(23).Visible = False
        m_Prms(25).Visible = False
        m_Prms(27).Visible = False
        m_Prms(29).Visible = False
        ' Index 30 is not made visible again anywhere in this class.
        m_Prms(30).Visible = False

        'Init the var not used in this class
        m_Prms(10).Visible = False
    End Sub

#End Region

#Region "Helper Functions"

    ''' <summary>
    ''' Creates one CParameter for argument a_argIdx, stores it in slot a_LocIdx, adds it to the
    ''' form and places it in the grid. Any exception is swallowed; if the CParameter constructor
    ''' throws, the slot stays Nothing.
    ''' </summary>
    Private Sub AddParameter( _
          ByVal a_LocIdx As Integer, _
          ByVal a_argIdx As Integer, _
          ByVal a_PrmType As LibTypesPublic.eParameterType, _
          ByVal IsTimeStamp As Boolean)
        'This Proc add the locale param

        Try

            'Dynamically create a parameter row & specify the controls' location
            m_Prms(a_LocIdx) = New CParameter( _
                        a_PrmType, _
                       a_argIdx, _
                       Me.FunctionArguments, _
                       Me.AppEnvironment, _
                       Me.Translator, _
                       "")
            Me.Controls.Add(m_Prms(a_LocIdx))

            With m_Prms(a_LocIdx)
                .BackColor = Color.Transparent
                If (IsTimeStamp = True) Then
                    .Height = 22
                    .Left = RIGHT_ALIGNED_PARAMETER
                    ' A timestamp shares the row of the value one index below it: (a_LocIdx - 1) /
                    ' 2 gives the row, so index 5 is row 2 at Top 53 + 26 * 2 = 105, where 26 is
                    ' the 22 pixel height plus a 4 pixel gap.
                    .Top = TOP_FOR_FIRST_PARAMETER + (.Height + 4) * Convert.ToInt32((a_LocIdx - 1) / 2)
                    ' Width is read from the form, so InitializeComponent must have sized the form
                    ' before this runs.
                    .Width = Me.Width
                Else
                    .Height = 22
                    .Left = 0
                    ' Index 4 also gives row 2 and Top 105, level with its timestamp at index 5.
                    ' The division is exact for every index passed here, so Convert.ToInt32 never
                    ' has to round.
                    .Top = TOP_FOR_FIRST_PARAMETER + (.Height + 4) * Convert.ToInt32(a_LocIdx / 2)
                    .Width = RIGHT_ALIGNED_PARAMETER
                End If

                ' Each row reports user edits to ValueChangedByUser, which writes the value back
                ' and starts an update cycle.
                AddHandler .ValueChanged, AddressOf ValueChangedByUser

            End With

        Catch ex As Exception

        End Try
    End Sub

#End Region

#Region "Public Members"

    ''' <summary>
    ''' Detaches the edit handler from each row, drops the cached communication object, disposes the
    ''' form and lets the base class finish closing.
    ''' </summary>
    Public Overrides Function Close() As Boolean

        'Remove the Event handlers here
        'Also Note that disposing the object does not remove the external event-handlers
        Dim objParam As CParameter

        For Each objParam In m_Prms
            RemoveHandler objParam.ValueChanged, AddressOf ValueChangedByUser
        Next

        ' Through WithEvents, clearing this also unhooks the read event handler.
        m_ICommunication = Nothing

        'Call Dispose
        Me.Dispose(True)

        'Finally call the base class close to close the remaing things
        Return MyBase.Close
    End Function

    ''' <summary>
    ''' Translates the base class, every row created so far, and the header and button texts. An
    ''' exception is swallowed and leaves the remaining texts untranslated.
    ''' </summary>
    Public Overrides Sub SetLanguage(ByVal a_lng As String)

        Try
            MyBase.SetLanguage(a_lng)

            For Each objParam As CParameter In m_Prms
                ' Needed because the constructor calls this before any row has been created.
                If Not objParam Is Nothing Then
                    objParam.SetLanguage(Me.FunctionArguments, a_lng)
                End If
            Next

            With Me.Translator
                lblHeader.Text = "  " & .GetEntry("Ctrl_ErrorHistory")

                btnUpdate.Text = .GetEntry("btn_ErrorHistoryUpdate")

            End With

        Catch ex As Exception

        End Try
    End Sub

#End Region

#Region "GUI Events"

    ''' <summary>
    ''' Shared handler for every row's ValueChanged event; a failure anywhere is swallowed.
    ''' </summary>
    Public Sub ValueChangedByUser( _
                  ByVal Sender As CParameter, _
                  ByVal Val As String)

        Try

            Me.m_SrcRaiseUpdate = Sender

            ' Sender.ArgIndex picks the argument this row was built from, so the new text lands in
            ' the matching function argument.
            With Me.FunctionArguments(Sender.ArgIndex)

                .Value = Val

            End With

            'Do a Db Communciation
            Me.UpdateDB(True)

        Catch ex As Exception

        End Try

    End Sub

#End Region

#Region "Update Functions"

    ''' <summary>
    ''' Runs one update cycle by raising the update event for the data layer. With True it then
    ''' waits for the external control's callback and raises the event a second time; with False it
    ''' refreshes the rows from the arguments at once.
    ''' </summary>
    Private Sub UpdateDB(ByVal a_WithUploadFromDB As Boolean)

        ' Cleared before raising, so only a callback made from here on counts. A callback made
        ' while the event is still being raised sets it early, and the loop below then exits at
        ' once.
        m_DataFromExternalControlUpdated = False

        'We ask to Raise an UpdateFromDbEvent..
        'The DB Layer updates the DB and, if asked, puts extra data loaded from the Db
        '       into a_Args array.
        'After RaiseUpdateDataEvent() is finished, we know that the DB Layer has
        '       finished updating the Db. Additional data is in a_Args().
        Me.RaiseUpdateDataEvent()

        'Wait until the external control calls UpdateDataFromExternalControl()
        'This means that the Db-Layer has updated the cache and / or program variables
        '      and we can load this new data to our GUI
        If a_WithUploadFromDB = True Then

            ' This blocks the calling thread until m_DataFromExternalControlUpdated becomes True.
            ' It is set when the external control calls UpdateDataFromExternalControl.
            Do
                'external event
            Loop Until m_DataFromExternalControlUpdated = True

            ' Raised a second time only after the callback; this branch does not call UpdateGUI
            ' itself.
            Me.RaiseUpdateDataEvent()

        Else
            ' Taken by the read event path, whose arguments were already filled from the read
            ' reply.
            Me.UpdateGUI()

        End If

    End Sub

    ''' <summary>
    ''' Pushes the current function arguments into every row control; called after a read reply and
    ''' from UpdateDataToExternalControl.
    ''' </summary>
    Private Sub UpdateGUI()

        Dim objParam As CParameter

        For Each objParam In m_Prms
            objParam.UpdateParameter(Me.FunctionArguments, Me.AppEnvironment, True)
        Next

    End Sub


    ''' <summary>
    ''' The wait loop in UpdateDB depends on this callback: after the base class takes the new
    ''' arguments, setting the flag releases that loop.
    ''' </summary>
    Public Overrides Sub UpdateDataFromExternalControl(ByVal a_args() As IKS.DTM.PrivateFunctions.IFunctionArgument, ByVal a_env As IKS.DTM.PrivateFunctions.IAppEnvironment)

        MyBase.UpdateDataFromExternalControl(a_args, a_env)

        m_DataFromExternalControlUpdated = True

    End Sub

    ''' <summary>
    ''' Called when the host passes data in. It refreshes the cached communication object, which
    ''' hooks or unhooks ReadAsyncEvent through WithEvents, and then redraws every row.
    ''' </summary>
    Public Overrides Sub UpdateDataToExternalControl(ByVal a_args() As IKS.DTM.PrivateFunctions.IFunctionArgument, ByVal a_env As IKS.DTM.PrivateFunctions.IAppEnvironment)

        MyBase.UpdateDataToExternalControl(a_args, a_env)

        If Me.AppEnvironment.Communication Is Nothing Then
            Me.m_ICommunication = Nothing
        Else
            Me.m_ICommunication = Me.AppEnvironment.Communication
        End If


        Me.UpdateGUI()
    End Sub

#End Region


#Region "GUI Events"

    ''' <summary>
    ''' Gathers the communication item names of all 31 arguments, 0 to 30, and requests them in one
    ''' asynchronous group read. Replies come back through m_ICommunication_ReadAsynEvent.
    ''' </summary>
    Private Sub btnUpdate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUpdate.Click
        'This computes a group of items

        Dim l_item(30) As String

        For i As Integer = 0 To 30
            l_item(i) = Me.FunctionArguments(i).CommunicationItem
        Next

        ' The cached object is only the gate; the read itself goes through
        ' AppEnvironment.Communication.
        If m_ICommunication Is Nothing Then

        Else

            Call Me.AppEnvironment.Communication.readAsyncGroup(l_item)

        End If

    End Sub

    ''' <summary>
    ''' Handles one read reply. The item name is compared with argument names in order, all value
    ''' arguments before any timestamp, and the first match wins, so when two arguments share a name
    ''' only the earlier one is updated.
    ''' </summary>
    Private Sub m_ICommunication_ReadAsynEvent(ByVal a_args As IKS.DTM.PrivateFunctions.IReadItemEventArgs) Handles m_ICommunication.ReadAsyncEvent
        Try
            Dim strItem As String = a_args.Item


            If strItem = Me.FunctionArguments(0).CommunicationItem Then
                ' For a value argument, a positive IntValue shows the row's timestamp 2 pixels
                ' below the value's top, and zero or less hides it. For example, a reply for
                ' argument 4 with IntValue 3 moves m_Prms(5) to Top 105 + 2 = 107 and shows it.
                If a_args.IntValue > 0 Then
                    m_Prms(1).Top = m_Prms(0).Top + 2
                    m_Prms(1).Visible = True
                Else
                    m_Prms(1).Visible = False
                End If
                Me.FunctionArguments(0).Value = a_args.Value
            ElseIf strItem = Me.FunctionArguments(2).CommunicationItem Then
                If a_args.IntValue > 0 Then
                    m_Prms(3).Top = m_Prms(2).Top + 2
                    m_Prms(3).Visible = True
                Else
                    m_Prms(3).Visible = False
                End If
                Me.FunctionArguments(2).Value = a_args.Value

            ElseIf strItem = Me.FunctionArguments(4).CommunicationItem Then
                If a_args.IntValue > 0 Then
                    m_Prms(5).Top = m_Prms(4).Top + 2
                    m_Prms(5).Visible = True
                Else
                    m_Prms(5).Visible = False
                End If
                Me.FunctionArguments(4).Value = a_args.Value

            ElseIf strItem = Me.FunctionArguments(6).CommunicationItem Then
                If a_args.IntValue > 0 Then
                    m_Prms(7).Top = m_Prms(6).Top + 2
                    m_Prms(7).Visible = True
                Else
                    m_Prms(7).Visible = False
                End If
                Me.FunctionArguments(6).Value = a_args.Value

            ElseIf strItem = Me.FunctionArguments(8).CommunicationItem Then
                If a_args.IntValue > 0 Then
                    m_Prms(9).Top = m_Prms(8).Top + 2
                    m_Prms(9).Visible = True
                Else
                    m_Prms(9).Visible = False
                End If
                Me.FunctionArguments(8).Value = a_args.Value

            ElseIf strItem = Me.FunctionArguments(10).CommunicationItem Then
                If a_args.IntValue > 0 Then
                    m_Prms(11).Top = m_Prms(10).Top + 2
                    m_Prms(11).Visible = True
                Else
                    m_Prms(11).Visible = False
                End If
                Me.FunctionArguments(10).Value = a_args.Value

            ElseIf strItem = Me.FunctionArguments(12).CommunicationItem Then
                If a_args.IntValue > 0 Then
                    m_Prms(13).Top = m_Prms(12).Top + 2
                    m_Prms(13).Visible = True
                Else
                    m_Prms(13).Visible = False
                End If
                Me.FunctionArguments(12).Value = a_args.Value

            ElseIf strItem = Me.FunctionArguments(14).CommunicationItem Then
                If a_args.IntValue > 0 Then
                    m_Prms(15).Top = m_Prms(14).Top + 2
                    m_Prms(15).Visible = True
                Else
                    m_Prms(15).Visible = False
                End If
                Me.FunctionArguments(14).Value = a_args.Value

            ElseIf strItem = Me.FunctionArguments(16).CommunicationItem Then
                If a_args.IntValue > 0 Then
                    m_Prms(17).Top = m_Prms(16).Top + 2
                    m_Prms(17).Visible = True
                Else
                    m_Prms(17).Visible = False
                End If
                Me.FunctionArguments(16).Value = a_args.Value

            ElseIf strItem = Me.FunctionArguments(18).CommunicationItem Then
                If a_args.IntValue > 0 Then
                    m_Prms(19).Top = m_Prms(18).Top + 2
                    m_Prms(19).Visible = True
                Else
                    m_Prms(19).Visible = False
                End If
                Me.FunctionArguments(18).Value = a_args.Value

            ElseIf strItem = Me.FunctionArguments(20).CommunicationItem Then
                If a_args.IntValue > 0 Then
                    m_Prms(21).Top = m_Prms(20).Top + 2
                    m_Prms(21).Visible = True
                Else
                    m_Prms(21).Visible = False
                End If
                Me.FunctionArguments(20).Value = a_args.Value

            ElseIf strItem = Me.FunctionArguments(22).CommunicationItem Then
                If a_args.IntValue > 0 Then
                    m_Prms(23).Top = m_Prms(22).Top + 2
                    m_Prms(23).Visible = True
                Else
                    m_Prms(23).Visible = False
                End If
                Me.FunctionArguments(22).Value = a_args.Value

            ElseIf strItem = Me.FunctionArguments(24).CommunicationItem Then
                If a_args.IntValue > 0 Then
                    m_Prms(25).Top = m_Prms(24).Top + 2
                    m_Prms(25).Visible = True
                Else
                    m_Prms(25).Visible = False
                End If
                Me.FunctionArguments(24).Value = a_args.Value

            ElseIf strItem = Me.FunctionArguments(26).CommunicationItem Then
                If a_args.IntValue > 0 Then
                    m_Prms(27).Top = m_Prms(26).Top + 2
                    m_Prms(27).Visible = True
                Else
                    m_Prms(27).Visible = False
                End If
                Me.FunctionArguments(26).Value = a_args.Value

            ElseIf strItem = Me.FunctionArguments(28).CommunicationItem Then
                If a_args.IntValue > 0 Then
                    m_Prms(29).Top = m_Prms(28).Top + 2
                    m_Prms(29).Visible = True
                Else
                    m_Prms(29).Visible = False
                End If
                Me.FunctionArguments(28).Value = a_args.Value


            ElseIf strItem = Me.FunctionArguments(1).CommunicationItem Then
                ' Odd items are timestamps: only the stored value changes, and their visibility is
                ' left to the reply for their value row.
                Me.FunctionArguments(1).Value = a_args.Value
            ElseIf strItem = Me.FunctionArguments(3).CommunicationItem Then
                Me.FunctionArguments(3).Value = a_args.Value
            ElseIf strItem = Me.FunctionArguments(5).CommunicationItem Then
                Me.FunctionArguments(5).Value = a_args.Value
            ElseIf strItem = Me.FunctionArguments(7).CommunicationItem Then
                Me.FunctionArguments(7).Value = a_args.Value
            ElseIf strItem = Me.FunctionArguments(9).CommunicationItem Then
                Me.FunctionArguments(9).Value = a_args.Value
            ElseIf strItem = Me.FunctionArguments(11).CommunicationItem Then
                Me.FunctionArguments(11).Value = a_args.Value
            ElseIf strItem = Me.FunctionArguments(13).CommunicationItem Then
                Me.FunctionArguments(13).Value = a_args.Value
            ElseIf strItem = Me.FunctionArguments(15).CommunicationItem Then
                Me.FunctionArguments(15).Value = a_args.Value
            ElseIf strItem = Me.FunctionArguments(17).CommunicationItem Then
                Me.FunctionArguments(17).Value = a_args.Value
            ElseIf strItem = Me.FunctionArguments(19).CommunicationItem Then
                Me.FunctionArguments(19).Value = a_args.Value
            ElseIf strItem = Me.FunctionArguments(21).CommunicationItem Then
                Me.FunctionArguments(21).Value = a_args.Value
            ElseIf strItem = Me.FunctionArguments(23).CommunicationItem Then
                Me.FunctionArguments(23).Value = a_args.Value
            ElseIf strItem = Me.FunctionArguments(25).CommunicationItem Then
                Me.FunctionArguments(25).Value = a_args.Value
            ElseIf strItem = Me.FunctionArguments(27).CommunicationItem Then
                Me.FunctionArguments(27).Value = a_args.Value
            ElseIf strItem = Me.FunctionArguments(29).CommunicationItem Then
                Me.FunctionArguments(29).Value = a_args.Value
            End If

        Catch
        End Try

        ' Sits outside the Try, so every reply, matched or not and even after an exception, runs
        ' an update cycle that does not wait and then refreshes all rows.
        Me.UpdateDB(False)

    End Sub
#End Region


#Region "Private not functional for fifo case"

    ''' <summary>
    ''' Splits a count of seconds into days, hours, minutes and seconds, each remainder feeding the
    ''' next step. For example, "90061" gives 1 day, the remaining 3661 gives 1 hour, and the
    ''' remaining 61 gives 1 minute and 1 second.
    ''' </summary>
    Private Function ConvertSecondToDate(ByVal ValueToConvert As String) As String
        ' Convert second to a date or value ; (for Pulse's value)
        Dim timeDay As Integer
        Dim TimeHour As Integer
        Dim TimeMin As Integer
        Dim timeSec As Integer
        Dim timeString As String
        Dim ValueI As Double
        Dim ValueIsave As Double

        Try
            ValueI = Convert.ToDouble(ValueToConvert)
            ValueIsave = ValueI

            'convert second to date
            'Day
            ValueI = ValueI / (60 * 60 * 24)
            ' Int floors rather than truncates, so an input of -1 gives -1 day and then 23 hours,
            ' 59 minutes and 59 seconds; fractional seconds are dropped at the last step.
            timeDay = Int(ValueI)

            'Hour
            ValueI = ValueIsave - ((60 * 60 * 24) * timeDay)
            ValueIsave = ValueI
            ValueI = ValueI / (60 * 60)
            TimeHour = Int(ValueI)

            'Min
            ValueI = ValueIsave - ((60 * 60) * TimeHour)
            ValueIsave = ValueI
            ValueI = ValueI / (60)
            TimeMin = Int(ValueI)

            'Second
            ValueI = ValueIsave - ((60) * TimeMin)
            timeSec = Int(ValueI)


            ' Here + binds tighter than &, so each label is joined to the following number first.
            ' Since every part is a string, the result is plain concatenation, for example "1D  1H
            ' 1'  1'' " for 90061.
            timeString = timeDay.ToString & "D  " + TimeHour.ToString & "H  " + TimeMin.ToString & "'  " + timeSec.ToString & "'' "

            ConvertSecondToDate = timeString

        Catch ex As Exception
            ' Reached for unparsable text, or for a day count too large for an Integer. A message
            ' box is shown and a single space is returned, while a Nothing input parses as 0 and
            ' yields all zeros instead.
            timeString = " "
            MessageBox.Show("erreur dans fct convert ", "second to date")
            ConvertSecondToDate = timeString

        End Try
    End Function

#End Region

End Class
