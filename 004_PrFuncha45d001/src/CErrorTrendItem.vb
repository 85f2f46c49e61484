''' <summary>
''' Records the on/off history of one flag type as bars in a C1 chart group, starting a new
''' ChartDataSeries whenever the state changes. StartNewRecord runs at the start of each record. It
''' either seeds a hidden start point, when no series yet holds this item's X index, or closes the
''' current run through AddValue with a_AddInvisible. AddValue then either opens a new series or
''' raises the Y of the last point of the current one. Both calls share m_Series and
''' m_PreviousState, so AddValue relies on StartNewRecord or clear having set them first.
''' </summary>
Public Class CErrorTrendItem
#Region " Klassenvariablen "
    Private m_FlagType As MConst.eFlagType = MConst.eFlagType.eft_Status_Info
    ''' <summary>
    ''' Starts as efs_NewRecord, so the first visible AddValue always differs from it and opens a
    ''' new series.
    ''' </summary>
    Private m_PreviousState As MConst.eFlagState = MConst.eFlagState.efs_NewRecord
    ''' <summary>
    ''' Series currently being extended; it is replaced by each AddNewSeries call and by clear.
    ''' </summary>
    Private m_Series As C1.Win.C1Chart.ChartDataSeries
    ''' <summary>
    ''' X value given to every point of this item; StartNewRecord uses it to check whether a series
    ''' already covers this item.
    ''' </summary>
    Private m_Index As Integer
    Private m_Name As String
    'Zuletzt in Blocknumerdingens eingetragener Punkt
    Private m_SeriesBlocknumber As Integer = 0
    'Versatz, mit dem ein blattausrichtungsabhaengiger Bereich addiert wird. 1 fuer Balken von der Mitte zur Korrektur der Blattausrichtung
    Private m_BlockAlignOffset As Double = 0.5
    'Anzahl der hinzugefügten Records im aktuellen Blatt
    Private m_ErrorCount As Integer = 0
#End Region

#Region " Eigenschaften "
    Public Property FlagType() As MConst.eFlagType
        Get
            FlagType = m_FlagType
        End Get
        Set(ByVal Value As MConst.eFlagType)
            m_FlagType = Value
        End Set
    End Property

    Public ReadOnly Property PreviousState() As MConst.eFlagState
        Get
            PreviousState = m_PreviousState
        End Get
    End Property

    Public Property Series() As C1.Win.C1Chart.ChartDataSeries
        Get
            Series = m_Series
        End Get
        Set(ByVal Value As C1.Win.C1Chart.ChartDataSeries)
            m_Series = Value
        End Set
    End Property

    Public Property Index() As Integer
        Get
            Index = m_Index
        End Get
        Set(ByVal Value As Integer)
            m_Index = Value
        End Set
    End Property

    Public Property ErrorCount() As Integer
        Get
            ErrorCount = m_ErrorCount
        End Get
        Set(ByVal Value As Integer)
            m_ErrorCount = Value
        End Set
    End Property

    Public Property Name() As String
        Get
            Name = m_Name
        End Get
        Set(ByVal Value As String)
            m_Name = Value
        End Set
    End Property

    <System.ComponentModel.Browsable(False)> _
    Public Property BlockAlign() As Boolean
        Get
        End Get
        Set(ByVal Value As Boolean)
        End Set
    End Property
#End Region

#Region " Konstruktor "
    Public Sub New(ByVal a_FlagType As MConst.eFlagType, ByVal a_Series As C1.Win.C1Chart.ChartDataSeries, ByVal a_index As Integer)
        MyBase.New()
        m_FlagType = a_FlagType
        m_Series = a_Series
        m_Index = a_index
        ' Must run after m_FlagType and m_Series are set, because it colours that series; a
        ' Nothing series fails here.
        MyInitialize()
    End Sub
#End Region

#Region " Private Methoden "
    Private Sub MyInitialize()
        ' The colour is looked up by the enum value. For example, eft_Error (1) gives Red and the
        ' default eft_Status_Info (4) gives DarkGray, while index 0 (LightGray) is kept for
        ' inactive runs.
        m_Series.LineStyle.Color = MConst.FLAG_TYPE_COLORS(m_FlagType)
    End Sub
#End Region

#Region " Public Methoden "
    ''' <summary>
    ''' a_Blocknumber is only passed on to AddValue. If the group has no series list, neither points
    ''' nor state change.
    ''' </summary>
    Public Sub StartNewRecord(ByVal a_Blocknumber As Integer)
        'Testen ob Blocknummer schon im Diagramm vorhanden ist und ggf eine neue Serie anlegen
        Dim l_SeriesList As C1.Win.C1Chart.ChartDataSeriesCollection = _
        m_Series.Group.ChartData.SeriesList
        Dim l_Index As Integer = 0
        Dim l_CanContinue As Boolean = True
        If l_SeriesList IsNot Nothing Then
            For Each l_Series As C1.Win.C1Chart.ChartDataSeries In l_SeriesList
                ' A series that already holds this X means the item is already drawn, so the
                ' current run is closed instead of seeding a new start point.
                If l_Series.X.Contains(m_Index) Then
                    l_CanContinue = False
                    Exit For
                End If
            Next
            If l_CanContinue Then
                ' Only an empty list gets a fresh series; otherwise the start point goes into the
                ' current m_Series.
                If l_SeriesList.Count = 0 Then
                    m_Series = l_SeriesList.AddNewSeries()
                End If
                m_Series.X.Add(m_Index)
                ' Y sits at minus the alignment offset: -0.5 for middle alignment, 0 for left.
                m_Series.Y.Add(0 - m_BlockAlignOffset)
                m_SeriesBlocknumber = 1
                m_Series.Display = C1.Win.C1Chart.SeriesDisplayEnum.Hide
            Else
                AddValue(False, a_Blocknumber, True)
            End If
            ' Reset so the next AddValue, whatever its state, opens a new series.
            m_PreviousState = MConst.eFlagState.efs_NewRecord
        End If
    End Sub

    Public Sub AddValue(ByVal a_State As Boolean, ByVal a_Blocknumber As Integer, Optional ByVal a_AddInvisible As Boolean = False)
        Dim l_CurrentState As MConst.eFlagState
        Dim l_Series As C1.Win.C1Chart.ChartGroup = m_Series.Group
        Dim l_SeriesList As C1.Win.C1Chart.ChartDataSeriesCollection = l_Series.ChartData.SeriesList
        ' Makes the whole chart group visible on every call.
        l_Series.Visible = True
        ' An invisible add forces efs_NewRecord, so the next visible value always starts a new
        ' series.
        If a_AddInvisible Then
            l_CurrentState = MConst.eFlagState.efs_NewRecord
        Else
            If a_State Then
                l_CurrentState = MConst.eFlagState.efs_Active
            Else
                l_CurrentState = MConst.eFlagState.efs_Inactive
            End If
        End If

        If a_AddInvisible = False Then
            'Falls Status gewechselt hat: Neue serie anhaengen
            If m_PreviousState <> l_CurrentState Then
                ' A state change, including the first value after a new record, opens a new series
                ' with a single point at X = m_Index.
                m_Series = l_SeriesList.AddNewSeries()

                If a_State Then
                    m_Series.LineStyle.Color = MConst.FLAG_TYPE_COLORS(m_FlagType)
                Else
                    ' Inactive runs use the colour at index 0 instead of the flag type's colour.
                    m_Series.LineStyle.Color = MConst.FLAG_TYPE_COLORS(0)
                End If
                m_Series.X.Add(m_Index)
                ' Y starts at 1, and each further value in the same state adds 1 to it below, so
                ' three Active values in a row end at Y = 3 in one series.
                m_Series.Y.Add(1)
                m_SeriesBlocknumber = 2
                'Ansonsten Neuen Punkt anhängen
            ElseIf m_PreviousState <> MConst.eFlagState.efs_NewRecord Then
                'Zählen wie oft neuer Status angehängt wird
                m_Series.Y(m_Series.Y.Length - 1) = CDbl(m_Series.Y(m_Series.Y.Length - 1)) + 1
                m_SeriesBlocknumber += 1
            End If
        End If

        'Neue Serie Anfangspunkt wird unsichtbar angelegt um Rechtecke zu schließen
        If a_AddInvisible AndAlso m_PreviousState <> MConst.eFlagState.efs_NewRecord Then
            ' Closing a run seeds a hidden series at Y = 1 so the previous rectangle is closed.
            ' This is skipped right after a new record, when there is no run to close.
            m_Series = l_SeriesList.AddNewSeries()
            m_Series.X.Add(m_Index)
            m_Series.Y.Add(1)
            m_SeriesBlocknumber = 2
            m_Series.Display = C1.Win.C1Chart.SeriesDisplayEnum.Hide
        End If

        ' Stored last, so every branch above compares against the state from before this call.
        m_PreviousState = l_CurrentState
    End Sub 'AddValue


    ''' <summary>
    ''' Only the two enum values change the offset; any other value keeps the current one, which
    ''' starts at 0.5.
    ''' </summary>
    Public Sub setBlockAlign(ByVal a_AlignMode As MConst.eBlockAlign)
        Select Case a_AlignMode
            Case MConst.eBlockAlign.eba_AlignNumbersMiddle
                m_BlockAlignOffset = 0.5
            Case MConst.eBlockAlign.eba_AlignNumbersLeft
                m_BlockAlignOffset = 0
        End Select
    End Sub

    Public Sub clear(ByVal a_Series As C1.Win.C1Chart.ChartDataSeries)
        ' Restores the start state without touching the chart; the given series becomes the one
        ' the next record builds on.
        m_PreviousState = MConst.eFlagState.efs_NewRecord
        m_Series = a_Series
        m_SeriesBlocknumber = 0
        m_ErrorCount = 0
    End Sub
#End Region
End Class
