Partial Class CUpDownEmptySpectrum
    Inherits JALDETO.GUI.CJaldetoAuxPrivateGUIComm

    'UserControl esp. Form überschreibt den Löschvorgang zum Bereinigen der Komponentenliste.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    Friend WithEvents btnDownload As JALDETO.GUI.Controls.CJaldetoButton
    Friend WithEvents btnUpload As JALDETO.GUI.Controls.CJaldetoButton
    Friend WithEvents lblHeader As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents btnCancel As JALDETO.GUI.Controls.CJaldetoButton
    Friend WithEvents ctlSpectrumDisplay As CSpectrumDisplay
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.btnDownload = New JALDETO.GUI.Controls.CJaldetoButton()
        Me.btnUpload = New JALDETO.GUI.Controls.CJaldetoButton()
        Me.lblHeader = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.btnCancel = New JALDETO.GUI.Controls.CJaldetoButton()
        Me.ctlSpectrumDisplay = New PrFunc_ha45d001.CSpectrumDisplay()
        Me.SuspendLayout()
        '
        'btnDownload
        '
        Me.btnDownload.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnDownload.BackColor = System.Drawing.Color.FromArgb(CType(CType(227, Byte), Integer), CType(CType(227, Byte), Integer), CType(CType(227, Byte), Integer))
        Me.btnDownload.ForeColor = System.Drawing.SystemColors.WindowText
        Me.btnDownload.Location = New System.Drawing.Point(184, 296)
        Me.btnDownload.Name = "btnDownload"
        Me.btnDownload.ParentBackColorWhite = False
        Me.btnDownload.Size = New System.Drawing.Size(160, 21)
        Me.btnDownload.TabIndex = 1
        Me.btnDownload.Text = "Download Spectrum"
        Me.btnDownload.TranslatorKey = ""
        Me.btnDownload.UseVisualStyleBackColor = False
        '
        'btnUpload
        '
        Me.btnUpload.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnUpload.BackColor = System.Drawing.Color.FromArgb(CType(CType(227, Byte), Integer), CType(CType(227, Byte), Integer), CType(CType(227, Byte), Integer))
        Me.btnUpload.ForeColor = System.Drawing.SystemColors.WindowText
        Me.btnUpload.Location = New System.Drawing.Point(8, 296)
        Me.btnUpload.Name = "btnUpload"
        Me.btnUpload.ParentBackColorWhite = False
        Me.btnUpload.Size = New System.Drawing.Size(160, 21)
        Me.btnUpload.TabIndex = 2
        Me.btnUpload.Text = "Upload Spectrum"
        Me.btnUpload.TranslatorKey = ""
        Me.btnUpload.UseVisualStyleBackColor = False
        '
        'lblHeader
        '
        Me.lblHeader.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblHeader.BackColor = System.Drawing.Color.FromArgb(CType(CType(203, Byte), Integer), CType(CType(225, Byte), Integer), CType(CType(241, Byte), Integer))
        Me.lblHeader.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblHeader.Location = New System.Drawing.Point(0, 0)
        Me.lblHeader.Name = "lblHeader"
        Me.lblHeader.Size = New System.Drawing.Size(728, 32)
        Me.lblHeader.TabIndex = 13
        Me.lblHeader.Text = "lblHeader"
        Me.lblHeader.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label2
        '
        Me.Label2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label2.BackColor = System.Drawing.Color.FromArgb(CType(CType(203, Byte), Integer), CType(CType(225, Byte), Integer), CType(CType(241, Byte), Integer))
        Me.Label2.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(0, 272)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(728, 72)
        Me.Label2.TabIndex = 15
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.BackColor = System.Drawing.Color.FromArgb(CType(CType(227, Byte), Integer), CType(CType(227, Byte), Integer), CType(CType(227, Byte), Integer))
        Me.btnCancel.ForeColor = System.Drawing.SystemColors.WindowText
        Me.btnCancel.Location = New System.Drawing.Point(360, 296)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.ParentBackColorWhite = False
        Me.btnCancel.Size = New System.Drawing.Size(112, 21)
        Me.btnCancel.TabIndex = 18
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.TranslatorKey = ""
        Me.btnCancel.UseVisualStyleBackColor = False
        '
        'ctlSpectrumDisplay
        '
        Me.ctlSpectrumDisplay.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ctlSpectrumDisplay.Location = New System.Drawing.Point(24, 96)
        Me.ctlSpectrumDisplay.Name = "ctlSpectrumDisplay"
        Me.ctlSpectrumDisplay.Size = New System.Drawing.Size(544, 168)
        Me.ctlSpectrumDisplay.TabIndex = 19
        '
        'CUpDownEmptySpectrum
        '
        Me.BackColor = System.Drawing.Color.White
        Me.Controls.Add(Me.ctlSpectrumDisplay)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.lblHeader)
        Me.Controls.Add(Me.btnDownload)
        Me.Controls.Add(Me.btnUpload)
        Me.Controls.Add(Me.Label2)
        Me.Name = "CUpDownEmptySpectrum"
        Me.Size = New System.Drawing.Size(728, 344)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents HBT_1 As PrFunc_ha45d001.CHartBlockTransfer

End Class
