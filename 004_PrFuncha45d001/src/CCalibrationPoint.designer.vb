Partial Class CCalibrationPoint
    Inherits JALDETO.GUI.CJaldetoAuxPrivateGUIComm

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents lblHeader As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer
    Friend WithEvents btnStoreValue As JALDETO.GUI.Controls.CJaldetoButton
    Friend WithEvents btnExitCal As JALDETO.GUI.Controls.CJaldetoButton
    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lblHeader = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.btnStoreValue = New JALDETO.GUI.Controls.CJaldetoButton
        Me.btnExitCal = New JALDETO.GUI.Controls.CJaldetoButton
        Me.lblHelp = New System.Windows.Forms.Label
        Me.btnSetCalMode = New JALDETO.GUI.Controls.CJaldetoButton
        Me.SuspendLayout()
        '
        'lblHeader
        '
        Me.lblHeader.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblHeader.BackColor = System.Drawing.Color.FromArgb(CType(CType(203, Byte), Integer), CType(CType(225, Byte), Integer), CType(CType(241, Byte), Integer))
        Me.lblHeader.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblHeader.Location = New System.Drawing.Point(0, 0)
        Me.lblHeader.Name = "lblHeader"
        Me.lblHeader.Size = New System.Drawing.Size(576, 32)
        Me.lblHeader.TabIndex = 28
        Me.lblHeader.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label1
        '
        Me.Label1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.Label1.BackColor = System.Drawing.Color.FromArgb(CType(CType(203, Byte), Integer), CType(CType(225, Byte), Integer), CType(CType(241, Byte), Integer))
        Me.Label1.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(0, 200)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(576, 192)
        Me.Label1.TabIndex = 29
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'btnStoreValue
        '
        Me.btnStoreValue.BackColor = System.Drawing.Color.FromArgb(CType(CType(227, Byte), Integer), CType(CType(227, Byte), Integer), CType(CType(227, Byte), Integer))
        Me.btnStoreValue.Location = New System.Drawing.Point(192, 240)
        Me.btnStoreValue.Name = "btnStoreValue"
        Me.btnStoreValue.ParentBackColorWhite = False
        Me.btnStoreValue.Size = New System.Drawing.Size(144, 40)
        Me.btnStoreValue.TabIndex = 30
        Me.btnStoreValue.Text = "Save Calibration Value"
        Me.btnStoreValue.TranslatorKey = Nothing
        Me.btnStoreValue.UseVisualStyleBackColor = False
        '
        'btnExitCal
        '
        Me.btnExitCal.BackColor = System.Drawing.Color.FromArgb(CType(CType(227, Byte), Integer), CType(CType(227, Byte), Integer), CType(CType(227, Byte), Integer))
        Me.btnExitCal.Location = New System.Drawing.Point(368, 240)
        Me.btnExitCal.Name = "btnExitCal"
        Me.btnExitCal.ParentBackColorWhite = False
        Me.btnExitCal.Size = New System.Drawing.Size(144, 40)
        Me.btnExitCal.TabIndex = 31
        Me.btnExitCal.Text = "Exit Calibration"
        Me.btnExitCal.TranslatorKey = Nothing
        Me.btnExitCal.UseVisualStyleBackColor = False
        '
        'lblHelp
        '
        Me.lblHelp.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblHelp.BackColor = System.Drawing.Color.White
        Me.lblHelp.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblHelp.Location = New System.Drawing.Point(21, 47)
        Me.lblHelp.Name = "lblHelp"
        Me.lblHelp.Size = New System.Drawing.Size(539, 137)
        Me.lblHelp.TabIndex = 32
        '
        'btnSetCalMode
        '
        Me.btnSetCalMode.BackColor = System.Drawing.Color.FromArgb(CType(CType(227, Byte), Integer), CType(CType(227, Byte), Integer), CType(CType(227, Byte), Integer))
        Me.btnSetCalMode.Location = New System.Drawing.Point(16, 240)
        Me.btnSetCalMode.Name = "btnSetCalMode"
        Me.btnSetCalMode.ParentBackColorWhite = False
        Me.btnSetCalMode.Size = New System.Drawing.Size(144, 40)
        Me.btnSetCalMode.TabIndex = 33
        Me.btnSetCalMode.Text = "Activate Calibration Mode"
        Me.btnSetCalMode.TranslatorKey = Nothing
        Me.btnSetCalMode.UseVisualStyleBackColor = False
        '
        'CCalibrationPoint
        '
        Me.AutoScroll = True
        Me.AutoScrollMinSize = New System.Drawing.Size(576, 312)
        Me.Controls.Add(Me.btnSetCalMode)
        Me.Controls.Add(Me.btnExitCal)
        Me.Controls.Add(Me.btnStoreValue)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.lblHeader)
        Me.Controls.Add(Me.lblHelp)
        Me.Name = "CCalibrationPoint"
        Me.ShowErrorDlg = False
        Me.Size = New System.Drawing.Size(576, 312)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lblHelp As System.Windows.Forms.Label
    Friend WithEvents btnSetCalMode As JALDETO.GUI.Controls.CJaldetoButton

End Class
