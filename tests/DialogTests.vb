Imports System.Globalization

''' <summary>
''' The clusterizer dialog as a user drives it, behind the licence check: the form is created
''' directly, as the tests of every job behind that check do.
''' </summary>
Public Class DialogTests

    ''' <summary>
    ''' Rebuilt for each test, so cell values written by one test never reach another.
    ''' </summary>
    Private ReadOnly sheet As Excel.Worksheet = NewWorkbook(ThreeGroups())

    ''' <summary>
    ''' The form is shown before the range fields are filled, so the values set here replace any
    ''' ranges the form brought back from saved settings.
    ''' </summary>
    Private Function OpenDialog(input As String, output As String) As ClusterizerXLForm
        Dim form As New ClusterizerXLForm()
        form.Show()
        form.InputRangeEditor.RefEditValue = input
        form.OutputRangeEditor.RefEditValue = output
        Return form
    End Function

    <Fact>
    Public Sub ClusterizeWritesClustersStatisticsColoursAndFilter()
        ' A chart of the user's own, without a title, is left where it is.
        MyExcelProperties.MyExcel.Charts.Add().Location(Excel.XlChartLocation.xlLocationAsObject, "Sheet1")
        Dim form As ClusterizerXLForm = OpenDialog("Sheet1!A2:C13", "Sheet1!D2")
        ' A successful run opens no message box. As the next assertion shows, it also closes and
        ' disposes the dialog.
        Assert.Empty(Answering(Sub() form.ButtonClusterize.PerformClick()))

        Assert.True(form.IsDisposed)
        ' Only the user's chart remains, since the chart switch is at its reset value and the run
        ' adds no shape.
        Assert.Equal(1, sheet.Shapes.Count)
        ' Each group of rows has one cluster number of its own, written beside the row's data.
        Dim clusterOfGroup As New Dictionary(Of Integer, Integer)
        For row As Integer = 2 To 13
            ' Column A groups by value: after dividing by 10, 1.0–1.3 rounds to 0, 9.8–10.1 to 1
            ' and 20.0–20.3 to 2.
            Dim group As Integer = CInt(Math.Round(sheet.Cells(row, 1).Value / 10))
            Dim cluster As Integer = CInt(sheet.Cells(row, 4).Value)
            If Not clusterOfGroup.ContainsKey(group) Then clusterOfGroup(group) = cluster
            Assert.Equal(clusterOfGroup(group), cluster)
        Next
        ' The three groups must get three different cluster numbers.
        Assert.Equal(3, clusterOfGroup.Values.Distinct().Count())
        Assert.True(sheet.Cells(1, 4).Font.Bold)
        ' Rows are sorted by cluster; the averages block starts under the input.
        Assert.Equal(1, CInt(sheet.Cells(2, 4).Value))
        ' Enumerable.Range(2, 12) gives rows 2 to 13, the input rows.
        Dim firstCluster As IEnumerable(Of Double) = Enumerable.Range(2, 12).Where(Function(r) CInt(sheet.Cells(r, 4).Value) = 1).Select(Function(r) CDbl(sheet.Cells(r, 1).Value))
        ' Row 14, right under the input, holds the averages. A14 must match the mean of column A
        ' over the rows labelled 1.
        Assert.Equal(firstCluster.Average(), CDbl(sheet.Cells(14, 1).Value), 9)
        Assert.Equal(36, CInt(sheet.Cells(2, 1).Interior.ColorIndex))
        Assert.True(sheet.AutoFilterMode)
    End Sub

    <Fact>
    Public Sub RangeChecksMarkTheFieldAndWriteNothing()
        Dim form As ClusterizerXLForm = OpenDialog("", "Sheet1!D2")
        ' Range errors appear on the field through the error provider, not as message boxes, so
        ' Answering records nothing.
        Assert.Empty(Answering(Sub() form.ButtonClusterize.PerformClick()))
        Assert.Equal(ClassClusterizerXL.TextEmptyAddres, form.ValidationErrors.GetError(form.InputRangeEditor))

        ' An address cut off after the colon counts as malformed rather than empty.
        form.InputRangeEditor.RefEditValue = "Sheet1!A2:"
        Assert.Empty(Answering(Sub() form.ButtonClusterize.PerformClick()))
        Assert.Equal(ClassClusterizerXL.TextErrorAddres, form.ValidationErrors.GetError(form.InputRangeEditor))

        form.InputRangeEditor.RefEditValue = "Sheet1!A2:C13"
        form.OutputRangeEditor.RefEditValue = "Sheet1!B2"
        ' An overlapping output is reported by a message box, and the earlier field error is
        ' cleared. GetError gives "" when no error is set.
        Assert.Equal({ClassClusterizerXL.TextIntersectRange}, Answering(Sub() form.ButtonClusterize.PerformClick()))
        Assert.Equal("", form.ValidationErrors.GetError(form.InputRangeEditor))

        ' A2:C5 holds four data rows, fewer than the five clusters asked for.
        form.InputRangeEditor.RefEditValue = "Sheet1!A2:C5"
        form.OutputRangeEditor.RefEditValue = "Sheet1!D2"
        form.NumericUpDownClusters.Value = 5
        Assert.Equal({ClassClusterizerXL.TextErrorClustersCount}, Answering(Sub() form.ButtonClusterize.PerformClick()))

        ' Cells(4, 2) is B4, inside A2:C5. With three clusters the count check passes, and the
        ' numeric check reports this cell.
        sheet.Cells(4, 2) = "n/a"
        form.NumericUpDownClusters.Value = 3
        Dim messages As List(Of String) = Answering(Sub() form.ButtonClusterize.PerformClick())
        Assert.StartsWith(ClassClusterizerXL.TextErrorDataValue, messages.Single())
        Assert.EndsWith("B4", messages.Single())

        ' None of the refused attempts closed the dialog, wrote labels or turned on the filter.
        Assert.False(form.IsDisposed)
        Assert.Null(sheet.Cells(2, 4).Value)
        Assert.False(sheet.AutoFilterMode)
        form.Close()
    End Sub

    <Fact>
    Public Sub LanguageListSwitchesCaptionsAndMessages()
        Dim form As ClusterizerXLForm = OpenDialog("", "")
        ' These are the captions and a shared message text in the language NewWorkbook selects,
        ' the first in the list.
        Dim english As String() = {form.ButtonClusterize.Text, form.ButtonClose.Text, form.TabPage1.Text, ClassClusterizerXL.TextEmptyAddres}

        ' Selecting an item switches the texts at once. A new CultureInfo is equal to a listed one
        ' of the same name.
        form.ComboBoxLanguage.SelectedItem = New CultureInfo("ru")
        Dim russian As String() = {form.ButtonClusterize.Text, form.ButtonClose.Text, form.TabPage1.Text, ClassClusterizerXL.TextEmptyAddres}
        For i As Integer = 0 To 3
            Assert.NotEqual(english(i), russian(i))
            ' Each switched text must contain Cyrillic letters.
            Assert.Matches("[А-Яа-я]", russian(i))
        Next

        form.ComboBoxLanguage.SelectedItem = New CultureInfo("en")
        ' Switching back must give exactly the first texts again, the shared message included.
        Assert.Equal(english, {form.ButtonClusterize.Text, form.ButtonClose.Text, form.TabPage1.Text, ClassClusterizerXL.TextEmptyAddres})
        form.Close()
    End Sub

    <Fact>
    Public Sub SettingsAndRangesComeBackInTheNextDialog()
        Dim form As ClusterizerXLForm = OpenDialog("Sheet1!A2:C13", "Sheet1!D2")
        form.NumericUpDownClusters.Value = 4
        form.NumericUpDownEpochs.Value = 300
        form.ComboBoxActivationFunction.SelectedIndex = 1
        form.CheckBoxDrawCharts.Checked = True
        ' Close keeps the control values and ranges, which the next dialog must show.
        form.ButtonClose.PerformClick()

        form = New ClusterizerXLForm()
        form.Show()
        ' NumericUpDown.Value is Decimal, hence the D suffix.
        Assert.Equal({4D, 300D}, {form.NumericUpDownClusters.Value, form.NumericUpDownEpochs.Value})
        Assert.Equal(1, form.ComboBoxActivationFunction.SelectedIndex)
        Assert.True(form.CheckBoxDrawCharts.Checked)
        Assert.Equal("Sheet1!A2:C13", form.InputRangeEditor.RefEditValue)
        Assert.Equal("Sheet1!D2", form.OutputRangeEditor.RefEditValue)

        ' Restore defaults, answered Yes, puts the defaults back into the controls.
        form.TabControlClusterizer.SelectedTab = form.TabPage3
        Dim messages As List(Of String) = Answering(Sub() form.ButtonRestoreDefaults.PerformClick())
        ' The only message box is the confirmation, message 34 of LocalizedText. Answering clicks
        ' its first button.
        Assert.Equal(LocalizedText.GetMessage(34), messages.Single())
        ' The defaults are three clusters, 100 epochs, activation index 2, charts off and an empty
        ' input range.
        Assert.Equal({3D, 100D}, {form.NumericUpDownClusters.Value, form.NumericUpDownEpochs.Value})
        Assert.Equal(2, form.ComboBoxActivationFunction.SelectedIndex)
        Assert.False(form.CheckBoxDrawCharts.Checked)
        Assert.Equal("", form.InputRangeEditor.RefEditValue)
        form.Close()
    End Sub

End Class
