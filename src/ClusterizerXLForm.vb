Imports MyRefEditControl
Imports ClusterizerXLLibrary.ClassClusterizerXL
Imports MlRuntime

Imports Microsoft.Office.Interop

Imports System.Globalization

''' <summary>
''' The dialog's lifecycle: the constructor connects to Excel, wires the range fields and subscribes
''' to LanguageChanged. Load restores the stored values. FormClosing saves them and releases Excel.
''' Disposed unsubscribes.
''' </summary>
Public Class ClusterizerXLForm

#Region "Переменные"

    ''' <summary>
    ''' Приложение Excel
    ''' </summary>
    Private myExcel As Excel.Application
#End Region

#Region "============================= ОПЕРАЦИИ С ФОРМОЙ =============================="


#Region "Освобождение переменных"

    ''' <summary>
    ''' очистка неуправляемых ресурсов
    ''' </summary>
    Private Sub ClearResources()
        Try
            ' This form's reference is dropped before collecting, so the field no longer keeps the
            ' COM wrapper reachable during finalization.
            myExcel = Nothing
            GC.Collect() ' Освободить (очистить) неуправляемые ресурсы
            GC.WaitForPendingFinalizers() ' Освободить (очистить) неуправляемые ресурсы
        Catch ex As Exception
            ' An error is only shown, so closing still continues.
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, ResourceStrings.GetString(1483905275))
        End Try
    End Sub

#End Region

#End Region

#Region "Конструктор формы"

    ''' <summary>
    ''' Конструктор формы
    ''' </summary>
    Public Sub New()

        MyBase.New()
        ' Этот вызов методики необходим для работы конструктора форм Windows Forms.
        InitializeComponent()

        ' Добавьте любой код инициализации после вызова InitializeComponent().
        OpenExcel()
        ' Must follow OpenExcel, because the range fields take myExcel as their Excel connection
        ' and would get Nothing otherwise.
        InitControlRefEdits()

        ' Set the Path of the Help File
        Dim appPath As String =
                System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().GetName().CodeBase)
        Dim helpFile As String = System.IO.Path.Combine(appPath, ResourceStrings.GetString(1483904192))
        Me.ContextHelp.HelpNamespace = helpFile
        ' Set the help provider
        Me.ContextHelp.SetHelpNavigator(Me, System.Windows.Forms.HelpNavigator.TableOfContents)

        ' ЛОКАЛИЗАЦИЯ ДИАЛОГА    
        AddHandler MlRuntime.MlRuntime.LanguageChanged, AddressOf ml_UpdateControls

    End Sub

    ''' <summary>
    ''' Перерисовка формы
    ''' </summary>
    Private Sub ClusterizerXLForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ' Stored values go straight into the controls. A number outside a NumericUpDown's
        ' Minimum..Maximum, or an activation index beyond the four list items, throws here.
        LoadFormParameters()

    End Sub

    ''' <summary>
    ''' Закрытие формы: сохранение параметров и освобождение ресурсов
    ''' </summary>
    Private Sub ClusterizerXLForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' Saved first, while the controls still hold the user's values. The handlers and the Excel
        ' reference are released after.
        SaveFormParameters()
        ReleaseEditRefEdits()
        ClearResources()
    End Sub

    ''' <summary>
    ''' Закрытие диалога
    ''' </summary>
    Private Sub ButtonClose_Click(sender As Object, e As EventArgs) Handles ButtonClose.Click
        ' Close raises FormClosing, so this path also saves settings. Escape reaches the same
        ' button, since it is the CancelButton.
        Close()
    End Sub

#End Region

#Region "Обработка событий элемнтов управления формы"

#Region "Загрузка/выгрузка диалога"

    ' Открытие приложения Excel
    Private Sub OpenExcel()

        myExcel = MyExcelProperties.MyExcel
        ' Kept visible so the user can pick cells in the workbook while the dialog, which is
        ' TopMost, stays open.
        myExcel.Visible = True
    End Sub
#End Region

#Region "Инициализация групповых переключателей"

    ''' <summary>
    ''' Инициализация полей ввода диапазонов
    ''' </summary>
    Private Sub InitControlRefEdits()

        With InputRangeEditor
            .RefEditParentForm = Me
            .ExcelConnection = Me.myExcel
            ' Overrides the designer value False, so addresses arrive with the sheet name.
            .RangeWithSheetName = True
        End With

        With OutputRangeEditor
            .RefEditParentForm = Me
            .ExcelConnection = Me.myExcel
            .RangeWithSheetName = True
        End With

        ' Entering a field clears its error icon. These handlers are removed in
        ' ReleaseEditRefEdits when the form closes.
        AddHandler InputRangeEditor.MyRefEditGotFocus, AddressOf RefEditInputs_GotFocus
        AddHandler OutputRangeEditor.MyRefEditGotFocus, AddressOf RefEditOutputs_GotFocus

    End Sub

    ''' <summary>
    ''' Удаление обработчиков событий
    ''' </summary>
    Private Sub ReleaseEditRefEdits()

        RemoveHandler InputRangeEditor.MyRefEditGotFocus, AddressOf RefEditInputs_GotFocus
        RemoveHandler OutputRangeEditor.MyRefEditGotFocus, AddressOf RefEditOutputs_GotFocus

    End Sub
#End Region

#Region "* Переход на другой тип интерфейса *"

    ''' <summary>
    ''' Запуск кластеризации по нажатию кнопки
    ''' </summary>
    Private Sub ButtonClusterize_Click(sender As Object, e As EventArgs) Handles ButtonClusterize.Click
        ' ButtonClusterize is also the form's AcceptButton, so Enter runs the same checks.
        CheckAllRefEdit()
    End Sub

    ''' <summary>
    ''' Проверка всех входных параметров
    ''' </summary>
    Private Sub CheckAllRefEdit()

        ' Проверка на ввод возможных ошибок наличия адресов
        If CheckAddressEmpty(InputRangeEditor) = False Then Return
        ' Both emptiness checks run before any address text is handed to Excel.
        If CheckAddressEmpty(OutputRangeEditor) = False Then Return

        ' Проверка на ввод возможных ошибок правильности адресов
        If CheckAddressAreaCorrect(InputRangeEditor) = False Then Return
        ' Validity is checked before the overlap and row-count checks, because those resolve the
        ' addresses through Excel.
        If CheckAddressAreaCorrect(OutputRangeEditor) = False Then Return

        ' Проверка диапазонов на пересечение
        If Not CheckParameterIntersect(InputRangeEditor, OutputRangeEditor) Then Return

        ' Проверка количествва кластеров
        If CheckParameterClustersCount(InputRangeEditor,
                                       NumericUpDownClusters.Value) = False Then Return

        ' Проверка входных значений на числовые данные
        If Not CheckNumericData(InputRangeEditor.RefEditValue) Then
            MsgBox(TextErrorDataValue & ResourceStrings.GetString(1483904247) & ErrorNotNumerickAddress, MsgBoxStyle.Critical, ResourceStrings.GetString(1483905275))
            Return
        End If

        ' Проведение операции вычсления новых объектов
        Clusterization()

        ' Reached only after every check passed and clustering returned. Any failed check leaves
        ' the dialog open with its values.
        Me.Close()

    End Sub

#End Region

#Region "Кластеризация"

    Private Sub Clusterization()

        ' The cluster check already required at least as many rows as clusters, and the cluster
        ' control's minimum is 2. So this range has two or more rows, and Value comes back as a
        ' 1-based two-dimensional array rather than a single value.
        Dim inputValues As System.Object(,) =
                CType(MyExcelProperties.MyExcel.Range(InputRangeEditor.RefEditValue).Value, System.Object(,))
        Dim mySom As New Clusterizer()
        ' Counted from the array bounds. For an input of B2:D11, Excel returns bounds 1 to 10, so
        ' rowsCount is 10 - 1 + 1 = 10.
        Dim rowsCount As Long = UBound(inputValues, 1) - LBound(inputValues, 1) + 1

        With MyExcelProperties.MyExcel
            ' The output span is rebuilt from the first cell of the output range and the cell
            ' rowsCount rows below it in the same column. It therefore always covers as many rows
            ' as the input, whatever height the user selected. Address(False, False) gives
            ' relative addresses without dollar signs.
            ClusterCellOutputs = .Range(OutputRangeEditor.RefEditValue).Cells(1, 1).Address(False, False) & ":" &
                                 .Range(OutputRangeEditor.RefEditValue).Cells(rowsCount, 1).Address(False, False)
            ' Replaces the relative address that CheckNumericData stored here with the text as
            ' entered, which includes the sheet name.
            ClusterCellInputs = InputRangeEditor.RefEditValue
        End With

        ' Only assigns the in-memory settings. They reach disk through mySettings.Save in
        ' SaveFormParameters, which runs on every close, whether or not saving settings is
        ' checked.
        SaveSettings()

        With mySom
            .StartClusterizer(inputValues)
        End With
    End Sub

#End Region

#Region "   ПРОВЕРКА ПАРАМЕТРОВ   "

    ''' <summary>
    ''' Проверка количества кластеров относительно количества строк входного диапазона
    ''' </summary>
    ''' <param name="rng">Аргумент - диапазон задается в переменной типа MyRefEditControl </param>
    ''' <param name="clustersCount">Количество кластеров</param>
    ''' <returns></returns>
    Private Function CheckParameterClustersCount(ByRef rng As MyRefEditControl.MyRefEditControl,
                                                 ByRef clustersCount As Integer) As Boolean

        Dim bCheck As Boolean = False
        Dim sRefEditValue As String = rng.RefEditValue
        ' The input's row count must be at least the cluster count. For example, 5 rows with 5
        ' clusters passes, and 4 rows with 5 clusters fails.
        Dim myRow As Long = MyExcelProperties.MyExcel.Range(sRefEditValue).Rows.Count

        If myRow < clustersCount Then
            ' Each failed check switches to the first tab, where both range fields and the cluster
            ' count are.
            TabControlClusterizer.SelectedIndex = 0
            MsgBox(TextErrorClustersCount, MsgBoxStyle.Critical, ResourceStrings.GetString(1483905275))
        Else
            bCheck = True
        End If

        Return bCheck
    End Function

    ''' <summary>
    ''' Проверка диапазонов на пересечение
    ''' </summary>
    ''' <param name="rngInput">Аргумент - диапазон задается в переменной типа MyRefEditControl </param>
    ''' <param name="rngOutput">Аргумент - диапазон задается в переменной типа MyRefEditControl </param>
    ''' <returns></returns>
    Private Function CheckParameterIntersect(ByRef rngInput As MyRefEditControl.MyRefEditControl,
                                             ByRef rngOutput As MyRefEditControl.MyRefEditControl) As Boolean

        Dim bCheck As Boolean = False
        Dim sInputField As String = rngInput.RefEditValue
        Dim sOutputField As String = rngOutput.RefEditValue

        ' A False result is reported to the user as overlapping ranges.
        If CheckParameterFieldIntersect(sInputField, sOutputField) = False Then
            TabControlClusterizer.SelectedIndex = 0
            MsgBox(TextIntersectRange, MsgBoxStyle.Critical, ResourceStrings.GetString(1483905275))
        Else
            bCheck = True
        End If
        Return bCheck
    End Function

    ''' <summary>
    ''' Проверка наличия адресов
    ''' </summary>
    ''' <param name="rng">Аргумент - диапазон задается в переменной типа MyRefEditControl </param>
    ''' <returns></returns>
    Private Function CheckAddressEmpty(ByRef rng As MyRefEditControl.MyRefEditControl) As Boolean

        Dim bCheck As Boolean = False
        Dim sRefEditValue As String = rng.RefEditValue
        If String.IsNullOrEmpty(sRefEditValue) Then
            TabControlClusterizer.SelectedIndex = 0
            ValidationErrors.SetError(rng, TextEmptyAddres)
        Else
            ' Clearing on success removes an icon left by an earlier failed attempt.
            ValidationErrors.SetError(rng, String.Empty)
            bCheck = True
        End If
        Return bCheck
    End Function

    ''' <summary>
    ''' Проверка на ввод возможных ошибок правильности задания
    ''' </summary>
    ''' <param name="rng">Аргумент - диапазон задается в переменной типа MyRefEditControl </param>
    ''' <returns></returns>
    Private Function CheckAddressAreaCorrect(ByRef rng As MyRefEditControl.MyRefEditControl) As Boolean

        Dim bCheck As Boolean = False
        Dim sRefEditValue As String = rng.RefEditValue

        If CheckParameterFieldClusterizer(sRefEditValue) = False Then
            TabControlClusterizer.SelectedIndex = 0
            ValidationErrors.SetError(rng, TextErrorAddres)
        Else
            ValidationErrors.SetError(rng, String.Empty)
            bCheck = True
        End If
        Return bCheck
    End Function

    ''' <summary>
    ''' Сброс ошибки поля входного диапазона при получении фокуса
    ''' </summary>
    Private Sub RefEditInputs_GotFocus(textBox As TextBox)
        ValidationErrors.SetError(InputRangeEditor, String.Empty)
    End Sub

    ''' <summary>
    ''' Сброс ошибки поля выходного диапазона при получении фокуса
    ''' </summary>
    Private Sub RefEditOutputs_GotFocus(textBox As TextBox)
        ValidationErrors.SetError(OutputRangeEditor, Nothing)
    End Sub

#End Region

#Region "ОПЕРАЦИИ СОХРАНИЯ ПЕРЕМЕННЫХ СЛОЕВ"

    ''' <summary>
    ''' Загрузка параметров фомы
    ''' </summary>
    Private Sub LoadFormParameters()

        ' Применение настроек формы
        Dim mySettings As My.MySettings = My.MySettings.Default
        ' количество кластеров
        Me.NumericUpDownClusters.Value = mySettings.NumericUpDownClusters
        ' параметр скорости обучения
        Me.NumericUpDownStartLearningRate.Value = CDec(mySettings.NumericUpDownSrartLearningRate)
        ' количество итераций(эпох) обучения
        Me.NumericUpDownEpochs.Value = mySettings.NumericUpDownEpochs
        'начялный интервал инициализации весов
        Me.NumericUpDownInitialWeights.Value = CDec(mySettings.NumericUpDownInitialWeights)
        'начальный шаг коррекции весовых коэффициентов нейросети.
        Me.NumericUpDownStartLearningRadius.Value = CDec(mySettings.NumericUpDownStartLearningRadius)
        'отрисовка визульной карты
        Me.CheckBoxDrawCharts.Checked = mySettings.CheckBoxDrawCharts
        'выбор функции актвиации
        Me.ComboBoxActivationFunction.SelectedIndex = mySettings.ArrayClusterizerFunction
        'сохранять настройки
        Me.CheckBoxSaveSettings.Checked = mySettings.CheckBoxSaveSettings
        'сохранять последние введенные значения в диапазоны
        Me.CheckBoxSaveRangeValues.Checked = mySettings.CheckBoxSaveRangeValues
        ' список языков
        If ComboBoxLanguage.Items.Count = 0 Then
            ComboBoxLanguage.DisplayMember = "NativeName"
            ComboBoxLanguage.Items.AddRange(LocalizedText.Languages)
        End If
        ComboBoxLanguage.SelectedItem = mySettings.Language
        ' Размер формы
        Me.Size = mySettings.ClustirizerFormSize
        'Расположение формы
        Me.Location = mySettings.ClustirizerFormLocation
        ' диапазон входных атрибутов
        InputRangeEditor.RefEditValue = mySettings.InputRange
        ' диапазон выходных атрибутов
        OutputRangeEditor.RefEditValue = mySettings.OutputRange

        mySettings = Nothing

    End Sub

    ''' <summary>
    ''' Сохранение параметров формы
    ''' </summary>
    Private Sub SaveFormParameters()

        Dim mySettings As My.MySettings = My.MySettings.Default

        ' сохранять настройки
        mySettings.CheckBoxSaveSettings = CheckBoxSaveSettings.Checked
        ' With saving turned off, only this flag and any values SaveSettings already assigned are
        ' persisted. Size, location, ranges and language keep their previously stored values.
        If mySettings.CheckBoxSaveSettings Then
            SaveSettings()
            mySettings.CheckBoxSaveSettings = CheckBoxSaveSettings.Checked
            'сохранять последние введенные значения в диапазоны 
            mySettings.CheckBoxSaveRangeValues = CheckBoxSaveRangeValues.Checked
            ' Ресазмер
            mySettings.ClustirizerFormSize = Me.Size
            ' Расположение
            mySettings.ClustirizerFormLocation = Me.Location
            If CheckBoxSaveRangeValues.Checked Then
                ' Only an address Excel can resolve is stored. An invalid one leaves the
                ' previously stored address unchanged.
                If CheckParameterFieldClusterizer(InputRangeEditor.RefEditValue) Then mySettings.InputRange = InputRangeEditor.RefEditValue
                If CheckParameterFieldClusterizer(OutputRangeEditor.RefEditValue) Then mySettings.OutputRange = OutputRangeEditor.RefEditValue
            Else
                ' Cleared so the next session opens with empty range fields.
                mySettings.InputRange = String.Empty
                mySettings.OutputRange = String.Empty
            End If
            ' GlobalLanguage takes precedence, and the list selection is used only while it is
            ' Nothing.
            If GlobalLanguage IsNot Nothing Then
                mySettings.Language = GlobalLanguage
            Else
                mySettings.Language = CType(ComboBoxLanguage.SelectedItem, CultureInfo)
            End If

        End If
        ' Сохранение параметров
        mySettings.Save()

        mySettings = Nothing
    End Sub

    ''' <summary>
    ''' Сохранение настройки алгоритма построения результирующей нейросети
    ''' </summary>
    Private Sub SaveSettings()
        Dim mySettings As My.MySettings = My.MySettings.Default

        ' количество кластеров
        mySettings.NumericUpDownClusters = CLng(Me.NumericUpDownClusters.Value)
        ' параметр скорости обучения
        mySettings.NumericUpDownSrartLearningRate = CDbl(Me.NumericUpDownStartLearningRate.Value)
        ' количество итераций(эпох) обучения
        mySettings.NumericUpDownEpochs = CLng(Me.NumericUpDownEpochs.Value)
        'начялный интервал инициализации весов
        mySettings.NumericUpDownInitialWeights = CDbl(Me.NumericUpDownInitialWeights.Value)
        'начальный шаг коррекции весовых коэффициентов нейросети
        mySettings.NumericUpDownStartLearningRadius = CLng(Me.NumericUpDownStartLearningRadius.Value)
        'отрисовка визульной карты
        mySettings.CheckBoxDrawCharts = Me.CheckBoxDrawCharts.Checked
        'выбор функции актвиации
        mySettings.ArrayClusterizerFunction = Me.ComboBoxActivationFunction.SelectedIndex

        mySettings = Nothing
    End Sub
