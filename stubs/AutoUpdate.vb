' Stands in for the maker's update client (AboutLibrary.AutoUpdate), which can't be had. It reads
' the latest version from the update file at URLHomeVersion (format: stubs/UpdateServer/
' ClusterizerUpdates.xml, <update><product>...</product><version>1.1.0.0</version></update>) and
' compares it with the ClusterizerXLLibrary assembly's version.
Imports System.Drawing
Imports System.Net
Imports System.Xml.Linq

Namespace AboutLibrary
    ''' <summary>
    ''' Checks for a newer version and reports the result in a small modal dialog.
    ''' </summary>
    Public Class AutoUpdate
        ''' <summary>
        ''' The update file's address.
        ''' </summary>
        Public Property URLHomeVersion As String
        ''' <summary>
        ''' Where a newer version is had; named in the result.
        ''' </summary>
        Public Property URLHomeDownload As String
        ''' <summary>
        ''' The product's news page; kept, not used.
        ''' </summary>
        Public Property URLHomeNews As String
        ''' <summary>
        ''' The product name shown in the dialog.
        ''' </summary>
        Public Property NameProduct As String
        ''' <summary>
        ''' The registry path of the product's settings; kept, not used (the caller saves the setting).
        ''' </summary>
        Public Property HKEYCU As String
        ''' <summary>
        ''' The registry value name under HKEYCU; kept, not used.
        ''' </summary>
        Public Property KeyReestr As String

        ''' <summary>
        ''' Downloads URLHomeVersion, compares its version with ClusterizerXLLibrary's and shows the
        ''' result, or the download failure, in a modal dialog. Its CheckBoxAutomatically starts from
        ''' automatic and is written back into it on close; shown becomes True.
        ''' </summary>
        Public Sub RunAutoupdate(ByRef automatic As Boolean, ByRef shown As Boolean)
            Dim result As String
            Try
                Dim latest As New Version(XDocument.Parse(New WebClient().DownloadString(URLHomeVersion)).Root.Element("version").Value)
                Dim current As Version = Nothing
                For Each a In AppDomain.CurrentDomain.GetAssemblies()
                    If a.GetName().Name = "ClusterizerXLLibrary" Then current = a.GetName().Version
                Next
                If latest > current Then
                    result = NameProduct & " " & latest.ToString() & " is available (installed: " & current.ToString() & "). Download: " & URLHomeDownload
                Else
                    result = NameProduct & " " & current.ToString() & " is up to date."
                End If
            Catch ex As Exception
                result = "The update check failed: " & ex.Message
            End Try
            Using dialog As New Form With {.Text = NameProduct & " update", .FormBorderStyle = FormBorderStyle.FixedDialog, .MaximizeBox = False, .MinimizeBox = False, .StartPosition = FormStartPosition.CenterScreen, .ClientSize = New Size(400, 150)}
                Dim checkBox As New CheckBox With {.Name = "CheckBoxAutomatically", .Text = "Check for updates automatically", .Checked = automatic, .Location = New Point(12, 88), .Width = 376}
                Dim ButtonOK As New Button With {.Name = "ButtonOK", .Text = "OK", .DialogResult = DialogResult.OK, .Location = New Point(298, 116), .Width = 90}
                dialog.Controls.AddRange({New Label With {.Name = "LabelResult", .Text = result, .Location = New Point(12, 12), .Size = New Size(376, 70)}, checkBox, ButtonOK})
                dialog.AcceptButton = ButtonOK
                shown = True
                dialog.ShowDialog()
                automatic = checkBox.Checked
            End Using
        End Sub
    End Class
End Namespace
