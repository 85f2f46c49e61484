Namespace Methods
Partial Class CHARTCurrentOutputSimulation2
    Inherits JALDETO.GUI.CJaldetoAuxPrivateGUIComm

    Friend WithEvents tbr_CurrentValue As System.Windows.Forms.TrackBar
    Friend WithEvents btn_StartStopSimulation As System.Windows.Forms.Button
    Friend WithEvents cbx_SimulateErrorCurrent As System.Windows.Forms.CheckBox
    Friend WithEvents lbl_CurrentMin As System.Windows.Forms.Label
    Friend WithEvents lbl_CurrentMax As System.Windows.Forms.Label
    Friend WithEvents lbl_Headline As System.Windows.Forms.Label
    Friend WithEvents lbl_State As System.Windows.Forms.Label
    Friend WithEvents ctl_CurrentOutputSettings As Controls.CCurrentOutputSettings
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Private Sub InitializeComponent()
        Me.tbr_CurrentValue = New System.Windows.Forms.TrackBar
        Me.btn_StartStopSimulation = New System.Windows.Forms.Button
        Me.cbx_SimulateErrorCurrent = New System.Windows.Forms.CheckBox
        Me.lbl_CurrentMin = New System.Windows.Forms.Label
        Me.lbl_CurrentMax = New System.Windows.Forms.Label
        Me.lbl_Headline = New System.Windows.Forms.Label
        Me.lbl_State = New System.Windows.Forms.Label
        Me.ctl_CurrentOutputSettings = New HARTLib.Controls.CCurrentOutputSettings
        CType(Me.tbr_CurrentValue, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'tbr_CurrentValue
        '
        Me.tbr_CurrentValue.Location = New System.Drawing.Point(10, 84)
        Me.tbr_CurrentValue.Maximum = 200
        Me.tbr_CurrentValue.Minimum = 40
        Me.tbr_CurrentValue.Name = "tbr_CurrentValue"
        Me.tbr_CurrentValue.Orientation = System.Windows.Forms.Orientation.Vertical
        Me.tbr_CurrentValue.Size = New System.Drawing.Size(42, 202)
        Me.tbr_CurrentValue.TabIndex = 1
        Me.tbr_CurrentValue.TickFrequency = 10
        Me.tbr_CurrentValue.Value = 40
        '
        'btn_StartStopSimulation
        '
        Me.btn_StartStopSimulation.Location = New System.Drawing.Point(69, 397)
        Me.btn_StartStopSimulation.Name = "btn_StartStopSimulation"
        Me.btn_StartStopSimulation.Size = New System.Drawing.Size(172, 23)
        Me.btn_StartStopSimulation.TabIndex = 2
        Me.btn_StartStopSimulation.Text = "Start Simulation"
        Me.btn_StartStopSimulation.UseVisualStyleBackColor = True
        '
        'cbx_SimulateErrorCurrent
        '
        Me.cbx_SimulateErrorCurrent.Location = New System.Drawing.Point(407, 401)
        Me.cbx_SimulateErrorCurrent.Name = "cbx_SimulateErrorCurrent"
        Me.cbx_SimulateErrorCurrent.Size = New System.Drawing.Size(202, 17)
        Me.cbx_SimulateErrorCurrent.TabIndex = 3
        Me.cbx_SimulateErrorCurrent.Text = "Simulate Error current"
        Me.cbx_SimulateErrorCurrent.UseVisualStyleBackColor = True
        '
        'lbl_CurrentMin
        '
        Me.lbl_CurrentMin.Location = New System.Drawing.Point(7, 289)
        Me.lbl_CurrentMin.Name = "lbl_CurrentMin"
        Me.lbl_CurrentMin.Size = New System.Drawing.Size(37, 13)
        Me.lbl_CurrentMin.TabIndex = 4
        Me.lbl_CurrentMin.Text = "4 mA"
        '
        'lbl_CurrentMax
        '
        Me.lbl_CurrentMax.Location = New System.Drawing.Point(7, 68)
        Me.lbl_CurrentMax.Name = "lbl_CurrentMax"
        Me.lbl_CurrentMax.Size = New System.Drawing.Size(37, 13)
        Me.lbl_CurrentMax.TabIndex = 5
        Me.lbl_CurrentMax.Text = "20 mA"
        '
        'lbl_Headline
        '
        Me.lbl_Headline.AutoSize = True
        Me.lbl_Headline.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.5!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Headline.Location = New System.Drawing.Point(7, 9)
        Me.lbl_Headline.Name = "lbl_Headline"
        Me.lbl_Headline.Size = New System.Drawing.Size(177, 16)
        Me.lbl_Headline.TabIndex = 6
        Me.lbl_Headline.Text = "Current output simulation"
        '
        'lbl_State
        '
        Me.lbl_State.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbl_State.Location = New System.Drawing.Point(548, 9)
        Me.lbl_State.Name = "lbl_State"
        Me.lbl_State.Size = New System.Drawing.Size(61, 23)
        Me.lbl_State.TabIndex = 7
        Me.lbl_State.Text = "inactive"
        Me.lbl_State.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'ctl_CurrentOutputSettings
        '
        Me.ctl_CurrentOutputSettings.ActualCurrent = 10
        Me.ctl_CurrentOutputSettings.ActualCurrentVisible = True
        Me.ctl_CurrentOutputSettings.BackColor = System.Drawing.Color.White
        Me.ctl_CurrentOutputSettings.CurrentMax = 20
        Me.ctl_CurrentOutputSettings.CurrentMin = 4
        Me.ctl_CurrentOutputSettings.ErrorCurrent = 3.6
        Me.ctl_CurrentOutputSettings.ErrorCurrentActive = False
        Me.ctl_CurrentOutputSettings.ErrorCurrentText = "I Error"
        Me.ctl_CurrentOutputSettings.ErrorCurrentVisible = False
        Me.ctl_CurrentOutputSettings.Location = New System.Drawing.Point(69, 38)
        Me.ctl_CurrentOutputSettings.MaximumSize = New System.Drawing.Size(540, 345)
        Me.ctl_CurrentOutputSettings.MinimumSize = New System.Drawing.Size(540, 345)
        Me.ctl_CurrentOutputSettings.Name = "ctl_CurrentOutputSettings"
        Me.ctl_CurrentOutputSettings.RangeMax = 100
        Me.ctl_CurrentOutputSettings.RangeMin = 0
        Me.ctl_CurrentOutputSettings.ScaleLabelsVisible = True
        Me.ctl_CurrentOutputSettings.ScaleMax = 90
        Me.ctl_CurrentOutputSettings.ScaleMaxText = "Scale max."
        Me.ctl_CurrentOutputSettings.ScaleMin = 10
        Me.ctl_CurrentOutputSettings.ScaleMinText = "Scale min."
        Me.ctl_CurrentOutputSettings.Size = New System.Drawing.Size(540, 345)
        Me.ctl_CurrentOutputSettings.TabIndex = 0
        Me.ctl_CurrentOutputSettings.TextXAxis = "Value in [unit]"
        Me.ctl_CurrentOutputSettings.TextYAxis = "Current in [mA]"
        '
        'CHARTCurrentOutputSimulation2
        '
        Me.AutoScroll = True
        Me.AutoScrollMinSize = New System.Drawing.Size(621, 436)
        Me.Controls.Add(Me.lbl_State)
        Me.Controls.Add(Me.lbl_Headline)
        Me.Controls.Add(Me.lbl_CurrentMax)
        Me.Controls.Add(Me.lbl_CurrentMin)
        Me.Controls.Add(Me.cbx_SimulateErrorCurrent)
        Me.Controls.Add(Me.btn_StartStopSimulation)
        Me.Controls.Add(Me.tbr_CurrentValue)
        Me.Controls.Add(Me.ctl_CurrentOutputSettings)
        Me.Name = "CHARTCurrentOutputSimulation2"
        Me.ShowErrorDlg = False
        Me.Size = New System.Drawing.Size(621, 436)
        CType(Me.tbr_CurrentValue, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
End Namespace
