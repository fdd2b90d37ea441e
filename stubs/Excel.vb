' Stand-in for Microsoft Excel: Excel and its interop assembly (Microsoft.Office.Interop.Excel)
' can't be had here. It keeps a workbook in memory with the application, sheets, ranges, sorting,
' the autofilter and cell formats that the library calls. Charts and shapes are in ExcelCharts.vb.
Imports System.Collections.Generic
Imports System.Linq
Imports System.Reflection
Imports System.Text.RegularExpressions

Namespace Microsoft.Office.Interop.Excel

#Region "Application and workbook"

    ''' <summary>
    ''' The Excel application. It starts with one workbook holding one active sheet, "Sheet1".
    ''' </summary>
    Partial Public Class Application
        Private ReadOnly Book As New Workbook()

        Public Property Visible As Boolean
        Public Property ScreenUpdating As Boolean = True
        Public ReadOnly Property Version As String = "16.0"

        Public ReadOnly Property Application As Application
            Get
                Return Me
            End Get
        End Property

        Public ReadOnly Property ActiveWorkbook As Workbook
            Get
                Return Book
            End Get
        End Property

        Public ReadOnly Property ActiveSheet As Worksheet
            Get
                Return Book.ActiveSheet
            End Get
        End Property

        Public ReadOnly Property Worksheets As Sheets
            Get
                Return Book.Sheets
            End Get
        End Property

        ''' <summary>
        ''' An A1 address ("B2", "$B$2:$D$11", "Sheet1!$B$2:$D$11") or a Range; with Cell2 the span
        ''' from one to the other. An address that can't be resolved throws.
        ''' </summary>
        Public Function Range(Cell1 As Object, Optional Cell2 As Object = Nothing) As Range
            Return ActiveSheet.Range(Cell1, Cell2)
        End Function

        ''' <summary>
        ''' The cells both ranges share, or Nothing when they share none or lie on different sheets.
        ''' </summary>
        Public Function Intersect(Arg1 As Range, Arg2 As Range) As Range
            Dim r1 = Math.Max(Arg1.R1, Arg2.R1), c1 = Math.Max(Arg1.C1, Arg2.C1)
            Dim r2 = Math.Min(Arg1.R2, Arg2.R2), c2 = Math.Min(Arg1.C2, Arg2.C2)
            If Arg1.Sheet IsNot Arg2.Sheet OrElse r1 > r2 OrElse c1 > c2 Then Return Nothing
            Return New Range(Arg1.Sheet, r1, c1, r2, c2)
        End Function

        ''' <summary>
        ''' Converts the cell references in Formula between the styles: R2C3 gives the absolute "$C$2"
        ''' and C2 or $C$2 gives R2C3. Other text comes back unchanged; ToAbsolute and RelativeTo are
        ''' accepted only.
        ''' </summary>
        Public Function ConvertFormula(Formula As Object, FromReferenceStyle As Object, ToReferenceStyle As Object,
                                       Optional ToAbsolute As Object = Nothing, Optional RelativeTo As Object = Nothing) As Object
            Dim text As String = CStr(Formula)
            If FromReferenceStyle = XlReferenceStyle.xlR1C1 AndAlso ToReferenceStyle = XlReferenceStyle.xlA1 Then
                Return Regex.Replace(text, "\bR(\d+)C(\d+)\b",
                                     Function(m) "$" & ColumnName(CInt(m.Groups(2).Value)) & "$" & m.Groups(1).Value, RegexOptions.IgnoreCase)
            ElseIf FromReferenceStyle = XlReferenceStyle.xlA1 AndAlso ToReferenceStyle = XlReferenceStyle.xlR1C1 Then
                Return Regex.Replace(text, "(?<![\w$])\$?([A-Z]{1,3})\$?(\d+)\b",
                                     Function(m) "R" & m.Groups(2).Value & "C" & ColumnNumber(m.Groups(1).Value), RegexOptions.IgnoreCase)
            End If
            Return text
        End Function
    End Class

    ''' <summary>
    ''' A workbook; the application's only one. Its sheets can be reached through Application.Worksheets.
    ''' </summary>
    Public Class Workbook
        Friend ReadOnly Sheets As New Sheets()

        Friend Sub New()
            Sheets.List.Add(New Worksheet(Me, "Sheet1"))
        End Sub

        Public ReadOnly Property ActiveSheet As Worksheet
            Get
                Return Sheets.List(0)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' The workbook's sheets, reached by name or by 1-based position.
    ''' </summary>
    Public Class Sheets
        Friend ReadOnly List As New List(Of Worksheet)

        Default Public ReadOnly Property Item(Index As Object) As Object
            Get
                If Not TypeOf Index Is String Then Return List(CInt(Index) - 1)
                Dim sheet = List.FirstOrDefault(Function(s) String.Equals(s.Name, CStr(Index), StringComparison.OrdinalIgnoreCase))
                If sheet Is Nothing Then Throw New ArgumentException("There is no sheet named """ & CStr(Index) & """.")
                Return sheet
            End Get
        End Property
    End Class

#End Region

#Region "Sheet and cells"

    ''' <summary>
    ''' A worksheet: its cells, with their values and formats, kept by position.
    ''' </summary>
    Partial Public Class Worksheet
        Private Shared ReadOnly AddressPattern As New Regex(
            "^(?:'?([^'!]+)'?!)?\$?([A-Z]{1,3})\$?(\d{1,7})(?::\$?([A-Z]{1,3})\$?(\d{1,7}))?$", RegexOptions.IgnoreCase)
        Private ReadOnly Book As Workbook
        Private ReadOnly Data As New Dictionary(Of Long, Cell)

        Friend Sub New(book As Workbook, name As String)
            Me.Book = book
            Me.Name = name
            Sort = New Sort()
        End Sub

        Public Property Name As String
        Public Property AutoFilterMode As Boolean
        Public ReadOnly Property Sort As Sort

        Public Function Range(Cell1 As Object, Optional Cell2 As Object = Nothing) As Range
            Dim a = Resolve(Cell1)
            If Cell2 Is Nothing OrElse TypeOf Cell2 Is Missing Then Return a
            Dim b = Resolve(Cell2)
            Return New Range(a.Sheet, Math.Min(a.R1, b.R1), Math.Min(a.C1, b.C1), Math.Max(a.R2, b.R2), Math.Max(a.C2, b.C2))
        End Function

        Public ReadOnly Property Cells As Range
            Get
                Return New Range(Me, 1, 1, MaxRows, MaxColumns)
            End Get
        End Property

        ''' <summary>
        ''' The bounding box of the cells that hold a value; A1 on an empty sheet.
        ''' </summary>
        Public ReadOnly Property UsedRange As Range
            Get
                Dim used = Data.Where(Function(p) p.Value.Value IsNot Nothing).Select(Function(p) p.Key).ToList()
                If used.Count = 0 Then Return New Range(Me, 1, 1, 1, 1)
                Return New Range(Me, CInt(used.Min() \ KeyBase), CInt(used.Min(Function(k) k Mod KeyBase)),
                                 CInt(used.Max() \ KeyBase), CInt(used.Max(Function(k) k Mod KeyBase)))
            End Get
        End Property

        Private Function Resolve(cell As Object) As Range
            If TypeOf cell Is Range Then Return DirectCast(cell, Range)
            Dim m = AddressPattern.Match(CStr(cell).Trim())
            If Not m.Success Then Throw New ArgumentException("The address """ & CStr(cell) & """ can't be resolved.")
            Dim sheet = If(m.Groups(1).Success, DirectCast(Book.Sheets(m.Groups(1).Value), Worksheet), Me)
            Dim r1 = CInt(m.Groups(3).Value), c1 = ColumnNumber(m.Groups(2).Value)
            Dim r2 = If(m.Groups(5).Success, CInt(m.Groups(5).Value), r1), c2 = If(m.Groups(4).Success, ColumnNumber(m.Groups(4).Value), c1)
            Return New Range(sheet, Math.Min(r1, r2), Math.Min(c1, c2), Math.Max(r1, r2), Math.Max(c1, c2))
        End Function

        Friend Function CellAt(row As Integer, column As Integer, Optional create As Boolean = False) As Cell
            Dim cell As Cell = Nothing
            If Not Data.TryGetValue(row * KeyBase + column, cell) AndAlso create Then
                cell = New Cell()
                Data(row * KeyBase + column) = cell
            End If
            Return cell
        End Function

        Friend Sub PutCell(row As Integer, column As Integer, cell As Cell)
            If cell Is Nothing Then Data.Remove(row * KeyBase + column) Else Data(row * KeyBase + column) = cell
        End Sub

        Friend Function ValueAt(row As Integer, column As Integer) As Object
            Return CellAt(row, column)?.Value
        End Function
    End Class

    ''' <summary>
    ''' One cell's content and formats; sorting moves it whole.
    ''' </summary>
    Friend Class Cell
        Friend Shared ReadOnly Blank As New Cell()
        Friend Value As Object
        Friend Bold As Boolean
        Friend NumberFormat As String = "General"
        Friend Pattern As Integer = Constants.xlNone
        Friend ColorIndex As Integer = Constants.xlNone
        Friend Color As Double = 16777215
    End Class

    ''' <summary>
    ''' Sheet limits, cell positions and column letters.
    ''' </summary>
    Friend Module A1Notation
        Friend Const MaxRows As Integer = 1048576, MaxColumns As Integer = 16384
        Friend Const KeyBase As Long = 100000
        Friend Const ColumnWidth As Double = 48, RowHeight As Double = 15

        Friend Function ColumnName(column As Integer) As String
            Dim name = ""
            Do While column > 0
                name = ChrW(AscW("A"c) + (column - 1) Mod 26) & name
                column = (column - 1) \ 26
            Loop
            Return name
        End Function

        Friend Function ColumnNumber(letters As String) As Integer
            Dim column = 0
            For Each c In letters.ToUpperInvariant()
                column = column * 26 + AscW(c) - AscW("A"c) + 1
            Next
            Return column
        End Function
    End Module

#End Region

#Region "Range"

    ''' <summary>
    ''' A rectangle of cells on one sheet. Row and column indexes into it are relative to its top-left
    ''' cell, so 0 or less reaches above or left of it.
    ''' </summary>
    Public Class Range
        Friend ReadOnly Sheet As Worksheet
        Friend ReadOnly R1, C1, R2, C2 As Integer
        ''' <summary>What Count counts: 0 cells, 1 rows, 2 columns.</summary>
        Private ReadOnly Kind As Integer

        Friend Sub New(sheet As Worksheet, r1 As Integer, c1 As Integer, r2 As Integer, c2 As Integer, Optional kind As Integer = 0)
            If r1 < 1 OrElse c1 < 1 OrElse r2 > MaxRows OrElse c2 > MaxColumns Then
                Throw New ArgumentException("The range lies outside the sheet.")
            End If
            Me.Sheet = sheet : Me.R1 = r1 : Me.C1 = c1 : Me.R2 = r2 : Me.C2 = c2 : Me.Kind = kind
        End Sub

        ''' <summary>
        ''' One cell: its value, Nothing when empty. Several cells: a 1-based Object(,). Assigning a
        ''' scalar fills every cell; a 2-D array fills the cells from its lower bounds.
        ''' </summary>
        Public Property Value As Object
            Get
                If R1 = R2 AndAlso C1 = C2 Then Return Sheet.ValueAt(R1, C1)
                Dim values = CType(Array.CreateInstance(GetType(Object), {R2 - R1 + 1, C2 - C1 + 1}, {1, 1}), Object(,))
                For r = R1 To R2
                    For c = C1 To C2
                        values(r - R1 + 1, c - C1 + 1) = Sheet.ValueAt(r, c)
                    Next
                Next
                Return values
            End Get
            Set(value As Object)
                Dim source = TryCast(value, Array)
                For r = R1 To R2
                    For c = C1 To C2
                        If source Is Nothing Then
                            Sheet.CellAt(r, c, True).Value = Normalize(value)
                        ElseIf source.Rank = 2 AndAlso r - R1 < source.GetLength(0) AndAlso c - C1 < source.GetLength(1) Then
                            Sheet.CellAt(r, c, True).Value = Normalize(source.GetValue(r - R1 + source.GetLowerBound(0), c - C1 + source.GetLowerBound(1)))
                        End If
                    Next
                Next
            End Set
        End Property

        ''' <summary>
        ''' The cell at (RowIndex, ColumnIndex) from the top-left one; with one index, the cells are
        ''' counted along the rows. Assigning sets that cell's Value.
        ''' </summary>
        Default Public Property Item(RowIndex As Object, Optional ColumnIndex As Object = Nothing) As Object
            Get
                Return CellOf(RowIndex, ColumnIndex)
            End Get
            Set(value As Object)
                CellOf(RowIndex, ColumnIndex).Value = value
            End Set
        End Property

        Private Function CellOf(RowIndex As Object, ColumnIndex As Object) As Range
            Dim row As Integer = CInt(RowIndex), column As Integer
            If ColumnIndex Is Nothing OrElse TypeOf ColumnIndex Is Missing Then
                column = (row - 1) Mod (C2 - C1 + 1) + 1
                row = (row - 1) \ (C2 - C1 + 1) + 1
            Else
                column = CInt(ColumnIndex)
            End If
            Return New Range(Sheet, R1 + row - 1, C1 + column - 1, R1 + row - 1, C1 + column - 1)
        End Function

        Public ReadOnly Property Cells As Range
            Get
                Return New Range(Sheet, R1, C1, R2, C2)
            End Get
        End Property

        Public ReadOnly Property Rows As Range
            Get
                Return New Range(Sheet, R1, C1, R2, C2, 1)
            End Get
        End Property

        Public ReadOnly Property Columns As Range
            Get
                Return New Range(Sheet, R1, C1, R2, C2, 2)
            End Get
        End Property

        Public ReadOnly Property EntireColumn As Range
            Get
                Return New Range(Sheet, 1, C1, MaxRows, C2, 2)
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Return If(Kind = 1, R2 - R1 + 1, If(Kind = 2, C2 - C1 + 1, (R2 - R1 + 1) * (C2 - C1 + 1)))
            End Get
        End Property

        Public ReadOnly Property Row As Integer
            Get
                Return R1
            End Get
        End Property

        Public ReadOnly Property Column As Integer
            Get
                Return C1
            End Get
        End Property

        Public Function Offset(RowOffset As Integer, ColumnOffset As Integer) As Range
            Return New Range(Sheet, R1 + RowOffset, C1 + ColumnOffset, R2 + RowOffset, C2 + ColumnOffset)
        End Function

        Public Function Resize(RowSize As Integer, ColumnSize As Integer) As Range
            Return New Range(Sheet, R1, C1, R1 + RowSize - 1, C1 + ColumnSize - 1)
        End Function

        ''' <summary>
        ''' "$C$5" or "$B$2:$D$11" by default; RowAbsolute and ColumnAbsolute False drop the "$".
        ''' xlR1C1 gives the absolute R1C1 form. Missing.Value counts as left out; External and
        ''' RelativeTo are accepted only.
        ''' </summary>
        Public Function Address(Optional RowAbsolute As Object = Nothing, Optional ColumnAbsolute As Object = Nothing,
                                Optional ReferenceStyle As Object = Nothing, Optional External As Object = Nothing,
                                Optional RelativeTo As Object = Nothing) As String
            Dim rowSign = If(Given(RowAbsolute, True), "$", ""), columnSign = If(Given(ColumnAbsolute, True), "$", "")
            Dim r1c1 As Boolean = Given(ReferenceStyle, XlReferenceStyle.xlA1) = XlReferenceStyle.xlR1C1
            Dim one = Function(r As Integer, c As Integer) If(r1c1, "R" & r & "C" & c, columnSign & ColumnName(c) & rowSign & r)
            Return one(R1, C1) & If(R1 = R2 AndAlso C1 = C2, "", ":" & one(R2, C2))
        End Function

        Private Shared Function Given(argument As Object, omitted As Object) As Object
            Return If(argument Is Nothing OrElse TypeOf argument Is Missing, omitted, argument)
        End Function

        Public ReadOnly Property Parent As Worksheet
            Get
                Return Sheet
            End Get
        End Property

        Public ReadOnly Property Worksheet As Worksheet
            Get
                Return Sheet
            End Get
        End Property

        Public ReadOnly Property Font As Font
            Get
                Return New Font(Me)
            End Get
        End Property

        Public ReadOnly Property Interior As Interior
            Get
                Return New Interior(Me)
            End Get
        End Property

        Public Property NumberFormat As Object
            Get
                Return Read(Function(cell) cell.NumberFormat)
            End Get
            Set(value As Object)
                Write(Sub(cell) cell.NumberFormat = CStr(value))
            End Set
        End Property

        ''' <summary>
        ''' One edge's border settings for this range: accepted, drawing nothing.
        ''' </summary>
        Public ReadOnly Property Borders(Index As XlBordersIndex) As Border
            Get
                Return New Border()
            End Get
        End Property

        ''' <summary>
        ''' Turns the sheet's autofilter on or off.
        ''' </summary>
        Public Sub AutoFilter()
            Sheet.AutoFilterMode = Not Sheet.AutoFilterMode
        End Sub

        ''' <summary>
        ''' Accepted; nothing is drawn, so there is no selection to show.
        ''' </summary>
        Public Sub [Select]()
        End Sub

        ''' <summary>
        ''' Accepted; columns keep their fixed width.
        ''' </summary>
        Public Sub AutoFit()
        End Sub

        Public ReadOnly Property Left As Double
            Get
                Return (C1 - 1) * ColumnWidth
            End Get
        End Property

        Public ReadOnly Property Top As Double
            Get
                Return (R1 - 1) * RowHeight
            End Get
        End Property

        Public ReadOnly Property Width As Double
            Get
                Return (C2 - C1 + 1) * ColumnWidth
            End Get
        End Property

        Public ReadOnly Property Height As Double
            Get
                Return (R2 - R1 + 1) * RowHeight
            End Get
        End Property

        ''' <summary>
        ''' A format shared by all the cells, or Nothing when they differ.
        ''' </summary>
        Friend Function Read(format As Func(Of Cell, Object)) As Object
            Dim result = format(If(Sheet.CellAt(R1, C1), Cell.Blank))
            For r = R1 To R2
                For c = C1 To C2
                    If Not Equals(format(If(Sheet.CellAt(r, c), Cell.Blank)), result) Then Return Nothing
                Next
            Next
            Return result
        End Function

        Friend Sub Write(format As Action(Of Cell))
            For r = R1 To R2
                For c = C1 To C2
                    format(Sheet.CellAt(r, c, True))
                Next
            Next
        End Sub

        ''' <summary>
        ''' As Excel keeps them: numbers as Double, an empty string as an empty cell.
        ''' </summary>
        Private Shared Function Normalize(value As Object) As Object
            If value Is Nothing OrElse (TypeOf value Is String AndAlso CStr(value).Length = 0) Then Return Nothing
            Select Case Type.GetTypeCode(value.GetType())
                Case TypeCode.SByte To TypeCode.Single
                    Return Convert.ToDouble(value)
            End Select
            Return value
        End Function
    End Class

#End Region

#Region "Cell formats"

    ''' <summary>
    ''' The font of a range's cells (bold only).
    ''' </summary>
    Public Class Font
        Private ReadOnly Cells As Range

        Friend Sub New(cells As Range)
            Me.Cells = cells
        End Sub

        Public Property Bold As Object
            Get
                Return Cells.Read(Function(cell) cell.Bold)
            End Get
            Set(value As Object)
                Cells.Write(Sub(cell) cell.Bold = CBool(value))
            End Set
        End Property
    End Class

    ''' <summary>
    ''' The fill of a range's cells: pattern, palette index and RGB colour, each kept as set.
    ''' </summary>
    Public Class Interior
        Private ReadOnly Cells As Range

        Friend Sub New(cells As Range)
            Me.Cells = cells
        End Sub

        Public Property Pattern As Object
            Get
                Return Cells.Read(Function(cell) cell.Pattern)
            End Get
            Set(value As Object)
                Cells.Write(Sub(cell) cell.Pattern = CInt(value))
            End Set
        End Property

        Public Property ColorIndex As Object
            Get
                Return Cells.Read(Function(cell) cell.ColorIndex)
            End Get
            Set(value As Object)
                Cells.Write(Sub(cell) cell.ColorIndex = CInt(value))
            End Set
        End Property

        Public Property Color As Object
            Get
                Return Cells.Read(Function(cell) cell.Color)
            End Get
            Set(value As Object)
                Cells.Write(Sub(cell) cell.Color = CDbl(value))
            End Set
        End Property
    End Class

    ''' <summary>
    ''' One border edge: its settings are kept and have no effect.
    ''' </summary>
    Public Class Border
        Public Property LineStyle As Object
        Public Property Weight As Object
        Public Property ColorIndex As Object
    End Class

