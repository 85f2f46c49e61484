Option Explicit On 
Option Strict On

Partial Class CDiagnostic
    Inherits JALDETO.GUI.CJaldetoAuxPrivateGUIComm

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

#Region " Designer generated "
    Private components As System.ComponentModel.IContainer

#Region "Child Control elements"

    Friend WithEvents lblHeader As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents btnUpdate As JALDETO.GUI.Controls.CJaldetoButton

#End Region

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.lblHeader = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.btnUpdate = New JALDETO.GUI.Controls.CJaldetoButton
        Me.SuspendLayout()
        '
        'lblHeader
        '
        Me.lblHeader.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblHeader.BackColor = System.Drawing.Color.FromArgb(CType(203, Byte), CType(225, Byte), CType(241, Byte))
        Me.lblHeader.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblHeader.Location = New System.Drawing.Point(0, 0)
        Me.lblHeader.Name = "lblHeader"
        Me.lblHeader.Size = New System.Drawing.Size(672, 32)
        Me.lblHeader.TabIndex = 18
        Me.lblHeader.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label2
        '
        Me.Label2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label2.BackColor = System.Drawing.Color.FromArgb(CType(203, Byte), CType(225, Byte), CType(241, Byte))
        Me.Label2.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(0, 416)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(672, 72)
        Me.Label2.TabIndex = 19
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'btnUpdate
        '
        Me.btnUpdate.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnUpdate.BackColor = System.Drawing.Color.FromArgb(CType(230, Byte), CType(241, Byte), CType(250, Byte))
        Me.btnUpdate.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnUpdate.ForeColor = System.Drawing.SystemColors.WindowText
        Me.btnUpdate.Location = New System.Drawing.Point(200, 440)
        Me.btnUpdate.Name = "btnUpdate"
        Me.btnUpdate.ParentBackColorWhite = False
        Me.btnUpdate.Size = New System.Drawing.Size(260, 21)
        Me.btnUpdate.TabIndex = 20
        Me.btnUpdate.Text = "Update Pulses Info"
        Me.btnUpdate.TranslatorKey = ""
        '
        'CDiagnostic
        '
        Me.AutoScroll = True
        Me.AutoScrollMinSize = New System.Drawing.Size(672, 488)
        Me.BackColor = System.Drawing.Color.White
        Me.Controls.Add(Me.btnUpdate)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.lblHeader)
        Me.Name = "CDiagnostic"
        Me.Size = New System.Drawing.Size(672, 488)
        Me.ResumeLayout(False)

    End Sub
#End Region

End Class
