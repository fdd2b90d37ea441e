' Stand-in for Excel's charts and shapes and for the Office core types (Microsoft.Office.Core):
' Excel and its interop assembly can't be had here. Charts, their series and their place on a
' sheet are kept; nothing is drawn, and styling is accepted and kept in a property bag.
Imports System.Collections
Imports System.Collections.Generic
Imports System.Dynamic
Imports System.Linq
Imports System.Reflection
Imports Microsoft.Office.Core

Namespace Microsoft.Office.Interop.Excel

#Region "Application and sheet parts"

    Partial Public Class Application
        Friend ActiveChartField As Chart

        ''' <summary>
        ''' The chart last added or moved; Nothing once it is deleted.
        ''' </summary>
        Public ReadOnly Property ActiveChart As Chart
            Get
                Return ActiveChartField
            End Get
        End Property

        Public ReadOnly Property Charts As Charts
            Get
                Return New Charts(Me)
            End Get
        End Property
    End Class

    Partial Public Class Worksheet
        Friend ReadOnly ChartList As New List(Of ChartObject)

        Public ReadOnly Property Shapes As Shapes
            Get
                Return New Shapes(ChartList)
            End Get
        End Property

        Public ReadOnly Property ChartObjects As ChartObjects
            Get
                Return New ChartObjects(ChartList)
            End Get
        End Property
    End Class

#End Region

#Region "Shapes and chart objects"

    ''' <summary>
    ''' The application's charts: Add makes a new one the active chart.
    ''' </summary>
    Public Class Charts
        Private ReadOnly App As Application

        Friend Sub New(app As Application)
            Me.App = app
        End Sub

        Public Function Add() As Chart
            App.ActiveChartField = New Chart(App)
            Return App.ActiveChartField
        End Function
    End Class

    ''' <summary>
    ''' The shapes on a sheet (its embedded charts), counted and indexed from 1.
    ''' </summary>
    Public Class Shapes
        Implements IEnumerable
        Private ReadOnly List As List(Of ChartObject)

        Friend Sub New(list As List(Of ChartObject))
            Me.List = list
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return List.Count
            End Get
        End Property

        Public Function Item(Index As Object) As Shape
            Return List(CInt(Index) - 1).Shape
        End Function

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return List.Select(Function(o) o.Shape).ToArray().GetEnumerator()
        End Function
    End Class

    ''' <summary>
    ''' The charts embedded in a sheet. A For Each runs over the ones there when it starts, so they
    ''' can be deleted on the way.
    ''' </summary>
    Public Class ChartObjects
        Implements IEnumerable
        Private ReadOnly List As List(Of ChartObject)

        Friend Sub New(list As List(Of ChartObject))
            Me.List = list
        End Sub

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return List.ToArray().GetEnumerator()
        End Function
    End Class

    ''' <summary>
    ''' A chart embedded in a sheet.
    ''' </summary>
    Public Class ChartObject
        Private ReadOnly Sheet As Worksheet
        Friend ReadOnly Shape As Shape

        Friend Sub New(sheet As Worksheet, chart As Chart)
            Me.Sheet = sheet
            Me.Chart = chart
            Shape = New Shape(Me)
            sheet.ChartList.Add(Me)
        End Sub

        Public ReadOnly Property Chart As Chart

        ''' <summary>
        ''' Removes the chart from the sheet's shapes and chart objects.
        ''' </summary>
        Public Sub Delete()
            Sheet.ChartList.Remove(Me)
            If Chart.Holder Is Me Then Chart.Holder = Nothing
            If Chart.App.ActiveChartField Is Chart Then Chart.App.ActiveChartField = Nothing
        End Sub
    End Class

    ''' <summary>
    ''' The shape of an embedded chart, with its place on the sheet in points.
    ''' </summary>
    Public Class Shape
        Friend Sub New(drawingObject As ChartObject)
            Me.DrawingObject = drawingObject
        End Sub

        Public ReadOnly Property Type As MsoShapeType = MsoShapeType.msoChart
        Public ReadOnly Property DrawingObject As ChartObject
        Public Property Top As Double
        Public Property Left As Double
        Public Property Width As Double = 360
        Public Property Height As Double = 216
    End Class

#End Region

