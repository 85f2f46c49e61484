Partial Class CErrorRecords
    Inherits JALDETO.GUI.CJaldetoAuxPrivateGUIComm

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    Friend WithEvents FG As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents lblHeader As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents btnUpdate As JALDETO.GUI.Controls.CJaldetoButton
    Friend WithEvents btnClearErrors As JALDETO.GUI.Controls.CJaldetoButton
    Friend WithEvents cbxSelector As System.Windows.Forms.ComboBox
    Friend WithEvents btnCancel As JALDETO.GUI.Controls.CJaldetoButton
    Friend WithEvents cbMaxNumber As System.Windows.Forms.ComboBox
    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    '
    'Windows Form-Designer kann zum Ändern der Prozedur verwendet werden.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
Me.FG = New C1.Win.C1FlexGrid.C1FlexGrid()
Me.lblHeader = New System.Windows.Forms.Label()
Me.Label2 = New System.Windows.Forms.Label()
Me.btnUpdate = New JALDETO.GUI.Controls.CJaldetoButton()
Me.btnClearErrors = New JALDETO.GUI.Controls.CJaldetoButton()
Me.cbxSelector = New System.Windows.Forms.ComboBox()
Me.btnCancel = New JALDETO.GUI.Controls.CJaldetoButton()
Me.cbMaxNumber = New System.Windows.Forms.ComboBox()
CType(Me.FG, System.ComponentModel.ISupportInitialize).BeginInit()
Me.SuspendLayout()
'
'FG
'
Me.FG.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
Me.FG.ColumnInfo = "7,1,0,0,0,90,Columns:0{Width:40;AllowSorting:False;Caption:""S/N"";AllowEditing:Fals" & _
    "e;Style:""DataType:System.String;TextAlign:LeftCenter;"";}" & Global.Microsoft.VisualBasic.ChrW(9) & "1{Width:120;AllowSorti" & _
    "ng:False;Caption:""Type"";AllowEditing:False;Style:""DataType:System.String;TextAl" & _
    "ign:LeftCenter;"";}" & Global.Microsoft.VisualBasic.ChrW(9) & "2{Width:170;AllowSorting:False;Caption:""Event"";AllowEditing:False;Style" & _
    ":""DataType:System.String;TextAlign:LeftCenter;"";}" & Global.Microsoft.VisualBasic.ChrW(9) & "3{Width:50;AllowSorting:False;Capti" & _
    "on:""State"";AllowEditing:False;Style:""DataType:System.String;TextAlign:LeftCent" & _
    "er;"";}" & Global.Microsoft.VisualBasic.ChrW(9) & "4{Width:90;AllowSorting:False;Caption:""Time Mark"";AllowEditing:False;Style:""Data" & _
    "Type:System.String;TextAlign:LeftCenter;"";}" & Global.Microsoft.VisualBasic.ChrW(9) & "5{Width:120;AllowSorting:False;Caption:""PC" & _
    " Time"";AllowEditing:False;Style:""DataType:System.String;TextAlign:LeftCenter;""" & _
    ";}" & Global.Microsoft.VisualBasic.ChrW(9) & "6{Width:80;AllowSorting:False;Caption:""Temperature"";AllowEditing:False;Style:""DataType" & _
    ":System.String;TextAlign:LeftCenter;"";}" & Global.Microsoft.VisualBasic.ChrW(9)
Me.FG.ExtendLastCol = True
Me.FG.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.FG.Location = New System.Drawing.Point(0, 32)
Me.FG.Name = "FG"
Me.FG.Rows.Count = 2
Me.FG.Rows.DefaultSize = 18
Me.FG.Size = New System.Drawing.Size(688, 176)
Me.FG.StyleInfo = "Normal{Font:Arial, 9pt;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Alternate{}" & Global.Microsoft.VisualBasic.ChrW(9) & "Fixed{BackColor" & _
    ":Control;ForeColor:ControlText;Border:Flat,1,ControlDark,Both;BackgroundImageLa" & _
    "yout:Hide;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Highlight{BackColor:Highlight;ForeColor:HighlightText;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Focus{}" & Global.Microsoft.VisualBasic.ChrW(9) & "Ed" & _
    "itor{}" & Global.Microsoft.VisualBasic.ChrW(9) & "Search{BackColor:Highlight;ForeColor:HighlightText;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Frozen{BackColor:Beige;}" & Global.Microsoft.VisualBasic.ChrW(9) & "NewR" & _
    "ow{}" & Global.Microsoft.VisualBasic.ChrW(9) & "EmptyArea{BackColor:AppWorkspace;Border:Flat,1,ControlDarkDark,Both;}" & Global.Microsoft.VisualBasic.ChrW(9) & "SelectedColumnHeader{}" & _
    Global.Microsoft.VisualBasic.ChrW(9) & "SelectedRowHeader{}" & Global.Microsoft.VisualBasic.ChrW(9) & "GrandTotal{BackColor:Black;ForeColor:White;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Subtotal0{BackC" & _
    "olor:ControlDarkDark;ForeColor:White;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Subtotal1{BackColor:ControlDarkDark;ForeColor:White;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Subtotal2{BackColor:" & _
    "ControlDarkDark;ForeColor:White;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Subtotal3{BackColor:ControlDarkDark;ForeColor:White;}" & Global.Microsoft.VisualBasic.ChrW(9) & "S" & _
    "ubtotal4{BackColor:ControlDarkDark;ForeColor:White;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Subtotal5{BackColor:ControlDarkDark;ForeColor:White;}" & Global.Microsoft.VisualBasic.ChrW(9)
