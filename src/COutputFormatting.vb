' Writes a clustering result into an Excel worksheet and builds per-cluster statistics, fills,
' borders, an autofilter and two formatted charts around the input data. A caller sets myExcel
' first, because InputRange and TotalRange resolve addresses through it. The caller then sets the
' label array, cluster count, output address and option flags, and finally calls PrintData, which
' runs the steps in a fixed order. Each statistics block is written at ResultRange and then moves
' it down by NumClusters rows, so the blocks stack under each other. Charts are found again only
' by their titles "Avg" and "avg", which RemoveShapes, StartDrawing and FinishingTouches all match
' on.
Option Explicit On
Option Infer Off
Imports System.Reflection
Imports Microsoft.Office.Core
Imports Excel = Microsoft.Office.Interop.Excel
Public Class COutputFormatting
    ''' <summary>
    ''' XMaxChartObject and YMaxChartObject are the left edge and the next top position at which
    ''' FinishingTouches stacks charts. HeaderRange is the header cell or header row they are
    ''' measured from.
    ''' </summary>
    Private XMaxChartObject As Double, YMaxChartObject As Double, HeaderRange As Excel.Range
    Private ExcelApp As Excel.Application
    ''' <summary>
    ''' Despite the name, these entries are passed on as Excel ColorIndex values for cell interiors
    ''' through SetColorCells, for series borders, and for line markers. Lookups through
    ''' InitialiseShapesByClass reach only entries 0 to 14, while ModifyChartObject indexes the
    ''' array directly with 1 to 15.
    ''' </summary>
    Private ArrayShapesByClass(0 To 15) As Long
    ''' <summary>
    ''' RGB values for chart lines and column bars, read only through InitialiseFillColors, so only
    ''' entries 0 to 14 are ever used.
    ''' </summary>
    Private ArrayFillColors(0 To 15) As Long
    ''' <summary>
    ''' Set by the constructor and the write-only properties; PrintData and the methods it calls
    ''' read them to decide which steps run.
    ''' </summary>
    Private ChartStart As Boolean, SortingStart As Boolean, FilterStart As Boolean
    Private colorStart As Boolean = True
    ''' <summary>
    ''' The input data, one row per item. Row i belongs to the cluster ResultArray(i), and every
    ''' statistic, fill and sort walks the rows with that pairing.
    ''' </summary>
    Private ChartRange As Excel.Range
    Private ClusterWeightStart As Boolean = True
    Private WeightAverage As Boolean
    Private CalculateMaximum As Boolean = True
    Private CalculateMinimum As Boolean = True
    Private CalculateAverage As Boolean = True
    ''' <summary>
    ''' ResultArray is read late-bound from index 1 up. Each label is used as a 1-based cluster
    ''' number: label minus 1 indexes arrays sized NumClusters, so labels are expected between 1 and
    ''' NumClusters. OutputAddress is kept as text; its top-left cell takes the first result row,
    ''' and the row above it takes the headers.
    ''' </summary>
    Private NumClusters As Long, ResultArray As Object, OutputAddress As String
    ''' <summary>
    ''' True writes the labels into one column; False writes one 0/1 column per cluster.
    ''' </summary>
    Private OutputToOneColumn As Boolean = True
    ''' <summary>
    ''' Row cursor for the statistics blocks. TotalRange sets it, and each block method writes at it
    ''' and then moves it down past its own rows.
    ''' </summary>
    Private ResultRange As Excel.Range

    ''' <summary>
    ''' Fills the two class lookup tables and turns sorting and the autofilter off and charts on.
    ''' Colouring, averages, minimums, maximums and cluster weights are on through their field
    ''' initialisers; weighted averages start off.
    ''' </summary>
    Public Sub New()
        ArrayShapesByClass(0) = 35
        ArrayShapesByClass(1) = 36
        ArrayShapesByClass(2) = 50
        ArrayShapesByClass(3) = 38
        ArrayShapesByClass(4) = 39
        ArrayShapesByClass(5) = 40
        ArrayShapesByClass(6) = 10
        ArrayShapesByClass(7) = 34
        ArrayShapesByClass(8) = 16
        ArrayShapesByClass(9) = 45
        ArrayShapesByClass(10) = 41
        ArrayShapesByClass(11) = 3
        ArrayShapesByClass(12) = 5
        ArrayShapesByClass(13) = 6
        ArrayShapesByClass(14) = 14
        ArrayShapesByClass(15) = 37
        '
        ArrayFillColors(0) = 13434828
        ArrayFillColors(1) = 10092543
        ArrayFillColors(2) = 6723891
        ArrayFillColors(3) = 13408767
        ArrayFillColors(4) = 16751052
        ArrayFillColors(5) = 10079487
        ArrayFillColors(6) = 32768
        ArrayFillColors(7) = 16777164
        ArrayFillColors(8) = 8421504
        ArrayFillColors(9) = 39423
        ArrayFillColors(10) = 16737843
        ArrayFillColors(11) = 255
        ArrayFillColors(12) = 16711680
        ArrayFillColors(13) = 65535
        ArrayFillColors(14) = 8421376
        ArrayFillColors(15) = 16764057
        '
        FilterStart = False
        SortingStart = False
        ChartStart = True
    End Sub
#Region "Interfaces"
    ''' <summary>
    ''' Set this before InputRange, TotalRange or PrintData, because those resolve addresses and
    ''' ranges through this application object.
    ''' </summary>
    Property myExcel() As Excel.Application
        Get
            Return Me.ExcelApp
        End Get
        Set(ByVal Value As Excel.Application)
            Me.ExcelApp = Value
        End Set
    End Property
    ''' <summary>
    ''' Filled by PrintToOneColumn with the relative A1 address of the header cell above the label
    ''' column; the per-cluster layout leaves it unset.
    ''' </summary>
    Property AddressFieldClusters() As String
    WriteOnly Property DrawCharts() As Boolean
        Set(ByVal Value As Boolean)
            Me.ChartStart = Value
        End Set
    End Property
    WriteOnly Property SortData() As Boolean
        Set(ByVal Value As Boolean)
            Me.SortingStart = Value
        End Set
    End Property
    WriteOnly Property SetAutofilter() As Boolean
        Set(ByVal Value As Boolean)
            Me.FilterStart = Value
        End Set
    End Property
    WriteOnly Property SetColors() As Boolean
        Set(ByVal Value As Boolean)
            Me.colorStart = Value
        End Set
    End Property
    ''' <summary>
    ''' The address is turned into a Range at once, so myExcel must already be set, and an address
    ''' without a sheet part resolves on the sheet active at this moment.
    ''' </summary>
    WriteOnly Property InputRange() As String
        Set(ByVal Value As String)
            Me.ChartRange = Me.ExcelApp.Range(Value)
        End Set
    End Property
    WriteOnly Property CalculateClusterWeight() As Boolean
        Set(ByVal Value As Boolean)
            Me.ClusterWeightStart = Value
        End Set
    End Property
    WriteOnly Property CalculateWeightedAverages() As Boolean
        Set(ByVal Value As Boolean)
            Me.WeightAverage = Value
        End Set
    End Property
    WriteOnly Property CalculateMaximums() As Boolean
        Set(ByVal Value As Boolean)
            Me.CalculateMaximum = Value
        End Set
    End Property
    WriteOnly Property CalculateMinimums() As Boolean
        Set(ByVal Value As Boolean)
            Me.CalculateMinimum = Value
        End Set
    End Property
    WriteOnly Property CalculateAverages() As Boolean
        Set(ByVal Value As Boolean)
            Me.CalculateAverage = Value
        End Set
    End Property
    WriteOnly Property Clusters() As Long
        Set(ByVal Value As Long)
            Me.NumClusters = Value
        End Set
    End Property
    ''' <summary>
    ''' StartSorting writes the labels back into this object in sorted order, so every later step
    ''' reads the sorted labels.
    ''' </summary>
    WriteOnly Property Myresult() As Object
        Set(ByVal Value As Object)
            Me.ResultArray = Value
        End Set
    End Property
    ''' <summary>
    ''' Not resolved here; each print and drawing step converts the text with R1C1converter when it
    ''' runs.
    ''' </summary>
    WriteOnly Property OutputCells() As String
        Set(ByVal Value As String)
            Me.OutputAddress = Value
        End Set
    End Property
    WriteOnly Property ToOneColumn() As Boolean
        Set(ByVal Value As Boolean)
            Me.OutputToOneColumn = Value
        End Set
    End Property
    ''' <summary>
    ''' Maps a class number to a ColorIndex through the remainder by 15, so labels keep cycling
    ''' through entries 0 to 14. Class 3 gives entry 3, which is 38, and class 15 wraps to entry 0,
    ''' which is 35.
    ''' </summary>
    Private Function InitialiseShapesByClass(ByVal Classes As Long) As Long
        InitialiseShapesByClass = Me.ArrayShapesByClass(Classes Mod 15)
    End Function
    ''' <summary>
    ''' Uses the same remainder rule for RGB fills, so index 16 gives entry 1 and the same colour as
    ''' index 1.
    ''' </summary>
    Private Function InitialiseFillColors(ByVal Classes As Long) As Long
        InitialiseFillColors = Me.ArrayFillColors(Classes Mod 15)
    End Function
    ''' <summary>
    ''' Places the statistics cursor one row below the given range, starting at its first column and
    ''' one column wider for labels. For "B2:D11" (10 rows, 3 columns), Offset(10, 1) lands on C12,
    ''' Cells(1, 0) steps back to B12, and Resize gives B12:E12. The block methods write labels at
    ''' column ChartRange.Columns.Count + 1, so this range is expected to have ChartRange's width.
    ''' </summary>
    WriteOnly Property TotalRange() As String
        Set(ByVal Value As String)
            Dim StartRange As Excel.Range, RowStart As String = Nothing
            ' The last argument, 1, equals xlA1, so the converter takes its R1C1-to-A1 branch and
            ' normalises each corner to a relative A1 address.
            RowStart = Me.R1C1converter(Me.ExcelApp, Value, 1)
            StartRange = Me.ExcelApp.Range(RowStart)
            With StartRange
                Me.ResultRange = .Offset(.Rows.Count, 1).Cells(1, 0).Resize(1, .Columns.Count + 1)
            End With
        End Set
    End Property
    ''' <summary>
    ''' The order of steps matters. Old "Avg"/"avg" charts are removed first so a rerun does not
    ''' pile them up. Sorting comes before output so the printed labels follow the sorted rows. The
    ''' output step sets HeaderRange, which FinishingTouches needs at the end. The blocks take
    ''' ResultRange rows in this order: averages, relative deviations, minimums, maximums, cluster
    ''' weights. Errors raised by the print steps are not caught here and reach the caller.
    ''' </summary>
    Public Sub PrintData()
        Me.RemoveShapes()
        ' Different options for printing a matrix on Excel
        If Me.SortingStart Then Me.StartSorting()
        '
        ' ------------------ To print all the results per cluster column format together with averages,
        ' ------------------ weighted averages, minimums, maximums and cluster weights.
        '
        Me.StartFiltered()
        ' Each enabled block takes NumClusters rows, so switching one off moves the blocks below
        ' it up.
        If Me.CalculateAverage Then Me.PrintAverages()
        If Me.WeightAverage Then Me.PrintWeightedAverages()
        If Me.CalculateMinimum Then Me.PrintMinimums()
        If Me.CalculateMaximum Then Me.PrintMaximums()
        If Me.ClusterWeightStart Then Me.PrintClusterWeight()

        ' Colours the input rows; when colorStart is set, the output cells and statistics rows
        ' were already coloured by their own methods.
        If Me.colorStart Then Me.StartColorFill()

        ' The charts were created inside the deviation and weight blocks; this step only moves and
        ' sizes them.
        If Me.ChartStart Then Me.StartDrawing()

        Me.FinishingTouches()
    End Sub
    ''' <summary>
    ''' Stacks the charts to the right of HeaderRange, 200 points apart and 350 wide. With a header
    ''' Left of 100, Width 50 and Top 15, the first chart goes to Left 150, Top 15, and the second
    ''' to Top 215. These Top and Left values replace the ones StartDrawing set just before, while
    ''' its heights stay. Errors are ignored statement by statement. The shapes come from
    ''' MyExcelProperties.MyExcel's active sheet, not from the ExcelApp field.
    ''' </summary>
    Private Sub FinishingTouches()
        On Error Resume Next
        Dim Iteration As Integer
        ' HeaderRange is the header cell above the output column, or the header row above the
        ' cluster columns, set by PrintToOneColumn or PrintToClusterColumns. Charts go to its
        ' right, starting level with its top.
        With Me.HeaderRange
            Me.XMaxChartObject = CDbl(.Left + .Width)
            Me.YMaxChartObject = CDbl(.Top)
        End With
        With MyExcelProperties.MyExcel.ActiveSheet
            ' Shapes are walked by index and only moved, never deleted, so the count stays valid
            ' for the whole loop.
            For Iteration = 1 To MyExcelProperties.MyExcel.ActiveSheet.Shapes.Count
                With MyExcelProperties.MyExcel.ActiveSheet.Shapes.Item(Iteration)
                    ' Only embedded charts titled "Avg" or "avg" are moved; other shapes keep
                    ' their place.
                    If .Type = MsoShapeType.msoChart Then
                        If .DrawingObject.Chart.HasTitle Then
                            If .DrawingObject.Chart.ChartTitle.Text = "Avg" Or .DrawingObject.Chart.ChartTitle.Text = "avg" Then
                                .Top = Me.YMaxChartObject
                                Me.YMaxChartObject += 200
                                .Left = Me.XMaxChartObject
                                .Width = 350
                            End If
                        End If
                    End If
                End With
            Next Iteration
        End With
    End Sub
    ''' <summary>
    ''' Sorts the sheet rows by cluster label. The labels are placed in the column just right of
    ''' ChartRange for the sort, read back in sorted order, and the column's own values are put
    ''' back. Any failure is cleared and the sort is skipped without raising; the rows that got a
    ''' label by then get their own values back.
    ''' </summary>
    Private Sub StartSorting()
        On Error GoTo PrintError1
        Dim SortRange As Excel.Range
        Dim i As Long
        Dim SheetName As String
        'To print the data in one order by sorting the input range by the result column
        SortRange = Me.ChartRange.Offset(0, 1 - Me.ChartRange.Column).Resize(Me.ChartRange.Rows.Count, _
                                                                             Me.ChartRange.Columns.Count + Me.ChartRange.Column)
        Dim tmpRows As Integer = SortRange.Rows.Count, tmpColumns As Integer = SortRange.Columns.Count
        Dim SortKey As Excel.Range = SortRange.Cells(1, tmpColumns)
        ' Zero-based copy of the label column's own values; row i is kept at index i - 1.
        Dim SavedValues As Object = New Object(tmpRows - 1) {}
        For i = 1 To tmpRows
            If SortRange.Cells(i, tmpColumns).Value Is Nothing Then
                SavedValues(i - 1) = Nothing
            Else
                SavedValues(i - 1) = SortRange.Cells(i, tmpColumns).Value
            End If
            ' ResultArray(i) is paired with row i here, which is why the array is read from index
            ' 1.
            SortRange.Cells(i, tmpColumns) = Me.ResultArray(i)
        Next i

        SheetName = SortRange.Parent.Name.ToString
        With Me.myExcel.Worksheets(SheetName)
            .Sort.SortFields.Clear()
            ' The label column is the only key, ascending by value, so rows end up grouped by
            ' cluster number.
            .Sort.SortFields.Add(Key:=SortKey, SortOn:=Excel.XlSortOn.xlSortOnValues, Order:=Excel.XlSortOrder.xlAscending, DataOption:=Excel.XlSortDataOption.xlSortNormal)
            With .Sort
                .SetRange(SortRange)
                ' With xlGuess, Excel decides whether the first row is a header; if it treats it
                ' as one, that row stays in place and is not sorted.
                .Header = Excel.XlYesNoGuess.xlGuess
                .MatchCase = False
                .Orientation = Excel.Constants.xlTopToBottom
                .SortMethod = Excel.XlSortMethod.xlPinYin
                .Apply()
            End With
        End With
        With SortRange
            ' Reading back restores the pairing: after this loop, ResultArray(i) is again the
            ' label of what is now row i. The saved values go back by row position, not to
            ' wherever their rows moved.
            For i = 1 To tmpRows
                If SortRange.Cells(i, tmpColumns).Value Is Nothing Then
                    Me.ResultArray(i) = Nothing
                Else
                    Me.ResultArray(i) = SortRange.Cells(i, tmpColumns).Value
                End If
                .Cells(i, tmpColumns).Value = SavedValues(i - 1)
            Next i
        End With
        Exit Sub