#Region "Chart and series"

    ''' <summary>
    ''' A chart: its title, type, series and where it sits. Axes, legend, plot and chart area only
    ''' keep their styling; their sizes are kept as numbers.
    ''' </summary>
    Public Class Chart
        Friend ReadOnly App As Application
        Friend Holder As ChartObject
        Private ReadOnly Title As New ChartTitle()
        Private ReadOnly Series As New SeriesCollection()
        Private ReadOnly AxisStyles As New Dictionary(Of String, StyleBag)
        Private ReadOnly Area As New StyleBag()

        Friend Sub New(app As Application)
            Me.App = app
        End Sub

        Public Property HasTitle As Boolean
        Public Property ChartType As XlChartType = XlChartType.xlColumnClustered
        Public Property HasLegend As Boolean = True
        Public ReadOnly Property Legend As Object = New StyleBag("Left", 280.0, "Top", 0.0, "Width", 80.0, "Height", 24.0)
        Public ReadOnly Property PlotArea As Object = New StyleBag("Left", 0.0, "Top", 18.0, "Width", 340.0, "Height", 180.0)

        ''' <summary>
        ''' The title; reading it while HasTitle is False throws.
        ''' </summary>
        Public ReadOnly Property ChartTitle As Object
            Get
                If Not HasTitle Then Throw New InvalidOperationException("The chart has no title.")
                Return Title
            End Get
        End Property

        ''' <summary>
        ''' Its Width and Height are the chart's size.
        ''' </summary>
        Public ReadOnly Property ChartArea As Object
            Get
                Area.Items("Width") = If(Holder Is Nothing, 360.0, Holder.Shape.Width)
                Area.Items("Height") = If(Holder Is Nothing, 216.0, Holder.Shape.Height)
                Return Area
            End Get
        End Property

        Public Function Axes(Type As Object, Optional AxisGroup As Object = XlAxisGroup.xlPrimary) As Object
            Dim key = CInt(Type) & "|" & CInt(AxisGroup)
            If Not AxisStyles.ContainsKey(key) Then AxisStyles(key) = New StyleBag("TickMarkSpacing", 1, "TickLabelSpacing", 1)
            Return AxisStyles(key)
        End Function

        ''' <summary>
        ''' With xlLocationAsObject, embeds the chart in the sheet named Name; it stays the active chart.
        ''' </summary>
        Public Function Location(Where As XlChartLocation, Optional Name As Object = Nothing) As Chart
            Holder?.Delete()
            If Where = XlChartLocation.xlLocationAsObject Then Holder = New ChartObject(DirectCast(App.Worksheets(Name), Worksheet), Me)
            App.ActiveChartField = Me
            Return Me
        End Function

        ''' <summary>
        ''' Replaces the series with one per row (xlRows) or per column (xlColumns) of Source.
        ''' </summary>
        Public Sub SetSourceData(Source As Range, Optional PlotBy As Object = Nothing)
            Dim byRows = If(PlotBy Is Nothing OrElse TypeOf PlotBy Is Missing, Source.Rows.Count < Source.Columns.Count, CInt(PlotBy) = XlRowCol.xlRows)
            Series.List.Clear()
            For i = 1 To If(byRows, Source.Rows.Count, Source.Columns.Count)
                Series.NewSeries().Values = If(byRows, Source.Offset(i - 1, 0).Resize(1, Source.Columns.Count),
                                                        Source.Offset(0, i - 1).Resize(Source.Rows.Count, 1))
            Next
        End Sub

        ''' <summary>
        ''' The series collection, or with Index the series at that 1-based position.
        ''' </summary>
        Public Function SeriesCollection(Optional Index As Object = Nothing) As Object
            If Index Is Nothing OrElse TypeOf Index Is Missing Then Return Series
            Return Series.Item(Index)
        End Function

        ''' <summary>
        ''' Accepted; no labels are drawn.
        ''' </summary>
        Public Sub ApplyDataLabels(Optional Type As Object = Nothing)
        End Sub
    End Class

    ''' <summary>
    ''' A chart's title; the rest of its styling goes to the bag.
    ''' </summary>
    Public Class ChartTitle
        Inherits StyleBag

        Public Property Text As String = ""

        Public Property Caption As String
            Get
                Return Text
            End Get
            Set(value As String)
                Text = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' A chart's series, indexed from 1.
    ''' </summary>
    Public Class SeriesCollection
        Friend ReadOnly List As New List(Of Series)

        Public ReadOnly Property Count As Integer
            Get
                Return List.Count
            End Get
        End Property

        Public Function Item(Index As Object) As Series
            Return List(CInt(Index) - 1)
        End Function

        Public Function NewSeries() As Series
            Dim added As New Series(List) With {.Name = "Series" & (List.Count + 1)}
            List.Add(added)
            Return added
        End Function
    End Class

    ''' <summary>
    ''' One series of a chart: name, values and category labels (ranges or arrays); borders,
    ''' markers and the like go to the bag.
    ''' </summary>
    Public Class Series
        Inherits StyleBag
        Private ReadOnly Owner As List(Of Series)
        Private ReadOnly PointStyles As New Dictionary(Of Integer, StyleBag)

        Friend Sub New(owner As List(Of Series))
            Me.Owner = owner
        End Sub

        Public Property Name As String
        Public Property Values As Object
        Public Property XValues As Object

        Public Sub Delete()
            Owner.Remove(Me)
        End Sub

        ''' <summary>
        ''' The points (their Count is the number of values), or with Index the styling of one point.
        ''' </summary>
        Public Function Points(Optional Index As Object = Nothing) As Object
            If Index Is Nothing OrElse TypeOf Index Is Missing Then
                Return New StyleBag("Count", If(TypeOf Values Is Range, DirectCast(Values, Range).Count,
                                                If(TypeOf Values Is Array, DirectCast(Values, Array).Length, 0)))
            End If
            If Not PointStyles.ContainsKey(CInt(Index)) Then PointStyles(CInt(Index)) = New StyleBag()
            Return PointStyles(CInt(Index))
        End Function
    End Class

    ''' <summary>
    ''' Styling that is accepted and kept without effect: a member that was set reads back as set,
    ''' any other reads as a nested bag made on demand, and invoking one such as Solid() changes
    ''' nothing. VB's late binder reads members of a dynamic object by invoking them, so an invoke
    ''' with no arguments is that read; with arguments it reads a bag kept for those arguments.
    ''' </summary>
    Public Class StyleBag
        Inherits DynamicObject
        Friend ReadOnly Items As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)

        ''' <summary>
        ''' Starts with the given name, value pairs.
        ''' </summary>
        Public Sub New(ParamArray pairs As Object())
            For i = 0 To pairs.Length - 2 Step 2
                Items(CStr(pairs(i))) = pairs(i + 1)
            Next
        End Sub

        Private Function Member(name As String) As Object
            If Not Items.ContainsKey(name) Then Items(name) = New StyleBag()
            Return Items(name)
        End Function

        Public Overrides Function TryGetMember(binder As GetMemberBinder, ByRef result As Object) As Boolean
            result = Member(binder.Name)
            Return True
        End Function

        Public Overrides Function TrySetMember(binder As SetMemberBinder, value As Object) As Boolean
            Items(binder.Name) = value
            Return True
        End Function

        Public Overrides Function TryInvokeMember(binder As InvokeMemberBinder, args As Object(), ByRef result As Object) As Boolean
            result = Member(binder.Name & If(args.Length = 0, "", "(" & String.Join(",", args) & ")"))
            Return True
        End Function
    End Class

#End Region

#Region "Enumerations (Excel's values)"

    Public Enum XlChartType
        xlColumnClustered = 51
        xlLineMarkers = 65
    End Enum

    Public Enum XlChartLocation
        xlLocationAsObject = 2
    End Enum

    Public Enum XlRowCol
        xlRows = 1
        xlColumns = 2
    End Enum

    Public Enum XlDataLabelsType
        xlDataLabelsShowValue = 2
    End Enum

    Public Enum XlAxisType
        xlCategory = 1
        xlValue = 2
    End Enum

    Public Enum XlAxisGroup
        xlPrimary = 1
    End Enum

    Public Enum XlTrendlineType
        xlLinear = -4132
    End Enum

    Public Enum XlUnderlineStyle
        xlUnderlineStyleNone = -4142
    End Enum

    Public Enum XlLegendPosition
        xlLegendPositionTop = -4160
    End Enum

#End Region

End Namespace

Namespace Microsoft.Office.Core

#Region "Office core enumerations (Office's values)"

    Public Enum MsoShapeType
        msoChart = 3
    End Enum

    Public Enum MsoTriState
        msoTrue = -1
    End Enum

#End Region

End Namespace
