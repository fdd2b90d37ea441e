''' <summary>
''' The library's public calls on their own: the clustering with its charts, the value scaling,
''' the address conversion and the checks the dialog runs before a clustering.
''' </summary>
Public Class ClusteringTests

    ''' <summary>
    ''' xUnit builds a new instance for each test, so every test starts from a fresh workbook, with
    ''' settings and language reset by NewWorkbook.
    ''' </summary>
    Private ReadOnly sheet As Excel.Worksheet = NewWorkbook(ThreeGroups())

    <Fact>
    Public Sub DrawChartsKeepsOneChartOfEachBesideTheOutput()
        ' StartClusterizer receives only the cell values. The chart switch and the input and
        ' output addresses come from shared members, so they are set first.
        ClusterizerXLLibrary.My.MySettings.Default.CheckBoxDrawCharts = True
        ClassClusterizerXL.ClusterCellInputs = "Sheet1!A2:C13"
        ClassClusterizerXL.ClusterCellOutputs = "D2:D13"
        ' Two runs on the same sheet: the charts from the first run must be replaced, not added
        ' to.
        For run As Integer = 1 To 2
            Dim values As Object(,) = MyExcelProperties.MyExcel.Range("Sheet1!A2:C13").Value
            Dim result As Boolean
            ' An empty list from Answering means no message box opened during the run.
            Assert.Empty(Answering(Sub() result = New Clusterizer().StartClusterizer(values)))
            Assert.True(result)
        Next

        Dim charts As New Dictionary(Of String, Excel.Chart)
        For Each item As Object In sheet.ChartObjects
            ' Dictionary.Add throws on a repeated title, so a chart left over from the first run
            ' fails the test here.
            charts.Add(item.Chart.ChartTitle.Text, item.Chart)
        Next
        ' The titles differ only in case. Ordinal order puts "Avg" (65) before "avg" (97).
        Assert.Equal({"Avg", "avg"}, charts.Keys.OrderBy(Function(k) k, StringComparer.Ordinal))
        Assert.Equal(3, charts("Avg").SeriesCollection.Count)
        Assert.Equal(1, charts("avg").SeriesCollection.Count)
        ' This is the right edge of the output column, in points. Every shape must start at or
        ' beyond it, so no chart covers the written labels.
        Dim outputRight As Double = sheet.Range("D2").Left + sheet.Range("D2").Width
        For Each shape As Object In sheet.Shapes
            Assert.True(shape.Left >= outputRight)
        Next
    End Sub

    <Fact>
    Public Sub ClusterColumnsKeepTheirHeaders()
        Dim formatting As New COutputFormatting() With {.myExcel = MyExcelProperties.MyExcel}
        With formatting
            .Clusters = 3
            ' As Clusterizer.Outputs gives them: entry 0 unused, then one label per input row.
            .Myresult = New Long() {0, 1, 2, 3, 1, 2, 3, 1, 2, 3, 1, 2, 3}
            .OutputCells = "D2:D13"
            .ToOneColumn = False
            .TotalRange = "Sheet1!A2:C13"
            .InputRange = "Sheet1!A2:C13"
            .DrawCharts = False
            .PrintData()
        End With
        For cluster As Integer = 1 To 3
            Assert.EndsWith(CStr(cluster), CStr(sheet.Cells(1, 3 + cluster).Value))
            ' Row 2 is the first input row, and its label Myresult(1) is 1, so D2 holds 1 while E2
            ' and F2 hold 0.
            Assert.Equal(If(cluster = 1, 1, 0), CInt(sheet.Cells(2, 3 + cluster).Value))
        Next
    End Sub

    <Fact>
    Public Sub ScaleValueMapsOnlyValuesInsideTheSourceRange()
        Dim clusterizer As New Clusterizer()
        ' 15 lies halfway between 10 and 20, so 0.001 + 0.5 × (0.999 − 0.001) = 0.5, compared to
        ' nine decimals.
        Assert.Equal(0.5, clusterizer.ScaleValue(15, 10, 20, 0.001, 0.999), 9)
        Assert.Equal(25.0, clusterizer.ScaleValue(25, 10, 20, 0.001, 0.999))
        ' With equal source bounds, the test expects the lower target 0.001.
        Assert.Equal(0.001, clusterizer.ScaleValue(10, 10, 10, 0.001, 0.999))
    End Sub

    <Fact>
    Public Sub R1C1ConverterGivesRelativeA1Addresses()
        Dim formatting As New COutputFormatting()
        Dim app As Excel.Application = MyExcelProperties.MyExcel
        ' R2C3 is C2 and R10C5 is E10. In the second case the A1 address loses its $ signs.
        Assert.Equal("Sheet1!C2:E10", formatting.R1C1converter(app, "Sheet1!R2C3:R10C5", 1))
        Assert.Equal("Sheet1!B2:D11", formatting.R1C1converter(app, "Sheet1!$B$2:$D$11", 1))
    End Sub

    <Fact>
    Public Sub ChecksFindOverlapAndNonNumericCells()
        ' False means the ranges overlap: C5 lies inside A2:C13, while D2 does not.
        Assert.False(ClassClusterizerXL.CheckParameterFieldIntersect("Sheet1!A2:C13", "Sheet1!C5"))
        Assert.True(ClassClusterizerXL.CheckParameterFieldIntersect("Sheet1!A2:C13", "Sheet1!D2"))

        Assert.True(ClassClusterizerXL.CheckNumericData("Sheet1!A2:C13"))
        Assert.Null(ClassClusterizerXL.ErrorNotNumerickAddress)
        ' Cells(7, 3) is C7. The address is reported without a sheet name or $ signs.
        sheet.Cells(7, 3) = "x"
        Assert.False(ClassClusterizerXL.CheckNumericData("Sheet1!A2:C13"))
        Assert.Equal("C7", ClassClusterizerXL.ErrorNotNumerickAddress)
        ' An emptied cell fails the check as well, at the same address.
        sheet.Range("C7").Value = Nothing
        Assert.False(ClassClusterizerXL.CheckNumericData("Sheet1!A2:C13"))
        Assert.Equal("C7", ClassClusterizerXL.ErrorNotNumerickAddress)
    End Sub

End Class
