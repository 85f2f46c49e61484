''' <summary>
''' Exports the DTM's configuration, conversion table and empty spectrum into a records file
''' (CRecordsFile.ExportData) and imports them back from such a file. The arguments follow the
''' records file layout: 0-3 file header, 4-45 configuration (CRecordsDataBlock.eCfgData), 46-108
''' conversion (points, level unit, volume unit, 30 levels, 30 volumes), 137 empty spectrum, 138 and 139
''' the units the lengths and the levels are in. The import takes the file's values as they are (the length
''' unit goes in first, so that only the lengths the file does not hold are converted; 139 gets the file's
''' level unit, so the levels are not converted again) and leaves read-only arguments (the DTM's
''' constants) as they are.
''' </summary>
<CLSCompliant(False)> _
Public Class CExportImport_3
    Inherits JALDETO.GUI.CJaldetoAuxPrivateGUI

#Region "Members"
    Private Const CFG_PRMS_OFFSET As Integer = 4
    Private Const CONVERSION_PRMS_OFFSET As Integer = 46
    Private Const MAXI_POINTS As Integer = 30
    Private Const ES_STRING As Integer = 137
    Private Const UNITS_OLD As Integer = 138

    Friend WithEvents btn_Export As New Button()
    Friend WithEvents btn_Import As New Button()
    Friend WithEvents SaveFileDlg As New SaveFileDialog()
    Friend WithEvents OpenFileDlg As New OpenFileDialog()
    Private lbl_Caption As New Label()
#End Region

    Public Sub New(ByVal a_args() As IKS.DTM.PrivateFunctions.IFunctionArgument, ByVal a_env As IKS.DTM.PrivateFunctions.IAppEnvironment)
        MyBase.New(a_args, a_env)
        lbl_Caption.SetBounds(16, 16, 300, 24)
        lbl_Caption.Font = New Font(Font, FontStyle.Bold)
        btn_Export.Name = "btn_Export"
        btn_Export.SetBounds(16, 56, 140, 28)
        btn_Import.Name = "btn_Import"
        btn_Import.SetBounds(172, 56, 140, 28)
        SaveFileDlg.Filter = "Record Files (*.dat)|*.dat"
        OpenFileDlg.Filter = SaveFileDlg.Filter
        Controls.AddRange(New Control() {lbl_Caption, btn_Export, btn_Import})
        BackColor = JALDETO.GUI.CStyleGuideColors.COLOR_BACK_APP_AREA
        Translator.AddDictionaryFile("PrFunc_ha45d001")
        SetLanguage(AppEnvironment.Language)
    End Sub

    Public Overrides Sub SetLanguage(ByVal a_lng As String)
        MyBase.SetLanguage(a_lng)
        lbl_Caption.Text = Translator.GetEntry("Ctrl_ExportImport")
        btn_Export.Text = Translator.GetEntry("btn_Export")
        btn_Import.Text = Translator.GetEntry("btn_Import")
    End Sub

#Region "User actions"
    Private Sub btn_Export_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btn_Export.Click
        If Not DialogAllowed() OrElse SaveFileDlg.ShowDialog() <> DialogResult.OK Then Return
        Using file As New CRecordsFile()
            file.ExportData(SaveFileDlg.FileName, New String() {"RADAR  DATA 1.00", "", "RADAR DEVICE"}, "", FunctionArguments)
        End Using
        Inform("msg_ExportDone", MessageBoxIcon.Information)
    End Sub

    ''' <summary>Takes the first configuration, conversion and empty spectrum of the file into the arguments.</summary>
    Private Sub btn_Import_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btn_Import.Click
        If Not DialogAllowed() OrElse OpenFileDlg.ShowDialog() <> DialogResult.OK Then Return
        Using file As New CRecordsFile()
            Dim configs() As CDeviceTrendStructures.SConfiguration = Nothing
            If Not file.OpenRecords(OpenFileDlg.FileName, AppEnvironment) OrElse Not file.Configuration(configs) Then
                Inform("msg_ImportFailed", MessageBoxIcon.Exclamation)
                Return
            End If
            ' the file's length unit first: the DTM converts its lengths into it once, then the file's lengths replace theirs
            FunctionArguments(CFG_PRMS_OFFSET + CRecordsDataBlock.eCfgData.LengthUnit).Value = configs(0).LengthUnit.ToString()
            RaiseUpdateDataEvent()
            For Each name As String In [Enum].GetNames(GetType(CRecordsDataBlock.eCfgData))
                Dim value As Object = GetType(CDeviceTrendStructures.SConfiguration).GetField(name).GetValue(configs(0))
                Dim arg As IKS.DTM.PrivateFunctions.IFunctionArgument = FunctionArguments(CFG_PRMS_OFFSET + CInt([Enum].Parse(GetType(CRecordsDataBlock.eCfgData), name)))
                If (arg.TreeItemFlags And CType(IKS.DTM.PrivateFunctions.FTreeItemFlags.ReadOnly, IKS.DTM.PrivateFunctions.TTreeItemFlags)) = 0 Then arg.Value = Convert.ToString(value, Globalization.CultureInfo.InvariantCulture).Trim()
            Next
            Dim conv As CDeviceTrendStructures.SConversion = file.Conversion()
            FunctionArguments(CONVERSION_PRMS_OFFSET).Value = conv.PointsNum.ToString()
            FunctionArguments(CONVERSION_PRMS_OFFSET + 1).Value = conv.LengthUnit.ToString()
            FunctionArguments(UNITS_OLD + 1).Value = conv.LengthUnit.ToString()
            FunctionArguments(CONVERSION_PRMS_OFFSET + 2).Value = conv.VolumeUnit.ToString()
            For i As Integer = 0 To conv.PointsNum - 1
                FunctionArguments(CONVERSION_PRMS_OFFSET + 3 + i).Value = conv.Level(i).ToString(Globalization.CultureInfo.InvariantCulture)
                FunctionArguments(CONVERSION_PRMS_OFFSET + 3 + MAXI_POINTS + i).Value = conv.Volume(i).ToString(Globalization.CultureInfo.InvariantCulture)
            Next
            ' The block keeps the spectrum from its 5th byte on; the total size goes in front again,
            ' with the source and type of the DTM's spectrum (without one 0 and 0: absolute, 2 bytes per point).
            Dim block() As Byte = Nothing
            If file.EmptySpectrum(block) Then
                Dim dataLength As Integer = block.Length - 16
                Dim sourceType As String = If(FunctionArguments(ES_STRING).Value.Length >= 8, FunctionArguments(ES_STRING).Value.Substring(4, 4), "0000")
                Dim es As New Text.StringBuilder(BitConverter.ToString(BitConverter.GetBytes(CUShort(dataLength + 4))).Replace("-", "") & sourceType)
                es.Append(BitConverter.ToString(block, 16, dataLength).Replace("-", ""))
                FunctionArguments(ES_STRING).Value = es.ToString()
            End If
        End Using
        RaiseUpdateDataEvent()
        Inform("msg_ImportDone", MessageBoxIcon.Information)
    End Sub
#End Region

    Private Function DialogAllowed() As Boolean
        If Not AppEnvironment.PrivateDialogEnabled Then Inform("msg_PrivateDialogDisabled", MessageBoxIcon.Exclamation)
        Return AppEnvironment.PrivateDialogEnabled
    End Function

    Private Sub Inform(ByVal a_Key As String, ByVal a_Icon As MessageBoxIcon)
        AppEnvironment.ShowMessage(Translator.GetEntry(a_Key), Translator.GetEntry("Ctrl_ExportImport"), MessageBoxButtons.OK, a_Icon, MessageBoxDefaultButton.Button1)
    End Sub

End Class
