Option Strict On
Option Explicit On

''' <summary>
''' Implemented by the host of trend controls. Controls get it through SetTrendContainer and must
''' call OnControlClosed when closed. Index arguments count back from the current data, where 0
''' is the current data.
''' </summary>
<CLSCompliant(False)> _
Public Interface IDeviceTrendContainer
   ''' <param name="a_Index">index that should be taken from the current data (0 = current data)</param>
   ''' <returns>numerical data from DTM</returns>
   ''' <remarks>
   ''' will only be called when previewgroup in the configuration is initialized
   ''' </remarks>
   Function GetNumericalData(ByVal a_Index As Integer) As CDeviceTrendStructures.SNumericalData

   ''' <param name="a_Index">index that should be taken from the current data (0 = current data)</param>
   ''' <returns>analog signal data from DTM</returns>
   ''' <remarks>
   ''' will only be called when previewgroup in the configuration is initialized
   ''' </remarks>
   Function GetAnalogSignal(ByVal a_Index As Integer) As CDeviceTrendStructures.SAnalogSignal

   ''' <returns>converter version for trendview file</returns>
   Function GetDeviceConverterVersion() As String

   ''' <param name="a_Index">index that should be taken from the current data (0 = current data)</param>
   ''' <returns>timestamp of data index</returns>
   Function GetTimeStamp(ByVal a_Index As Integer) As Date

   ''' <summary>
   ''' This function has to be called from the concrete control as soon as the control is closed
   ''' </summary>
   ''' <param name="a_Name">name of this view</param>
   ''' <remarks>
   ''' If the control is removed from project, global variables have to be reset to null and dispose has to be called !!
   ''' 
   ''' For Example: <![CDATA[
   ''' If Dispose is called, the VariableNames collection is empty
   ''' RemoveControl(_VariableNames.Item(0))
   ''' 
   ''' If Dispose is not called, the VariableNames collection containes entries
   ''' RemoveControl(_VariableNames.Item(0))
   ''' Dispose()
   ''' _VariableNames = Nothing
   ''']]></remarks>
   Sub OnControlClosed(ByVal a_Name As String)

   Function GetApplicationPath() As String

   ''' <returns>configurations of the records (Nothing when there is none)</returns>
   ReadOnly Property Configuration() As CDeviceTrendStructures.SConfiguration()
   ''' <returns>the current block number (1-based, 0 = none)</returns>
   ReadOnly Property Count() As Integer
   ReadOnly Property EmptySpectrum() As CDeviceTrendStructures.SEmptySpectrum
   ReadOnly Property Conversion() As CDeviceTrendStructures.SConversion
   Property XAxisSettings() As CDeviceTrendStructures.SXAxisConfigData

End Interface