PrintError1:
        ' The error is not passed on, so PrintData continues with the output step.
        Err.Clear()
        ' The first i - 1 rows hold a label: all of them when the sort itself failed, those before
        ' the failing row when writing the labels failed.
        Dim labelledRows As Long = i - 1
        For i = 1 To labelledRows
            SortRange.Cells(i, tmpColumns).Value = SavedValues(i - 1)
        Next i
    End Sub

    ''' <summary>
    ''' Fills each whole input row with its cluster's ColorIndex. No handler is set here, so a
    ''' failure in this loop reaches PrintData's caller.
    ''' </summary>
    Private Sub StartColorFill()
        Dim Iteration As Long
        For Iteration = 1 To Me.ChartRange.Rows.Count
            Me.SetColorCells(Me.ChartRange.Cells(Iteration, 1).Resize(1, Me.ChartRange.Columns.Count), Me.InitialiseShapesByClass(CLng(Me.ResultArray(Iteration))))
        Next Iteration
    End Sub
    Private Sub StartFiltered()
        ' The results are written either into one column or into one column per cluster,
        ' with the autofilter set on the first line
        If Me.OutputToOneColumn Then
            Me.PrintToOneColumn()
        Else
            Me.PrintToClusterColumns()
        End If
    End Sub
    ''' <summary>
    ''' Writes the labels under a bold header in the row above the output address and records that
    ''' header as HeaderRange. It then colours each label cell and sets or clears the autofilter on
    ''' the header row.
    ''' </summary>
    Private Sub PrintToOneColumn()
        ' The header writes run under Resume Next, so a failure there leaves the header incomplete
        ' without stopping the labels.
        On Error Resume Next
        Dim Iteration As Long
        Dim OutputRange As Excel.Range = Me.ExcelApp.Range(Me.R1C1converter(Me.ExcelApp, Me.OutputAddress, 1))
        ' Cells(0, 1) is the cell one row above the output range's top-left cell.
        With OutputRange.Cells(0, 1)
            .Value = ResourceStrings.au(1483906811)
            Me.AddressFieldClusters = .Address(False, False)
            .Font.Bold = True
        End With
        Me.HeaderRange = OutputRange.Cells(0, 1)
        On Error GoTo PrintError
        ' The entry at LBound is skipped, and entry i goes to row i of the output range: with
        ' LBound 0 and UBound 10, entries 1 to 10 fill rows 1 to 10.
        For Iteration = LBound(Me.ResultArray, 1) + 1 To UBound(Me.ResultArray, 1)
            OutputRange.Cells(Iteration, 1).Value = Me.ResultArray(Iteration)
            If Me.colorStart Then
                Me.SetColorCells(OutputRange.Cells(Iteration, 1), Me.InitialiseShapesByClass(CLng(Me.ResultArray(Iteration))))
            End If
        Next Iteration
        Me.ApplyAutoFilter(OutputRange)
        Exit Sub
PrintError:
        ' A custom error, vbObjectError + 100, replaces whatever failed; its source and
        ' description come from resource strings.
        Err.Raise(vbObjectError + 100, ResourceStrings.au(1483906696), ResourceStrings.au(1483906418), Nothing, Nothing)
    End Sub
    ''' <summary>
    ''' Range.AutoFilter with no arguments toggles the filter, so it is called only when the sheet's
    ''' state differs from FilterStart. It turns the filter on when FilterStart is set and no filter
    ''' exists, and off when FilterStart is clear and a filter exists. The state is read from the
    ''' active sheet, and the range is moved one row up so the filter sits on the header row.
    ''' </summary>
    Private Sub ApplyAutoFilter(ByVal FilterRange As Excel.Range)
        On Error Resume Next
        If Me.FilterStart Then
            If Not Me.ExcelApp.ActiveSheet.AutoFilterMode Then
                FilterRange.Offset(-1, 0).AutoFilter()
            End If
        Else
            If Me.ExcelApp.ActiveSheet.AutoFilterMode Then
                FilterRange.Offset(-1, 0).AutoFilter()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Writes one column per cluster: each row gets 1 under its own cluster and 0 elsewhere, so
    ''' with 3 clusters a row labelled 2 reads 0, 1, 0. The headers in the row above are built from
    ''' a resource string and the cluster number.
    ''' </summary>
    Private Sub PrintToClusterColumns()
        On Error GoTo PrintError
        Dim Iteration As Long, ClusterIndex As Long
        Dim OutputRange As Excel.Range = Me.ExcelApp.Range(Me.R1C1converter(Me.ExcelApp, Me.OutputAddress, 1))
        On Error Resume Next
        For ClusterIndex = 1 To Me.NumClusters
            OutputRange.Cells(0, ClusterIndex) = ResourceStrings.au(1483906355) & ClusterIndex
            OutputRange.Cells(0, ClusterIndex).Font.Bold = True
        Next ClusterIndex
        ' FinishingTouches positions the charts from this header row.
        Me.HeaderRange = OutputRange.Cells(0, 1).Resize(1, Me.NumClusters)
        On Error GoTo PrintError
        ' The entry at LBound is skipped, as in PrintToOneColumn, so the headers stay.
        For Iteration = LBound(Me.ResultArray, 1) + 1 To UBound(Me.ResultArray, 1)
            For ClusterIndex = 1 To Me.NumClusters
                ' The comparison is late-bound, so a label outside 1 to NumClusters matches no
                ' column and gives a row of zeros.
                OutputRange.Cells(Iteration, ClusterIndex) = IIf(Me.ResultArray(Iteration) = ClusterIndex, 1, 0)
            Next ClusterIndex
            If Me.colorStart Then
                ' Offset(Iteration - 1, 0) is the same row as Cells(Iteration, …) above, widened
                ' across all cluster columns.
                Me.SetColorCells(OutputRange.Offset(Iteration - 1, 0).Resize(1, Me.NumClusters), Me.InitialiseShapesByClass(CLng(Me.ResultArray(Iteration))))
            End If
        Next Iteration
        Me.ApplyAutoFilter(OutputRange)
        Exit Sub
