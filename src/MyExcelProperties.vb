' Holds one shared Excel application reference, Nothing until assigned, readable and writable
' program-wide.
Imports Microsoft.Office.Interop
Public Class MyExcelProperties
    Public Shared Property MyExcel() As Excel.Application
End Class
