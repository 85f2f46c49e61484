Partial Class CHartBlockTransfer

    Private components As System.ComponentModel.IContainer
    Friend WithEvents ProgBar As CProgressBar
    Friend WithEvents lblInfo As System.Windows.Forms.Label

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.ProgBar = New PrFunc_ha45d001.CProgressBar
        Me.lblInfo = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'ProgBar
        '
        Me.ProgBar.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.ProgBar.BackColor = System.Drawing.SystemColors.ControlLight
        Me.ProgBar.BorderStyle2 = System.Windows.Forms.BorderStyle.Fixed3D
        Me.ProgBar.EndValue = 100
        Me.ProgBar.Location = New System.Drawing.Point(8, 20)
        Me.ProgBar.Name = "ProgBar"
        Me.ProgBar.PB_BackColor = System.Drawing.Color.FromArgb(CType(128, Byte), CType(128, Byte), CType(255, Byte))
        Me.ProgBar.PB_ForeColor = System.Drawing.Color.Magenta
        Me.ProgBar.PercentAutoCalc = True
        Me.ProgBar.PercentText = "0%"
        Me.ProgBar.ShowPercents = True
        Me.ProgBar.Size = New System.Drawing.Size(384, 24)
        Me.ProgBar.StartValue = 0
        Me.ProgBar.TabIndex = 0
        Me.ProgBar.Value = 0
        '
        'lblInfo
        '
        Me.lblInfo.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.lblInfo.Location = New System.Drawing.Point(24, 0)
        Me.lblInfo.Name = "lblInfo"
        Me.lblInfo.Size = New System.Drawing.Size(384, 20)
        Me.lblInfo.TabIndex = 1
        Me.lblInfo.Text = "Something in progress"
        '
        'CHartBlockTransfer
        '
        Me.BackColor = System.Drawing.Color.White
        Me.Controls.Add(Me.lblInfo)
        Me.Controls.Add(Me.ProgBar)
        Me.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ForeColor = System.Drawing.Color.Black
        Me.Name = "CHartBlockTransfer"
        Me.Size = New System.Drawing.Size(400, 52)
        Me.ResumeLayout(False)

    End Sub

End Class
