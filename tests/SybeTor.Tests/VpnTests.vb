Imports System.Reflection
Imports DotRas

' VPN to a country, random server, reconnect, stop, status and redial.
Public Class VpnTests

    ' Every country handler: its button, the entry it dials and the label highlight_server lights (if any).
    Private Shared ReadOnly Countries As String(,) = {
        {"usa_Button", "Vpn-US", "lblusa"}, {"Canada_Button", "Vpn-CA", "lblcanada"}, {"Australia_Button", "Vpn-AU", "lblaustralia"},
        {"uk_Button", "Vpn-UK", "lbluk"}, {"France_Button", "Vpn-FR", "lblfrance"}, {"Germany_Button", "Vpn-DE", "lblgermany"},
        {"Sweden_Button", "Vpn-SE", "lblsweden"}, {"Netherlands_Button", "Vpn-NL", "lblnetherlands"}, {"Luxembourg_Btn1", "Vpn-LX", ""},
        {"Swiss_Button", "Vpn-CH", "lblswiss"}, {"Italy_Button", "Vpn-IT", "lblitaly"}, {"Spain_Button", "Vpn-SP", "lblspain"},
        {"Russia_Button", "Vpn-RU", "lblrussia"}, {"Turkey_Button", "Vpn-TK", "lblturkey"}, {"Egypt_Button", "Vpn-EG", "lblegypt"},
        {"India_Button", "Vpn-IN", "lblindia"}, {"Singapore_Button", "Vpn-SG", "lblsingapore"}, {"HongKong_Button", "Vpn-HK", "lblhongkong"},
        {"Japan_Button", "Vpn-JP", "lbljapan"}, {"Bulgaria_Button1", "Vpn-BG", ""}, {"Romania_Button", "Vpn-RO", ""},
        {"Czech_Btn", "Vpn-CZ", ""}, {"Chile_Button", "Vpn-CL", ""}, {"Iceland_Button", "Vpn-IS", ""},
        {"Poland_Button", "Vpn-PL", ""}, {"Austria_Button", "Vpn-AS", ""}, {"Hungary_Button", "Vpn-HG", ""}, {"Panama_Button", "Vpn-PA", ""}}

    ''' <summary>
    ''' Each control is read as a non-public instance property of Form1, found by its name in the
    ''' table; for a name that is not found, GetProperty returns Nothing and GetValue then throws.
    ''' </summary>
    Private Shared Function Ctl(ui As Ui, name As String) As Object
        Return GetType(SybeTor.Form1).GetProperty(name, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(ui.Form)
    End Function

    ''' <summary>
    ''' WaitFor polls every 50 ms for up to 10 seconds, and returns True only once the status text
    ''' and both colours show a connection and the saved handle still names a live RAS connection.
    ''' </summary>
    Private Shared Function Connected(ui As Ui) As Boolean
        Dim f = ui.Form
        Return Ui.WaitFor(Function() f.lstatus.Text = Ui.Res("StatusConnected") AndAlso f.lstatus.BackColor = Color.Green AndAlso
                                     f.lipaddress.BackColor = Color.Green AndAlso f.connectionVar IsNot Nothing AndAlso
                                     RasConnection.GetActiveConnectionByHandle(f.connectionHandle) IsNot Nothing)
    End Function

    <Fact>
    Public Sub EliteAccountDialsEveryCountry()
        Using ui As New Ui("ELIT")
            Dim f = ui.Form
            For i = 0 To Countries.GetLength(0) - 1
                ' Each pass starts with no active connection, so Assert.Single below counts only
                ' this country's dial.
                f.disconnected = True
                Ui.HangUpAll()
                Ui.Click(Ctl(ui, Countries(i, 0)))
                Assert.True(Connected(ui), Countries(i, 1))
                Assert.Equal(Countries(i, 1), f.lastServerUsed)
                ' The phone book entry for the country must hold an address in 127.0.1.x.
                Assert.Matches("^127\.0\.1\.\d+$", Ui.EntryAddress(Countries(i, 1)))
                Assert.Single(RasConnection.GetActiveConnections())
                ' Rows with an empty label name skip the colour check.
                If Countries(i, 2) <> "" Then Assert.Equal(Color.LimeGreen, Ui.Get(Function() CType(Ctl(ui, Countries(i, 2)), Label).ForeColor))
            Next
            ' India's label was lit in an earlier pass, so Black here shows that lighting a later
            ' country's label set India's back to Black.
            Assert.Equal(Color.Black, Ui.Get(Function() f.lblindia.ForeColor))
            Assert.Equal(Ui.Res("YourIpAddress") & "127.0.0.1", Ui.Get(Function() f.lipaddress.Text))
        End Using
    End Sub

    <Fact>
    Public Sub FreeAccountIsRefusedEveryCountryAndTheReconnect()
        Using ui As New Ui("FREE")
            For i = 0 To Countries.GetLength(0) - 1
                ' Boxes are cleared on each pass, so the refusal found must come from this
                ' country's click.
                Ui.Boxes.Clear()
                Ui.Click(Ctl(ui, Countries(i, 0)))
                Assert.True(Ui.HasBox(Ui.Res("NeedEliteToConnect")), Countries(i, 1))
            Next
            Ui.Boxes.Clear()
            Ui.Run(Sub() ui.Form.ConnectLastServerToolStripMenuItem.PerformClick())
            Assert.True(Ui.HasBox(Ui.Res("NeedEliteToConnect")))
            ' A Dialer that is not busy and an empty connection list show the reconnect was
            ' refused before any dial began.
            Assert.False(ui.Form.Dialer.IsBusy)
            Assert.Empty(RasConnection.GetActiveConnections())
        End Using
    End Sub

    <Theory>
    <InlineData("FREE", "Vpn-FREE")>
    <InlineData("ELIT", "Vpn-RND")>
    Public Sub RandomServerDependsOnTheSubscription(subscription As String, entry As String)
        Using ui As New Ui(subscription)
            ' The entry dialled depends on the subscription: FREE dials Vpn-FREE and ELIT dials
            ' Vpn-RND.
            Ui.Click(ui.Form.Random_Button)
            Assert.True(Connected(ui))
            Assert.Equal(entry, ui.Form.Dialer.EntryName)
            Assert.Matches("^127\.0\.1\.\d+$", Ui.EntryAddress(entry))
        End Using
    End Sub

    <Fact>
    Public Sub ClickWhileDialingGetsTheAlreadyConnectionBox()
        Using ui As New Ui("ELIT")
            ' Both clicks run in one UI-thread call, so the second arrives while the first dial is
            ' still in progress; it must open the box and leave the dial on Vpn-US.
            Ui.Run(Sub()
                       Ui.Click(ui.Form.usa_Button)
                       Ui.Click(ui.Form.Canada_Button)
                   End Sub)
            Assert.True(Ui.HasBox(Ui.Res("AlreadyConnection")))
            Assert.True(Connected(ui))
            Assert.Equal("Vpn-US", ui.Form.Dialer.EntryName)
        End Using
    End Sub

    <Fact>
    Public Sub ReconnectRedialsTheLastServer()
        Using ui As New Ui("ELIT")
            Ui.Click(ui.Form.uk_Button)
            Assert.True(Connected(ui))
            ' The first handle and the entry address are kept, so the redial can be shown to use a
            ' new connection but the same address.
            Dim first = ui.Form.connectionHandle, address = Ui.EntryAddress("Vpn-UK")
            Ui.Run(Sub() ui.Form.ConnectLastServerToolStripMenuItem.PerformClick())
            ' IsNot compares references, so a different handle object means a new dial replaced
            ' the first.
            Assert.True(Ui.WaitFor(Function() ui.Form.connectionHandle IsNot first AndAlso RasConnection.GetActiveConnectionByHandle(ui.Form.connectionHandle) IsNot Nothing))
            Assert.Equal("Vpn-UK", ui.Form.Dialer.EntryName)
            Assert.Equal(address, Ui.EntryAddress("Vpn-UK"))
            Assert.Single(RasConnection.GetActiveConnections())
        End Using
    End Sub

    <Fact>
    Public Sub TrayDisconnectStopsWithoutRedial()
        Using ui As New Ui("ELIT")
            Dim f = ui.Form
            Ui.Click(f.usa_Button)
            Assert.True(Connected(ui))
            Ui.Run(Sub() f.DisconnectToolStripMenuItem.PerformClick())
            Assert.True(Ui.WaitFor(Function() f.lstatus.Text = Ui.Res("StatusDisconnected") AndAlso f.lstatus.BackColor = Color.Red))
            ' The wait gives any redial time to start, so the empty list afterwards shows that
            ' none did.
            Threading.Thread.Sleep(1500)
            Assert.Empty(RasConnection.GetActiveConnections())
            Assert.False(f.Dialer.IsBusy)
            Assert.Equal(Ui.Res("YourIpAddress") & "127.0.0.1", Ui.Get(Function() f.lipaddress.Text))
        End Using
    End Sub

    <Fact>
    Public Sub DropOutsideTheClientIsRedialedOnce()
        Using ui As New Ui("ELIT")
            Dim f = ui.Form
            Ui.Click(f.France_Button)
            Assert.True(Connected(ui))
            Dim first = f.connectionHandle
            ' The connection is hung up from outside the form, and the client must dial again on
            ' its own, with a new handle and the connected message.
            Ui.HangUpAll()
            Assert.True(Ui.WaitFor(Function() f.connectionHandle IsNot first AndAlso f.messageStatus = Ui.Res("StatusConnected")))
            ' After the wait, a single connection shows the redial happened once and did not
            ' repeat.
            Threading.Thread.Sleep(1500)
            Assert.Single(RasConnection.GetActiveConnections())
            Assert.Equal("Vpn-FR", f.Dialer.EntryName)
        End Using
    End Sub

    <Fact>
    Public Sub CancelledFailedAndTimedOutCompletions()
        Using ui As New Ui("ELIT")
            Dim f = ui.Form
            ' The dial and disconnectVpn run in one UI call, so the dial is cancelled before it
            ' completes and its completion reports the disconnected status.
            Ui.Run(Sub()
                       Ui.Click(f.usa_Button)
                       f.disconnectVpn("Vpn-US")
                   End Sub)
            Assert.True(Ui.WaitFor(Function() Not f.Dialer.IsBusy AndAlso f.messageStatus = Ui.Res("StatusDisconnected")))
            Assert.Empty(RasConnection.GetActiveConnections())

            ' An entry that is not in the phone book fails, the status names the entry, and
            ' flagConnected stays False.
            ui.CallForm("DialVpn", "Vpn-NOPE")
            Assert.True(Ui.WaitFor(Function() f.messageStatus.Contains("Vpn-NOPE")))
            Assert.False(f.flagConnected)

            ' DialCompletedEventArgs is built through its non-public constructor and marked as
            ' timed out, then passed straight to the handler so its timeout branch runs without a
            ' real timeout.
            Dim timedOut = Activator.CreateInstance(GetType(DialCompletedEventArgs), BindingFlags.NonPublic Or BindingFlags.Instance, Nothing, {False, Nothing, False}, Nothing)
            GetType(DialCompletedEventArgs).GetProperty("TimedOut").SetValue(timedOut, True)
            ui.CallForm("Dialer_DialCompleted", f.Dialer, timedOut)
            Assert.Equal(Ui.Res("ConnectionTimeOut"), f.messageStatus)
        End Using
    End Sub

    <Fact>
    Public Sub StatusAndAddressLabelsAnswerClicks()
        Using ui As New Ui("FREE")
            Dim f = ui.Form
            ' Clicking the status label opens a box with the current status, which on a new form
            ' is disconnected.
            Ui.Click(f.lstatus)
            Assert.True(Ui.HasBox(Ui.Res("StatusDisconnected")))
            Ui.Run(Sub() f.lipaddress.Text = "")
            Ui.Click(f.lipaddress)
            Assert.Equal(Ui.Res("YourIpAddress") & "127.0.0.1", Ui.Get(Function() f.lipaddress.Text))
        End Using
    End Sub
End Class