Me.FG.TabIndex = 0
Me.FG.Visible = False
'
'lblHeader
'
Me.lblHeader.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
Me.lblHeader.BackColor = System.Drawing.Color.FromArgb(CType(CType(203, Byte), Integer), CType(CType(225, Byte), Integer), CType(CType(241, Byte), Integer))
Me.lblHeader.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.lblHeader.Location = New System.Drawing.Point(0, 0)
Me.lblHeader.Name = "lblHeader"
Me.lblHeader.Size = New System.Drawing.Size(696, 32)
Me.lblHeader.TabIndex = 15
Me.lblHeader.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
'
'Label2
'
Me.Label2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
Me.Label2.BackColor = System.Drawing.Color.FromArgb(CType(CType(203, Byte), Integer), CType(CType(225, Byte), Integer), CType(CType(241, Byte), Integer))
Me.Label2.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.Label2.Location = New System.Drawing.Point(0, 208)
Me.Label2.Name = "Label2"
Me.Label2.Size = New System.Drawing.Size(696, 80)
Me.Label2.TabIndex = 16
Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
'
'btnUpdate
'
Me.btnUpdate.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
Me.btnUpdate.BackColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(241, Byte), Integer), CType(CType(250, Byte), Integer))
Me.btnUpdate.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.btnUpdate.Location = New System.Drawing.Point(56, 251)
Me.btnUpdate.Name = "btnUpdate"
Me.btnUpdate.ParentBackColorWhite = False
Me.btnUpdate.Size = New System.Drawing.Size(160, 24)
Me.btnUpdate.TabIndex = 17
Me.btnUpdate.Text = "Update"
Me.btnUpdate.TranslatorKey = Nothing
'
'btnClearErrors
'
Me.btnClearErrors.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
Me.btnClearErrors.BackColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(241, Byte), Integer), CType(CType(250, Byte), Integer))
Me.btnClearErrors.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.btnClearErrors.Location = New System.Drawing.Point(496, 251)
Me.btnClearErrors.Name = "btnClearErrors"
Me.btnClearErrors.ParentBackColorWhite = False
Me.btnClearErrors.Size = New System.Drawing.Size(160, 24)
Me.btnClearErrors.TabIndex = 19
Me.btnClearErrors.Text = "Clear Errors"
Me.btnClearErrors.TranslatorKey = Nothing
'
'cbxSelector
'
Me.cbxSelector.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
Me.cbxSelector.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.cbxSelector.Items.AddRange(New Object() {"Old Records", "Complete "})
Me.cbxSelector.Location = New System.Drawing.Point(496, 223)
Me.cbxSelector.Name = "cbxSelector"
Me.cbxSelector.Size = New System.Drawing.Size(160, 23)
Me.cbxSelector.TabIndex = 20
'
'btnCancel
'
Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
Me.btnCancel.BackColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(241, Byte), Integer), CType(CType(250, Byte), Integer))
Me.btnCancel.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.btnCancel.Location = New System.Drawing.Point(496, 251)
Me.btnCancel.Name = "btnCancel"
Me.btnCancel.ParentBackColorWhite = False
Me.btnCancel.Size = New System.Drawing.Size(160, 24)
Me.btnCancel.TabIndex = 21
Me.btnCancel.Text = "Cancel"
Me.btnCancel.TranslatorKey = Nothing
Me.btnCancel.Visible = False
'
'cbMaxNumber
'
Me.cbMaxNumber.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
Me.cbMaxNumber.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.cbMaxNumber.Items.AddRange(New Object() {"1", "2"})
Me.cbMaxNumber.Location = New System.Drawing.Point(56, 223)
Me.cbMaxNumber.Name = "cbMaxNumber"
Me.cbMaxNumber.Size = New System.Drawing.Size(160, 23)
Me.cbMaxNumber.TabIndex = 22
'
'CErrorRecords
'
Me.AutoScroll = True
Me.AutoScrollMinSize = New System.Drawing.Size(696, 240)
Me.BackColor = System.Drawing.Color.White
Me.Controls.Add(Me.cbMaxNumber)
Me.Controls.Add(Me.FG)
Me.Controls.Add(Me.cbxSelector)
Me.Controls.Add(Me.btnUpdate)
Me.Controls.Add(Me.lblHeader)
Me.Controls.Add(Me.btnCancel)
Me.Controls.Add(Me.btnClearErrors)
Me.Controls.Add(Me.Label2)
Me.Name = "CErrorRecords"
Me.Size = New System.Drawing.Size(696, 288)
CType(Me.FG, System.ComponentModel.ISupportInitialize).EndInit()
Me.ResumeLayout(False)

End Sub
End Class
