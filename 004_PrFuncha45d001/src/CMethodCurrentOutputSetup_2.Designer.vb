Partial Class CMethodCurrentOutputSetup_2

	Private components As System.ComponentModel.IContainer

	Friend WithEvents ctlInfoPage As PrFunc_ha45d001.CSetupInfo
	Friend WithEvents SepPanel As System.Windows.Forms.Panel
	Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents UploadProgressBar As PrFunc_ha45d001.CProgressBar

    '''<summary>
    '''Clean up any resources being used.
    '''</summary>
    '''<param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.ctlInfoPage = New PrFunc_ha45d001.CSetupInfo
        Me.SepPanel = New System.Windows.Forms.Panel
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.UploadProgressBar = New PrFunc_ha45d001.CProgressBar
        Me.SuspendLayout()
        '
        'CJaldetoProgressBar1
        '
        Me.CJaldetoProgressBar1.Location = New System.Drawing.Point(0, 312)
        Me.CJaldetoProgressBar1.Name = "CJaldetoProgressBar1"
        Me.CJaldetoProgressBar1.Size = New System.Drawing.Size(672, 50)
        Me.CJaldetoProgressBar1.Steps = 5
        '
        'ctlInfoPage
        '
        Me.ctlInfoPage.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Top _
                    Or System.Windows.Forms.AnchorStyles.Bottom), System.Windows.Forms.AnchorStyles)
        Me.ctlInfoPage.Location = New System.Drawing.Point(0, 32)
        Me.ctlInfoPage.Name = "ctlInfoPage"
        Me.ctlInfoPage.Size = New System.Drawing.Size(520, 280)
        Me.ctlInfoPage.TabIndex = 21
        Me.ctlInfoPage.TextOnly = False
        '
        'SepPanel
        '
        Me.SepPanel.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Top _
                    Or System.Windows.Forms.AnchorStyles.Bottom), System.Windows.Forms.AnchorStyles)
        Me.SepPanel.BackColor = System.Drawing.Color.SkyBlue
        Me.SepPanel.Location = New System.Drawing.Point(464, 32)
        Me.SepPanel.Name = "SepPanel"
        Me.SepPanel.Size = New System.Drawing.Size(5, 280)
        Me.SepPanel.TabIndex = 20
        '
        'PictureBox1
        '
        Me.PictureBox1.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Top _
                    Or System.Windows.Forms.AnchorStyles.Bottom), System.Windows.Forms.AnchorStyles)
        Me.PictureBox1.Location = New System.Drawing.Point(495, 32)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(160, 280)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.PictureBox1.TabIndex = 19
        Me.PictureBox1.TabStop = False
        '
        'UploadProgressBar
        '
        Me.UploadProgressBar.BackColor = System.Drawing.SystemColors.ControlLight
        Me.UploadProgressBar.BorderStyle2 = System.Windows.Forms.BorderStyle.Fixed3D
        Me.UploadProgressBar.EndValue = 100.0R
        Me.UploadProgressBar.Location = New System.Drawing.Point(80, 64)
        Me.UploadProgressBar.Name = "UploadProgressBar"
        Me.UploadProgressBar.PB_BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.UploadProgressBar.PB_ForeColor = System.Drawing.Color.Magenta
        Me.UploadProgressBar.PercentAutoCalc = True
        Me.UploadProgressBar.PercentText = "0%"
        Me.UploadProgressBar.ShowPercents = True
        Me.UploadProgressBar.Size = New System.Drawing.Size(192, 16)
        Me.UploadProgressBar.StartValue = 0.0R
        Me.UploadProgressBar.TabIndex = 22
        Me.UploadProgressBar.Value = 0.0R
        '
        'CMethodCurrentOutputSetup_2
        '
        Me.Caption = "Ctrl_CurrentOutputSetup"
        Me.Controls.Add(Me.UploadProgressBar)
        Me.Controls.Add(Me.SepPanel)
        Me.Controls.Add(Me.ctlInfoPage)
        Me.Controls.Add(Me.PictureBox1)
        Me.Name = "CMethodCurrentOutputSetup_2"
        Me.ShowErrorDlg = False
        Me.Size = New System.Drawing.Size(672, 384)
        Me.Steps = 6
        Me.TranslatorKey = "Ctrl_CurrentOutputSetup"
        Me.Controls.SetChildIndex(Me.CJaldetoProgressBar1, 0)
        Me.Controls.SetChildIndex(Me.PictureBox1, 0)
        Me.Controls.SetChildIndex(Me.ctlInfoPage, 0)
        Me.Controls.SetChildIndex(Me.SepPanel, 0)
        Me.Controls.SetChildIndex(Me.UploadProgressBar, 0)
        Me.ResumeLayout(False)

    End Sub

End Class
