Partial Class CDtmGUIControl

    '   The component overrides System.Windows.Forms.UserControl to dispose the 
    '   component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If (disposing) Then
            If (Not (components) Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    '   Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        components = New System.ComponentModel.Container()
        Me.Name = "CDtmGUIControl"
        Me.Size = New System.Drawing.Size(776, 640)
    End Sub

End Class