PrintError:
        Err.Raise(vbObjectError + 100, ResourceStrings.au(1483906364), ResourceStrings.au(1483906418), Nothing, Nothing)
    End Sub
    ''' <summary>
    ''' For each input column, sums and counts the values per cluster and writes each cluster's
    ''' average in that cluster's row of the block; a cluster with no rows gets "N/A". The labels go
    ''' in the extra column. CellFormat takes the number format of the first input cell read and is
    ''' never cleared, so that format is applied to every column.
    ''' </summary>
    Private Sub PrintAverages()
        On Error GoTo PrintError
        Dim ClusterSums As Object, ClusterCounts() As Double, ColumnIndex As Long, ClusterIndex As Integer, k As Long
        Dim CellFormat As String = Nothing
        ' ClusterSums is a late-bound array, so cell values are added as they come; a value that
        ' cannot be added raises the custom error below.
        ReDim ClusterSums(Me.NumClusters - 1)
        ClusterCounts = New Double(Me.NumClusters - 1) {}
        For ColumnIndex = 1 To Me.ChartRange.Columns.Count
            For k = 1 To Me.NumClusters
                ClusterSums(k - 1) = 0
                ClusterCounts(k - 1) = 0
            Next k
            For k = 1 To Me.ChartRange.Rows.Count
                If Len(CellFormat) = 0 Then
                    CellFormat = CStr(Me.ChartRange(k, ColumnIndex).NumberFormat)
                End If
                ' Label 1 maps to index 0, and label NumClusters maps to the last index.
                ClusterIndex = CInt(Me.ResultArray(k) - 1)
                ClusterSums(ClusterIndex) = ClusterSums(ClusterIndex) + Me.ChartRange(k, ColumnIndex).Value
                ClusterCounts(ClusterIndex) = ClusterCounts(ClusterIndex) + 1
            Next k
            For k = 1 To Me.NumClusters
                If ClusterCounts(k - 1) > 0 Then
                    ' For values 2 and 4 in cluster 1, the result is 6 / 2 = 3.
                    Me.ResultRange(k, ColumnIndex) = ClusterSums(k - 1) / ClusterCounts(k - 1)
                Else
                    Me.ResultRange(k, ColumnIndex) = "N/A"
                End If
                If Len(CellFormat) > 0 Then
                    Me.ResultRange(k, ColumnIndex).NumberFormat = CellFormat
                End If
            Next k
        Next ColumnIndex
        For k = 1 To Me.NumClusters
            ' The label is built from a resource string, the cluster number and a second resource
            ' string.
            Me.ResultRange(k, Me.ChartRange.Columns.Count + 1) = ResourceStrings.au(1483906355) & k & ResourceStrings.au(1483906442)
            Me.ResultRange(k, Me.ChartRange.Columns.Count + 1).Font.Bold = True
            If Me.colorStart Then
                Me.SetColorCells(Me.ResultRange(k, 1).Resize(1, Me.ChartRange.Columns.Count + 1), Me.InitialiseShapesByClass(k))
            End If
        Next k
        Me.SetBorders(Me.ResultRange.Resize(Me.NumClusters, Me.ChartRange.Columns.Count + 1))
        Me.ResultRange.Columns.EntireColumn.AutoFit()
        ' Moves the cursor below this block, ready for the next statistic.
        Me.ResultRange = Me.ResultRange.Offset(Me.NumClusters, 0)
        Exit Sub
