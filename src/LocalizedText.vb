Imports System.Globalization

''' <summary>
''' Interface texts by numeric id. Each language's table is the embedded StringResources (English
''' neutral, Russian satellite), keyed "Text" followed by the id; the language is the one
''' ChangeLanguage set, English until then.
''' </summary>
Public Class LocalizedText

    ''' <summary>
    ''' The languages offered in the dialog's language list.
    ''' </summary>
    Public Shared ReadOnly Languages As CultureInfo() = {New CultureInfo("en"), New CultureInfo("ru")}

    ''' <summary>
    ''' Switches the language of the texts; Nothing returns to English.
    ''' </summary>
    Public Shared Sub ChangeLanguage(language As CultureInfo)
        StringResources.Culture = language
    End Sub

    ''' <summary>
    ''' The text with the given id, or defaultText where no table has it.
    ''' </summary>
    Public Shared Function GetMessage(id As Integer, Optional defaultText As String = "") As String
        Return GetResourceString(id, defaultText)
    End Function

    ''' <summary>
    ''' The text with the given id in the current language. A text the language lacks comes from
    ''' the English table, then from defaultText (Nothing gives an empty string).
    ''' </summary>
    Public Shared Function GetResourceString(id As Integer, defaultText As String) As String
        ' The resource manager itself falls back from the satellite to the neutral English table.
        Dim text As String = StringResources.ResourceManager.GetString("Text" & id.ToString(CultureInfo.InvariantCulture),
                                                                       If(StringResources.Culture, Languages(0)))
        If String.IsNullOrEmpty(text) Then text = If(defaultText, String.Empty)
        Return text
    End Function

End Class
