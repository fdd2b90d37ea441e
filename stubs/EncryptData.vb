' Stands in for the maker's licence library (EncryptData.cReg), which can't be had. It always
' refuses: a trial with no days left, not registered, no options, and every registration attempt
' fails. No key, setting, date, file or argument changes that.
Namespace EncryptData
    ''' <summary>
    ''' The licence state of one product group. Every answer is fixed at refusal.
    ''' </summary>
    Public NotInheritable Class cReg
        ''' <summary>
        ''' The modules a licence allows.
        ''' </summary>
        Public Enum enuAllowedOptions
            NONE_OPTION = 0
            STANDARD_OPTION = 1
            PROFESSIONAL_OPTION = 2
        End Enum
        ''' <summary>
        ''' Takes the product group name, e.g. "Clusterizer".
        ''' </summary>
        Public Sub New(ByVal groupNameProduct As String)
            Me.GroupNameProduct = groupNameProduct
        End Sub
        ''' <summary>
        ''' The product group name given to the constructor.
        ''' </summary>
        Public ReadOnly Property GroupNameProduct As String
        ''' <summary>
        ''' The product group number; kept, changes nothing.
        ''' </summary>
        Public Property GroupProduct As Long
        ''' <summary>
        ''' Always True: the product runs as a trial.
        ''' </summary>
        Public ReadOnly Property IsTrial As Boolean = True
        ''' <summary>
        ''' Always 0: the trial has no days left.
        ''' </summary>
        Public ReadOnly Property RestDays As Integer = 0
        ''' <summary>
        ''' Always NONE_OPTION: no module is allowed.
        ''' </summary>
        Public ReadOnly Property AllowedOptions As enuAllowedOptions = enuAllowedOptions.NONE_OPTION
        ''' <summary>
        ''' Always empty: nobody is registered.
        ''' </summary>
        Public ReadOnly Property RegisteredName As String = String.Empty
        ''' <summary>
        ''' Always empty: nobody is registered.
        ''' </summary>
        Public ReadOnly Property RegisteredEmail As String = String.Empty
        ''' <summary>
        ''' Always False.
        ''' </summary>
        Public Function IsRegistered() As Boolean
            Return False
        End Function
        ''' <summary>
        ''' The included modules as text; always empty.
        ''' </summary>
        Public Function ShowRegistrationInformationGroupProduct() As String
            Return String.Empty
        End Function
        ''' <summary>
        ''' Called by the registration dialog. Always refuses: returns False and stores nothing.
        ''' </summary>
        Public Function Register(ByVal name As String, ByVal email As String, ByVal key As String) As Boolean
            Return False
        End Function
    End Class
End Namespace
