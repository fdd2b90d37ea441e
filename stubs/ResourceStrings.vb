' Stands in for ResourceStrings, the maker's table of strings hidden behind numeric ids, which
' cannot be had. The ids are not decoded: every id gives String.Empty. Callers pass it as the
' default to LocalizedText, which holds the texts, or use it as a title, label or format.

''' <summary>The hidden-string table: gives an empty string for every id.</summary>
Public Class ResourceStrings

    ''' <summary>The string for id; always String.Empty here.</summary>
    Public Shared Function GetString(ByVal id As Integer) As String
        Return String.Empty
    End Function

    ''' <summary>The string for id; always String.Empty here.</summary>
    Public Shared Function au(ByVal id As Integer) As String
        Return String.Empty
    End Function
End Class
