''' <summary>
''' Groups the value types that carry device trend data: configuration, conversion table, numerical
''' samples, spectra, signals and X-axis settings. CConversionTrend reads the last SConfiguration
''' entry for its unit codes. It reads the SConversion table for its Y maximum, and valVolume and
''' valUllage of SNumericalData for each plotted point. The structures hold no logic, and their
''' arrays are declared without bounds, so each stays Nothing until whoever fills it allocates it.
''' </summary>
Public Class CDeviceTrendStructures

    ''' <summary>
    ''' Has no unsigned fields, so unlike most structures here it needs no CLSCompliant(False)
    ''' marker.
    ''' </summary>
    Public Structure SAnalogSignal
        Dim nDftVal As Single
        Dim spcOot As Integer
        Dim sigField() As Byte   'Details about the signals can be observed in "CDeviceFunctionCallDefines".
        Dim sigOscilloscope() As Byte
        Dim sigSnapshot() As Byte
    End Structure

    ''' <summary>
    ''' Marked CLSCompliant(False) because of its UShort fields, since unsigned types are not part
    ''' of the Common Language Specification.
    ''' </summary>
    <CLSCompliant(False)> Public Structure SConfiguration
        Dim Tag As String
        Dim LengthUnit As Byte
        ''' <summary>
        ''' CConversionTrend passes this code to GetVolumeValueInLiter to scale the last
        ''' conversion-table volume into liters before it becomes the Y maximum.
        ''' </summary>
        Dim ConversionUnit As Byte
        Dim DisplayLanguage As Byte
        Dim DisplayLengthUnit As Byte
        ''' <summary>
        ''' CConversionTrend uses this code for GetUnitText, GetNewUnitValue and GetVolumeValue,
        ''' which handle codes 0 to 16 and give an empty text or 0 otherwise.
        ''' </summary>
        Dim DisplayVolumeUnit As Byte
        Dim OutputFct As Byte
        Dim OutputRange As Byte
        Dim OutputErrorDelay As Byte
        Dim MeasuringMode As Byte
        Dim TankType As Byte
        Dim AntennaType As Byte
        Dim PipeEnable As Byte
        Dim OverfillDetectionEnable As Byte
        Dim MultipleReflectionEnable As Byte
        Dim EmptySpectrumEnable As Byte
        Dim PeakLostAlarm As Byte
        Dim TemperatureAlarm As Byte
        Dim OverfillAlarm As Byte
        Dim MiniAmplitudeRequired As UShort
        Dim MaxiAmplitudeRequired As UShort
        Dim MiniPeakRequired As UShort
        Dim TankHeight As Single
        Dim TimeConstant As Single
        Dim CurrentScale_Max As Single
        Dim CurrentScale_Min As Single
        Dim AntennaExtension As UShort
        Dim DistancePiece As UShort
        Dim BlockingDistance As Single
        Dim PipeDiameter As Single
        Dim PipeHeight As Single
        Dim TracingVelocity As Single
        Dim EpsilonRProduct As Single
        Dim CorrectionOffset As Single
        Dim CorrectionFactor As Single
        Dim OverfillDetectionThreshold As Single
        Dim MiniPlausibleWindow As Single
        Dim MiniSweepFrequency As Single
        Dim MaxiSweepFrequency As Single
        Dim MaxiTankHeight As Single
        Dim MiniStillwell As Single
        Dim MaxiStillwell As Single
    End Structure

    ''' <summary>
    ''' CConversionTrend treats PointsNum as the count of used points and reads Volume(PointsNum -
    ''' 1) only when PointsNum is above 1. Copying this structure copies the Level and Volume array
    ''' references, so both copies share the same elements.
    ''' </summary>
    Public Structure SConversion
        Dim PointsNum As Short
        Dim LengthUnit As Byte
        Dim VolumeUnit As Byte
        Dim Level() As Single
        Dim Volume() As Single
    End Structure

    Public Structure SDeviceID
        Dim FirmwareVersionConverter As String
        Dim FirmwareVersionSensor As String
        Dim FirmwareVersionHMI As String
        Dim ConvertSerNum As String
    End Structure

    ''' <summary>
    ''' TotalSize, NoOfPoints and SizeOfSpectrum are stored apart from EmptySpectrumData, and
    ''' nothing in this structure keeps them in step with that array's length.
    ''' </summary>
    <CLSCompliant(False)> Public Structure SEmptySpectrum
        Dim TotalSize As UShort
        Dim Source As Byte
        Dim TypeOfEmptySpectrum As Byte
        Dim Recording As Byte
        Dim Gain As Byte
        Dim SpectraOptions As Byte
        Dim Range As Single
        Dim DistanceZero As Single
        Dim DistanceMax As Single
        Dim NoOfPoints As UShort
        Dim SizeOfSpectrum As UShort
        Dim EmptySpectrumData() As Byte
    End Structure

    ''' <summary>
    ''' One entry per sample. CConversionTrend reads only valVolume and valUllage from it and
    ''' converts both with the display unit code. The UInteger and UShort fields are why the
    ''' structure is marked CLSCompliant(False).
    ''' </summary>
    <CLSCompliant(False)> _
    Public Structure SNumericalData
        Dim valLevel As Single
        Dim valDistance As Single
        Dim valReflection As Single
        Dim valVolume As Single
        Dim valUllage As Single
        Dim valCurrent As Single
        Dim valPercentage As Single

        Dim HardwareStatus As Byte
        Dim VoltageStatus As Byte
        Dim PeakErrorStatus As Byte
        Dim MeasureStatus As Byte
        Dim AdditionalWarningStatus As Byte
        Dim InfoStatus As Byte
        Dim TimeStamp As UInteger
        Dim MeasurementAvailableFlag As Byte
        Dim ConfigurationLockedFlag As Byte
        Dim OperationRequestStatus As Byte

        Dim valDistanceRaw As Single
        Dim valReflectionRaw As Single
        Dim usSensorStatus As UShort
        Dim usActualGain As UShort

        Dim usThresholdUp As UShort
        Dim usThresholdBottom As UShort
        Dim usThresholdTBF As UShort

        Dim usMaxiPeakAmplitude As UShort
        Dim usMaxiPeakIndex As UShort
        Dim usCorrectedPeakAmplitude As UShort
        Dim usCorrectedPeakIndex As UShort

        Dim usTbfMaxiPeakAmplitude As UShort
        Dim usTbfCorrectedPeakIndex As UShort
        Dim usTbfCorrectedPeakAmplitude As UShort
        Dim usTbfComputedPeakIndex As UShort
        Dim usTbfComputedPeakAmplitude As UShort
        Dim usTbfMaxiPeakIndex As UShort

        Dim usPeak_1_Amplitude As UShort   'First Signal Peak with the highest amplitude
        Dim usPeak_1_Index As UShort
        Dim usPeak_2_Amplitude As UShort   'Second Signal Peak with the highest amplitude
        Dim usPeak_2_Index As UShort
        Dim usPeak_3_Amplitude As UShort   'Third Signal Peak with the highest amplitude
        Dim usPeak_3_Index As UShort
        Dim usPeak_4_Amplitude As UShort   'Fourth Signal Peak with the highest amplitude
        Dim usPeak_4_Index As UShort
        Dim usPeak_5_Amplitude As UShort   'Fifth Signal Peak with the highest amplitude
        Dim usPeak_5_Index As UShort
        Dim usPeak_6_Amplitude As UShort   'Sixth Signal Peak with the highest amplitude
        Dim usPeak_6_Index As UShort

        Dim usSearchWindowStartIndex As UShort
        Dim usSearchWindowEndIndex As UShort

        Dim usPlausibleWindowStartIndex As UShort
        Dim usPlausibleWindowEndIndex As UShort

        Dim usTankBottomAreaStartIndex As UShort
        Dim usTankBottomAreaEndIndex As UShort
        Dim usTBFPlausWinStartIndex As UShort
        Dim usTBFPlausWinEndIndex As UShort

        Dim usGoodSpectraPercent As UShort
        Dim usTBFGoodSpectraPercent As UShort

        Dim fSNR As Single   'Signal To Noise Ratio
        Dim fSpectraLinesScale As Single

        Dim TimeStampLastSuccessfulMeasure As UInteger
        Dim OperationStatusSensor As UShort    '1.2 Extension of device function call 'the status is found in the CDefinitions!
    End Structure

    ''' <summary>
    ''' An index and amplitude pair, both unsigned, so the structure is not CLS-compliant.
    ''' </summary>
    <CLSCompliant(False)> _
    Public Structure SSpectrumLine
        Dim index As UShort
        Dim amp As UShort
    End Structure

    ''' <summary>
    ''' spec holds SSpectrumLine pairs. spcCounter and nLineVal are separate fields and are not tied
    ''' to the length of spec here.
    ''' </summary>
    <CLSCompliant(False)> Public Structure SSpectra
        Dim spcCounter As UShort   'Spectrum No.                                  '2.16.21.
        Dim nLineVal As UShort   'Data for 'N' Line (DISPLAY)                     '2.4.17.
        Dim spec() As SSpectrumLine   'Index and amp are comming from this structure
    End Structure

    ''' <summary>
    ''' Holds the X-axis scale, position and three display switches. Its Double and Boolean fields
    ''' keep it CLS-compliant without an attribute.
    ''' </summary>
    Public Structure SXAxisConfigData
        Dim XScale As Double
        Dim XPos As Double
        Dim ShowTimeStamps As Boolean
        Dim ShowLengthValues As Boolean
        Dim ShowShapes As Boolean
    End Structure

End Class
