' A legend entry for one trend: a caption next to a colour swatch. Clicking the swatch opens a
' colour dialog preset to the current colour and raises SelectedColorChanged with the new colour
' only if the picked colour differs from the swatch, letting the owner recolour the matching
' trend.
Option Strict On

Public Class CTrendLabel
    Inherits System.Windows.Forms.UserControl

    Public Sub New()
        MyBase.New()

        InitializeComponent()
    End Sub

#Region " User Implementation "
    ''' <summary>
    ''' Set or get Color 
    ''' </summary>
    ''' <value>Color of the trend</value>
    Public Property Color() As System.Drawing.Color
        Get
            ' The colour lives only in the swatch's background; no separate field holds it.
            Return lbl_ColorSelection.BackColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            lbl_ColorSelection.BackColor = Value
        End Set
    End Property

    ''' <summary>
    ''' Set or get Caption 
    ''' </summary>
    ''' <value>text caption</value>
    Public Property Caption() As String
        Get
            Return lbl_Caption.Text
        End Get
        Set(ByVal Value As String)
            lbl_Caption.Text = Value
        End Set
    End Property

    Public Delegate Sub SelectedColorChangedEventHandler(ByVal sender As CTrendLabel, ByVal a_Color As System.Drawing.Color)
    Public Event SelectedColorChanged As SelectedColorChangedEventHandler

    Private Sub lbl_ColorSelection_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lbl_ColorSelection.Click
        Using l_ColorDialog As New ColorDialog

        l_ColorDialog.Color = lbl_ColorSelection.BackColor
        ' The dialog result is not checked; whether the event fires depends only on the dialog's
        ' Color compared with the swatch.
        l_ColorDialog.ShowDialog()
        If Not l_ColorDialog.Color.Equals(lbl_ColorSelection.BackColor) Then
            ' The swatch is updated before the event is raised, so handlers reading Color already
            ' see the new value.
            lbl_ColorSelection.BackColor = l_ColorDialog.Color
            RaiseEvent SelectedColorChanged(Me, lbl_ColorSelection.BackColor)
        End If
        End Using
    End Sub

#End Region

End Class
