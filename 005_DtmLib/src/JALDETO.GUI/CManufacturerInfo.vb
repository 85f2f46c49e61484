Namespace Global.JALDETO.GUI

    ''' <summary>What the DTM shows of its maker.</summary>
    Public Class CManufacturerInfo

        Public Sub New(ByVal a_env As MIDETRA.DTM.PrivateFunctions.IAppEnvironment)
        End Sub

        ''' <summary>Colour of the maker's identification area.</summary>
        Public ReadOnly Property IdentificationAreaBackColor() As Color
            Get
                Return Color.FromArgb(0, 94, 160)
            End Get
        End Property

    End Class

End Namespace
