Option Strict On
Option Explicit On

#Region "Interfaces"

''' <summary>
''' Not CLS-compliant, so CLS-only languages may be unable to implement it.
''' </summary>
<CLSCompliant(False)> _
Public Interface IDeviceTrendControl

#Region "Properties"
   ''' <value>name of the control (must be unique for all acyclic coms)</value>
   ''' <remarks/>
   ReadOnly Property ControlName() As String
   ''' <value>caption displayed on the tabpage</value>
   ''' <remarks/>
   ReadOnly Property Caption() As String
   ''' <value>string displayed in menu entry view</value>
   ''' <remarks/>
   ReadOnly Property MenuEntry() As String
   ''' <value>control for creating custom configuration</value>
   ''' <remarks/>
   ReadOnly Property ConfigControl() As System.Windows.Forms.UserControl
#End Region


#Region "Methods"
   Sub SetTrendContainer(ByVal a_Container As IDeviceTrendContainer)
   Sub UpdateControl()
   ''' <summary>
   ''' Implementers report closing through IDeviceTrendContainer.OnControlClosed.
   ''' </summary>
   Sub Close()
   Sub SetLanguage(ByVal a_Translator As JALDETO.GUI.CJaldetoPrivateGUITranslator)
   Sub UpdateControlSettings()

#End Region

#Region "Events"
   Event ScaleChanged(ByVal a_ScaleInfo As CDeviceTrendStructures.SXAxisConfigData)
#End Region

End Interface
#End Region