PrintError:
        Err.Raise(vbObjectError + 100, "Calculate average", ResourceStrings.au(1483906418), Nothing, Nothing)
    End Sub
    ' We print the minimum of each column per cluster
    Private Sub PrintMinimums()
        On Error GoTo PrintError
        Dim ColumnIndex As Long, ClusterIndex As Integer, Iteration As Long, ClusterMinimums As Object
        Dim CellFormat As String = Nothing
        ReDim ClusterMinimums(Me.NumClusters - 1)
        For ColumnIndex = 1 To Me.ChartRange.Columns.Count
            For Iteration = 1 To Me.NumClusters
                ' ClassClusterizerXL.MaxDouble is the starting minimum, so any cell value below it
                ' replaces it. A cluster that still holds it had no rows and gets "N/A" below.
                ClusterMinimums(Iteration - 1) = ClassClusterizerXL.MaxDouble
            Next Iteration
            For Iteration = 1 To Me.ChartRange.Rows.Count
                If Len(CellFormat) = 0 Then
                    CellFormat = CStr(Me.ChartRange(Iteration, ColumnIndex).NumberFormat)
                End If
                ClusterIndex = CInt(Me.ResultArray(Iteration) - 1)
                ' Late-bound comparison between the running minimum and the cell value.
                If ClusterMinimums(ClusterIndex) > Me.ChartRange(Iteration, ColumnIndex).Value Then
                    ClusterMinimums(ClusterIndex) = Me.ChartRange(Iteration, ColumnIndex).Value
                End If
            Next Iteration
            For Iteration = 1 To Me.NumClusters
                If ClusterMinimums(Iteration - 1) < ClassClusterizerXL.MaxDouble Then
                    Me.ResultRange(Iteration, ColumnIndex).Value = ClusterMinimums(Iteration - 1)
                Else
                    Me.ResultRange(Iteration, ColumnIndex).Value = "N/A"
                End If
                If Len(CellFormat) > 0 Then
                    Me.ResultRange(Iteration, ColumnIndex).NumberFormat = CellFormat
                End If
            Next Iteration
        Next ColumnIndex
        For Iteration = 1 To Me.NumClusters
            Me.ResultRange(Iteration, Me.ChartRange.Columns.Count + 1) = ResourceStrings.au(1483906355) & Iteration & ResourceStrings.au(1483906160)
            Me.ResultRange(Iteration, Me.ChartRange.Columns.Count + 1).Font.Bold = True
            If Me.colorStart Then
                Me.SetColorCells(Me.ResultRange(Iteration, 1).Resize(1, Me.ChartRange.Columns.Count + 1), Me.InitialiseShapesByClass(Iteration))
            End If
        Next Iteration
        Me.SetBorders(Me.ResultRange.Resize(Me.NumClusters, Me.ChartRange.Columns.Count + 1))
        Me.ResultRange.Columns.EntireColumn.AutoFit()
        Me.ResultRange = Me.ResultRange.Offset(Me.NumClusters, 0)
        Exit Sub
PrintError:
        Err.Raise(vbObjectError + 100, "CalculateMinimum", ResourceStrings.au(1483906418), Nothing, Nothing)
    End Sub
    ' We print the maximum of each column per cluster
    Private Sub PrintMaximums()
        On Error GoTo PrintError
        Dim ColumnIndex As Long, ClusterIndex As Integer, Iteration As Long, ClusterMaximums As Object
        Dim CellFormat As String = Nothing
        ReDim ClusterMaximums(Me.NumClusters - 1)
        For ColumnIndex = 1 To Me.ChartRange.Columns.Count
            For Iteration = 1 To Me.NumClusters
                ' ClassClusterizerXL.MinDouble is the starting maximum, so any cell value above it
                ' replaces it. A cluster that still holds it had no rows and gets "N/A" below.
                ClusterMaximums(Iteration - 1) = ClassClusterizerXL.MinDouble
            Next Iteration
            For Iteration = 1 To Me.ChartRange.Rows.Count
                If Len(CellFormat) = 0 Then
                    CellFormat = CStr(Me.ChartRange(Iteration, ColumnIndex).NumberFormat)
                End If
                ClusterIndex = CInt(Me.ResultArray(Iteration) - 1)
                If ClusterMaximums(ClusterIndex) < Me.ChartRange(Iteration, ColumnIndex).Value Then
                    ClusterMaximums(ClusterIndex) = Me.ChartRange(Iteration, ColumnIndex).Value
                End If
            Next Iteration
            For Iteration = 1 To Me.NumClusters
                If ClusterMaximums(Iteration - 1) > ClassClusterizerXL.MinDouble Then
                    Me.ResultRange(Iteration, ColumnIndex).Value = ClusterMaximums(Iteration - 1)
                Else
                    Me.ResultRange(Iteration, ColumnIndex).Value = "N/A"
                End If
                If Len(CellFormat) > 0 Then
                    Me.ResultRange(Iteration, ColumnIndex).NumberFormat = CellFormat
                End If
            Next Iteration
        Next ColumnIndex
        For Iteration = 1 To Me.NumClusters
            Me.ResultRange(Iteration, Me.ChartRange.Columns.Count + 1) = ResourceStrings.au(1483906355) & Iteration & ResourceStrings.au(1483906110)
            Me.ResultRange(Iteration, Me.ChartRange.Columns.Count + 1).Font.Bold = True
            If Me.colorStart Then
                Me.SetColorCells(Me.ResultRange(Iteration, 1).Resize(1, Me.ChartRange.Columns.Count + 1), Me.InitialiseShapesByClass(Iteration))
            End If
        Next Iteration
        Me.SetBorders(Me.ResultRange.Resize(Me.NumClusters, Me.ChartRange.Columns.Count + 1))
        Me.ResultRange.Columns.EntireColumn.AutoFit()
        Me.ResultRange = Me.ResultRange.Offset(Me.NumClusters, 0)
        Exit Sub
