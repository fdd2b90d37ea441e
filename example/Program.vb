' The example host: it does Excel's part around the add-in. It holds a workbook in the stand-in
' Excel (stubs/), assigns MyExcelProperties.MyExcel, calls one entry point of ClassClusterizerXL,
' keeps the message loop running while a dialog is open, then prints Sheet1 as CSV.
Imports System.Windows.Forms
Imports ClusterizerXLLibrary
Imports Microsoft.Office.Interop

''' <summary>
''' Usage: Example &lt;clusterize|register|update&gt; [data.csv]
''' </summary>
Public Module Program

    Public Function Main(args As String()) As Integer
        If args.Length = 0 OrElse Array.IndexOf({"clusterize", "register", "update"}, args(0)) < 0 Then
            Console.Error.WriteLine("usage: Example <clusterize|register|update> [data.csv]")
            Return 2
        End If
        Dim app As New Excel.Application()
        Dim sheet As Excel.Worksheet = app.ActiveSheet
        If args.Length > 1 Then
            Dim row As Integer = 0
            For Each line As String In IO.File.ReadAllLines(args(1))
                row += 1
                Dim fields As String() = line.Split(","c)
                For col As Integer = 1 To fields.Length
                    Dim number As Double
                    If Double.TryParse(fields(col - 1), Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, number) Then
                        sheet.Cells(row, col) = number
                    Else
                        sheet.Cells(row, col) = fields(col - 1)
                    End If
                Next
            Next
        End If
        MyExcelProperties.MyExcel = app

        Dim addIn As New ClassClusterizerXL() With {.GroupNameProduct = "Clusterizer", .GroupProduct = 1}
        Select Case args(0)
            Case "clusterize" : addIn.RunClusterizerXL()
            Case "register" : addIn.RunRegistration()
            Case "update" : addIn.RunAutoupdate()
        End Select
        ' A real message loop, so that dialog keys such as Enter reach the open forms.
        Dim messageLoop As New ApplicationContext()
        AddHandler Application.Idle, Sub() If Application.OpenForms.Count = 0 Then messageLoop.ExitThread()
        Application.Run(messageLoop)

        Dim values As Object = sheet.UsedRange.Value
        If TypeOf values Is Object(,) Then
            For r As Integer = 1 To UBound(values, 1)
                Dim cells As New List(Of String)
                For c As Integer = 1 To UBound(values, 2)
                    cells.Add(Convert.ToString(values(r, c), Globalization.CultureInfo.InvariantCulture))
                Next
                Console.WriteLine(String.Join(",", cells))
            Next
        ElseIf values IsNot Nothing Then
            Console.WriteLine(values)
        End If
        Return 0
    End Function

End Module
