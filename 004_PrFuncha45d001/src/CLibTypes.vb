''' <summary>
''' Small types the panels of this part share.
''' </summary>
Public Class CLibTypes

    ''' <summary>
    ''' What a setup wizard started in setup mode reports in argument 0: a plain value change, or
    ''' the end of the wizard by Finish (stored) or Cancel (start values restored).
    ''' </summary>
    Public Enum eMethodUpdateInfo
        StandardUpdate = 0
        TerminateFinish = 1
        TerminateCancel = 2
    End Enum

End Class

''' <summary>
''' The output functions of the current-output setup whose range pair it shows, by the values of
''' the output function list (XMLData\DTMDataModel.xml, table OutputFunction).
''' </summary>
Public Enum eCurrentOutputRangeSelection
    x4to20mA = 1
    x0to20mA = 2
    x20to4mA = 3
    x20to0mA = 4
    xFlow = 5
End Enum

''' <summary>HART length unit codes.</summary>
Public Enum eLengthUnits
    UnitFeet = 44
    UnitMeters = 45
    UnitInches = 47
    UnitCenti = 48
    UnitMillimeters = 49
End Enum

Public Class ES_Command

    ''' <summary>Type byte of an empty spectrum header: 2 bytes per point unsigned, or 4 signed.</summary>
    Public Enum eSpecType
        Absolute = 0
        Compensated = 1
    End Enum

End Class
