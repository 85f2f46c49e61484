Imports MIDETRA.DTM.PrivateFunctions
Imports JALDETO.GUI

''' <summary>What the parts of HARTLib share: the translator with HARTLib's dictionary, and the error categories.</summary>
Public Class CGlobals

    ''' <summary>The category of a status; its value is the index of its icon.</summary>
    Public Enum eErrorCategory
        ecInformation = 0
        ecWarning = 1
        ecError = 2
    End Enum

    ''' <summary>A translator for the environment's language with HARTLib's dictionary.</summary>
    Public Shared Function GetTranslator(ByVal a_env As IAppEnvironment) As CJaldetoPrivateGUITranslator
        Dim translator As New CJaldetoPrivateGUITranslator(a_env)
        translator.AddDictionaryFile("HARTLibDictionary")
        translator.RunTranslation(a_env.Language)
        Return translator
    End Function

End Class
