' Hosts a TankDgmPixBox inside a user control and forwards the image path to it, so the inner box
' loads the tank bitmap that its drawing starts from.
Option Strict On
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Windows.Forms

Namespace ExternalControls
Public Class TankDiagram
    Inherits System.Windows.Forms.UserControl

    Private _ImagePath As String = String.Empty

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

    Public Property ImagePath() As String
        Get
            Return _ImagePath
        End Get
        Set(ByVal Value As String)
            _ImagePath = Value
            '
            ' update the ImagePath of the inner control
            _TankPix.ImagePath = Value
        End Set
    End Property

    Public Property TankPix() As TankDgmPixBox
        Get
            Return _TankPix
        End Get
        Set(ByVal Value As TankDgmPixBox)
            ' The path already stored is not passed to a replacement box; only later ImagePath
            ' assignments reach it.
            _TankPix = Value
        End Set
    End Property

End Class

End Namespace
