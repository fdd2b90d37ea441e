' Stands in for MlRuntime, the maker's localization runtime, which cannot be had. Only its
' broadcast of a language change is here, as src/LanguageManager.vb and the dialog use it.
Namespace MlRuntime

    ''' <summary>Tells every listener that the interface language has changed.</summary>
    Public Class MlRuntime

        ''' <summary>Raised by BroadcastLanguageChanged.</summary>
        Public Shared Event LanguageChanged()

        ''' <summary>Raises LanguageChanged.</summary>
        Public Shared Sub BroadcastLanguageChanged()
            RaiseEvent LanguageChanged()
        End Sub
    End Class

End Namespace
