Imports System.Net.NetworkInformation
Imports Microsoft.Win32

' The start: Form1_Load against the services stand-in, and the rules it rests on.
Public Class StartupTests

    ''' <summary>
    ''' The constructor sets a FREE account for this machine's MAC before Form1 is shown, so every
    ''' value checked below is one the form loaded from the services during its start.
    ''' </summary>
    <Fact>
    Public Sub StartFillsTheWindowFromTheServices()
        Using ui As New Ui("FREE")
            Dim f = ui.Form
            Dim line = ui.AccountLine
            ' The form must be visible with no initial_loading form left open; both are read
            ' through Ui.Get because controls may only be touched on the UI thread.
            Assert.True(Ui.Get(Function() f.Visible AndAlso Not Application.OpenForms.Cast(Of Form).Any(Function(x) TypeOf x Is SybeTor.initial_loading)))
            Assert.Equal(Ui.Res("USA"), Ui.Get(Function() f.lblusa.Text))
            Assert.Equal(Ui.Res("Panama"), Ui.Get(Function() f.lblpanama.Text))
            Assert.Equal(Ui.Res("ClickOnFlag"), Ui.Get(Function() f.ClickOnFlag.Text))
            Assert.Equal("https://ssl.service.example", f.garrofenurl)
            ' The label is the resource prefix followed by the address the services report, which
            ' in these tests is always 127.0.0.1.
            Assert.Equal(Ui.Res("YourIpAddress") & "127.0.0.1", Ui.Get(Function() f.lipaddress.Text))
            Assert.Equal(Ui.Mac, f.macAdd)
            ' The account line is cut at fixed places: Mid takes a 1-based start and a length, so
            ' characters 2 to 11 are the user name, 13 to 20 the password and 22 to 31 the expiry
            ' date.
            Assert.Equal(Mid(line, 2, 10), f.userName)
            Assert.Equal(Mid(line, 13, 8), f.passWord)
            Assert.Equal("FREE", f.subscriptiontype)
            Assert.Equal(Ui.Res("FreeSubscriptionTill") & Mid(line, 22, 10), Ui.Get(Function() f.lexpiringdate.Text))
            ' No box was opened, because an expiry seven days ahead, the constructor's default,
            ' does not count as expired.
            Assert.Empty(Ui.Boxes)
            Assert.True(Ui.Get(Function() f.updateStatus.Enabled))
            ' Start writes the version under HKEY_CURRENT_USER\SybeTor; the empty default makes a
            ' missing value fail the comparison instead of returning Nothing.
            Assert.Equal("2.5", Registry.GetValue("HKEY_CURRENT_USER\SybeTor", "Version", ""))
        End Using
    End Sub

    <Fact>
    Public Sub ExpiredEliteAccountGetsTheEliteLabelAndTheExpiredBox()
        ' An expiry of yesterday still gets the elite label prefix, and it also raises the expired
        ' box.
        Using ui As New Ui("ELIT", Date.Today.AddDays(-1).ToString("yyyy-MM-dd"))
            Assert.StartsWith(Ui.Res("EliteSubscriptionTill"), Ui.Get(Function() ui.Form.lexpiringdate.Text))
            Assert.True(Ui.HasBox(Ui.Res("SubscriptionExpired")))
        End Using
    End Sub

    <Fact>
    Public Sub MacAddressComesFromTheSettingOrTheFirstIpEnabledAdapter()
        Using ui As New Ui()
            ' A non-empty saved setting is returned as it is, without looking at the adapters.
            Ui.Mac = "AA:BB:CC:DD:EE:FF"
            Assert.Equal("AA:BB:CC:DD:EE:FF", ui.CallForm("GetMACAddress"))
            Dim adapter = NetworkInterface.GetAllNetworkInterfaces().First(Function(n) n.OperationalStatus = OperationalStatus.Up AndAlso n.GetPhysicalAddress().GetAddressBytes().Length > 0 AndAlso n.GetIPProperties().UnicastAddresses.Any(Function(a) a.Address.AddressFamily = Net.Sockets.AddressFamily.InterNetwork))
            ' Each address byte becomes two uppercase hex digits joined by colons, so bytes 0A,
            ' 1B, 2C, 3D, 4E, 5F give "0A:1B:2C:3D:4E:5F".
            Dim expected = String.Join(":", adapter.GetPhysicalAddress().GetAddressBytes().Select(Function(b) b.ToString("X2")))
            Ui.Mac = ""
            Assert.Equal(expected, ui.CallForm("GetMACAddress"))
            ' GetMACAddress saves what it derived, and later tests use that setting as the account
            ' key.
            Assert.Equal(expected, Ui.Mac)
        End Using
    End Sub

    <Fact>
    Public Sub ServicesFallBackWhileTheMainHostIsDown()
        Using ui As New Ui("FREE")
            Dim f = ui.Form
            ' The account is replaced by an ELIT one expiring in 30 days, so the lookup below
            ' passes only if it read the new line while the main host was down.
            Dim line = Ui.Account(Ui.Mac, "ELIT", Date.Today.AddDays(30).ToString("yyyy-MM-dd"))
            Dim address As String
            Ui.Down("ssl.service.example", True)
            Try
                ui.CallForm("GetUserNamePassword")
                Assert.Equal("ELIT", f.subscriptiontype)
                Assert.Equal(Mid(line, 22, 10), f.expiringDate)
                ' Blanking the label and clicking it makes the form fetch the address again during
                ' the outage.
                Ui.Run(Sub() f.lipaddress.Text = "")
                Ui.Click(f.lipaddress)
                Assert.Equal(Ui.Res("YourIpAddress") & "127.0.0.1", Ui.Get(Function() f.lipaddress.Text))
                address = CStr(ui.CallForm("getipaddressbyname", "ip-us.tunnel.example"))
                Assert.Matches("^127\.\d+\.\d+\.\d+$", address)
            Finally
                ' The services keep this switch between calls, so it is undone in Finally, or
                ' every later test would run with the host down.
                Ui.Down("ssl.service.example", False)
            End Try
            ' The address found during the outage must match the one found once the host is back.
            Assert.Equal(address, ui.CallForm("getipaddressbyname", "ip-us.tunnel.example"))
        End Using
    End Sub

    <Fact>
    Public Sub RefusedPasswordLeavesTheAccountFieldsEmpty()
        Using ui As New Ui()
            Dim f = ui.Form
            f.userName = "" : f.passWord = "" : f.expiringDate = "" : f.subscriptiontype = ""
            ' The services are told to expect another secret, so the client's request is refused;
            ' Finally restores the default so later tests are not refused too.
            Ui.Service("/test/secret?value=another-secret")
            Try
                ui.CallForm("GetUserNamePassword")
            Finally
                Ui.Service("/test/secret")
            End Try
            ' The joined text is empty only when all four fields stayed empty.
            Assert.Equal("", f.userName & f.passWord & f.expiringDate & f.subscriptiontype)
        End Using
    End Sub

    <Fact>
    Public Sub DnsCheckAndExpiryCheckRules()
        Using ui As New Ui("FREE")
            ' A name that resolves gives False, and a name that does not resolve gives True.
            Assert.Equal(False, ui.CallForm("checkdnspoisoning", "garrofen.example"))
            Assert.Equal(True, ui.CallForm("checkdnspoisoning", "unresolved.example"))
            ' An expiry of today is not yet expired, so no box is opened; yesterday is.
            ui.Form.expiringDate = Date.Today.ToString("yyyy-MM-dd")
            ui.CallForm("check_expiringdate")
            Assert.Empty(Ui.Boxes)
            ui.Form.expiringDate = Date.Today.AddDays(-1).ToString("yyyy-MM-dd")
            ui.CallForm("check_expiringdate")
            Assert.True(Ui.HasBox(Ui.Res("SubscriptionExpired")))
        End Using
    End Sub
End Class
