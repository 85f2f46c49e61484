Public Module MConst

#Region " Enumerations "
    ''' <summary>
    ''' Values 1 to 4 are also indices into FLAG_TYPE_COLORS: error red, maintenance blue, out of
    ''' range yellow, status info dark grey.
    ''' </summary>
    Public Enum eFlagType As Integer
        eft_Error = 1
        eft_Warning_Maintenance
        eft_Warning_OOR
        eft_Status_Info
    End Enum


    'Aktueller (letzter) auftretender Status
    Public Enum eFlagState As Integer
        ''' <summary>
        ''' This enum starts at 0, unlike the other enums here.
        ''' </summary>
        efs_Active        'Flag ist aktiv
        efs_Inactive       'Flag ist inactiv
        efs_NewRecord
    End Enum

    'Modus der "Data Recording tool" Anzeige (Start Recording, Stop Recording, Start Playback, Stop playback)
    Public Enum eRecordingMode As Integer
        erm_StartRecording = 1
        erm_StopRecording
        erm_StartPlayback
        erm_StopPlayback
        erm_GoToFirst
        erm_GoToLast
        erm_GoToNext
        erm_GoToPrevious
    End Enum

    'Aktuelle Achsenbeschriftung des X-Achsen (Blocknumber oder Timestamp)
    Public Enum eAxisMode As Integer
        eam_Time = 1
        eam_Blocknumber
    End Enum

    'Ausrichtung der blocknummern zu den zentralen Achsen
    Public Enum eBlockAlign As Integer
        eba_AlignNumbersMiddle = 1
        eba_AlignNumbersLeft
    End Enum
#End Region

#Region " Konstanden "
    ''' <summary>
    ''' Slot 0 (light grey) is the inactive colour and belongs to no flag type. Keep at least five
    ''' entries so every eFlagType value stays in range.
    ''' </summary>
    Friend FLAG_TYPE_COLORS() As System.Drawing.Color = New System.Drawing.Color() _
    {Drawing.Color.LightGray, Drawing.Color.Red, Drawing.Color.Blue, Drawing.Color.Yellow, Drawing.Color.DarkGray}
#End Region
End Module
