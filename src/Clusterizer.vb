Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop.Excel
Imports NN_Lib_NET6
Imports MyExcelProperties

''' <summary>
''' Clusters the rows of a two-dimensional value array with a self-organizing map: each column is an
''' input, each neuron a cluster, and each row gets the number of its closest neuron. Results are
''' written to the sheet through COutputFormatting.
''' </summary>
Public Class Clusterizer
    ''' <summary>
    ''' The settings index is not the ordinal here: StartClusterizer maps 0..3 to ZEROT, TANH, EXP05
    ''' and EXP, and never selects DEFAULT.
    ''' </summary>
    Public Enum enuActivationFunction
        ACTIVATE_FUNC_DEFAULT
        ACTIVATE_FUNC_ZEROT
        ACTIVATE_FUNC_TANH
        ACTIVATE_FUNC_EXP05
        ACTIVATE_FUNC_EXP
    End Enum

    Private Shared NETWORK_TYPE As String = "SOFM"
    '// Пользователь задает объект нейросети
    Private myNN As NeuralNet

    '//Параметры нейросети
    '//Данные:
    '// =====
    Private m_Data As Object '// данные обрабатываются оператором (двухмерный массив элементов данных)
    '//Данные масштабируется (нормирование), для того чтобы приводить все значения из промежутка [0,1]
    Private m_MinValuesScaleArray() As Double '// минимальные и максимальные значения столбцов
    Private m_MaxValuesScaleArray() As Double '// исходных данных для их корректного масштабирования

    '//Отдельно хранится массив объявленных выходных значений, потому что они тоже изменяются
    '// =====
    Private m_OutputsArray() As Long '// выходные данные (номера кластеров для каждой строки)
    '//Отдельно объявлены переменные обучения
    '// =====
    Private m_InitialWeights As Double
    Private m_StartLearningRadius As Long
    Private m_StartLearningRate As Double
    Private m_Epochs As Long

    Private m_bConvexAdapt As Boolean
    Private m_bScaleVectors As Boolean
    Private m_bCancel As Boolean
    Private m_ActivationFunction As enuActivationFunction
    Private m_bDrawCharts As Boolean
    Private m_CountClusters As Long
    ' стратификация
    Public Property Clusters() As Long
        Get
            Return m_CountClusters
        End Get
        Set(ByVal value As Long)
            m_CountClusters = value
        End Set
    End Property

    Public Property Outputs() As Long()
        Get
            Return m_OutputsArray
        End Get
        Set(ByVal value As Long())
            m_OutputsArray = value
        End Set
    End Property

    ''' <summary>
    ''' Linear decay over the epochs Learn passes in, 1 to Epochs. Example: start rate 0.5 and 100
    ''' epochs give 0.495 at epoch 1 and 0 at epoch 100, so the last epoch trains at rate 0.
    ''' </summary>
    Private Function ComputeLearningRate(ByVal posLearn As Long) As Double
        Return m_StartLearningRate * (1.0 - CDbl(posLearn) / CDbl(m_Epochs))
    End Function
    ''' <summary>
    ''' The Double quotient is converted to Long by rounding to nearest, ties to even. Example:
    ''' start radius 3 and 10 epochs give 3*9/12 = 2.25 -&gt; 2 at epoch 1, 1.25 -&gt; 1 at epoch 5
    ''' and 0 at epoch 10. Because of the 1.2 factor the radius never reaches its start value.
    ''' </summary>
    Private Function ComputeLearningRadius(ByVal posLearn As Long) As Long
        Return m_StartLearningRadius * (m_Epochs - posLearn) / (m_Epochs * 1.2)
    End Function


    ''' <summary>
    ''' mRng is expected to hold numbers, rows in the first dimension and columns in the second.
    ''' Exceptions raised here, in CreateNN or in PrintResults reach the message box and give False;
    ''' Learn, TrainEpoch and Test catch their own.
    ''' </summary>
    Public Function StartClusterizer(ByRef mRng As Object(,)) As Boolean
        Dim result As Boolean = False
        Try
            Dim SettingsProperty As My.MySettings = My.Settings
            '//Присваиваем входные параметры
            m_Data = mRng
            m_InitialWeights = SettingsProperty.NumericUpDownInitialWeights
            Select Case SettingsProperty.ArrayClusterizerFunction
                Case 0
                    m_ActivationFunction = enuActivationFunction.ACTIVATE_FUNC_ZEROT
                Case 1
                    m_ActivationFunction = enuActivationFunction.ACTIVATE_FUNC_TANH
                Case 2
                    m_ActivationFunction = enuActivationFunction.ACTIVATE_FUNC_EXP05
                Case 3
                    m_ActivationFunction = enuActivationFunction.ACTIVATE_FUNC_EXP
                Case Else
                    m_ActivationFunction = enuActivationFunction.ACTIVATE_FUNC_EXP05
            End Select
            m_Epochs = SettingsProperty.NumericUpDownEpochs
            ' The cluster count comes from settings and overwrites any value set through Clusters
            ' beforehand.
            m_CountClusters = SettingsProperty.NumericUpDownClusters
            m_StartLearningRadius = SettingsProperty.NumericUpDownStartLearningRadius
            m_StartLearningRate = SettingsProperty.NumericUpDownSrartLearningRate ' Инициируется начальная скорость обучения 
            m_bDrawCharts = SettingsProperty.CheckBoxDrawCharts

            SettingsProperty = Nothing
            ' Both flags are fixed here, so every run uses convex initialization and convex input
            ' and scales every row.
            m_bConvexAdapt = True
            m_bScaleVectors = True

            '// Подготовка: минимальные и максимальные значения столбцов для нормирования
            PrepareData()

            ' Indexed by the same row index as m_Data. With a 1-based array such as Range.Value
            ' returns, element 0 stays 0 and rows 1..n receive cluster numbers.
            ReDim m_OutputsArray(0 To UBound(m_Data, 1))
            '//Перед пошаговым обучением нейросети, необходимо её создать  и инициализировать всеми начальными значениями
            CreateNN()

            '//Начинаем пошаговое обучение нейросети
            Learn()

            '//Начинаем тестировать нейросеть (стратификация или прогноз входных данных)
            Test()

            '//Выводим результаты на лист
            PrintResults()

            '//Отсоединяем нейросеть от объекта
            myNN = Nothing

            result = True
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, ClassClusterizerXL.TitleProject)
        End Try
        Return result
    End Function
    '//Подготовка входных данных
    Private Sub PrepareData()
        ' Both arrays get one slot more than there are columns, as the ReDim upper bound is
        ' inclusive; only 0 to count-1 are filled. With a single row, min equals max and every
        ' scaled value becomes 0.001.
        Dim idxColumn As Long, columnOffset As Long
        '//Получаем минимальные и максимальные значения каждого столбца
        ReDim m_MinValuesScaleArray(0 To GetCountColumns())
        ReDim m_MaxValuesScaleArray(0 To GetCountColumns())

        For idxColumn = LBound(m_Data, 2) To UBound(m_Data, 2)
            ' The zero-based column offset, the same index GetOneRowData uses for the scale arrays.
            columnOffset = idxColumn - LBound(m_Data, 2)

            m_MinValuesScaleArray(columnOffset) = m_Data(LBound(m_Data, 1), idxColumn)
            m_MaxValuesScaleArray(columnOffset) = m_Data(LBound(m_Data, 1), idxColumn)
            For idxValue As Long = LBound(m_Data, 1) + 1 To UBound(m_Data, 1)
                If m_MaxValuesScaleArray(columnOffset) < m_Data(idxValue, idxColumn) Then
                    m_MaxValuesScaleArray(columnOffset) = m_Data(idxValue, idxColumn)
                End If
                If m_MinValuesScaleArray(columnOffset) > m_Data(idxValue, idxColumn) Then
                    m_MinValuesScaleArray(columnOffset) = m_Data(idxValue, idxColumn)
                End If
            Next
        Next
    End Sub
    '//Создаем нейросеть
    Private Sub CreateNN()
        ' Inputs equal the column count and the single layer size equals the cluster count. An
        ' exception here is passed on to StartClusterizer.
        Try
            Dim hiddenLayers(0) As Integer '//SOFM сеть не имеет скрытых слоёв

            hiddenLayers(0) = m_CountClusters '// в скрытом слое количество нейронов равно количеству кластеров

            '//Создаем нейросеть
            '// ----------------------------------------------------------------------------------------
            '// Внимание! При создании обязательно указывать имя Нейросети через константу NETWORK-TYPE
            '// ----------------------------------------------------------------------------------------
            myNN = New NeuralNet(NETWORK_TYPE, 1, GetCountColumns(), hiddenLayers, m_InitialWeights, m_ActivationFunction)
            InitializesSynapses()
        Catch ex As Exception
            Throw
        End Try

    End Sub
    '//Инициализация синапсов
    Private Sub InitializesSynapses()
        Try
            If (m_bConvexAdapt) Then
                myNN.InitSynapsesConvex()
            Else
                '//инициализируем последний слой синапсов заданным числом
                For idxSyn_ColumnOutput As Long = 0 To myNN.GetNumberOfOutputs() - 1
                    For idxSyn_RowInput As Long = 0 To myNN.GetNumberOfInputs() - 1
                        myNN.SetSynapse(m_InitialWeights, 0, idxSyn_ColumnOutput, idxSyn_RowInput)
                    Next
                Next
                myNN.NormalizeSynapses()
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub

    '//Пошаговое обучение нейросети
    Private Sub Learn()
        Try
            ' Reset on every run and checked only after a whole epoch has been trained.
            m_bCancel = False

            ' Инициируется основной цикл обучения 
            For idx_Epochs As Long = 1 To m_Epochs
                '//Цикл обучения не может превышать значения переменной Общее число эпох.

                '// Просчитывается величина скорости обучения для каждой эпохи 
                myNN.SetLearnRate(ComputeLearningRate(idx_Epochs))

                '// Просчитывается величина радиуса обучения для каждой эпохи 
                myNN.SetLearnRadius(ComputeLearningRadius(idx_Epochs))

                TrainEpoch(idx_Epochs)
                If (m_bCancel) Then
                    Exit For
                End If
            Next
        Catch ex As Exception

        End Try
    End Sub
    '//Одна эпоха обучения SOFM нейросети
    Private Sub TrainEpoch(ByVal idx_Epochs As Long)
        Try
            ' Progress for the convex input reaches 1.0 after a third of the epochs and keeps
            ' growing. Example: 30 epochs and 100 rows give (100+0)/(10*100) = 0.1 at epoch 1 row
            ' 0, 1.0 at epoch 10 row 0 and 3.099 at epoch 30 row 99.
            Dim globalProgress As Double
            For CntSamples As Long = LBound(m_Data, 1) To UBound(m_Data, 1)

                '//Получаем общий прогресс обучения
                globalProgress = (idx_Epochs * GetSamplesCount() + GetRowNumber(CntSamples)) / (m_Epochs / 3 * GetSamplesCount())

                '//Обучение по одному сэмплу
                TrainSample(GetOneRowData(CntSamples, GetCountColumns()), globalProgress)

                ' Each row is loaded before the forward pass, and weights are adapted after it,
                ' once per row.
                myNN.PropagateSOFM() '//Прямое распространение данных по сети SOFM
                myNN.LearnSOFM() '//Адаптация весов 
            Next
        Catch ex As Exception

        End Try
    End Sub
    '//Номер строки относительно начала массива данных
    Private Function GetRowNumber(ByVal lngRow As Long) As Long
        Return lngRow - LBound(m_Data, 1)
    End Function
    '//Количество сэмплов (строк) данных
    Public Function GetSamplesCount() As Long
        Return UBound(m_Data, 1) - LBound(m_Data, 1) + 1
    End Function
    '//Количество столбцов данных
    Private Function GetCountColumns() As Long
        Return UBound(m_Data, 2) - LBound(m_Data, 2) + 1
    End Function
    '********************************************************
    '//Собирает данные для вектора в одной строке в массиве с учётом масштабирования
    Private Function GetOneRowData(ByVal lngRow As Long, ByVal columnsCount As Long) As Double()
        ' Zero-based result whatever the bounds of m_Data; offset i reads column LBound+i. Scaled
        ' into 0.001..0.999: with min 10 and max 20, 10 -> 0.001, 15 -> 0.5, 20 -> 0.999.
        Dim result(CInt(columnsCount - 1)) As Double
        For CntColumns As Long = 0 To columnsCount - 1
            result(CntColumns) = m_Data(lngRow, CntColumns + LBound(m_Data, 2))
            If m_bScaleVectors Then
                result(CntColumns) = ScaleValue(result(CntColumns), m_MinValuesScaleArray(CntColumns), m_MaxValuesScaleArray(CntColumns), 0.001, 0.999)
            End If
        Next
        Return result
    End Function
    '********************************************************
    '//Подача одного сэмпла на входы сети
    Private Sub TrainSample(ByVal Indata() As Double, ByVal progress As Double)
        If (m_bConvexAdapt) Then
            myNN.SetInputValuesConvex(Indata, progress, False)
        Else
            myNN.SetInputValues(Indata)
        End If
    End Sub
    '//Выполняет масштабирование значения input из промежутка min..max в промежуток lowBound..hiBound
    Public Function ScaleValue(ByVal Value As Double, ByVal minSrcRangeValue As Double, ByVal maxSrcRangeValue As Double, ByVal minDestRangeValue As Double, ByVal maxDestRangeValue As Double) As Double
        ' Values outside the source range are returned unchanged, not clamped; equal bounds on
        ' either side give the lower destination bound instead of dividing by zero.
        If minSrcRangeValue <= Value And Value <= maxSrcRangeValue Then
            If minDestRangeValue = maxDestRangeValue Then
                Return minDestRangeValue
            ElseIf minSrcRangeValue = maxSrcRangeValue Then
                Return minDestRangeValue
            End If
            Return (Value - minSrcRangeValue) / (maxSrcRangeValue - minSrcRangeValue) * (maxDestRangeValue - minDestRangeValue) + minDestRangeValue
        Else
            Return Value
        End If
    End Function

    '//Тестировние нейросети
    Private Sub Test()
        Try
            '//Дополнительный цикл тестировние принадлежности входного объекта к тому или иному кластеру
            '// Пока не обработаны все записи из входного набора данных:
            '// Получить (очередной) входной объект 

            For idx_Samples As Long = LBound(m_Data, 1) To UBound(m_Data, 1)
                Dim Indata As Double() = GetOneRowData(idx_Samples, GetCountColumns())
                ' Progress is fixed at 1.0, and no LearnSOFM call follows, so testing runs no
                ' learning step.
                TrainSample(Indata, 1.0)
                ' Stored cluster numbers are the neuron index plus one, so index 0 is written as
                ' cluster 1.
                myNN.PropagateSOFM()
                '// Class(idx_Samples) := NN.GetClosestNeuron()
                m_OutputsArray(idx_Samples) = myNN.GetClosestNeuron() + 1
            Next
        Catch ex As Exception
        End Try
    End Sub
    '********************************************************
    '//Вывод результатов на лист
    Private Sub PrintResults()
        On Error Resume Next
        ' Screen updating is turned off while the formatter writes; a failure to change it is
        ' ignored.
        MyExcel.ScreenUpdating = False
        On Error GoTo PrintError
        Dim outputFormatting As New COutputFormatting()
        With outputFormatting
            .myExcel = MyExcel
            .Clusters = Me.Clusters
            .Myresult = Outputs
            .OutputCells = ClassClusterizerXL.ClusterCellOutputs
            .ToOneColumn = True
            ' The total and the input range are both the input address.
            .TotalRange = ClassClusterizerXL.ClusterCellInputs
            .InputRange = ClassClusterizerXL.ClusterCellInputs
            .CalculateAverages = True
            .CalculateWeightedAverages = True
            .CalculateMinimums = True
            .CalculateMaximums = True
            .CalculateClusterWeight = True
            .SetColors = True
            .SetAutofilter = True
            .SortData = True
            .DrawCharts = m_bDrawCharts
            .PrintData()
        End With
        On Error Resume Next
        MyExcel.ScreenUpdating = True
        ' The field address reported by the formatter is selected under Resume Next, so a failure
        ' there is ignored.
        MyExcel.Range(outputFormatting.AddressFieldClusters).Select()
        Exit Sub
PrintError:
        ' A failed output turns screen updating back on and is passed on to StartClusterizer.
        MyExcel.ScreenUpdating = True
        Throw Err.GetException()
    End Sub

End Class
