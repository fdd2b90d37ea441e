#Region "Imports Clusters"

Imports Microsoft.Office.Interop.Excel
Imports System.Globalization
Imports System.Windows.Forms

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
    ''' Возвращает сообщение при сбросе настроек
    ''' </summary>
    Public Shared ReadOnly Property TextMsgRestoreSettingDefault() As String
        Get
            ' The result is message 34, a CR LF line break, then message 22.
            Return LocalizedText.GetMessage(34) & vbCrLf & LocalizedText.GetMessage(22)
        End Get

    End Property

    ''' <summary>
    ''' Сохранение языка 
    ''' </summary>
    Public Shared Sub SaveLanguage()
        ' Only the in-memory value changes; nothing here calls Save.
        My.MySettings.Default.Language = GlobalLanguage
    End Sub

#End Region

#Region "   ПРОВЕРКА ЗАПОЛНЕНИЯ ПОЛЕЙ ПАРАМЕТРОВ   "

    ''' <summary>
    ''' Проверка правильности ответа на возможные ошибки задания входных сигналов
    ''' </summary>
    ''' <param name="refEditValue">Значение введенное в контроль</param>
    ''' <returns></returns>
    Public Shared Function CheckParameterFieldClusterizer(ByRef refEditValue As String) As Boolean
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
                Return False
            End Try
        End If
    End Function

#End Region

End Class
