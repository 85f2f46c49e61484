Namespace Methods
Partial Class CDiagnosis
    Inherits JALDETO.GUI.CJaldetoAuxPrivateGUIComm

    Friend WithEvents tvw_ActiveDiagnosisValues As System.Windows.Forms.TreeView
    Friend WithEvents lbl_CurrentStatusDisplay As System.Windows.Forms.Label
    Friend WithEvents btn_ReadFromDevice As System.Windows.Forms.Button
    Friend WithEvents lbl_StatusUpdated As System.Windows.Forms.Label
    Friend WithEvents lbl_DetailedStatusInformation As System.Windows.Forms.Label
    Friend WithEvents pbx_ErrorCategoryIcon As System.Windows.Forms.PictureBox
    Friend WithEvents lbl_ErrorCategory As System.Windows.Forms.Label
    Friend WithEvents lbl_ErrorCategoryDetails As System.Windows.Forms.Label
    Friend WithEvents lbl_StatusDescription As System.Windows.Forms.Label
    Friend WithEvents lbl_DetailedStatusDescription As System.Windows.Forms.Label
    Friend WithEvents lbl_MeasuresToSolve As System.Windows.Forms.Label
    Friend WithEvents TvwImageList As System.Windows.Forms.ImageList
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Component Designer
    'It can be modified using the Component Designer.
    'Do not modify it using the code editor.
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.tvw_ActiveDiagnosisValues = New System.Windows.Forms.TreeView
        Me.TvwImageList = New System.Windows.Forms.ImageList(Me.components)
        Me.lbl_CurrentStatusDisplay = New System.Windows.Forms.Label
        Me.btn_ReadFromDevice = New System.Windows.Forms.Button
        Me.lbl_StatusUpdated = New System.Windows.Forms.Label
        Me.lbl_DetailedStatusInformation = New System.Windows.Forms.Label
        Me.pbx_ErrorCategoryIcon = New System.Windows.Forms.PictureBox
        Me.lbl_ErrorCategory = New System.Windows.Forms.Label
        Me.lbl_ErrorCategoryDetails = New System.Windows.Forms.Label
        Me.lbl_StatusDescription = New System.Windows.Forms.Label
        Me.lbl_DetailedStatusDescription = New System.Windows.Forms.Label
        Me.lbl_MeasuresToSolve = New System.Windows.Forms.Label
        Me.lbl_DetailedMeasuresToSolve = New System.Windows.Forms.Label
        CType(Me.pbx_ErrorCategoryIcon, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'tvw_ActiveDiagnosisValues
        '
        Me.tvw_ActiveDiagnosisValues.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.tvw_ActiveDiagnosisValues.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.tvw_ActiveDiagnosisValues.ImageIndex = 0
        Me.tvw_ActiveDiagnosisValues.ImageList = Me.TvwImageList
        Me.tvw_ActiveDiagnosisValues.Location = New System.Drawing.Point(8, 27)
        Me.tvw_ActiveDiagnosisValues.Name = "tvw_ActiveDiagnosisValues"
        Me.tvw_ActiveDiagnosisValues.SelectedImageIndex = 0
        Me.tvw_ActiveDiagnosisValues.Size = New System.Drawing.Size(310, 264)
        Me.tvw_ActiveDiagnosisValues.TabIndex = 0
        '
        'TvwImageList
        '
        Me.TvwImageList.ColorDepth = System.Windows.Forms.ColorDepth.Depth8Bit
        Me.TvwImageList.ImageSize = New System.Drawing.Size(16, 16)
        Me.TvwImageList.TransparentColor = System.Drawing.Color.Transparent
        '
        'lbl_CurrentStatusDisplay
        '
        Me.lbl_CurrentStatusDisplay.Location = New System.Drawing.Point(8, 8)
        Me.lbl_CurrentStatusDisplay.Name = "lbl_CurrentStatusDisplay"
        Me.lbl_CurrentStatusDisplay.Size = New System.Drawing.Size(275, 13)
        Me.lbl_CurrentStatusDisplay.TabIndex = 1
        Me.lbl_CurrentStatusDisplay.Text = "lbl_CurrentStatusDisplay"
        '
        'btn_ReadFromDevice
        '
        Me.btn_ReadFromDevice.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btn_ReadFromDevice.Location = New System.Drawing.Point(8, 323)
        Me.btn_ReadFromDevice.Name = "btn_ReadFromDevice"
        Me.btn_ReadFromDevice.Size = New System.Drawing.Size(144, 23)
        Me.btn_ReadFromDevice.TabIndex = 2
        Me.btn_ReadFromDevice.Text = "btn_ReadFromDevice"
        Me.btn_ReadFromDevice.UseVisualStyleBackColor = True
        '
        'lbl_StatusUpdated
        '
        Me.lbl_StatusUpdated.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lbl_StatusUpdated.AutoSize = True
        Me.lbl_StatusUpdated.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_StatusUpdated.Location = New System.Drawing.Point(8, 299)
        Me.lbl_StatusUpdated.Name = "lbl_StatusUpdated"
        Me.lbl_StatusUpdated.Size = New System.Drawing.Size(111, 13)
        Me.lbl_StatusUpdated.TabIndex = 3
        Me.lbl_StatusUpdated.Text = "lbl_StatusUpdated"
        '
        'lbl_DetailedStatusInformation
        '
        Me.lbl_DetailedStatusInformation.Location = New System.Drawing.Point(334, 8)
        Me.lbl_DetailedStatusInformation.Name = "lbl_DetailedStatusInformation"
        Me.lbl_DetailedStatusInformation.Size = New System.Drawing.Size(314, 13)
        Me.lbl_DetailedStatusInformation.TabIndex = 4
        Me.lbl_DetailedStatusInformation.Text = "lbl_DetailedStatusInformation"
        '
        'pbx_ErrorCategoryIcon
        '
        Me.pbx_ErrorCategoryIcon.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.pbx_ErrorCategoryIcon.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pbx_ErrorCategoryIcon.Location = New System.Drawing.Point(342, 48)
        Me.pbx_ErrorCategoryIcon.Name = "pbx_ErrorCategoryIcon"
        Me.pbx_ErrorCategoryIcon.Size = New System.Drawing.Size(48, 48)
        Me.pbx_ErrorCategoryIcon.TabIndex = 5
        Me.pbx_ErrorCategoryIcon.TabStop = False
        '
        'lbl_ErrorCategory
        '
        Me.lbl_ErrorCategory.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_ErrorCategory.Location = New System.Drawing.Point(396, 56)
        Me.lbl_ErrorCategory.Name = "lbl_ErrorCategory"
        Me.lbl_ErrorCategory.Size = New System.Drawing.Size(275, 15)
        Me.lbl_ErrorCategory.TabIndex = 6
        Me.lbl_ErrorCategory.Text = "lbl_ErrorCategory"
        '
        'lbl_ErrorCategoryDetails
        '
        Me.lbl_ErrorCategoryDetails.Location = New System.Drawing.Point(396, 71)
        Me.lbl_ErrorCategoryDetails.Name = "lbl_ErrorCategoryDetails"
        Me.lbl_ErrorCategoryDetails.Size = New System.Drawing.Size(275, 49)
        Me.lbl_ErrorCategoryDetails.TabIndex = 7
        Me.lbl_ErrorCategoryDetails.Text = "lbl_ErrorCategoryDetails"
        '
        'lbl_StatusDescription
        '
        Me.lbl_StatusDescription.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_StatusDescription.Location = New System.Drawing.Point(334, 128)
        Me.lbl_StatusDescription.Name = "lbl_StatusDescription"
        Me.lbl_StatusDescription.Size = New System.Drawing.Size(314, 13)
        Me.lbl_StatusDescription.TabIndex = 8
        Me.lbl_StatusDescription.Text = "lbl_StatusDescription"
        '
        'lbl_DetailedStatusDescription
        '
        Me.lbl_DetailedStatusDescription.Location = New System.Drawing.Point(334, 141)
        Me.lbl_DetailedStatusDescription.Name = "lbl_DetailedStatusDescription"
        Me.lbl_DetailedStatusDescription.Size = New System.Drawing.Size(337, 37)
        Me.lbl_DetailedStatusDescription.TabIndex = 9
        Me.lbl_DetailedStatusDescription.Text = "lbl_DetailedStatusDescription"
        '
        'lbl_MeasuresToSolve
        '
        Me.lbl_MeasuresToSolve.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_MeasuresToSolve.Location = New System.Drawing.Point(334, 184)
        Me.lbl_MeasuresToSolve.Name = "lbl_MeasuresToSolve"
        Me.lbl_MeasuresToSolve.Size = New System.Drawing.Size(314, 13)
        Me.lbl_MeasuresToSolve.TabIndex = 10
        Me.lbl_MeasuresToSolve.Text = "lbl_MeasuresToSolve"
        '
        'lbl_DetailedMeasuresToSolve
        '
        Me.lbl_DetailedMeasuresToSolve.Location = New System.Drawing.Point(334, 197)
        Me.lbl_DetailedMeasuresToSolve.Name = "lbl_DetailedMeasuresToSolve"
        Me.lbl_DetailedMeasuresToSolve.Size = New System.Drawing.Size(337, 53)
        Me.lbl_DetailedMeasuresToSolve.TabIndex = 11
        Me.lbl_DetailedMeasuresToSolve.Text = "lbl_DetailedMeasuresToSolve"
        '
        'CDiagnosis
        '
        Me.AutoScroll = True
        Me.AutoScrollMinSize = New System.Drawing.Size(715, 355)
        Me.Controls.Add(Me.lbl_DetailedMeasuresToSolve)
        Me.Controls.Add(Me.lbl_MeasuresToSolve)
        Me.Controls.Add(Me.lbl_DetailedStatusDescription)
        Me.Controls.Add(Me.lbl_StatusDescription)
        Me.Controls.Add(Me.lbl_ErrorCategoryDetails)
        Me.Controls.Add(Me.lbl_ErrorCategory)
        Me.Controls.Add(Me.pbx_ErrorCategoryIcon)
        Me.Controls.Add(Me.lbl_DetailedStatusInformation)
        Me.Controls.Add(Me.lbl_StatusUpdated)
        Me.Controls.Add(Me.btn_ReadFromDevice)
        Me.Controls.Add(Me.lbl_CurrentStatusDisplay)
        Me.Controls.Add(Me.tvw_ActiveDiagnosisValues)
        Me.Name = "CDiagnosis"
        Me.Size = New System.Drawing.Size(715, 355)
        CType(Me.pbx_ErrorCategoryIcon, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lbl_DetailedMeasuresToSolve As System.Windows.Forms.Label

End Class
End Namespace
