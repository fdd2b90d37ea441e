#Region "Imports Clusters"

Imports Microsoft.Office.Interop.Excel
Imports NN_Lib_NET6.ClusterMap
Imports NN_Lib_NET6.ClusterizatedNeuralNetwork
Imports NN_Lib_NET6.WinSomNetwork
Imports System.Globalization
Imports System.Windows.Forms
Imports WinSomNetwork.NN_Lib_NET6.ClustersBuilder

#End Region ' Imports

Partial Public Class ClassClusterizerXL

#Region "Строковые константы"
    ''' <summary>
    ''' Время обращения к диалогу 
    ''' </summary>
    Public Shared StartTime As Date

#End Region

#Region "Свойства"
    Protected Shared _clusterTextError As String
    ''' <summary>
    ''' Текст ошибки
    ''' </summary>
    Public Shared Property ClusterLog() As String
        Get
            Return _clusterTextError
        End Get
        Set(ByVal value As String)
            _clusterTextError = value
        End Set
    End Property

#End Region

#Region "ЛОКАЛИЗАЦИЯ ДИАЛОГА"

    ''' <summary>
    ''' Shared across the add-in. While it is Nothing, SaveFormParameters stores the language list's
    ''' selection instead.
    ''' </summary>
    Public Shared GlobalLanguage As CultureInfo

    ''' <summary>
    ''' Текст заголовка
    ''' </summary>
    Public Shared ReadOnly Property CaptionTextError() As String
        Get
            ' These properties read LocalizedText on every access, so the text follows the current
            ' language without being cached.
            Return LocalizedText.GetMessage(0)
        End Get

    End Property

    ''' <summary>
    ''' Диапазон ячеек не задан
    ''' </summary>
    Public Shared ReadOnly Property TextEmptyAddres() As String
        Get
            Return LocalizedText.GetMessage(24)
        End Get

    End Property

    ''' <summary>
    ''' Неправильно заданный диапазон (отсальные ошибки)
    ''' </summary>
    Public Shared ReadOnly Property TextErrorAddres() As String
        Get
            Return LocalizedText.GetMessage(23)
        End Get

    End Property

    ''' <summary>
    ''' Значение входных сигналов не числовые
    ''' </summary>
    Public Shared ReadOnly Property TextErrorDataValue() As String
        Get
            Return LocalizedText.GetMessage(44)
        End Get

    End Property

    ''' <summary>
    ''' Указание адреса недопустимых ячеек 
    ''' </summary>
    Public Shared ReadOnly Property ErrorNotNumerickAddress() As String
        Get
            Return LocalizedText.GetMessage(43)
        End Get

    End Property

    ''' <summary>
    ''' Диапазоны не артибутов и не входных сигналов не должны пересекаться
    ''' </summary>
    Public Shared ReadOnly Property TextIntersectRange() As String
        Get
            Return LocalizedText.GetMessage(41)
        End Get

    End Property

    ''' <summary>
    ''' Количество кластеров должно быть меньше количества входных кластеров
    ''' </summary>
    Public Shared ReadOnly Property TextErrorClustersCount() As String
        Get
            Return LocalizedText.GetMessage(42)
        End Get

    End Property

    ''' <summary>
    ''' Возвращает сообщение при сбросе настроек
    ''' </summary>
    Public Shared ReadOnly Property TextMsgRestoreSettingDefault() As String
        Get
            Dim sMessage22 As String = LocalizedText.GetMessage(22)
            Const CrLf As String = vbCr & vbLf
            ' The result is message 34, a CR LF line break, then message 22.
            sMessage22 = LocalizedText.GetMessage(34) & CrLf & sMessage22
            Return sMessage22
        End Get

    End Property

    ''' <summary>
    ''' Сохранение языка 
    ''' </summary>
    Public Shared Sub SaveLanguage()
        Dim mySettings1 As My.MySettings = My.MySettings.Default
        ' Only the in-memory value changes; nothing here calls Save.
        mySettings1.Language = GlobalLanguage
    End Sub

    Public Shared Sub LoadAllConstantLanguage()
    End Sub

#End Region

#Region "   ПРОВЕРКА ЗАПОЛНЕНИЯ ПОЛЕЙ ПАРАМЕТРОВ   "

    ''' <summary>
    ''' Проверка правильности ответа на возможные ошибки задания входных сигналов
    ''' </summary>
    ''' <param name="refEditValue">Значение введенное в контроль</param>
    ''' <returns></returns>
    Public Shared Function CheckParameterFieldClusterizer(ByRef refEditValue As String) As Boolean
        Dim sTextError As String = ""
        ' An empty address returns False without calling Excel.
        If String.IsNullOrEmpty(refEditValue) Then
            Return False
        Else
            Try
                ' Excel throws on an address it cannot parse, and that is caught and reported as
                ' False.
                Dim rngCells As [Range] = MyExcelProperties.MyExcel.Range(refEditValue)
                Return rngCells IsNot Nothing
            Catch ex As Exception
                sTextError = ex.Message
                Return False
            End Try
        End If
    End Function

    ''' <summary>
    ''' Проверка введеных значений на числовое значение
    ''' </summary>
    ''' <param name="refEditValue">Значение</param>
    ''' <returns></returns>
    Public Shared Function CheckNumericData(ByRef refEditValue As String) As Boolean
        Dim mySheet As [Worksheet] = CType(MyExcelProperties.MyExcel.ActiveSheet, [Worksheet])
        Dim rngCell As [Range] = MyExcelProperties.MyExcel.Range(refEditValue)
        Dim myCellRows As Long = rngCell.Rows.Count - 1
        Dim myCellColums As Long = rngCell.Columns.Count - 1

        ' Stores the relative address of the whole range. For example, Sheet1!$B$2:$D$11 gives 9
        ' as the last row offset and 2 as the last column offset, so the text is B2:D11.
        ClassClusterizerXL.ClusterCellInputs =
            rngCell.Cells(1, 1).Address(0, 0) & ":" & rngCell.Cells(myCellRows + 1, myCellColums + 1).Address(0, 0)
        'Проверка на ввод возможных ошибок 
        Dim rngTestCell As [Range] = mySheet.Range(ClassClusterizerXL.ClusterCellInputs)
        Dim cellValue As Object
        ' The loops are zero-based while Range indexing starts at 1, hence the +1 offsets.
        For i As Integer = 0 To myCellRows
            For k As Integer = 0 To myCellColums
                cellValue = TryCast(rngTestCell(i + 1, k + 1), [Range]).Value
                ' Blank cells pass. Only a filled cell that IsNumeric rejects fails the check, and
                ' text such as "12" counts as numeric.
                If cellValue IsNot Nothing Then
                    If Not Microsoft.VisualBasic.IsNumeric(cellValue) Then
                        Return False
                    End If
                End If
            Next
        Next
        rngCell = Nothing
        mySheet = Nothing


        Return True


    End Function

#End Region

End Class