#End Region

#Region "Sort"

    ''' <summary>
    ''' A sheet's sort: set the keys and the range, then Apply.
    ''' </summary>
    Public Class Sort
        Private Rng As Range

        Public ReadOnly Property SortFields As New SortFields()
        Public Property Header As XlYesNoGuess = XlYesNoGuess.xlNo
        Public Property MatchCase As Boolean
        Public Property Orientation As Integer = Constants.xlTopToBottom
        Public Property SortMethod As XlSortMethod = XlSortMethod.xlPinYin

        Public Sub SetRange(Rng As Range)
            Me.Rng = Rng
        End Sub

        ''' <summary>
        ''' A stable sort of the range's rows by the key columns, whole rows moving with their
        ''' contents and formats. Numbers come before text, text before logical values, blanks last.
        ''' With xlGuess, the first row is a header when its key cell holds text and the next row's
        ''' does not.
        ''' </summary>
        Public Sub Apply()
            Dim sheet = Rng.Sheet, first = Rng.R1, width = Rng.C2 - Rng.C1 + 1, keyColumn = SortFields.Keys(0).Key.C1
            If Header = XlYesNoGuess.xlYes OrElse (Header = XlYesNoGuess.xlGuess AndAlso Rng.R2 > first AndAlso
                TypeOf sheet.ValueAt(first, keyColumn) Is String AndAlso Not TypeOf sheet.ValueAt(first + 1, keyColumn) Is String) Then
                first += 1
            End If
            Dim order = Enumerable.Range(first, Rng.R2 - first + 1).OrderBy(Function(r) r, Comparer(Of Integer).Create(AddressOf CompareRows))
            Dim moved = order.Select(Function(r) Enumerable.Range(Rng.C1, width).Select(Function(c) sheet.CellAt(r, c)).ToArray()).ToArray()
            For i = 0 To moved.Length - 1
                For j = 0 To width - 1
                    sheet.PutCell(first + i, Rng.C1 + j, moved(i)(j))
                Next
            Next
        End Sub

        Private Function CompareRows(a As Integer, b As Integer) As Integer
            For Each field In SortFields.Keys
                Dim x = Rng.Sheet.ValueAt(a, field.Key.C1), y = Rng.Sheet.ValueAt(b, field.Key.C1), result As Integer
                If x Is Nothing OrElse y Is Nothing Then
                    result = (x Is Nothing).CompareTo(y Is Nothing)
                ElseIf Rank(x) <> Rank(y) Then
                    result = If(field.Descending, -1, 1) * Rank(x).CompareTo(Rank(y))
                ElseIf Rank(x) = 1 Then
                    result = If(field.Descending, -1, 1) * String.Compare(CStr(x), CStr(y), Not MatchCase)
                Else
                    result = If(field.Descending, -1, 1) * Convert.ToDouble(x).CompareTo(Convert.ToDouble(y))
                End If
                If result <> 0 Then Return result
            Next
            Return 0
        End Function

        Private Shared Function Rank(value As Object) As Integer
            Select Case Type.GetTypeCode(value.GetType())
                Case TypeCode.SByte To TypeCode.Decimal
                    Return 0
                Case TypeCode.Boolean
                    Return 2
            End Select
            Return 1
        End Function
    End Class

    ''' <summary>
    ''' The keys of a sort, in order.
    ''' </summary>
    Public Class SortFields
        Friend ReadOnly Keys As New List(Of (Key As Range, Descending As Boolean))

        Public Sub Clear()
            Keys.Clear()
        End Sub

        ''' <summary>
        ''' Sorts on the values of Key's column; SortOn and DataOption are accepted only.
        ''' </summary>
        Public Sub Add(Key As Range, Optional SortOn As Object = Nothing, Optional Order As Object = Nothing, Optional DataOption As Object = Nothing)
            Keys.Add((Key, Order IsNot Nothing AndAlso Not TypeOf Order Is Missing AndAlso CInt(Order) = XlSortOrder.xlDescending))
        End Sub
    End Class

#End Region

#Region "Enumerations (Excel's values)"

    Public Enum XlReferenceStyle
        xlA1 = 1
        xlR1C1 = -4150
    End Enum

    Public Enum XlSortOn
        xlSortOnValues = 0
    End Enum

    Public Enum XlSortOrder
        xlAscending = 1
        xlDescending = 2
    End Enum

    Public Enum XlSortDataOption
        xlSortNormal = 0
    End Enum

    Public Enum XlYesNoGuess
        xlGuess = 0
        xlYes = 1
        xlNo = 2
    End Enum

    Public Enum XlSortMethod
        xlPinYin = 1
    End Enum

    Public Enum Constants
        xlAutomatic = -4105
        xlNone = -4142
        xlSolid = 1
        xlTopToBottom = 1
    End Enum

    Public Enum XlBordersIndex
        xlEdgeLeft = 7
        xlEdgeTop = 8
        xlEdgeBottom = 9
        xlEdgeRight = 10
        xlInsideVertical = 11
        xlInsideHorizontal = 12
    End Enum

    Public Enum XlLineStyle
        xlContinuous = 1
        xlDot = -4118
    End Enum

    Public Enum XlBorderWeight
        xlHairline = 1
        xlThin = 2
    End Enum

#End Region

End Namespace
