Option Strict Off
Option Explicit On 

Imports System
Imports System.Windows.Forms
Imports JALDETO.GUI
Imports MIDETRA.DTM.PrivateFunctions


''' <summary>
''' Panel showing an image named by the first argument and, when a second argument exists, its
''' value as text beside it.
''' </summary>
Friend Class CShowPrmBitMapAndText

    Public Sub New(ByVal a_args() As MIDETRA.DTM.PrivateFunctions.IFunctionArgument, ByVal a_env As MIDETRA.DTM.PrivateFunctions.IAppEnvironment)
        MyBase.New(a_args, a_env)

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        ' The designer colours are replaced by the panel background.
        PictureBox1.BackColor = Me.BackColor
        Label1.BackColor = Me.BackColor

        UpdateGUI()
        ' Add any initialization after the InitializeComponent() call
    End Sub

    Public Sub New()
        MyBase.New()

        'This is needed for Framework designtime support.

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call.

    End Sub

    Private Sub UpdateGUI()
        ' Without arguments the whole panel is hidden.
        If IsNothing(FunctionArguments) Then
            Me.Visible = False
            Exit Sub
        End If

        'Update Image
        Dim FileName As String = FunctionArguments(0).Value
        With PictureBox1
            Try
                ' Hidden first so that an empty name or a failed load leaves the picture
                ' hidden.
                .Visible = False
                If FileName <> "" Then
                    FileName = AppEnvironment.AppPath & "\Resources\PrivateImages\" & FileName
                    FileName = FileName.Replace("\", IO.Path.DirectorySeparatorChar)
                    Dim oldImage As System.Drawing.Image = .Image
                    .Image = System.Drawing.Image.FromFile(FileName)
                    If oldImage IsNot Nothing Then oldImage.Dispose()
                    .Visible = True
                End If
            Catch ex As Exception
                .Visible = False
            End Try
        End With
        'Update Text
        If FunctionArguments.Length > 1 Then
            Label1.Text = FunctionArguments(1).Value
            Label1.Visible = True
        Else
            Label1.Visible = False
            PictureBox1.Dock = System.Windows.Forms.DockStyle.Fill
        End If

        If PictureBox1.Visible = False Then

        End If
    End Sub

#Region " Methods for Dataupdate for External Control "

    ''' <summary>
    ''' Runs again after each external data update so image and text follow the new argument
    ''' values.
    ''' </summary>
    Private Sub DataToExternalControlUpdated() Handles MyBase.UpdateDataToExternalControlFinished
        UpdateGUI()
    End Sub

#End Region
End Class
