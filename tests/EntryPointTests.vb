Imports System.Diagnostics

''' <summary>
''' The add-in's entry points on ClassClusterizerXL as Excel calls them: the licence check,
''' registration and the update check.
''' </summary>
Public Class EntryPointTests

    Private ReadOnly sheet As Excel.Worksheet = NewWorkbook(ThreeGroups())
    Private ReadOnly addIn As New ClassClusterizerXL() With {.GroupNameProduct = "Clusterizer", .GroupProduct = 1}

    <Fact>
    Public Sub ExpiredTrialOpensRegistrationInsteadOfTheDialog()
        ' Counted first, so the final check sees whether a dialog was added rather than how many
        ' exist.
        Dim dialogsBefore As Integer = Application.OpenForms.OfType(Of ClusterizerXLForm)().Count()
        Dim opened As New List(Of Form)
        ' Every form other than a message box is recorded and closed at once.
        Dim messages As List(Of String) = Answering(AddressOf addIn.RunClusterizerXL,
                                                    Sub(f)
                                                        opened.Add(f)
                                                        f.Close()
                                                    End Sub)
        Assert.Equal({ClassClusterizerXL.TextTrialExpired}, messages)
        ' Exactly one form opened, the registration form, and no clusterizer dialog stayed open.
        Assert.IsType(Of RegistrationForm.RegistrationForm)(opened.Single())
        Assert.Equal(dialogsBefore, Application.OpenForms.OfType(Of ClusterizerXLForm)().Count())
    End Sub

    <Fact>
    Public Sub RegistrationAsksForEveryFieldAndIsRefused()
        Dim messages As List(Of String) = Answering(AddressOf addIn.RunRegistration,
            Sub(f)
                Dim register As Button = Find(Of Button)(f, "ButtonRegister")
                ' The first click, with all fields empty, gives TextErrorField. The second, with
                ' the fields filled and a key the check refuses, gives TextRegistrationError.
                register.PerformClick()
                Find(Of TextBox)(f, "TextBoxName").Text = "A. User"
                Find(Of TextBox)(f, "TextBoxEmail").Text = "user@example.org"
                Find(Of TextBox)(f, "TextBoxKey").Text = "0000-0000"
                register.PerformClick()
                f.Close()
            End Sub)
        Assert.Equal({ClassClusterizerXL.TextErrorField, ClassClusterizerXL.TextRegistrationError}, messages)
    End Sub

    <Fact>
    Public Sub UpdateCheckReportsTheNewerVersionAndSavesTheChoice()
        ' Port 0 lets the system pick a free port. The probe is then stopped to release it for the
        ' server process.
        Dim probe As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        probe.Start()
        Dim port As Integer = CType(probe.LocalEndpoint, Net.IPEndPoint).Port
        probe.Stop()
        ' Runs UpdateServer.exe from the test folder under mono, serving that folder. Its output
        ' is redirected so the test can wait for it.
        Dim serverStart As New ProcessStartInfo("mono", """" & IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "UpdateServer.exe") & """ " & port) With {.UseShellExecute = False, .RedirectStandardOutput = True}
        Dim defaultProxy As Net.IWebProxy = Net.WebRequest.DefaultWebProxy
        Using server As Process = Process.Start(serverStart)
            Try
                ' The server prints its line after its listener starts, so the port accepts
                ' connections once this read returns.
                server.StandardOutput.ReadLine()
                ' Every WebRequest now goes through the local server, which answers absolute
                ' request URIs with the file named by their last path segment.
                Net.WebRequest.DefaultWebProxy = New Net.WebProxy("http://127.0.0.1:" & port)
                Dim report As String = Nothing
                Dim shown As Boolean
                Answering(Sub() addIn.RunAutoupdate(shown),
                          Sub(f)
                              report = Find(Of Label)(f, "LabelResult").Text
                              ' Ticked before closing; the test then expects the choice saved in
                              ' the settings.
                              Find(Of CheckBox)(f, "CheckBoxAutomatically").Checked = True
                              f.Close()
                          End Sub)
                Assert.True(shown)
                Assert.Contains("1.1.0.0", report)
                Assert.True(ClusterizerXLLibrary.My.MySettings.Default.CheckBoxAutomatically)
            Finally
                ' Runs even when an assertion fails, so later tests get the original proxy and no
                ' server is left running.
                Net.WebRequest.DefaultWebProxy = defaultProxy
                server.Kill()
            End Try
        End Using
    End Sub

End Class
