Namespace Global.JALDETO.GUI

    ''' <summary>The colours of the DTM's style guide.</summary>
    Public NotInheritable Class CStyleGuideColors

        ''' <summary>Background of a panel in the application area.</summary>
        Public Shared ReadOnly COLOR_BACK_APP_AREA As Color = Color.White
        ''' <summary>Headers and bars that orient the user.</summary>
        Public Shared ReadOnly COLOR_BACK_ORIENTATION As Color = Color.FromArgb(203, 225, 241)
        ''' <summary>Navigation elements: separators, the current wizard step.</summary>
        Public Shared ReadOnly COLOR_NAVIGATION As Color = Color.SkyBlue

    End Class

End Namespace
