Partial Class CMethodCurrentOutputSetup
    Inherits JALDETO.GUI.CJaldetoAuxGUIMethod

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    Friend WithEvents ctlInfoPage As CSetupInfo
    Friend WithEvents SepPanel As System.Windows.Forms.Panel
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.ctlInfoPage = New PrFunc_ha45d001.CSetupInfo
        Me.SepPanel = New System.Windows.Forms.Panel
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.SuspendLayout()
        '
        'CJaldetoProgressBar1
        '
        Me.CJaldetoProgressBar1.Location = New System.Drawing.Point(0, 312)
        Me.CJaldetoProgressBar1.Name = "CJaldetoProgressBar1"
        Me.CJaldetoProgressBar1.Size = New System.Drawing.Size(656, 50)
        Me.CJaldetoProgressBar1.Steps = 5
        '
        'ctlInfoPage
        '
        Me.ctlInfoPage.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ctlInfoPage.Location = New System.Drawing.Point(0, 32)
        Me.ctlInfoPage.Name = "ctlInfoPage"
        Me.ctlInfoPage.Size = New System.Drawing.Size(520, 280)
        Me.ctlInfoPage.TabIndex = 21
        Me.ctlInfoPage.TextOnly = False
        '
        'SepPanel
        '
        Me.SepPanel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.SepPanel.BackColor = System.Drawing.Color.SkyBlue
        Me.SepPanel.Location = New System.Drawing.Point(464, 32)
        Me.SepPanel.Name = "SepPanel"
        Me.SepPanel.Size = New System.Drawing.Size(5, 280)
        Me.SepPanel.TabIndex = 20
        '
        'PictureBox1
        '
        Me.PictureBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.PictureBox1.Location = New System.Drawing.Point(495, 32)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(160, 280)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.PictureBox1.TabIndex = 19
        Me.PictureBox1.TabStop = False
        '
        'CMethodCurrentOutputSetup
        '
        Me.Caption = "Ctrl_CurrentOutputSetup"
        Me.Controls.Add(Me.SepPanel)
        Me.Controls.Add(Me.ctlInfoPage)
        Me.Controls.Add(Me.PictureBox1)
        Me.Name = "CMethodCurrentOutputSetup"
        Me.ShowErrorDlg = False
        Me.Size = New System.Drawing.Size(656, 384)
        Me.Steps = 5
        Me.TranslatorKey = "Ctrl_CurrentOutputSetup"
        Me.Controls.SetChildIndex(Me.CJaldetoProgressBar1, 0)
        Me.Controls.SetChildIndex(Me.PictureBox1, 0)
        Me.Controls.SetChildIndex(Me.ctlInfoPage, 0)
        Me.Controls.SetChildIndex(Me.SepPanel, 0)
        Me.ResumeLayout(False)

    End Sub

End Class
