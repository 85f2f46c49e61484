Option Strict Off
Option Explicit On 

Imports System
Imports System.Windows.Forms
Imports JALDETO.GUI
Imports MIDETRA.DTM.PrivateFunctions


''' <summary>
''' Panel showing an image whose file name comes from the first argument.
''' </summary>
Friend Class CShowPrmBitMap

    Public Sub New(ByVal a_args() As MIDETRA.DTM.PrivateFunctions.IFunctionArgument, ByVal a_env As MIDETRA.DTM.PrivateFunctions.IAppEnvironment)
        MyBase.New(a_args, a_env)

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Load Image
        If Not LoadImage((a_args(0).Value)) Then

        End If

        ' Add any initialization after the InitializeComponent() call
    End Sub

    Public Sub New()
        MyBase.New()

        'This is needed for Framework designtime support.

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call.

    End Sub

#Region " Load Image "

    ''' <summary>
    ''' Returns True only when the image loaded. An empty name or any load failure hides the
    ''' whole panel rather than showing an empty box.
    ''' </summary>
    Private Function LoadImage(ByVal FileName As String) As Boolean
        Dim result As Boolean = False
        If FileName = "" Then
            Me.Visible = False
            LoadImage = result
            Exit Function
        End If
        'Load Image
        FileName = AppEnvironment.AppPath & "\Resources\PrivateImages\" & FileName
        FileName = FileName.Replace("\", IO.Path.DirectorySeparatorChar)
        With PictureBox1
            Try
                Dim oldImage As System.Drawing.Image = .Image
                .Image = System.Drawing.Image.FromFile(FileName)
                If oldImage IsNot Nothing Then oldImage.Dispose()
                Me.Visible = True
                result = True
            Catch ex As Exception
                Me.Visible = False
            End Try
        End With
        LoadImage = result
    End Function

#End Region

    ''' <summary>
    ''' Reloads the image from the updated first argument.
    ''' </summary>
    Public Overrides Sub UpdateDataToExternalControl(ByVal a_args() As IFunctionArgument, ByVal a_env As IAppEnvironment)
        LoadImage((a_args(0).Value))
    End Sub
End Class
