' Holds the shared settings, localized message texts and range checks for an Excel clustering
' add-in, and decides whether the clustering form may open. RunClusterizerXL and RunRegistration
' both call LoadAllConstantLanguage first, because the shared Text fields stay empty until it
' runs. They then build a cReg object from GroupNameProduct, so that property must be set before
' either is called. CheckNumericData and CheckParameterFieldIntersect resolve address strings
' through MyExcel. ClusterCellInputs and ClusterCellOutputs are read later by
' Clusterizer.PrintResults.
Imports System.Globalization
Imports Microsoft.Office.Interop.Excel
Imports NN_Lib_NET6
Imports EncryptData
Imports AboutLibrary
Imports MyExcelProperties

Partial Public Class ClassClusterizerXL
    Public Shared ClusterNeuroClusterizer As Long
    ''' <summary>
    ''' Clusterizer.PrintResults passes this address to COutputFormatting as both the input range
    ''' and the total range. It is shared, so it must be set before StartClusterizer runs.
    ''' </summary>
    Public Shared ClusterCellInputs As String
    Public Shared ClusterCellOutputs As String
    Public Const MaxDouble As Double = 1.79769313486232E+307
    Public Const MinDouble As Double = -MaxDouble
    Public Const TitleProject As String = "NeuroXL Clusterizer"
    ''' <summary>
    ''' CheckNumericData writes the first failing address here, as "B3" for a cell inside a range or
    ''' as the caller's string for a single cell. It resets the field to Nothing at the start of
    ''' each call.
    ''' </summary>
    Public Shared ErrorNotNumerickAddress As String
    'Localization
    Public Shared ClusterizerFunctionDefault, ClusterizerFunctionThresholdFunction As Object
    Public Shared ClusterizerFunctionHyperbolicTangentFunction As Object
    Public Shared ClusterizerFunctionZeroBasedLogSigmoid, ClusterizerFunctionLogSigmoidFunction As Object
    ''' <summary>
    ''' All of these texts are filled by LoadAllConstantLanguage and are Nothing before it runs.
    ''' </summary>
    Public Shared TextErrorField As String
    Public Shared TextRegistrationsuccessfull As String
    Public Shared TextRegistrationError As String
    Public Shared TextRegisteredTo As String
    Public Shared TextRegisteredEMail As String
    Public Shared TextErrorAddres As String
    Public Shared TextEmptyAddres As String
    Public Shared TextIntersectRange As String
    Public Shared TextErrorClustersCount As String
    Public Shared TextErrorDataValue As String
    Public Shared TextTrialExpired As String
    Public Shared TextTrialPeriod As String
    'Localization
    Private Shared myGlobalLanguage As CultureInfo
    Public Sub New()

    End Sub
    ''' <summary>
    ''' The culture goes into a shared field, so it is seen by every instance and by GlobalLanguage.
    ''' The most recent constructor call or property set wins.
    ''' </summary>
    Public Sub New(ByRef globalLanguage As CultureInfo)
        myGlobalLanguage = globalLanguage
    End Sub
    Public Shared Property GlobalLanguage() As CultureInfo
        Set(ByVal value As CultureInfo)
            myGlobalLanguage = value
        End Set
        Get
            Return myGlobalLanguage
        End Get
    End Property
    Private _GroupProduct As Long
    Public Property GroupProduct() As Long
        Set(ByVal value As Long)
            _GroupProduct = value
        End Set
        Get
            Return _GroupProduct
        End Get
    End Property
    Private _GroupNameProduct As String
    Public Property GroupNameProduct() As String
        Set(ByVal value As String)
            _GroupNameProduct = value
        End Set
        Get
            Return _GroupNameProduct
        End Get
    End Property
    ''' <summary>
    ''' On a trial licence with RestDays of 0 or less, shows the expired text and opens registration
    ''' without showing the form. On a positive count it shows the remaining days, for example
    ''' TextTrialPeriod &amp; "5", and continues. Standard and professional options open the form
    ''' with no message. Any other option goes through the same day check as a trial.
    ''' </summary>
    Public Sub RunClusterizerXL()
        LoadAllConstantLanguage()
        Dim [cObj] As New cReg(GroupNameProduct)
        If [cObj].IsTrial = True Then
            If [cObj].RestDays <= 0 Then
                MsgBox(TextTrialExpired, MsgBoxStyle.Information, String.Empty)
                RunRegistration()
                Exit Sub
            Else
                MsgBox(TextTrialPeriod & [cObj].RestDays, MsgBoxStyle.Information, String.Empty)
            End If
        ElseIf [cObj].AllowedOptions = cReg.enuAllowedOptions.STANDARD_OPTION Or [cObj].AllowedOptions = cReg.enuAllowedOptions.PROFESSIONAL_OPTION Then
        Else
            If [cObj].RestDays <= 0 Then
                MsgBox(TextTrialExpired, MsgBoxStyle.Information, String.Empty)
                RunRegistration()
                Exit Sub
            Else
                MsgBox(TextTrialPeriod & [cObj].RestDays, MsgBoxStyle.Information, String.Empty)
            End If
        End If
        Dim clsForm As New ClusterizerXLForm()
        ' Show is modeless and returns at once. Setting the local to Nothing only drops this
        ' reference.
        clsForm.Show()
        clsForm = Nothing
    End Sub
    ''' <summary>
    ''' The automatic flag is read from settings, passed to the updater, then written back and
    ''' saved. An exception anywhere returns silently without saving.
    ''' </summary>
    Public Sub RunAutoupdate(Optional ByRef Shown As Boolean = False)
        Try
            Dim automatic As Boolean = My.Settings.CheckBoxAutomatically
            Dim clsUpdate As New AutoUpdate()
            With clsUpdate
                .URLHomeVersion = "http://www.updates.example/" & GroupNameProduct & "Updates.xml"
                .URLHomeDownload = "http://www.updates.example/ActivateProduct.xml"
                .URLHomeNews = "http://www.updates.example/OnlineActivation.htm"
                .NameProduct = GroupNameProduct
                ' Registry key under the current user, built from the product name, that the
                ' updater reads together with KeyReestr.
                .HKEYCU = "Software\SampleVendor_Neuro" & GroupNameProduct & "XL"
                .KeyReestr = "CoalesceOptionState"
                .RunAutoupdate(automatic, Shown)
            End With
            clsUpdate = Nothing
            With My.Settings
                .CheckBoxAutomatically = automatic
                .Save()
            End With
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' The activation-function labels and a few texts are fixed English strings. The rest come from
    ''' LocalizedText by numeric index, each call also given a second text argument.
    ''' </summary>
    Public Shared Sub LoadAllConstantLanguage()
        ClusterizerFunctionDefault = "ActivateFuncExp05 (logistic function)"
        ClusterizerFunctionThresholdFunction = "ActivateFuncZerot (threshold function)"
        ClusterizerFunctionHyperbolicTangentFunction = "ActivateFuncTanh (hyperbolic tangent function)"
        ClusterizerFunctionZeroBasedLogSigmoid = "ActivateFuncExp (zero-based log-sigmoid function)"
        ClusterizerFunctionLogSigmoidFunction = "ActivateFuncExp05 (log-sigmoid function)"

        TextErrorField = "Error!"
        TextRegistrationsuccessfull = LocalizedText.GetResourceString(25, ResourceStrings.GetString(1483905688))
        TextRegistrationError = LocalizedText.GetResourceString(26, ResourceStrings.GetString(1483905706))
        TextRegisteredTo = LocalizedText.GetResourceString(35, ResourceStrings.GetString(1483905377))
        TextRegisteredEMail = "E-mail: "
        TextErrorAddres = LocalizedText.GetResourceString(27, ResourceStrings.GetString(1483905287))
        TextEmptyAddres = LocalizedText.GetResourceString(28, ResourceStrings.GetString(1483905287))
        TextIntersectRange = LocalizedText.GetResourceString(29, ResourceStrings.GetString(1483905339))
        TextErrorClustersCount = LocalizedText.GetResourceString(30, ResourceStrings.GetString(1483905479))
        TextErrorDataValue = LocalizedText.GetResourceString(31, "Data contains error value!")
        TextTrialExpired = LocalizedText.GetResourceString(36, ResourceStrings.GetString(1483905102))
        TextTrialPeriod = LocalizedText.GetResourceString(37, ResourceStrings.GetString(1483905087))
    End Sub

    '************************************************************************
    'functions for check class result address
    Public Shared Function CheckNumericData(ByRef inputRange As String) As Boolean
        ' Stays False for an empty range, a non-numeric value or an exception, so only a range
        ' that is all numbers returns True.
        Dim result As Boolean = False
        Try
            Dim row, column As Integer
            'Counter size arrays
            Dim RowCount As Integer
            Dim ColCount As Integer
            'Array for get range cell value
            Dim ValReadArray As Object
            Dim clsrng As Range
            ' Cleared so a caller never reads an address left over from an earlier call.
            ErrorNotNumerickAddress = Nothing
            ' A multi-cell Value comes back as a 1-based two-dimensional array, so its indices are
            ' also valid offsets for clsrng.Cells.
            clsrng = MyExcel.Range(inputRange)
            ValReadArray = clsrng.Value
            If Not ValReadArray Is Nothing Then
                ' A multi-cell range returns a 1-based two-dimensional array, so row and column are
                ' also valid offsets for clsrng.Cells; a single cell returns a scalar and is handled
                ' in the Else branch.
                If IsArray(ValReadArray) = True Then
                    'получаем мерность массива:
                    RowCount = UBound(ValReadArray, 1)
                    ColCount = UBound(ValReadArray, 2)
                    ' The scan goes row by row. In A1:B2 with bad values in B1 and A2, B1 is
                    ' reported because row 1 is checked first.
                    For row = LBound(ValReadArray, 1) To RowCount Step 1
                        For column = LBound(ValReadArray, 2) To ColCount Step 1
                            If IsNumeric(ValReadArray(row, column)) = False Then
                                ' Address(False, False) gives the relative form without dollar
                                ' signs.
                                ErrorNotNumerickAddress = clsrng.Cells(row, column).Address(False, False)
                                Return result
                            End If
                        Next column
                    Next row
                    result = True
                Else
                    If IsNumeric(ValReadArray) = False Then
                        ' A single cell reports the address string exactly as the caller passed
                        ' it.
                        ErrorNotNumerickAddress = inputRange
                    Else
                        result = True
                    End If
                End If
            End If
        Catch ex As Exception
            ' An unparsable address lands here with ErrorNotNumerickAddress still Nothing, which
            ' looks the same to a caller as an empty range.
            result = False
        End Try
        Return result
    End Function
    '************************************************************************
    Public Shared Function CheckParameterFieldIntersect(ByRef fieldRangeInput As String, ByRef fieldRangeOutput As String) As Boolean
        ' True means the two ranges do not overlap. For example, "A1:A10" with "B1" gives True,
        ' while "A1:A10" with "A5" gives False. An exception, such as a bad address, also yields
        ' True.
        Dim noIntersection As Boolean
        Try
            Dim R1, R2 As Range
            Dim rng As Range
            R1 = MyExcel.Range(fieldRangeInput)
            R2 = MyExcel.Range(fieldRangeOutput)
            rng = MyExcel.Intersect(R1, R2)

            If rng Is Nothing Then
                noIntersection = True
            Else
                noIntersection = False
            End If
        Catch ex As Exception
            noIntersection = True
        End Try
        Return noIntersection
    End Function
    '************************************************************************
    Public Sub RunRegistration()
        LoadAllConstantLanguage()
        Dim [cObj] As New cReg(GroupNameProduct)
        ' GroupProduct is copied into the cReg object before IsRegistered is asked.
        [cObj].GroupProduct = GroupProduct
        Dim IsReg As Boolean = [cObj].IsRegistered()
        ' An unregistered product opens the registration form. A registered one opens the info
        ' form, filled with the stored name, e-mail and module list.
        If IsReg = False Then
            Dim clsForm As New RegistrationForm.RegistrationForm
            With clsForm
                .GroupNameProduct = GroupNameProduct
                .GroupProduct = GroupProduct
                .TextErrorField = TextErrorField
                .TextRegistrationError = TextRegistrationError
                .TextRegistrationSuccessfull = TextRegistrationsuccessfull
                .TextTitleProject = "NeuroXL Clusterizer"
            End With
            ' ShowDialog blocks until the form closes. Because of that, RunClusterizerXL exits
            ' only after registration is finished.
            clsForm.ShowDialog()
            clsForm = Nothing
        Else
            Dim clsForm As New RegistrationForm.RegistrationInfoForm()
            With clsForm
                .GroupNameProduct = GroupNameProduct
                .GroupProduct = GroupProduct
                .TextErrorField = TextErrorField
                .TextRegistrationError = TextRegistrationError
                .TextRegistrationSuccessfull = TextRegistrationsuccessfull
                .TextTitleProject = "NeuroXL Clusterizer"
                ' The result is the localized label, then ": ", then the registered name.
                .TextRegisteredTo = TextRegisteredTo & ": " & [cObj].RegisteredName
                .TextEmail = TextRegisteredEMail & ": " & [cObj].RegisteredEmail
                .TextIncludedModules = [cObj].ShowRegistrationInformationGroupProduct()
            End With
            clsForm.ShowDialog()
            clsForm = Nothing
        End If
    End Sub
    Public Const NxlClsCaptClustersWeights As String = "Clusters weights"
    Public Const NxlClsCaptClusterPortrait As String = "Clusters profiles"

End Class
