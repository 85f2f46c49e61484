Option Strict On
Option Explicit On

''' <summary>
'''	optional interface for error trends so that they can be added to the common error trend control
''' </summary>
''' <remarks/>
Public Interface IErrorTrend

    ''' <summary>
    ''' Nested in the interface, so callers name it IErrorTrend.st_ErrorTrend. Values is Nothing
    ''' in a default instance.
    ''' </summary>
    Structure st_ErrorTrend
        Dim Type As MConst.eFlagType
        Dim Name As String
        Dim Values() As Boolean
    End Structure

    ''' <summary>
    ''' Both arrays are Nothing in a default instance.
    ''' </summary>
    Structure st_ErrorTrendCollection
        Dim TimeStamps() As Date
        Dim ErrorTrends() As st_ErrorTrend
    End Structure

    ''' <summary>
    ''' change notification when x axis scale changed
    ''' </summary>
    ''' <remarks/>
    Event ScaleChanged(ByVal a_Scale As Double, ByVal a_Value As Double)

    ''' <summary>
    ''' Get or set x scale value
    ''' </summary>
    ''' <remarks/>
    Property XScale() As Double

    ''' <summary>
    ''' Get or set x value
    ''' </summary>
    ''' <remarks/>
    Property XValue() As Double

    ''' <summary>
    ''' Draw ErrorTrends in Axes control
    ''' </summary>
    Sub DrawErrorTrends(ByVal a_ErrorTrendCollection As st_ErrorTrendCollection)

    ''' <summary>
    ''' clears error trend
    ''' </summary>
    Sub clear()

    ''' <summary>
    ''' adds state array at at time stamp
    ''' </summary>
    Sub add(ByVal a_TimeStamp As Date, ByVal a_States() As Boolean)

    ''' <summary>
    ''' completes current trend information and creates next record
    ''' </summary>
    Sub startNewRecord()

    ''' <summary>
    ''' sets the trend names and trend types of trends
    ''' </summary>
    Sub setTrends(ByVal a_Names() As String, ByVal a_FlagTypes() As MConst.eFlagType)

    ''' <summary>
    ''' defines, whether the error trend is for a single error (ErrorFlag, WarningFlag) or a group (ErrorGroup or WarningGroup)
    ''' </summary>
    Sub setMode(ByVal a_Mode As MConst.eAxisMode)

End Interface