#End Region

#Region "Настройка значений по умолчанию"

    ''' <summary>
    ''' Настойка значений параметров в диалоге
    ''' </summary>
    Private Sub RestoreDefaultSettings()

        Dim answer As MsgBoxResult = MsgBox(LocalizedText.GetMessage(34, ResourceStrings.GetString(1483904228)), MsgBoxStyle.YesNo, ResourceStrings.GetString(1483905275))
        ' Reset returns every setting to its default, including window size, location, ranges and
        ' language. The controls are then reloaded so they show the defaults at once.
        If answer = MsgBoxResult.Yes Then
            ' Применение настроек формы
            My.Settings.Reset()
            LoadFormParameters()
        End If
    End Sub
#End Region

#Region "=============================== Применение настроек =============================="

    ''' <summary>
    ''' Настойка значений параметров в диалоге
    ''' </summary>
    Private Sub RestoreDefaultSettings(sender As Object, e As EventArgs) Handles ButtonRestoreDefaults.Click
        ' The confirmation and reset live in the parameterless overload.
        RestoreDefaultSettings()
    End Sub

#End Region

#Region "ЛОКАЛИЗАЦИЯ ДИАЛОГА"

    ''' <summary>
    ''' Обработка события на переключение языка 
    ''' </summary>
    Protected Overridable Sub ml_UpdateControls()
        ' Runs on MlRuntime.LanguageChanged and rewrites every caption. It is Overridable so a
        ' derived form can refresh its own controls too.
        Me.ButtonRestoreDefaults.Text = LocalizedText.GetMessage(20, ResourceStrings.GetString(1483904185))
        Me.ButtonClose.Text = LocalizedText.GetMessage(24, ResourceStrings.GetString(1483901778))
        Me.ButtonClusterize.Text = LocalizedText.GetMessage(23, ResourceStrings.GetString(1483901790))
        Me.CheckBoxSaveRangeValues.Text = LocalizedText.GetMessage(19, ResourceStrings.GetString(1483901773))
        Me.CheckBoxSaveSettings.Text = LocalizedText.GetMessage(21, ResourceStrings.GetString(1483901806))
        Me.CheckBoxDrawCharts.Text = LocalizedText.GetMessage(17, ResourceStrings.GetString(1483901698))
        ' Replaces the full help path set in the constructor with the localized value.
        Me.ContextHelp.HelpNamespace = LocalizedText.GetMessage(38, ResourceStrings.GetString(1483904192))
        Me.LabelActivationFunction.Text = LocalizedText.GetMessage(15, ResourceStrings.GetString(1483901744))
        Me.LabelClusters.Text = LocalizedText.GetMessage(3, ResourceStrings.GetString(1483901741))
        Me.LabelDataInputs.Text = LocalizedText.GetMessage(5, ResourceStrings.GetString(1483901917))
        Me.LabelDataOutputs.Text = LocalizedText.GetMessage(4, ResourceStrings.GetString(1483901938))
        Me.LabelEpochs.Text = LocalizedText.GetMessage(9, ResourceStrings.GetString(1483901926))
        Me.LabelInitialWeights.Text = LocalizedText.GetMessage(8, ResourceStrings.GetString(1483901840))
        Me.LabelStartLearningRate.Text = LocalizedText.GetMessage(7, ResourceStrings.GetString(1483901833))
        Me.LabelStartLearningRadius.Text = LocalizedText.GetMessage(16, ResourceStrings.GetString(1483901860))
        Me.lblLanguage.Text = LocalizedText.GetMessage(22, ResourceStrings.GetString(1483901509))
        Me.TabPage1.Text = LocalizedText.GetMessage(2, ResourceStrings.GetString(1483901557))
        Me.TabPage2.Text = LocalizedText.GetMessage(6, ResourceStrings.GetString(1483901538))
        Me.TabPage3.Text = LocalizedText.GetMessage(18, ResourceStrings.GetString(1483901442))
    End Sub

    ''' <summary>
    ''' Удаление обработчика события на переключение языка 
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub ClusterizerXLForm_Disposed(sender As Object, e As EventArgs) Handles Me.Disposed
        ' LanguageChanged is shared, so without this the event would keep the disposed form
        ' reachable and keep calling into its controls.
        RemoveHandler MlRuntime.MlRuntime.LanguageChanged, AddressOf ml_UpdateControls
    End Sub

    ''' <summary>
    ''' Смена языка
    ''' </summary>
    Private Sub ComboBoxLanguage_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBoxLanguage.SelectedIndexChanged
        LanguageManager.ChangeInterfaceLangugae(DirectCast(ComboBoxLanguage.SelectedItem, CultureInfo))
        ClassClusterizerXL.LoadAllConstantLanguage()
    End Sub

#End Region

#End Region
End Class
