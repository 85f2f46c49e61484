Partial Class CInternalTest
    Inherits JALDETO.GUI.CJaldetoAuxPrivateGUIComm

    Private components As System.ComponentModel.IContainer

    Friend WithEvents btnStartTest As JALDETO.GUI.Controls.CJaldetoButton
    Friend WithEvents lblHeader As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents ProgBar As PrFunc_ha45d001.CProgressBar
    Friend WithEvents cbxRomErr As System.Windows.Forms.CheckBox
    Friend WithEvents cbxRamErr As System.Windows.Forms.CheckBox

    Protected Overloads Overrides _
    Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.btnStartTest = New JALDETO.GUI.Controls.CJaldetoButton
        Me.ProgBar = New PrFunc_ha45d001.CProgressBar
        Me.lblHeader = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.cbxRomErr = New System.Windows.Forms.CheckBox
        Me.cbxRamErr = New System.Windows.Forms.CheckBox
        Me.SuspendLayout()
        '
        'btnStartTest
        '
        Me.btnStartTest.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnStartTest.BackColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(241, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.btnStartTest.Location = New System.Drawing.Point(107, 168)
        Me.btnStartTest.Name = "btnStartTest"
        Me.btnStartTest.ParentBackColorWhite = False
        Me.btnStartTest.Size = New System.Drawing.Size(120, 24)
        Me.btnStartTest.TabIndex = 0
        Me.btnStartTest.Text = "Start"
        Me.btnStartTest.TranslatorKey = Nothing
        '
        'ProgBar
        '
        Me.ProgBar.BackColor = System.Drawing.SystemColors.ControlLight
        Me.ProgBar.BorderStyle2 = System.Windows.Forms.BorderStyle.Fixed3D
        Me.ProgBar.EndValue = 100
        Me.ProgBar.Location = New System.Drawing.Point(40, 111)
        Me.ProgBar.Name = "ProgBar"
        Me.ProgBar.PB_BackColor = System.Drawing.Color.White
        Me.ProgBar.PB_ForeColor = System.Drawing.Color.Blue
        Me.ProgBar.PercentAutoCalc = True
        Me.ProgBar.PercentText = "0%"
        Me.ProgBar.ShowPercents = True
        Me.ProgBar.Size = New System.Drawing.Size(312, 24)
        Me.ProgBar.StartValue = 0
        Me.ProgBar.TabIndex = 1
        Me.ProgBar.Value = 0
        Me.ProgBar.Visible = False
        '
        'lblHeader
        '
        Me.lblHeader.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblHeader.BackColor = System.Drawing.Color.FromArgb(CType(CType(203, Byte), Integer), CType(CType(225, Byte), Integer), CType(CType(241, Byte), Integer))
        Me.lblHeader.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblHeader.Location = New System.Drawing.Point(0, 0)
        Me.lblHeader.Name = "lblHeader"
        Me.lblHeader.Size = New System.Drawing.Size(400, 32)
        Me.lblHeader.TabIndex = 14
        Me.lblHeader.Text = "lblHeader"
        Me.lblHeader.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label2
        '
        Me.Label2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label2.BackColor = System.Drawing.Color.FromArgb(CType(CType(203, Byte), Integer), CType(CType(225, Byte), Integer), CType(CType(241, Byte), Integer))
        Me.Label2.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(0, 144)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(400, 72)
        Me.Label2.TabIndex = 16
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cbxRomErr
        '
        Me.cbxRomErr.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbxRomErr.Location = New System.Drawing.Point(40, 48)
        Me.cbxRomErr.Name = "cbxRomErr"
        Me.cbxRomErr.Size = New System.Drawing.Size(200, 24)
        Me.cbxRomErr.TabIndex = 17
        Me.cbxRomErr.Text = "Rom Error"
        '
        'cbxRamErr
        '
        Me.cbxRamErr.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbxRamErr.Location = New System.Drawing.Point(40, 80)
        Me.cbxRamErr.Name = "cbxRamErr"
        Me.cbxRamErr.Size = New System.Drawing.Size(200, 24)
        Me.cbxRamErr.TabIndex = 18
        Me.cbxRamErr.Text = "Ram Error"
        '
        'CInternalTest
        '
        Me.AutoScroll = True
        Me.AutoScrollMinSize = New System.Drawing.Size(400, 216)
        Me.BackColor = System.Drawing.Color.White
        Me.Controls.Add(Me.cbxRamErr)
        Me.Controls.Add(Me.cbxRomErr)
        Me.Controls.Add(Me.lblHeader)
        Me.Controls.Add(Me.ProgBar)
        Me.Controls.Add(Me.btnStartTest)
        Me.Controls.Add(Me.Label2)
        Me.Name = "CInternalTest"
        Me.Size = New System.Drawing.Size(400, 216)
        Me.ResumeLayout(False)

    End Sub

End Class
