Partial Class CPassWord
    Inherits JALDETO.GUI.CJaldetoAuxPrivateGUIComm

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.lblLogIn = New System.Windows.Forms.Label
        Me.lblShortcuts = New System.Windows.Forms.Label
        Me.lblKeys = New System.Windows.Forms.Label
        Me.lblConfirmPassword = New System.Windows.Forms.Label
        Me.lblNewPassword = New System.Windows.Forms.Label
        Me.lblEnterPassword = New System.Windows.Forms.Label
        Me.lblAccessLevel = New System.Windows.Forms.Label
        Me.SepPanel = New System.Windows.Forms.Panel
        Me.lblLogOut = New System.Windows.Forms.Label
        Me.KrButtonOK = New JALDETO.GUI.Controls.CJaldetoButton
        Me.lblHeader = New System.Windows.Forms.Label
        Me.PanelButtons = New PrFunc_ha45d001.CPanelButtons
        Me.txtEnterPassword = New System.Windows.Forms.TextBox
        Me.txtConfirmPassword = New System.Windows.Forms.TextBox
        Me.txtNewPassword = New System.Windows.Forms.TextBox
        Me.ComboBox1 = New System.Windows.Forms.ComboBox
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.Color.Gainsboro
        Me.Label4.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.Label4.Location = New System.Drawing.Point(370, 263)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(30, 16)
        Me.Label4.TabIndex = 16
        Me.Label4.Text = "  4"
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.Color.Gainsboro
        Me.Label3.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.Label3.Location = New System.Drawing.Point(331, 263)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(30, 16)
        Me.Label3.TabIndex = 15
        Me.Label3.Text = "   3"
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.Gainsboro
        Me.Label2.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.Label2.Location = New System.Drawing.Point(295, 263)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(30, 16)
        Me.Label2.TabIndex = 14
        Me.Label2.Text = "   2"
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.Gainsboro
        Me.Label1.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(263, 263)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(30, 16)
        Me.Label1.TabIndex = 13
        Me.Label1.Text = "  1"
        '
        'lblLogIn
        '
        Me.lblLogIn.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.lblLogIn.Location = New System.Drawing.Point(9, 51)
        Me.lblLogIn.Name = "lblLogIn"
        Me.lblLogIn.Size = New System.Drawing.Size(152, 16)
        Me.lblLogIn.TabIndex = 23
        Me.lblLogIn.Text = "Login"
        Me.lblLogIn.Visible = False
        '
        'lblShortcuts
        '
        Me.lblShortcuts.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.lblShortcuts.Location = New System.Drawing.Point(9, 263)
        Me.lblShortcuts.Name = "lblShortcuts"
        Me.lblShortcuts.Size = New System.Drawing.Size(199, 16)
        Me.lblShortcuts.TabIndex = 22
        Me.lblShortcuts.Text = "Shortcuts"
        '
        'lblKeys
        '
        Me.lblKeys.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.lblKeys.Location = New System.Drawing.Point(9, 220)
        Me.lblKeys.Name = "lblKeys"
        Me.lblKeys.Size = New System.Drawing.Size(207, 16)
        Me.lblKeys.TabIndex = 21
        Me.lblKeys.Text = "Please press keys"
        '
        'lblConfirmPassword
        '
        Me.lblConfirmPassword.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.lblConfirmPassword.Location = New System.Drawing.Point(9, 186)
        Me.lblConfirmPassword.Name = "lblConfirmPassword"
        Me.lblConfirmPassword.Size = New System.Drawing.Size(215, 16)
        Me.lblConfirmPassword.TabIndex = 20
        Me.lblConfirmPassword.Text = "Confirm new Password"
        Me.lblConfirmPassword.Visible = False
        '
        'lblNewPassword
        '
        Me.lblNewPassword.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.lblNewPassword.Location = New System.Drawing.Point(9, 155)
        Me.lblNewPassword.Name = "lblNewPassword"
        Me.lblNewPassword.Size = New System.Drawing.Size(215, 16)
        Me.lblNewPassword.TabIndex = 19
        Me.lblNewPassword.Text = "New Password"
        Me.lblNewPassword.Visible = False
        '
        'lblEnterPassword
        '
        Me.lblEnterPassword.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.lblEnterPassword.Location = New System.Drawing.Point(9, 125)
        Me.lblEnterPassword.Name = "lblEnterPassword"
        Me.lblEnterPassword.Size = New System.Drawing.Size(223, 16)
        Me.lblEnterPassword.TabIndex = 18
        Me.lblEnterPassword.Text = "Enter Password"
        '
        'lblAccessLevel
        '
        Me.lblAccessLevel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.lblAccessLevel.Location = New System.Drawing.Point(9, 95)
        Me.lblAccessLevel.Name = "lblAccessLevel"
        Me.lblAccessLevel.Size = New System.Drawing.Size(215, 16)
        Me.lblAccessLevel.TabIndex = 17
        Me.lblAccessLevel.Text = "Access Level"
        '
        'SepPanel
        '
        Me.SepPanel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SepPanel.BackColor = System.Drawing.Color.FromArgb(CType(CType(203, Byte), Integer), CType(CType(225, Byte), Integer), CType(CType(241, Byte), Integer))
        Me.SepPanel.Location = New System.Drawing.Point(0, 390)
        Me.SepPanel.Name = "SepPanel"
        Me.SepPanel.Size = New System.Drawing.Size(608, 4)
        Me.SepPanel.TabIndex = 24
        Me.SepPanel.Visible = False
        '
        'lblLogOut
        '
        Me.lblLogOut.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.lblLogOut.Location = New System.Drawing.Point(15, 410)
        Me.lblLogOut.Name = "lblLogOut"
        Me.lblLogOut.Size = New System.Drawing.Size(152, 16)
        Me.lblLogOut.TabIndex = 25
        Me.lblLogOut.Text = "Logout"
        Me.lblLogOut.Visible = False
        '
        'KrButtonOK
        '
        Me.KrButtonOK.BackColor = System.Drawing.Color.LightGray
        Me.KrButtonOK.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KrButtonOK.ForeColor = System.Drawing.SystemColors.WindowText
        Me.KrButtonOK.Location = New System.Drawing.Point(281, 425)
        Me.KrButtonOK.Name = "KrButtonOK"
        Me.KrButtonOK.ParentBackColorWhite = False
        Me.KrButtonOK.Size = New System.Drawing.Size(96, 21)
        Me.KrButtonOK.TabIndex = 26
        Me.KrButtonOK.Text = "OK"
        Me.KrButtonOK.TranslatorKey = ""
        Me.KrButtonOK.UseVisualStyleBackColor = False
        Me.KrButtonOK.Visible = False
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
        Me.lblHeader.TabIndex = 27
        Me.lblHeader.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'PanelButtons
        '
        Me.PanelButtons.BackColor = System.Drawing.Color.White
        Me.PanelButtons.Location = New System.Drawing.Point(10, 136)
        Me.PanelButtons.Name = "PanelButtons"
        Me.PanelButtons.Size = New System.Drawing.Size(138, 21)
        Me.PanelButtons.TabIndex = 24
        '
        'txtEnterPassword
        '
        Me.txtEnterPassword.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtEnterPassword.Location = New System.Drawing.Point(10, 41)
        Me.txtEnterPassword.Name = "txtEnterPassword"
        Me.txtEnterPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtEnterPassword.Size = New System.Drawing.Size(138, 21)
        Me.txtEnterPassword.TabIndex = 23
        '
        'txtConfirmPassword
        '
        Me.txtConfirmPassword.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtConfirmPassword.Location = New System.Drawing.Point(10, 101)
        Me.txtConfirmPassword.MaxLength = 7
        Me.txtConfirmPassword.Name = "txtConfirmPassword"
        Me.txtConfirmPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtConfirmPassword.Size = New System.Drawing.Size(138, 21)
        Me.txtConfirmPassword.TabIndex = 22
        Me.txtConfirmPassword.Visible = False
        '
        'txtNewPassword
        '
        Me.txtNewPassword.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtNewPassword.Location = New System.Drawing.Point(10, 71)
        Me.txtNewPassword.MaxLength = 7
        Me.txtNewPassword.Name = "txtNewPassword"
        Me.txtNewPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtNewPassword.Size = New System.Drawing.Size(138, 21)
        Me.txtNewPassword.TabIndex = 21
        Me.txtNewPassword.Visible = False
        '
        'ComboBox1
        '
        Me.ComboBox1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox1.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ComboBox1.ItemHeight = 15
        Me.ComboBox1.Location = New System.Drawing.Point(10, 10)
        Me.ComboBox1.Name = "ComboBox1"
        Me.ComboBox1.Size = New System.Drawing.Size(138, 23)
        Me.ComboBox1.TabIndex = 19
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.Transparent
        Me.Panel1.Controls.Add(Me.PanelButtons)
        Me.Panel1.Controls.Add(Me.txtEnterPassword)
        Me.Panel1.Controls.Add(Me.txtConfirmPassword)
        Me.Panel1.Controls.Add(Me.txtNewPassword)
        Me.Panel1.Controls.Add(Me.ComboBox1)
        Me.Panel1.Location = New System.Drawing.Point(250, 80)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(158, 170)
        Me.Panel1.TabIndex = 2
        '
        'CPassWord
        '
        Me.AutoScroll = True
        Me.AutoScrollMinSize = New System.Drawing.Size(608, 464)
        Me.BackColor = System.Drawing.Color.White
        Me.Controls.Add(Me.KrButtonOK)
        Me.Controls.Add(Me.lblLogOut)
        Me.Controls.Add(Me.SepPanel)
        Me.Controls.Add(Me.lblLogIn)
        Me.Controls.Add(Me.lblShortcuts)
        Me.Controls.Add(Me.lblKeys)
        Me.Controls.Add(Me.lblConfirmPassword)
        Me.Controls.Add(Me.lblNewPassword)
        Me.Controls.Add(Me.lblEnterPassword)
        Me.Controls.Add(Me.lblAccessLevel)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.lblHeader)
        Me.Name = "CPassWord"
        Me.Size = New System.Drawing.Size(608, 464)
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lblLogIn As System.Windows.Forms.Label
    Friend WithEvents lblShortcuts As System.Windows.Forms.Label
    Friend WithEvents lblKeys As System.Windows.Forms.Label
    Friend WithEvents lblConfirmPassword As System.Windows.Forms.Label
    Friend WithEvents lblNewPassword As System.Windows.Forms.Label
    Friend WithEvents lblAccessLevel As System.Windows.Forms.Label
    Friend WithEvents SepPanel As System.Windows.Forms.Panel
    Friend WithEvents lblLogOut As System.Windows.Forms.Label
    Friend WithEvents KrButtonOK As JALDETO.GUI.Controls.CJaldetoButton
    Friend WithEvents lblEnterPassword As System.Windows.Forms.Label
    Friend WithEvents lblHeader As System.Windows.Forms.Label
    Friend WithEvents PanelButtons As CPanelButtons
    Friend WithEvents txtEnterPassword As System.Windows.Forms.TextBox
    Friend WithEvents txtConfirmPassword As System.Windows.Forms.TextBox
    Friend WithEvents txtNewPassword As System.Windows.Forms.TextBox
    Friend WithEvents ComboBox1 As System.Windows.Forms.ComboBox
    Friend WithEvents Panel1 As System.Windows.Forms.Panel

End Class