PrintError:
        Err.Raise(vbObjectError + 100, "CalculateMaximum", ResourceStrings.au(1483906418), Nothing, Nothing)
    End Sub
    ' We print the relative deviation of each cluster average from the column average
    Private Sub PrintWeightedAverages()
        On Error GoTo PrintError
        Dim ClusterCounts() As Double, ColumnIndex As Long, ClusterIndex As Integer, Iteration As Long
        Dim ClusterSums(Me.NumClusters - 1) As Double
        ReDim ClusterCounts(Me.NumClusters - 1)
        Dim RowsCount As Double = Me.ChartRange.Rows.Count
        Dim ColumnTotal As Double
        ' For each column, the result is (cluster average − column average) / column average.
        ' Values 2, 4, 6, 8 with labels 1, 1, 2, 2 give a total of 20 over 4 rows, so the column
        ' average is 5. Cluster 1 averages 3, giving −0.4, and cluster 2 averages 7, giving 0.4.
        For ColumnIndex = 1 To Me.ChartRange.Columns.Count
            For Iteration = 1 To Me.NumClusters
                ClusterSums(Iteration - 1) = 0
                ClusterCounts(Iteration - 1) = 0
            Next Iteration
            ColumnTotal = 0
            For Iteration = 1 To Me.ChartRange.Rows.Count
                ClusterIndex = CInt(Me.ResultArray(Iteration) - 1)
                ColumnTotal = ColumnTotal + Me.ChartRange(Iteration, ColumnIndex).Value
                ClusterSums(ClusterIndex) = ClusterSums(ClusterIndex) + Me.ChartRange(Iteration, ColumnIndex).Value
                ClusterCounts(ClusterIndex) = ClusterCounts(ClusterIndex) + 1
            Next Iteration
            For Iteration = 1 To Me.NumClusters
                If ClusterCounts(Iteration - 1) > 0 Then
                    ' A zero or negative column total gives "N/A", so the division never uses a
                    ' zero column average.
                    If ColumnTotal > 0 And RowsCount > 0 Then
                        Me.ResultRange(Iteration, ColumnIndex) = (ClusterSums(Iteration - 1) / ClusterCounts(Iteration - 1) - ColumnTotal / RowsCount) / (ColumnTotal / RowsCount)
                    Else
                        Me.ResultRange(Iteration, ColumnIndex) = "N/A"
                    End If
                Else
                    Me.ResultRange(Iteration, ColumnIndex) = "N/A"
                End If
                ' The format from the resource string is applied to "N/A" cells too.
                Me.ResultRange(Iteration, ColumnIndex).NumberFormat = ResourceStrings.au(1483906276)
            Next Iteration
        Next ColumnIndex
        For Iteration = 1 To Me.NumClusters
            Me.ResultRange(Iteration, Me.ChartRange.Columns.Count + 1) = ResourceStrings.au(1483906355) & Iteration & ResourceStrings.au(1483906192)
            Me.ResultRange(Iteration, Me.ChartRange.Columns.Count + 1).Font.Bold = True
            If Me.colorStart Then
                Me.SetColorCells(Me.ResultRange(Iteration, 1).Resize(1, Me.ChartRange.Columns.Count + 1), Me.InitialiseShapesByClass(Iteration))
            End If
        Next Iteration
        ' The chart is built from this block without its label column, before ResultRange moves
        ' on, so it plots exactly these rows.
        If Me.ChartStart Then
            Me.PrintDeviationChart(Me.ResultRange.Resize(Me.NumClusters, Me.ChartRange.Columns.Count))
        End If
        Me.SetBorders(Me.ResultRange.Resize(Me.NumClusters, Me.ChartRange.Columns.Count + 1))
        Me.ResultRange.Columns.EntireColumn.AutoFit()
        Me.ResultRange = Me.ResultRange.Offset(Me.NumClusters, 0)
        Exit Sub
PrintError:
        Err.Raise(vbObjectError + 100, ResourceStrings.au(1483906188), ResourceStrings.au(1483906418), Nothing, Nothing)
    End Sub
    ''' <summary>
    ''' Writes each cluster's share of the input rows into the second-to-last column of ResultRange,
    ''' with the label in the last column. With ResultRange four columns wide and 6 of 10 rows in
    ''' cluster 1, 0.6 goes to column 3 and the label to column 4. Unlike the other blocks, only
    ''' these two columns are filled, coloured and bordered.
    ''' </summary>
    Private Sub PrintClusterWeight()
        On Error GoTo PrintError
        Dim ClusterCounts(Me.NumClusters - 1) As Double
        Dim Iteration As Long, ClusterIndex As Integer
        Dim RowsCount As Double = Me.ChartRange.Rows.Count
        For Iteration = 1 To Me.ChartRange.Rows.Count
            ClusterIndex = CInt(Me.ResultArray(Iteration) - 1)
            ClusterCounts(ClusterIndex) = ClusterCounts(ClusterIndex) + 1
        Next Iteration

        For Iteration = 1 To Me.NumClusters
            If RowsCount > 0 Then
                Me.ResultRange(Iteration, Me.ResultRange.Columns.Count - 1) = ClusterCounts(Iteration - 1) / RowsCount
            Else
                Me.ResultRange(Iteration, Me.ResultRange.Columns.Count - 1) = "N/A"
            End If
            Me.ResultRange(Iteration, Me.ResultRange.Columns.Count - 1).NumberFormat = ResourceStrings.au(1483906276)
            Me.ResultRange(Iteration, Me.ResultRange.Columns.Count) = ResourceStrings.au(1483906355) & Iteration & ResourceStrings.au(1483903858)
            Me.ResultRange(Iteration, Me.ResultRange.Columns.Count).Font.Bold = True
            If Me.colorStart Then
                Me.SetColorCells(Me.ResultRange(Iteration, Me.ResultRange.Columns.Count - 1).Resize(1, 2), Me.InitialiseShapesByClass(Iteration))
            End If
        Next Iteration
        If Me.ChartStart Then
            ' The chart's source is the single share column, NumClusters rows tall.
            Me.PrintClusterWeightChart(Me.ResultRange.Offset(0, Me.ResultRange.Columns.Count - 2).Resize(Me.NumClusters, 1))
        End If
        Me.SetBorders(Me.ResultRange.Offset(0, Me.ResultRange.Columns.Count - 2).Resize(Me.NumClusters, 2))
        Me.ResultRange.Columns.EntireColumn.AutoFit()
        Me.ResultRange = Me.ResultRange.Offset(Me.NumClusters, 0)
        Exit Sub
