Imports System.Reflection

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' What the tests share: a fresh stand-in workbook assigned as the add-in's Excel, and a driver
''' that answers the message boxes and dialogs a call opens while it runs.
''' </summary>
Public Module TestHost

    ''' <summary>
    ''' A header row, then twelve rows in three well-separated groups (around 1, 10 and 20),
    ''' interleaved so that sorting by cluster moves them.
    ''' </summary>
    Public Function ThreeGroups() As Object()()
        Dim rows As New List(Of Object()) From {New Object() {"Width", "Height", "Depth"}}
        For i As Integer = 0 To 3
            rows.Add(New Object() {20.0 + i / 10, 19.8 + i / 10, 20.3 - i / 10})
            rows.Add(New Object() {1.0 + i / 10, 1.2 - i / 10, 0.9 + i / 10})
            rows.Add(New Object() {10.1 - i / 10, 9.8 + i / 10, 10.3 - i / 10})
        Next
        Return rows.ToArray()
    End Function

    ''' <summary>
    ''' A new stand-in Excel whose Sheet1 holds the rows from A1, with the add-in's settings and
    ''' texts reset.
    ''' </summary>
    Public Function NewWorkbook(rows As Object()()) As Excel.Worksheet
        Dim app As New Excel.Application()
        Dim sheet As Excel.Worksheet = app.ActiveSheet
        For r As Integer = 0 To rows.Length - 1
            For c As Integer = 0 To rows(r).Length - 1
                sheet.Cells(r + 1, c + 1) = rows(r)(c)
            Next
        Next
        MyExcelProperties.MyExcel = app
        ClusterizerXLLibrary.My.MySettings.Default.Reset()
        LocalizedText.ChangeLanguage(LocalizedText.Languages(0))
        ClassClusterizerXL.LoadAllConstantLanguage()
        Return sheet
    End Function

    ''' <summary>
    ''' Runs action. Meanwhile every message box is answered with its first button (OK, Yes) and
    ''' its text recorded, and every other form that opens is handed once to handle, which closes
    ''' it when done. Returns the message texts in order.
    ''' </summary>
    Public Function Answering(action As Action, Optional handle As Action(Of Form) = Nothing) As List(Of String)
        Dim messages As New List(Of String)
        Dim handled As New HashSet(Of Form)(Application.OpenForms.Cast(Of Form)())
        Dim timer As New Timer() With {.Interval = 50}
        AddHandler timer.Tick,
            Sub()
                For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
                    Dim text As FieldInfo = f.GetType().GetField("msgbox_text", BindingFlags.Instance Or BindingFlags.NonPublic)
                    If text IsNot Nothing Then
                        messages.Add(CStr(text.GetValue(f)))
                        CType(f.GetType().GetField("buttons", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(f), Button())(0).PerformClick()
                    ElseIf handle IsNot Nothing AndAlso f.Visible AndAlso handled.Add(f) Then
                        ' Posted, so that message boxes it opens are answered by a later tick.
                        f.BeginInvoke(Sub() handle(f))
                    End If
                Next
            End Sub
        timer.Start()
        Try
            action()
        Finally
            timer.Dispose()
        End Try
        Return messages
    End Function

    ''' <summary>
    ''' The control of that name anywhere on the form.
    ''' </summary>
    Public Function Find(Of T As Control)(form As Form, name As String) As T
        Return CType(form.Controls.Find(name, True)(0), T)
    End Function

End Module
