Partial Class CLvlDistTrend
    Inherits System.Windows.Forms.UserControl

#Region "Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        InitializeComponent()
    End Sub

    ''' <summary>Required by the Windows Form Designer.</summary>
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.CTrendControl1 = New CTrendControl
        Me.SuspendLayout()
        '
        'CTrendControl1
        '
        Me.CTrendControl1.CursorPosition = -1
        Me.CTrendControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CTrendControl1.Location = New System.Drawing.Point(0, 0)
        Me.CTrendControl1.Name = "CTrendControl1"
        Me.CTrendControl1.ShapesVisible = False
        Me.CTrendControl1.Size = New System.Drawing.Size(293, 245)
        Me.CTrendControl1.TabIndex = 0
        Me.CTrendControl1.TrendMode = PrFunc_ha45d001.CTrendControl.e_TrendMode.etm_ShowBlockNumbers
        Me.CTrendControl1.XAxisCaption = "Axis X"
        Me.CTrendControl1.XScale = 1
        Me.CTrendControl1.XValue = 0
        Me.CTrendControl1.YAxisCaption = "Axis Y"
        '
        'CLvlDistTrend
        '
        Me.AutoScroll = True
        Me.Controls.Add(Me.CTrendControl1)
        Me.Name = "CLvlDistTrend"
        Me.Size = New System.Drawing.Size(293, 245)
        Me.ResumeLayout(False)

    End Sub

    ''' <summary>Overrides dispose so that it cleans up the component list.</summary>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)

        If m_TrendContainer IsNot Nothing Then
            m_TrendContainer.OnControlClosed(Me.MY_NAME)
            m_TrendContainer = Nothing
        End If

        If m_ConfigControl IsNot Nothing Then
            m_ConfigControl.Dispose()
        End If
    End Sub

    Friend WithEvents CTrendControl1 As CTrendControl
#End Region

End Class
