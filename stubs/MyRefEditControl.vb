' Stands in for MyRefEditControl, the maker's range box for Excel dialogs, which cannot be had.
' A text box filling a user control: the range address is typed in, not picked on the sheet.
Namespace MyRefEditControl

    ''' <summary>Range box: a text box holding a range address.</summary>
    Public Class MyRefEditControl
        Inherits UserControl

        Private WithEvents m_TextBox As New TextBox With {.Dock = DockStyle.Fill}

        ''' <summary>Raised with the box when it gets the focus.</summary>
        Public Event MyRefEditGotFocus(ByVal textBox As TextBox)

        ''' <summary>Creates the control with its text box.</summary>
        Public Sub New()
            Controls.Add(m_TextBox)
        End Sub

        ''' <summary>The range address: the box's text.</summary>
        Public Property RefEditValue As String
            Get
                Return m_TextBox.Text
            End Get
            Set(ByVal value As String)
                m_TextBox.Text = value
            End Set
        End Property

        ''' <summary>The form the box sits on; kept only.</summary>
        Public Property RefEditParentForm As Form

        ''' <summary>The Excel application; kept only.</summary>
        Public Property ExcelConnection As Object

        ''' <summary>Whether addresses carry the sheet name; kept only.</summary>
        Public Property RangeWithSheetName As Boolean

        Private Sub m_TextBox_GotFocus(ByVal sender As Object, ByVal e As EventArgs) Handles m_TextBox.GotFocus
            RaiseEvent MyRefEditGotFocus(m_TextBox)
        End Sub
    End Class

End Namespace
