Imports System.IO
Imports Microsoft.Win32

' Proxy mode with the browser stand-ins of stubs/programs, registered where ProxyConnection looks.
Public Class ProxyTests
    Implements IDisposable

    ''' <summary>
    ''' Registry.SetValue needs the full key name with its root, while DeleteSubKeyTree below takes
    ''' a path relative to Registry.LocalMachine.
    ''' </summary>
    Private Const Clients As String = "HKEY_LOCAL_MACHINE\SOFTWARE\Clients\StartMenuInternet\"
    Private ReadOnly programs As String = Environment.GetEnvironmentVariable("SYBETOR_PROGRAMS")
    ''' <summary>
    ''' Per-instance folder for the Mozilla profile that Prefs writes.
    ''' </summary>
    Private ReadOnly profile As String = Path.Combine(Path.GetTempPath(), "sybetor-profile-" & Guid.NewGuid().ToString("N"))

    Public Sub New()
        ' On Mono, the ApplicationData folder follows XDG_CONFIG_HOME, so the profile lands under
        ' this test's own folder.
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", profile)
        ' Removed so Log returns Nothing until a browser actually runs in this test.
        For Each name In {"chrome", "firefox"}
            File.Delete(Path.Combine(programs, name & ".log"))
        Next
    End Sub

    Private Sub Register(chrome As Boolean, firefox As Boolean)
        ' Passing False keeps a missing key from throwing; clearing first means each test sees
        ' only the browsers it registers.
        Registry.LocalMachine.DeleteSubKeyTree("SOFTWARE\Clients\StartMenuInternet", False)
        ' Registered by bare name, so chrome must resolve on PATH, as the test's own
        ' Process.Start("chrome") also needs.
        If chrome Then Registry.SetValue(Clients & "Google Chrome\shell\open\command", "", "chrome")
        If firefox Then Registry.SetValue(Clients & "FIREFOX.EXE\shell\open\command", "", Path.Combine(programs, "firefox"))
    End Sub

    ''' <summary>
    ''' Reads the prefs file when called with no argument (throws if it was never written);
    ''' otherwise creates the folders, writes content and returns it.
    ''' </summary>
    Private Function Prefs(Optional content As String = Nothing) As String
        Dim file = Path.Combine(profile, "Mozilla", "Firefox", "Profiles", "abc.default", "prefs.js")
        If content Is Nothing Then Return IO.File.ReadAllText(file)
        Directory.CreateDirectory(Path.GetDirectoryName(file))
        IO.File.WriteAllText(file, content)
        Return content
    End Function

    Private Function Log(name As String) As String
        Dim file = Path.Combine(programs, name & ".log")
        ' Nothing means the program never ran, which differs from a run that logged an empty line.
        Return If(IO.File.Exists(file), IO.File.ReadAllText(file).Trim(), Nothing)
    End Function

    Private Shared Sub ProxyMode(ui As Ui)
        ' One click from the starting mode 0 must give mode 1, the proxy mode.
        Ui.Click(ui.Form.Button1)
        Assert.Equal(1, ui.Form.connectionMode)
    End Sub

    <Fact>
    Public Sub ToggleSwitchesModeTextTooltipAndRandomButton()
        Using ui As New Ui("ELIT")
            Dim f = ui.Form
            ' Read before switching, the tooltip offers the proxy mode.
            Ui.Raise(f.Button1, "OnMouseHover", EventArgs.Empty)
            Assert.Equal("Change to Proxy", Ui.Get(Function() f.ToolTip.GetToolTip(f.Button1)))
            ProxyMode(ui)
            Assert.Equal(Ui.Res("ClickOnFlagProxy"), Ui.Get(Function() f.ClickOnFlag.Text))
            Assert.NotNull(Ui.Get(Function() f.Button1.BackgroundImage))
            ' The random button is disabled in proxy mode and enabled again after switching back.
            Assert.True(Ui.WaitFor(Function() Not f.Random_Button.Enabled))
            Ui.Click(f.Button1)
            Assert.Equal(Ui.Res("ClickOnFlag"), Ui.Get(Function() f.ClickOnFlag.Text))
            Assert.True(Ui.WaitFor(Function() f.Random_Button.Enabled))
            Ui.Click(f.usa_Button)
            Assert.True(Ui.WaitFor(Function() f.lstatus.Text = Ui.Res("StatusConnected")))
            ' While connected, the mouse-down on the toggle is refused with StillConnectedStop
            ' instead of switching.
            Ui.Raise(f.Button1, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, 5, 5, 0))
            Assert.True(Ui.HasBox(Ui.Res("StillConnectedStop")))
        End Using
    End Sub

    <Fact>
    Public Sub ChromeGetsTheProxyAndItsExitIsSeen()
        Register(True, False)
        ' Started before the form, so its exit within 3000 ms after the server click shows the
        ' form closed it before starting it again with the proxy.
        Dim running = Process.Start("chrome")
        Using ui As New Ui("ELIT")
            Dim f = ui.Form
            ProxyMode(ui)
            Ui.Click(f.Russia_Button)
            Assert.True(running.WaitForExit(3000))
            Assert.True(Ui.WaitFor(Function() Log("chrome") = "--proxy-server=https://proxy-ru.proxy.example:3043"))
            Assert.Equal(1, f.Chrome)
            ' The IP label shows the resource prefix followed by an address in 127.0.1.x.
            Assert.Matches("^" & Ui.Res("YourIpAddress") & "127\.0\.1\.\d+$", Ui.Get(Function() f.lipaddress.Text))
            Assert.True(Ui.WaitFor(Function() f.lstatus.Text = Ui.Res("ProxyConnected") AndAlso f.lstatus.BackColor = Color.Green))
            Ui.Raise(f.Button1, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, 5, 5, 0))
            Assert.True(Ui.HasBox(Ui.Res("ToUseTheVpn")))
            For Each p In Process.GetProcessesByName("chrome")
                p.Kill()
                p.WaitForExit()
            Next
            ' Killing the browser from outside must be noticed: status becomes proxyDisconnected
            ' and Chrome goes back to 0.
            Assert.True(Ui.WaitFor(Function() f.lstatus.Text = Ui.Res("proxyDisconnected") AndAlso f.Chrome = 0))
        End Using
    End Sub

    <Theory>
    <InlineData("user_pref(""browser.startup.page"", 1);")>
    <InlineData("user_pref(""network.proxy.type"", 1);")>
    Public Sub FirefoxPrefsGetTheProxyAndStopResetsThem(before As String)
        Register(False, True)
        Prefs(before)
        Using ui As New Ui("ELIT")
            Dim f = ui.Form
            ProxyMode(ui)
            Ui.Click(f.usa_Button)
            Dim prefsNow = Prefs()
            ' The old text is kept, a type-1 line is added only when missing, then host and port
            ' 3080 follow, all with CRLF line endings.
            Assert.Matches("^" & Text.RegularExpressions.Regex.Escape(before) & "\r\n(user_pref\(""network.proxy.type"", 1\);\r\n)?" &
                           "user_pref\(""network.proxy.http"", ""127\.0\.1\.\d+""\);\r\nuser_pref\(""network.proxy.http_port"", 3080\);$", prefsNow)
            ' In both cases exactly one type-1 line exists, so an existing one is not duplicated.
            Assert.Equal(1, Text.RegularExpressions.Regex.Matches(prefsNow, "network.proxy.type"", 1").Count)
            Assert.True(Ui.WaitFor(Function() Log("firefox") IsNot Nothing AndAlso f.lstatus.Text = Ui.Res("ProxyConnected")))
            Assert.Equal(1, f.Firefox)
            ' A chrome process running during Stop must survive: Stop ends only firefox.
            Dim other = Process.Start("chrome")
            Ui.Click(f.Stop_Button)
            Assert.True(Ui.WaitFor(Function() Process.GetProcessesByName("firefox").Length = 0))
            Assert.False(other.HasExited)
            other.Kill()
            Assert.Contains("user_pref(""network.proxy.type"", 0);", Prefs())
            Assert.DoesNotContain("network.proxy.type"", 1", Prefs())
        End Using
    End Sub

    <Fact>
    Public Sub NoBrowserOffersTheDownloads()
        Register(False, False)
        Using ui As New Ui("ELIT")
            ProxyMode(ui)
            Ui.Click(ui.Form.Japan_Button)
            ' FirstOrDefault lets a missing offer form reach the NotNull assertion instead of
            ' throwing.
            Dim offer = Ui.Get(Function() Application.OpenForms.OfType(Of SybeTor.Chrome_Firefox)().FirstOrDefault())
            Assert.NotNull(offer)
            Assert.Equal(Ui.Res("DownloadBrowser"), Ui.Get(Function() offer.RichTextBox1.Text))
        End Using
    End Sub

    <Fact>
    Public Sub RefusedProxyLoginStartsNoBrowser()
        Register(True, False)
        Using ui As New Ui("ELIT")
            ProxyMode(ui)
            ui.Form.passWord = "wrong"
            For Each button As Button In {ui.Form.Spain_Button, ui.Form.Russia_Button}
                ' Cleared per button so each HasBox check sees only that button's messages;
                ' button.Name labels the failing case.
                Ui.Boxes.Clear()
                Ui.Click(button)
                Assert.True(Ui.HasBox(Ui.Res("ProxyConnError")), button.Name)
                Assert.NotEqual(Color.Green, Ui.Get(Function() ui.Form.lipaddress.BackColor))
            Next
            ' No chrome log and Chrome still 0 show no browser was started after the refused
            ' login.
            Assert.Null(Log("chrome"))
            Assert.Equal(0, ui.Form.Chrome)
        End Using
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Removes the keys, any browsers still running and the profile folder, which exists only
        ' if Prefs wrote it.
        Registry.LocalMachine.DeleteSubKeyTree("SOFTWARE\Clients\StartMenuInternet", False)
        For Each p In Process.GetProcessesByName("chrome").Concat(Process.GetProcessesByName("firefox"))
            p.Kill()
        Next
        If Directory.Exists(profile) Then Directory.Delete(profile, True)
    End Sub
End Class
