' Stands in for the maker's registration dialogs (RegistrationForm.RegistrationForm and
' RegistrationInfoForm), which can't be had. Registration asks the licence stand-in
' (EncryptData.cReg), which always refuses.
Imports System.Drawing
Imports EncryptData

Namespace RegistrationForm
    ''' <summary>
    ''' What both registration dialogs take from ClassClusterizerXL: the product and the message texts.
    ''' </summary>
    Public MustInherit Class RegistrationDialogBase
        Inherits Form
        ''' <summary>
        ''' The product group name handed to cReg, e.g. "Clusterizer".
        ''' </summary>
        Public Property GroupNameProduct As String
        ''' <summary>
        ''' The product group number handed to cReg.
        ''' </summary>
        Public Property GroupProduct As Long
        ''' <summary>
        ''' Shown when a box is left empty.
        ''' </summary>
        Public Property TextErrorField As String
        ''' <summary>
        ''' Shown when registration is refused.
        ''' </summary>
        Public Property TextRegistrationError As String
        ''' <summary>
        ''' Shown when registration succeeds.
        ''' </summary>
        Public Property TextRegistrationSuccessfull As String
        ''' <summary>
        ''' The dialog's title, applied when it loads.
        ''' </summary>
        Public Property TextTitleProject As String

        Protected Sub New()
            FormBorderStyle = FormBorderStyle.FixedDialog
            MaximizeBox = False
            MinimizeBox = False
            StartPosition = FormStartPosition.CenterScreen
        End Sub
        Protected Overrides Sub OnLoad(ByVal e As EventArgs)
            Text = TextTitleProject
            MyBase.OnLoad(e)
        End Sub
        ''' <summary>
        ''' Adds a control with the given name and text at (x, y), width wide.
        ''' </summary>
        Protected Function AddControl(Of T As {Control, New})(ByVal name As String, ByVal text As String, ByVal x As Integer, ByVal y As Integer, ByVal width As Integer) As T
            Dim c As New T()
            c.Name = name
            c.Text = text
            c.Location = New Point(x, y)
            c.Width = width
            Controls.Add(c)
            Return c
        End Function
    End Class

    ''' <summary>
    ''' Asks for name, e-mail and key. Register reports an empty box with TextErrorField; otherwise
    ''' it asks cReg, which refuses, and reports TextRegistrationError.
    ''' </summary>
    Public Class RegistrationForm
        Inherits RegistrationDialogBase
        Private ReadOnly TextBoxName, TextBoxEmail, TextBoxKey As TextBox

        Public Sub New()
            AddControl(Of Label)("LabelName", "Name:", 12, 15, 80)
            TextBoxName = AddControl(Of TextBox)("TextBoxName", "", 96, 12, 252)
            AddControl(Of Label)("LabelEmail", "E-mail:", 12, 45, 80)
            TextBoxEmail = AddControl(Of TextBox)("TextBoxEmail", "", 96, 42, 252)
            AddControl(Of Label)("LabelKey", "Key:", 12, 75, 80)
            TextBoxKey = AddControl(Of TextBox)("TextBoxKey", "", 96, 72, 252)
            Dim ButtonRegister = AddControl(Of Button)("ButtonRegister", "Register", 258, 108, 90)
            AddHandler ButtonRegister.Click, AddressOf ButtonRegister_Click
            AcceptButton = ButtonRegister
            ClientSize = New Size(360, 145)
        End Sub
        Private Sub ButtonRegister_Click(ByVal sender As Object, ByVal e As EventArgs)
            If TextBoxName.Text = "" Or TextBoxEmail.Text = "" Or TextBoxKey.Text = "" Then
                MsgBox(TextErrorField, MsgBoxStyle.Exclamation, TextTitleProject)
                Exit Sub
            End If
            Dim reg As New cReg(GroupNameProduct) With {.GroupProduct = GroupProduct}
            If reg.Register(TextBoxName.Text, TextBoxEmail.Text, TextBoxKey.Text) Then
                MsgBox(TextRegistrationSuccessfull, MsgBoxStyle.Information, TextTitleProject)
                Close()
            Else
                MsgBox(TextRegistrationError, MsgBoxStyle.Exclamation, TextTitleProject)
            End If
        End Sub
    End Class

    ''' <summary>
    ''' Shows who the product is registered to, the e-mail and the included modules.
    ''' </summary>
    Public Class RegistrationInfoForm
        Inherits RegistrationDialogBase
        ''' <summary>
        ''' The "registered to" line, shown in LabelRegisteredTo.
        ''' </summary>
        Public Property TextRegisteredTo As String
        ''' <summary>
        ''' The e-mail line, shown in LabelEmail.
        ''' </summary>
        Public Property TextEmail As String
        ''' <summary>
        ''' The included modules, shown in LabelIncludedModules.
        ''' </summary>
        Public Property TextIncludedModules As String
        Private ReadOnly LabelRegisteredTo, LabelEmail, LabelIncludedModules As Label

        Public Sub New()
            LabelRegisteredTo = AddControl(Of Label)("LabelRegisteredTo", "", 12, 12, 336)
            LabelEmail = AddControl(Of Label)("LabelEmail", "", 12, 40, 336)
            LabelIncludedModules = AddControl(Of Label)("LabelIncludedModules", "", 12, 68, 336)
            Dim ButtonOK = AddControl(Of Button)("ButtonOK", "OK", 258, 100, 90)
            ButtonOK.DialogResult = DialogResult.OK
            AcceptButton = ButtonOK
            ClientSize = New Size(360, 135)
        End Sub
        Protected Overrides Sub OnLoad(ByVal e As EventArgs)
            LabelRegisteredTo.Text = TextRegisteredTo
            LabelEmail.Text = TextEmail
            LabelIncludedModules.Text = TextIncludedModules
            MyBase.OnLoad(e)
        End Sub
    End Class
End Namespace
