' Switches the interface language by setting the localized text's language first, then
' broadcasting the change through MlRuntime.
Imports System.Globalization

Public Class LanguageManager
    Public Shared Sub ChangeInterfaceLangugae(ByVal language As System.Globalization.CultureInfo)
        LocalizedText.ChangeLanguage(language)
        MlRuntime.MlRuntime.BroadcastLanguageChanged()
    End Sub
End Class