PrintError:
        Err.Raise(vbObjectError + 100, "CalculateClusterWeight", ResourceStrings.au(1483906418), Nothing, Nothing)
    End Sub
    ''' <summary>
    ''' Sets a solid pattern and a ColorIndex; errors are ignored, so a rejected index does not stop
    ''' the output.
    ''' </summary>
    Private Sub SetColorCells(ByVal _Title As Excel.Range, ByVal ColorIndex As Long)
        On Error Resume Next
        With _Title.Interior
            .Pattern = Excel.Constants.xlSolid
            .ColorIndex = ColorIndex
        End With
    End Sub

    ''' <summary>
    ''' Gives a block thin outer edges and hairline inner lines. Without class colouring, the block
    ''' instead gets one fixed fill colour so it still stands out from the sheet.
    ''' </summary>
    Private Sub SetBorders(ByVal _Title As Excel.Range)
        On Error Resume Next
        If Not Me.colorStart Then
            With _Title.Interior
                .Pattern = Excel.Constants.xlSolid
                .Color = 15395562
            End With
        End If
        With _Title
            With .Borders(Excel.XlBordersIndex.xlEdgeLeft)
                .LineStyle = Excel.XlLineStyle.xlContinuous
                .Weight = Excel.XlBorderWeight.xlThin
                .ColorIndex = Excel.Constants.xlAutomatic
            End With
            With .Borders(Excel.XlBordersIndex.xlEdgeTop)
                .LineStyle = Excel.XlLineStyle.xlContinuous
                .Weight = Excel.XlBorderWeight.xlThin
                .ColorIndex = Excel.Constants.xlAutomatic
            End With
            With .Borders(Excel.XlBordersIndex.xlEdgeBottom)
                .LineStyle = Excel.XlLineStyle.xlContinuous
                .Weight = Excel.XlBorderWeight.xlThin
                .ColorIndex = Excel.Constants.xlAutomatic
            End With
            With .Borders(Excel.XlBordersIndex.xlEdgeRight)
                .LineStyle = Excel.XlLineStyle.xlContinuous
                .Weight = Excel.XlBorderWeight.xlThin
                .ColorIndex = Excel.Constants.xlAutomatic
            End With
            With .Borders(Excel.XlBordersIndex.xlInsideVertical)
                .LineStyle = Excel.XlLineStyle.xlContinuous
                .Weight = Excel.XlBorderWeight.xlHairline
                .ColorIndex = Excel.Constants.xlAutomatic
            End With
            With .Borders(Excel.XlBordersIndex.xlInsideHorizontal)
                .LineStyle = Excel.XlLineStyle.xlContinuous
                .Weight = Excel.XlBorderWeight.xlHairline
                .ColorIndex = Excel.Constants.xlAutomatic
            End With
        End With
    End Sub
    ''' <summary>
    ''' Deletes the embedded charts titled "Avg" or "avg" left by an earlier run, so PrintData
    ''' starts without them; other charts stay.
    ''' </summary>
    Private Sub RemoveShapes()
        On Error Resume Next
        Dim Obj As Object
        For Each Obj In Me.ExcelApp.ActiveWorkbook.ActiveSheet.ChartObjects
            ' `AndAlso` reads ChartTitle.Text only for charts with a title, so under Resume Next an
            ' untitled chart is never taken for one of these and deleted.
            If Obj.Chart.HasTitle AndAlso (Obj.Chart.ChartTitle.Text = "Avg" Or Obj.Chart.ChartTitle.Text = "avg") Then
                Obj.Delete()
            End If
        Next Obj
    End Sub
    Private Sub StartDrawing()
        ' Positions the average charts beside the output cells
        Dim Obj As Object
        Dim ChartTitle As Excel.Range, OutputRange As Excel.Range
        Try
            ChartTitle = Me.ResultRange.Offset(-1, 0)
            OutputRange = Me.ExcelApp.Range(Me.R1C1converter(Me.ExcelApp, Me.OutputAddress, 1))
            ' The output range is stretched to one row per input row and to the full output width,
            ' so its Left + Width is the right edge of the output.
            If Me.OutputToOneColumn Then
                OutputRange = OutputRange.Resize(Me.ChartRange.Rows.Count, 1)
            Else
                OutputRange = OutputRange.Resize(Me.ChartRange.Rows.Count, Me.NumClusters)
            End If
            For Each Obj In Me.ExcelApp.ActiveSheet.Shapes
                If Obj.Type = MsoShapeType.msoChart Then
                    If Obj.DrawingObject.Chart.HasTitle Then
                        ' The two titles differ only in case. "avg" comes from
                        ' PrintClusterWeightChart and goes level with the output's top; "Avg"
                        ' comes from PrintDeviationChart and goes 200 points lower.
                        If Obj.DrawingObject.Chart.ChartTitle.Text = "avg" Then
                            Obj.Top = OutputRange.Top
                            Obj.Height = 200
                            Obj.Width = 350
                            Obj.Left = OutputRange.Left + OutputRange.Width
                        ElseIf Obj.DrawingObject.Chart.ChartTitle.Text = "Avg" Then
                            Obj.Top = OutputRange.Top + 200
                            Obj.Height = 200
                            Obj.Width = 350
                            Obj.Left = OutputRange.Left + OutputRange.Width
                        End If
                    End If
                End If
            Next Obj
        Catch myError As Exception
        End Try
    End Sub

    ''' <summary>
    ''' On Excel 12 or later, empties the active chart and adds NumClusters empty series before the
    ''' chart methods call SetSourceData. Val turns a version text such as "12.0" into 12. Series
    ''' are deleted from last to first so the remaining indices stay valid while deleting.
    ''' </summary>
    Private Sub InitializeChartSeries()
        On Error Resume Next
        If Val(Me.ExcelApp.Application.Version) >= 12 Then
            If Not (Me.ExcelApp.ActiveChart Is Nothing) Then
                Dim MySeries As Long
                For MySeries = CLng(Me.ExcelApp.ActiveChart.SeriesCollection.Count) To 1 Step -1
                    Me.ExcelApp.ActiveChart.SeriesCollection(MySeries).Delete()
                Next MySeries
                For MySeries = 1 To Me.NumClusters
                    Me.ExcelApp.ActiveChart.SeriesCollection.NewSeries()
                Next MySeries
            End If
        End If
    End Sub
    ''' <summary>
    ''' Adds a line chart, embeds it on the source range's sheet, and fills it row by row from the
    ''' deviation block, one series per cluster row. It then names and colours each series and
    ''' styles the chart through ModifyChartObject. Any error jumps to ChartError and is cleared, so
    ''' a failed chart does not stop PrintData.
    ''' </summary>
    Private Sub PrintDeviationChart(ByVal _Title As Excel.Range)
        On Error GoTo ChartError
        ' Charts.Add leaves the new chart active, and every later step works on ActiveChart;
        ' Location then moves it onto the worksheet as an embedded chart.
        Me.ExcelApp.Charts.Add()
        Dim NumCount As Long, i As Long
        With Me.ExcelApp.ActiveChart
            'Catches error where chart missing than fails line below
            On Error Resume Next
            .HasTitle = True
            .ChartTitle.Text = "Avg"
            On Error GoTo ChartError
            .ChartType = Excel.XlChartType.xlLineMarkers
            .Location(Excel.XlChartLocation.xlLocationAsObject, _Title.Worksheet.Name)
        End With
        Me.InitializeChartSeries()
        With Me.ExcelApp.ActiveChart
            .SetSourceData(_Title, Excel.XlRowCol.xlRows)
            'Catches error where chart missing than fails line below
            On Error Resume Next
            ' The title is set again after the data is bound, so the chart carries "Avg", the
            ' title that RemoveShapes, StartDrawing and FinishingTouches look for.
            .HasTitle = True
            .ChartTitle.Text = "Avg"
            On Error GoTo ChartError
            Dim Obj As Object, SeriesBorder As Object
            For i = 1 To .SeriesCollection.Count
                On Error Resume Next
                NumCount = 0
                ' NumCount stays 0 when reading the name fails, so only series with a readable,
                ' non-empty name are renamed and coloured.
                NumCount = Len(.SeriesCollection(i).Name)
                On Error GoTo ChartError
                If NumCount > 0 Then
                    Obj = .SeriesCollection(i)
                    With Obj
                        ' The series is named from a resource string and its position i, and its
                        ' line gets cluster i's ColorIndex, matching the fill of row i in the
                        ' block.
                        .Name = ResourceStrings.au(1483906355) & i
                        SeriesBorder = .Border
                        With SeriesBorder
                            .ColorIndex = Me.InitialiseShapesByClass(i)
                            .Weight = Excel.XlBorderWeight.xlThin
                            .LineStyle = Excel.XlLineStyle.xlContinuous
                        End With
                        SeriesBorder = Nothing
                        On Error Resume Next
                        ' The category labels come from the row just above ChartRange, which is
                        ' the input's header row.
                        .XValues = Me.ChartRange.Offset(-1, 0).Resize(1, Me.ChartRange.Columns.Count)
                        On Error GoTo ChartError
                    End With
                    Obj = Nothing
                End If
            Next i
        End With
        Dim myObjectChart As Excel.Chart = Me.ExcelApp.ActiveChart
        Me.ModifyChartObject(myObjectChart, 2)
        Exit Sub
ChartError:
        Err.Clear()
    End Sub
    ''' <summary>
    ''' Builds a clustered column chart titled "avg" from the single share column. xlColumns makes
    ''' that column one series with one bar per cluster, and each bar shows its value, with no
    ''' legend. Errors are cleared at ChartError, as in PrintDeviationChart.
    ''' </summary>
    Private Sub PrintClusterWeightChart(ByVal _Title As Excel.Range)
        On Error GoTo ChartError
        Me.ExcelApp.Charts.Add()
        With Me.ExcelApp.ActiveChart
            'Catches error where chart missing than fails line below
            On Error Resume Next
            .HasTitle = True
            .ChartTitle.Text = "avg"
            On Error GoTo ChartError
            .ChartType = Excel.XlChartType.xlColumnClustered
            .Location(Excel.XlChartLocation.xlLocationAsObject, _Title.Worksheet.Name)
        End With
        Me.InitializeChartSeries()
        With Me.ExcelApp.ActiveChart
            .SetSourceData(_Title, Excel.XlRowCol.xlColumns)
            'Catches error where chart missing than fails line below
            On Error Resume Next
            .HasTitle = True
            .ChartTitle.Text = "avg"
            On Error GoTo ChartError
            .ApplyDataLabels(Excel.XlDataLabelsType.xlDataLabelsShowValue) ' Writes a Value in each Bar
            .HasLegend = False
            'Create border
            With .PlotArea.Border
                .Weight = Excel.XlBorderWeight.xlHairline
                .LineStyle = Excel.Constants.xlNone
            End With
            'End Create Border
            On Error Resume Next
            .SeriesCollection(1).XValues = _Title
            On Error GoTo ChartError
            .PlotArea.Interior.ColorIndex = Excel.Constants.xlNone
        End With
        Dim myObjectChart As Excel.Chart = Me.ExcelApp.ActiveChart
        Me.ModifyChartObject(myObjectChart, 2)
        Exit Sub
