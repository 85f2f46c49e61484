' Keeps a table of unit descriptions keyed by numeric unit code, each holding display text, a unit
' class, and a factor and offset. Entries are added one at a time through AddUnitValue into a VB
' Collection keyed by the code as text. CreateUnitTable fills five pressure units this way.
Option Strict On

Public Class CHARTUnitResolver

    ''' <summary>
    ''' One table entry; as a structure it is copied into the collection when added.
    ''' </summary>
    Private Structure SUnitInformation
        Public UnitText As String
        Public UnitCode As Integer
        Public UnitClass As eUnitClass
        Public Factor As Double
        Public Offset As Double
    End Structure

    Private Enum eUnitClass
        euc_Length
        euc_Mass
        euc_Time
        euc_Current
        euc_Temperature
        euc_Ratio
        euc_Angle
        euc_Frequency
        euc_Voltage
        euc_ElectricResistance
        euc_ElectricConductance
        euc_Power
        euc_Energy
        euc_Velocity
        euc_Volume
        euc_VolumetricFlow
        euc_MassFlow
        euc_MassDevidedByVolume
        euc_Pressure
        eucViscosity
        euc_Concentration
    End Enum

    ''' <summary>
    ''' Created empty in the constructor and filled only through AddUnitValue.
    ''' </summary>
    Private m_UnitTable As Collection


    Public Sub New()
        m_UnitTable = New Collection()
    End Sub


    Private Sub CreateUnitTable()
        'Pressure  units
        AddUnitValue(1, "inH2O (68°F)", eUnitClass.euc_Pressure, 248.6417456, 0.0)
        AddUnitValue(2, "inHg (0°C)", eUnitClass.euc_Pressure, 3386.3788, 0.0)
        AddUnitValue(3, "ftH2O (68°F)", eUnitClass.euc_Pressure, 2983.700947, 0.0)
        AddUnitValue(4, "mmH2O (68°F)", eUnitClass.euc_Pressure, 9.789045102, 0.0)
        AddUnitValue(5, "mmHg (0°C)", eUnitClass.euc_Pressure, 133.322, 0.0)
    End Sub


    ''' <summary>
    ''' Factor and offset are stored exactly as given; no conversion happens here.
    ''' </summary>
    Private Sub AddUnitValue(ByVal a_UnitCode As Integer, _
                             ByVal a_UnitText As String, _
                             ByVal a_UnitClass As eUnitClass, _
                             ByVal a_Factor As Double, _
                             ByVal a_Offset As Double)
        Dim l_UnitInformation As SUnitInformation
        l_UnitInformation.UnitCode = a_UnitCode
        l_UnitInformation.UnitText = a_UnitText
        l_UnitInformation.UnitClass = a_UnitClass
        l_UnitInformation.Factor = a_Factor
        l_UnitInformation.Offset = a_Offset

        ' The key is the code's text, so 5 becomes "5"; adding a code that is already present
        ' makes Collection.Add throw an ArgumentException.
        m_UnitTable.Add(l_UnitInformation, a_UnitCode.ToString, Nothing, Nothing)
    End Sub

End Class