ChartError:
        Err.Clear()
    End Sub
    ''' <summary>
    ''' Applies one fixed style to a line or column chart: series colours, axis fonts and gridlines,
    ''' chart and plot backgrounds, the title, and the legend layout. Any exception is shown in a
    ''' message box and not rethrown, so PrintData carries on after a styling failure.
    ''' </summary>
    Public Sub ModifyChartObject(ByRef ObjChart As Excel.Chart, Optional ByVal BorderWeightLine As Long = 2)
        Dim ColorIndex As Integer = 0, i As Integer, j As Integer, BarColorIndex As Integer = 0
        Dim LegendHeight As Double, TickLabelsColorIndex As Integer
        Try
            TickLabelsColorIndex = 11
            With ObjChart
                For j = 1 To .SeriesCollection.Count
                    ' ColorIndex cycles from 1 to 15, so series 16 wraps back to 1. For series 15,
                    ' the line colour is InitialiseFillColors(15), which is entry 0 after the
                    ' remainder, while the marker uses ArrayShapesByClass(15) directly.
                    ColorIndex += 1
                    If ColorIndex = 16 Then ColorIndex = 1
                    With .SeriesCollection.Item(j)
                        'line chart idiosyncracies
                        If ObjChart.ChartType = Excel.XlChartType.xlLineMarkers Then
                            With .Format.Line
                                .Visible = MsoTriState.msoTrue
                                .ForeColor.RGB = Me.InitialiseFillColors(ColorIndex)
                                .Weight = BorderWeightLine
                                .Transparency = 0
                            End With
                            .MarkerStyle = Excel.Constants.xlAutomatic
                            .MarkerBackgroundColorIndex = Me.ArrayShapesByClass(ColorIndex)
                            .Smooth = False
                            .MarkerSize = 5
                            .Shadow = False
                            'column chart: every bar gets its own colour
                        ElseIf ObjChart.ChartType = Excel.XlChartType.xlColumnClustered Then
                            For i = 1 To .Points.Count
                                ' BarColorIndex is not reset per series, so bar colours keep
                                ' cycling across all series' points.
                                BarColorIndex += 1
                                If BarColorIndex = 16 Then BarColorIndex = 1
                                With .Points(i)
                                    With .Format.Fill
                                        .Visible = MsoTriState.msoTrue
                                        .ForeColor.RGB = Me.InitialiseFillColors(BarColorIndex)
                                        .Transparency = 0
                                        .Solid()
                                    End With
                                End With
                            Next i
                        End If
                    End With
                Next j
                'Modify x axis labels
                With .Axes(Excel.XlAxisType.xlCategory, Excel.XlAxisGroup.xlPrimary).TickLabels.Font
                    .Name = "Arial"
                    .Size = 10
                    .Shadow = False
                    .ColorIndex = TickLabelsColorIndex
                    .Background = Excel.Constants.xlAutomatic
                End With
                'modify Y axis
                With .Axes(Excel.XlAxisType.xlValue, Excel.XlAxisGroup.xlPrimary)
                    .MinimumScaleIsAuto = True
                    .MaximumScaleIsAuto = True
                    .Crosses = Excel.Constants.xlAutomatic
                    .ReversePlotOrder = False
                    .ScaleType = Excel.XlTrendlineType.xlLinear
                    .DisplayUnit = Excel.Constants.xlNone
                    .HasMajorGridlines = True
                    .HasMinorGridlines = False
                    .MajorGridlines.Border.ColorIndex = 48
                    .MajorGridlines.Border.Weight = Excel.XlBorderWeight.xlHairline
                    .MajorGridlines.Border.LineStyle = Excel.XlLineStyle.xlContinuous
                End With
                'modify Y axis labels
                With .Axes(Excel.XlAxisType.xlValue, Excel.XlAxisGroup.xlPrimary).TickLabels.Font
                    .Name = "Arial"
                    .Size = 10
                    .Strikethrough = False
                    .Superscript = False
                    .Subscript = False
                    .OutlineFont = False
                    .Shadow = False
                    .Underline = Excel.XlUnderlineStyle.xlUnderlineStyleNone
                    .ColorIndex = Excel.Constants.xlAutomatic
                    .Background = Excel.Constants.xlAutomatic
                End With
                'modify x axis
                With .Axes(Excel.XlAxisType.xlCategory, Excel.XlAxisGroup.xlPrimary)
                    .TickLabelSpacing = ObjChart.Axes(Excel.XlAxisType.xlCategory, Excel.XlAxisGroup.xlPrimary).TickMarkSpacing
                    .TickLabelSpacingIsAuto = True
                    .Crosses = Excel.Constants.xlAutomatic
                    .AxisBetweenCategories = True
                    .ReversePlotOrder = False
                    .HasMajorGridlines = True
                    .HasMinorGridlines = False
                    .MajorGridlines.Border.ColorIndex = 48
                    .MajorGridlines.Border.Weight = Excel.XlBorderWeight.xlHairline
                    .MajorGridlines.Border.LineStyle = Excel.XlLineStyle.xlDot
                End With
                ' Modify background
                With .ChartArea
                    .Border.Weight = Excel.XlBorderWeight.xlThin
                    .Border.LineStyle = -1
                    .Interior.ColorIndex = 17
                    .Interior.PatternColorIndex = 1
                    .Interior.Pattern = Excel.Constants.xlSolid
                End With
                If .HasLegend Then
                    With .Legend
                        .Position = Excel.XlLegendPosition.xlLegendPositionTop
                    End With
                End If
                With .PlotArea
                    With .Interior
                        .ColorIndex = 48
                        .PatternColorIndex = 1
                        .Pattern = Excel.Constants.xlSolid
                    End With
                    ' The plot area starts 18 points down, below the title placed at the top-left
                    ' corner; without a legend, its height fills the rest of the chart area.
                    .Top = 18
                    .Left = 0
                    .Border.ColorIndex = 1
                    .Border.Weight = Excel.XlBorderWeight.xlThin
                    .Border.LineStyle = Excel.XlLineStyle.xlContinuous
                    .Interior.ColorIndex = 24
                    .Interior.PatternColorIndex = 1
                    .Interior.Pattern = Excel.Constants.xlSolid
                    If ObjChart.HasLegend = False Then .Height = ObjChart.ChartArea.Height - 18
                End With
                'format the chart title
                With .ChartTitle
                    .Left = 0
                    .Top = 0
                    .AutoScaleFont = True
                    With .Font
                        .Name = "Arial"
                        .FontStyle = "Bold"
                        .Size = 12
                        .Strikethrough = False
                        .Superscript = False
                        .Subscript = False
                        .OutlineFont = False
                        .Shadow = False
                        .Underline = Excel.XlUnderlineStyle.xlUnderlineStyleNone
                        .ColorIndex = 6
                        .Background = Excel.Constants.xlAutomatic
                    End With
                End With
                'modify the legend
                If ObjChart.HasLegend Then
                    With .Legend
                        .Top = 0
                        .Border.Weight = Excel.XlBorderWeight.xlHairline
                        .Border.LineStyle = Excel.Constants.xlAutomatic
                        .Shadow = False
                        .Interior.ColorIndex = 24
                        .Interior.PatternColorIndex = 1
                        .Interior.Pattern = Excel.Constants.xlSolid
                        .Font.Name = "Arial"
                        .Font.Size = 8
                        .Font.Strikethrough = False
                        .Font.Superscript = False
                        .Font.Subscript = False
                        .Font.OutlineFont = False
                        .Font.Shadow = False
                        .Font.Underline = Excel.XlUnderlineStyle.xlUnderlineStyleNone
                        .Font.ColorIndex = Excel.Constants.xlAutomatic
                        .Font.Background = Excel.Constants.xlAutomatic
                        .Width = 250
                        .Left = ObjChart.ChartArea.Width - .Width
                        .Height = .Height + 8
                        LegendHeight = .Height
                    End With
                    'make plot area start below the legend
                    With .PlotArea
                        .Left = 0
                        .Width = 600
                        .Top = LegendHeight
                        .Height = ObjChart.ChartArea.Height - LegendHeight
                    End With
                    With .Legend
                        .Width = 250
                        .Left = ObjChart.PlotArea.Width - .Width
                    End With
                Else
                    With .PlotArea
                        .Left = 0
                        .Width = 600
                    End With
                End If
            End With
        Catch myError As Exception
            MsgBox(myError.Message, MsgBoxStyle.OkOnly, "Error")
        End Try
    End Sub
#End Region
#Region "Conversion Functions"
    ''' <summary>
    ''' Normalises a reference in four steps. An optional sheet prefix up to and including "!" is
    ''' kept, and a range is split at ":" into two corners. Each corner goes through ConvertFormula
    ''' and then through Range(...).Address with relative rows and columns. Finally the parts are
    ''' joined again. When ConvertFormula reports an error for a corner, its text is kept, so "$B$2"
    ''' still becomes "B2". Any runtime error returns the address exactly as given.
    ''' </summary>
    Public Function R1C1converter(ByRef appExcel As Excel.Application, ByVal Address As String,
    Optional ByVal R1C1_output As Integer = 1) As String
        Dim Extra1 As String, boolextra As Boolean, separatorPosition As Integer
        Dim originalAddress As String, ConvertedAddress As String
        Dim R1C1_out1 As Excel.Range = Nothing, Extra2 As String = Nothing
        Dim worksheetext As String
        Dim R1C1_return As String
        Dim myCheck As Object

        On Error GoTo ConverterError
        originalAddress = Address
        'Stores worksheet name if exist
        separatorPosition = InStr(1, Address, "!", CompareMethod.Text)
        If separatorPosition > 0 Then
            worksheetext = Mid(Address, 1, separatorPosition)
            Address = Mid(Address, separatorPosition + 1)
        Else
            worksheetext = Nothing
        End If
        separatorPosition = InStr(1, Address, ":", CompareMethod.Text)
        If separatorPosition > 0 Then
            Extra1 = Mid(Address, separatorPosition + 1)
            Address = Mid(Address, 1, separatorPosition - 1)
            boolextra = True
        Else
            Extra1 = Nothing
            boolextra = False
        End If
        ' Only xlR1C1 selects the A1-to-R1C1 direction; any other value, including the default 1,
        ' takes the R1C1-to-A1 branch.
        If R1C1_output = Excel.XlReferenceStyle.xlR1C1 Then
            myCheck = appExcel.ConvertFormula(Address, Excel.XlReferenceStyle.xlA1, Excel.XlReferenceStyle.xlR1C1, Missing.Value, R1C1_out1)
        Else
            myCheck = appExcel.ConvertFormula(Address, Excel.XlReferenceStyle.xlR1C1, Excel.XlReferenceStyle.xlA1, Missing.Value, R1C1_out1)
        End If
        If IsError(myCheck) Then ' Check for Errors and return original address is neccessary
            ConvertedAddress = Address
        ElseIf Right(myCheck, 1) = "]" Then
            ConvertedAddress = Mid(myCheck, 2, Len(myCheck) - 2)
        Else
            ConvertedAddress = myCheck
        End If
        ' Range resolves here on the active sheet, but only the address text is taken, so the
        ' sheet prefix split off above still names the sheet.
        ConvertedAddress = appExcel.Range(ConvertedAddress, Missing.Value).Address(RowAbsolute:=False, ColumnAbsolute:=False, _
        ReferenceStyle:=Excel.XlReferenceStyle.xlA1, _
            External:=Missing.Value, relativeto:=Missing.Value)
        If boolextra Then
            Dim myCheck2 As Object
            If R1C1_output = Excel.XlReferenceStyle.xlR1C1 Then
                myCheck2 = appExcel.ConvertFormula(Extra1, Excel.XlReferenceStyle.xlA1, Excel.XlReferenceStyle.xlR1C1, Missing.Value, R1C1_out1)
            Else
                myCheck2 = appExcel.ConvertFormula(Extra1, Excel.XlReferenceStyle.xlR1C1, Excel.XlReferenceStyle.xlA1, Missing.Value, R1C1_out1)
            End If
            If IsError(myCheck2) Then  ' Check for Errors and return original address is neccessary
                Extra2 = Extra1
            ElseIf Right(myCheck2, 1) = "]" Then
                Extra2 = Mid(myCheck2, 2, Len(myCheck2) - 2)
            Else
                Extra2 = myCheck2
            End If
            Extra2 = appExcel.Range(Extra2, Missing.Value).Address(RowAbsolute:=False, ColumnAbsolute:=False, _
            ReferenceStyle:=Excel.XlReferenceStyle.xlA1, _
               External:=Missing.Value, relativeto:=Missing.Value)
        End If

        R1C1_out1 = Nothing
        R1C1_return = Nothing
        ' Len of Nothing is 0, so no prefix is added when the address had no "!".
        If Len(worksheetext) > 0 Then R1C1_return += worksheetext
        R1C1_return += ConvertedAddress
        If boolextra Then R1C1_return = R1C1_return + ":" + Extra2
        Return R1C1_return


' The error is cleared, and the caller gets the untouched input, sheet part included.
ConverterError:
        Err.Clear()
        Return originalAddress
    End Function
#End Region
End Class
