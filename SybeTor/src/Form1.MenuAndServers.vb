' Runs the main window's tray and menu handlers, its web-link buttons, and one connect handler per
' server button. The connect handlers share state with the reconnect menu item through
' lastServerUsed and lastServerIpUsed, which every server button sets before anything else. Each
' country button then passes the check_elite gate and the Dialer.IsBusy guard, calls
' disconnectVpn, and branches on connectionMode. Mode 0 calls addVpnConfiguration and then
' DialVpn. Mode 1 fills proxyname and proxyip, calls AuthenticateProxy, and calls ProxyConnection
' only on "OK". Window visibility is split between the Resize handler, which hides the form, and
' the tray icon and menu handlers, which show it again.
Imports System.Security.Cryptography
Imports System.Net.WebClient
Imports Microsoft.Win32
Imports DotRas
Imports System.Management
Namespace SybeTor
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Reaches the Windows firewall through a COM object and changes the first entry in the current
    ''' profile's Services collection. Nothing in this part of the class calls it.
    ''' </summary>
    Private Sub configureFirewall()
        Dim objFwMgr As Object
        ' objFwMgr is typed As Object, so every member below is late-bound. A misspelled property
        ' name compiles and only fails at run time.
        objFwMgr = CreateObject("HNetCfg.FwMgr")
        With objFwMgr.LocalPolicy.CurrentProfile
            ' Index 0 picks whichever service the collection lists first; no service is chosen by
            ' name.
            With .Services.Item(0)
                .enabled = True  ' (True or False)
                .scope = 1  ' the local subnet only
            End With
        End With

    End Sub

    ''' <summary>
    ''' Joins macAdd and userName with localized labels into one message box, so the user can read
    ''' both values.
    ''' </summary>
    Private Sub PictureBox1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PictureBox1.Click
        MsgBox(My.Resources.MacAddressIs & macAdd + My.Resources.ActivationCodeIs & userName)
    End Sub

    ''' <summary>
    ''' Hiding the form on minimize removes it from the taskbar, so from then on only the tray icon
    ''' or its menu can bring it back.
    ''' </summary>
    Private Sub Form1_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Resize
        Try
            ' Only the Minimized state hides the form; a plain resize or maximize leaves it
            ' visible.
            If Me.WindowState = FormWindowState.Minimized Then
                Me.Visible = False

            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Toggles the window on a left click only, and acts only in the two paired states that Resize
    ''' and this handler create: visible with Normal, or hidden with Minimized.
    ''' </summary>
    Private Sub NotifyIcon1_MouseClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles NotifyIcon1.MouseClick

        Try
            If e.Button = Windows.Forms.MouseButtons.Left Then
                ' `And` evaluates both sides, which is harmless here. A visible, Maximized window
                ' matches neither branch, so clicking the icon in that state does nothing.
                If Me.Visible = True And Me.WindowState = FormWindowState.Normal Then
                    Me.Visible = False
                    ' Setting Minimized after hiding keeps the pair consistent, so the next click
                    ' takes the ElseIf branch.
                    Me.WindowState = FormWindowState.Minimized
                ElseIf Me.Visible = False And Me.WindowState = FormWindowState.Minimized Then
                    Me.Visible = True
                    Me.WindowState = FormWindowState.Normal

                End If
            End If

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Refuses to close the form while a dial is in progress or the status label reports a
    ''' connection, and tells the user to stop first.
    ''' </summary>
    Private Sub ExitToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExitToolStripMenuItem.Click

        ' The connected check compares the status label's text with a resource string. Any change
        ' to what the label shows when connected, or to that resource, makes this check pass, and
        ' the form closes while still connected.
        If Dialer.IsBusy = True Or lstatus.Text = My.Resources.StatusConnected Then
            MsgBox(My.Resources.StillConnectedStop)
        Else
            Me.Close()
        End If

    End Sub

    ''' <summary>
    ''' The support address takes userName as the last part of its query value. Info_Button1_Click
    ''' opens the same address, so both must be changed together.
    ''' </summary>
    Private Sub SupportToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SupportToolStripMenuItem.Click
        Process.Start("https://support.helpdesk.example/app/index.php?name=WINDOWS_NOT_CHANGE_" + userName)
    End Sub

    Private Sub HomePToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HomePToolStripMenuItem.Click
        Process.Start("http://203.0.113.10/app/index.html")
    End Sub

    ''' <summary>
    ''' Tray menu entry: if the window is already shown normally, it only hides the context menu; if
    ''' the window is hidden and minimized, it restores it. Other state pairs leave everything
    ''' unchanged.
    ''' </summary>
    Private Sub OPToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OPToolStripMenuItem.Click
        Try
            If Me.Visible = True And Me.WindowState = FormWindowState.Normal Then
                ' Hiding the strip closes the open tray menu without changing the window.
                Me.ContextMenuStrip1.Visible = False
            ElseIf Me.Visible = False And Me.WindowState = FormWindowState.Minimized Then
                Me.Visible = True
                Me.WindowState = FormWindowState.Normal

            End If

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Opens the service's page in the default browser through the shell.
    ''' </summary>
    Private Sub Facebook_button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Facebook_button1.Click
        Process.Start("https://www.facebook.com/ExampleTunnelService")
    End Sub

    Private Sub Info_Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Info_Button1.Click
        ' Same address as SupportToolStripMenuItem_Click; keep both in step.
        Process.Start("https://support.helpdesk.example/app/index.php?name=WINDOWS_NOT_CHANGE_" + userName)
    End Sub

    Private Sub VoipOneClick_Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles VoipOneClick_Button1.Click
        Process.Start("http://www.voip.example")
    End Sub


    Private Sub Twitter_Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Twitter_Button1.Click
        Process.Start("https://twitter.com/ExampleTunnelService")
    End Sub



    ''' <summary>
    ''' Redials the last server picked by a server button, using the name and host those buttons
    ''' stored. The country and Random buttons enable this item, so it has a target once one of them
    ''' has run.
    ''' </summary>
    Private Sub ConnectLastServerToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ConnectLastServerToolStripMenuItem.Click
        Dim connectionname As String = lastServerUsed
        ' Only the "ELIT" subscription redials directly. Every other value goes to check_elite
        ' below.
        If subscriptiontype = "ELIT" Then
            If Dialer.IsBusy = True Then
                MsgBox(My.Resources.AlreadyConnection)
                Exit Sub
            Else
                ' Unlike the server buttons, this path calls disconnectVpn only when flagConnected
                ' is set.
                If flagConnected = True Then
                    disconnectVpn(connectionname)
                End If
                ' The entry is rebuilt from lastServerIpUsed on every redial, and connectionMode
                ' is never read. A server last used in proxy mode is therefore redialed as a VPN
                ' entry.
                addVpnConfiguration(connectionname, lastServerIpUsed)
                DialVpn(connectionname)
            End If
        Else
            ' For subscriptions other than "ELIT", the only effect is the check_elite call. Both
            ' outcomes then leave the handler without dialing.
            Dim test = check_elite()
            If test = 1 Then
                Exit Sub
            Else
            End If

        End If

    End Sub

    Private Sub DisconnectToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DisconnectToolStripMenuItem.Click
        ' Reuses the Stop button's click handler, so disconnect logic lives in one place.
        Stop_Button.PerformClick()

    End Sub



    ''' <summary>
    ''' Connects to the random pool. It skips check_elite, so it works for every subscription, and
    ''' it always dials a VPN entry regardless of connectionMode.
    ''' </summary>
    Private Sub Random_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Random_Button.Click

        ConnectLastServerToolStripMenuItem.Enabled = True
        ' The initial value is overwritten in both branches below. Only the subscription test
        ' decides the name: "ELIT" gives "Vpn-RND", anything else gives "Vpn-FREE".
        Dim servername As String = "Vpn-RND"
        If subscriptiontype = "ELIT" Then
            servername = "Vpn-RND"
            lastServerIpUsed = "ip-rnd.tunnel.example"
        Else
            servername = "Vpn-FREE"
            lastServerIpUsed = "ip-free.tunnel.example"
        End If

        ' The reconnect target is stored before the busy check, so a click refused because a dial
        ' is running still changes what the reconnect item will dial.
        lastServerUsed = servername
        If Dialer.IsBusy = True Then
            MsgBox(My.Resources.AlreadyConnection)
        Else
            ' disconnectVpn is called with the new entry name even when nothing is connected.
            disconnectVpn(servername)

            ' The host literals here repeat the ones given to lastServerIpUsed above; changing one
            ' without the other makes reconnect use a different host from this button.
            If subscriptiontype = "ELIT" Then
                addVpnConfiguration(servername, "ip-rnd.tunnel.example")
            Else
                addVpnConfiguration(servername, "ip-free.tunnel.example")
            End If
            DialVpn(servername)

        End If


    End Sub

    ''' <summary>
    ''' Every country handler below follows the same pattern: record the reconnect target, pass
    ''' check_elite, refuse while Dialer.IsBusy, disconnect, then dial or use the proxy according to
    ''' connectionMode.
    ''' </summary>
    Private Sub usa_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles usa_Button.Click

        ConnectLastServerToolStripMenuItem.Enabled = True
        Dim servername As String = "Vpn-US"
        ' Set before the check_elite gate, so a click that the gate stops still makes this server
        ' the reconnect target.
        lastServerUsed = servername
        lastServerIpUsed = "ip-us.tunnel.example"
        ' A result of 1 stops the handler. Any other value falls through to the connect steps.
        Dim test = check_elite()
        If test = 1 Then
            Exit Sub
        Else
        End If
        ' Only the dialer's busy state blocks here. An established connection is handled by the
        ' disconnectVpn call that follows.
        If Dialer.IsBusy = True Then
            MsgBox(My.Resources.AlreadyConnection)
        Else
            ' Runs for both modes, before either the VPN or the proxy path starts.
            disconnectVpn(servername)
            ' Only 0 and 1 are handled. Any other connectionMode value leaves the handler after
            ' the disconnect without connecting.
            If connectionMode = 0 Then
                addVpnConfiguration(servername, "ip-us.tunnel.example")
                DialVpn(servername)
            ElseIf connectionMode = 1 Then
                ' The wait cursor stays on through the name lookups, the authentication and
                ' ProxyConnection, and is reset only in the two result branches.
                Cursor = Cursors.WaitCursor
                proxyname = getServerAddressByName(lastServerIpUsed)
                proxyip = getipaddressbyname(lastServerIpUsed)
                ' proxyname comes from getServerAddressByName, and proxyip from
                ' getipaddressbyname; the authentication receives only the name.
                Dim authResult As String = AuthenticateProxy(proxyname)

                ' Only "OK" and "KO" are handled. Any other result shows no message and leaves the
                ' wait cursor on.
                If authResult = "OK" Then
                    ProxyConnection(proxyname, proxyip)
                    Cursor = Cursors.Default
                    ' The label shows the resolved proxyip, not the host name.
                    lipaddress.Text = My.Resources.YourIpAddress & proxyip
                    lipaddress.BackColor = Color.Green
                ElseIf authResult = "KO" Then
                    Cursor = Cursors.Default
                    MsgBox(My.Resources.ProxyConnError)
                End If
            End If


        End If

    End Sub

    ''' <summary>
    ''' Same flow as usa_Button_Click, with this button's entry name and host.
    ''' </summary>
    Private Sub Canada_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Canada_Button.Click

        ConnectLastServerToolStripMenuItem.Enabled = True
        Dim servername As String = "Vpn-CA"
        lastServerUsed = servername
        lastServerIpUsed = "ip-ca.tunnel.example"
        Dim test = check_elite()
        If test = 1 Then
            Exit Sub
        Else
        End If
        If Dialer.IsBusy = True Then
            MsgBox(My.Resources.AlreadyConnection)
        Else
            disconnectVpn(servername)
            If connectionMode = 0 Then
                addVpnConfiguration(servername, "ip-ca.tunnel.example")
                DialVpn(servername)

            ElseIf connectionMode = 1 Then
                Cursor = Cursors.WaitCursor
                proxyname = getServerAddressByName(lastServerIpUsed)
                proxyip = getipaddressbyname(lastServerIpUsed)
                Dim authResult As String = AuthenticateProxy(proxyname)

                If authResult = "OK" Then
                    ProxyConnection(proxyname, proxyip)
                    Cursor = Cursors.Default
                    lipaddress.Text = My.Resources.YourIpAddress & proxyip
                    lipaddress.BackColor = Color.Green
                ElseIf authResult = "KO" Then
                    Cursor = Cursors.Default
                    MsgBox(My.Resources.ProxyConnError)
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Same flow as usa_Button_Click, with this button's entry name and host.
    ''' </summary>
    Private Sub Australia_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Australia_Button.Click

        ConnectLastServerToolStripMenuItem.Enabled = True
        Dim servername As String = "Vpn-AU"
        lastServerUsed = servername
        lastServerIpUsed = "ip-au.tunnel.example"
        Dim test = check_elite()
        If test = 1 Then
            Exit Sub
        Else
        End If
        If Dialer.IsBusy = True Then
            MsgBox(My.Resources.AlreadyConnection)
        Else
            disconnectVpn(servername)
            If connectionMode = 0 Then
                addVpnConfiguration(servername, "ip-au.tunnel.example")
                DialVpn(servername)
            ElseIf connectionMode = 1 Then
                Cursor = Cursors.WaitCursor
                proxyname = getServerAddressByName(lastServerIpUsed)
                proxyip = getipaddressbyname(lastServerIpUsed)
                Dim authResult As String = AuthenticateProxy(proxyname)

                If authResult = "OK" Then
                    ProxyConnection(proxyname, proxyip)
                    Cursor = Cursors.Default
                    lipaddress.Text = My.Resources.YourIpAddress & proxyip
                    lipaddress.BackColor = Color.Green
                ElseIf authResult = "KO" Then
                    Cursor = Cursors.Default
                    MsgBox(My.Resources.ProxyConnError)
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Same flow as usa_Button_Click, except that mode 0 dials a different host from the one stored
    ''' first.
    ''' </summary>
    Private Sub uk_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles uk_Button.Click

        ConnectLastServerToolStripMenuItem.Enabled = True
        Dim servername As String = "Vpn-UK"
        lastServerUsed = servername
        lastServerIpUsed = "ip-uk.tunnel.example"
        Dim test = check_elite()
        If test = 1 Then
            Exit Sub
        Else
        End If
        If Dialer.IsBusy = True Then
            MsgBox(My.Resources.AlreadyConnection)
        Else

            disconnectVpn(servername)
            If connectionMode = 0 Then
                ' This entry dials l2tp-uk.tunnel.example, while the proxy lookups use
                ' ip-uk.tunnel.example. lastServerIpUsed takes the dialed host, so the reconnect
                ' menu item configures the same one.
                lastServerIpUsed = "l2tp-uk.tunnel.example"
                addVpnConfiguration(servername, lastServerIpUsed)
                DialVpn(servername)
            ElseIf connectionMode = 1 Then
                Cursor = Cursors.WaitCursor
                ' In mode 1, lastServerIpUsed still holds the host assigned before check_elite,
                ' because the reassignment happens only in the mode 0 branch.
                proxyname = getServerAddressByName(lastServerIpUsed)
                proxyip = getipaddressbyname(lastServerIpUsed)
                Dim authResult As String = AuthenticateProxy(proxyname)

                If authResult = "OK" Then
                    ProxyConnection(proxyname, proxyip)
                    Cursor = Cursors.Default
                    lipaddress.Text = My.Resources.YourIpAddress & proxyip
                    lipaddress.BackColor = Color.Green
                ElseIf authResult = "KO" Then
                    Cursor = Cursors.Default
                    MsgBox(My.Resources.ProxyConnError)
                End If
            End If

        End If

    End Sub

    ''' <summary>
    ''' Same flow as usa_Button_Click, with this button's entry name and host.
    ''' </summary>
    Private Sub France_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles France_Button.Click

        ConnectLastServerToolStripMenuItem.Enabled = True
        Dim servername As String = "Vpn-FR"
        lastServerUsed = servername
        lastServerIpUsed = "ip-fr.tunnel.example"
        Dim test = check_elite()
        If test = 1 Then
            Exit Sub
        Else
        End If
        If Dialer.IsBusy = True Then
            MsgBox(My.Resources.AlreadyConnection)
        Else
            disconnectVpn(servername)
            If connectionMode = 0 Then
                addVpnConfiguration(servername, "ip-fr.tunnel.example")
                DialVpn(servername)
            ElseIf connectionMode = 1 Then
                Cursor = Cursors.WaitCursor
                proxyname = getServerAddressByName(lastServerIpUsed)
                proxyip = getipaddressbyname(lastServerIpUsed)
                Dim authResult As String = AuthenticateProxy(proxyname)

                If authResult = "OK" Then
                    ProxyConnection(proxyname, proxyip)
                    Cursor = Cursors.Default
                    lipaddress.Text = My.Resources.YourIpAddress & proxyip
                    lipaddress.BackColor = Color.Green
                ElseIf authResult = "KO" Then
                    Cursor = Cursors.Default
                    MsgBox(My.Resources.ProxyConnError)
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Same flow as usa_Button_Click, with this button's entry name and host.
    ''' </summary>
    Private Sub Germany_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Germany_Button.Click

        ConnectLastServerToolStripMenuItem.Enabled = True
        Dim servername As String = "Vpn-DE"
        lastServerUsed = servername
        lastServerIpUsed = "ip-de.tunnel.example"
        Dim test = check_elite()
        If test = 1 Then
            Exit Sub
        Else
        End If
        If Dialer.IsBusy = True Then
            MsgBox(My.Resources.AlreadyConnection)
        Else
            disconnectVpn(servername)
            If connectionMode = 0 Then
                addVpnConfiguration(servername, "ip-de.tunnel.example")
                DialVpn(servername)
            ElseIf connectionMode = 1 Then
                Cursor = Cursors.WaitCursor
                proxyname = getServerAddressByName(lastServerIpUsed)
                proxyip = getipaddressbyname(lastServerIpUsed)
                Dim authResult As String = AuthenticateProxy(proxyname)

                If authResult = "OK" Then
                    ProxyConnection(proxyname, proxyip)
                    Cursor = Cursors.Default
                    lipaddress.Text = My.Resources.YourIpAddress & proxyip
                    lipaddress.BackColor = Color.Green
                ElseIf authResult = "KO" Then
                    Cursor = Cursors.Default
                    MsgBox(My.Resources.ProxyConnError)
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Same flow as usa_Button_Click, with this button's entry name and host.
    ''' </summary>
    Private Sub Sweden_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Sweden_Button.Click

        ConnectLastServerToolStripMenuItem.Enabled = True
        Dim servername As String = "Vpn-SE"
        lastServerUsed = servername
        lastServerIpUsed = "ip-se.tunnel.example"
        Dim test = check_elite()
        If test = 1 Then
            Exit Sub
        Else
        End If
        If Dialer.IsBusy = True Then
            MsgBox(My.Resources.AlreadyConnection)
        Else
            disconnectVpn(servername)
            If connectionMode = 0 Then
                addVpnConfiguration(servername, "ip-se.tunnel.example")
                DialVpn(servername)
            ElseIf connectionMode = 1 Then
                Cursor = Cursors.WaitCursor
                proxyname = getServerAddressByName(lastServerIpUsed)
                proxyip = getipaddressbyname(lastServerIpUsed)
                Dim authResult As String = AuthenticateProxy(proxyname)

                If authResult = "OK" Then
                    ProxyConnection(proxyname, proxyip)
                    Cursor = Cursors.Default
                    lipaddress.Text = My.Resources.YourIpAddress & proxyip
                    lipaddress.BackColor = Color.Green
                ElseIf authResult = "KO" Then
                    Cursor = Cursors.Default
                    MsgBox(My.Resources.ProxyConnError)
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Same flow as usa_Button_Click, with this button's entry name and host.
    ''' </summary>
    Private Sub Netherlands_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Netherlands_Button.Click

        ConnectLastServerToolStripMenuItem.Enabled = True
        Dim servername As String = "Vpn-NL"
        lastServerUsed = servername
        lastServerIpUsed = "ip-nl.tunnel.example"
        Dim test = check_elite()
        If test = 1 Then
            Exit Sub
        Else
        End If
        If Dialer.IsBusy = True Then
            MsgBox(My.Resources.AlreadyConnection)
        Else
            disconnectVpn(servername)
            If connectionMode = 0 Then
                addVpnConfiguration(servername, "ip-nl.tunnel.example")
                DialVpn(servername)
            ElseIf connectionMode = 1 Then
                Cursor = Cursors.WaitCursor
                proxyname = getServerAddressByName(lastServerIpUsed)
                proxyip = getipaddressbyname(lastServerIpUsed)
                Dim authResult As String = AuthenticateProxy(proxyname)

                If authResult = "OK" Then
                    ProxyConnection(proxyname, proxyip)
                    Cursor = Cursors.Default
                    lipaddress.Text = My.Resources.YourIpAddress & proxyip
                    lipaddress.BackColor = Color.Green
                ElseIf authResult = "KO" Then
                    Cursor = Cursors.Default
                    MsgBox(My.Resources.ProxyConnError)
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Same flow as usa_Button_Click, with this button's entry name and host. The host literal in
    ''' the mode 0 branch must match the one stored in lastServerIpUsed.
    ''' </summary>
    Private Sub Luxembourg_Btn1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Luxembourg_Btn1.Click
        ConnectLastServerToolStripMenuItem.Enabled = True
        Dim servername As String = "Vpn-LX"
        lastServerUsed = servername
        lastServerIpUsed = "ip-lx.tunnel.example"
        Dim test = check_elite()
        If test = 1 Then
            Exit Sub
        Else
        End If
        If Dialer.IsBusy = True Then
            MsgBox(My.Resources.AlreadyConnection)
        Else
            disconnectVpn(servername)
            If connectionMode = 0 Then
                addVpnConfiguration(servername, "ip-lx.tunnel.example")
                DialVpn(servername)
            ElseIf connectionMode = 1 Then
                Cursor = Cursors.WaitCursor
                proxyname = getServerAddressByName(lastServerIpUsed)
                proxyip = getipaddressbyname(lastServerIpUsed)
                Dim authResult As String = AuthenticateProxy(proxyname)

                If authResult = "OK" Then
                    ProxyConnection(proxyname, proxyip)
                    Cursor = Cursors.Default
                    lipaddress.Text = My.Resources.YourIpAddress & proxyip
                    lipaddress.BackColor = Color.Green
                ElseIf authResult = "KO" Then
                    Cursor = Cursors.Default
                    MsgBox(My.Resources.ProxyConnError)
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Same flow as usa_Button_Click, with this button's entry name and host.
    ''' </summary>
    Private Sub Swiss_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Swiss_Button.Click

        ConnectLastServerToolStripMenuItem.Enabled = True
        Dim servername As String = "Vpn-CH"
        lastServerUsed = servername
        lastServerIpUsed = "ip-ch.tunnel.example"
        Dim test = check_elite()
        If test = 1 Then
            Exit Sub
        Else
        End If
        If Dialer.IsBusy = True Then
            MsgBox(My.Resources.AlreadyConnection)
        Else
            disconnectVpn(servername)
            If connectionMode = 0 Then
                addVpnConfiguration(servername, "ip-ch.tunnel.example")
                DialVpn(servername)
            ElseIf connectionMode = 1 Then
                Cursor = Cursors.WaitCursor
                proxyname = getServerAddressByName(lastServerIpUsed)
                proxyip = getipaddressbyname(lastServerIpUsed)
                Dim authResult As String = AuthenticateProxy(proxyname)

                If authResult = "OK" Then
                    ProxyConnection(proxyname, proxyip)
                    Cursor = Cursors.Default
                    lipaddress.Text = My.Resources.YourIpAddress & proxyip
                    lipaddress.BackColor = Color.Green
                ElseIf authResult = "KO" Then
                    Cursor = Cursors.Default
                    MsgBox(My.Resources.ProxyConnError)
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Same flow as usa_Button_Click, with this button's entry name and host.
    ''' </summary>
    Private Sub Italy_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Italy_Button.Click

        ConnectLastServerToolStripMenuItem.Enabled = True
        Dim servername As String = "Vpn-IT"
        lastServerUsed = servername
        lastServerIpUsed = "ip-it.tunnel.example"
        Dim test = check_elite()
        If test = 1 Then
            Exit Sub
        Else
        End If
        If Dialer.IsBusy = True Then
            MsgBox(My.Resources.AlreadyConnection)
        Else
            disconnectVpn(servername)
            If connectionMode = 0 Then
                addVpnConfiguration(servername, "ip-it.tunnel.example")
                DialVpn(servername)
            ElseIf connectionMode = 1 Then
                Cursor = Cursors.WaitCursor
                proxyname = getServerAddressByName(lastServerIpUsed)
                proxyip = getipaddressbyname(lastServerIpUsed)
                Dim authResult As String = AuthenticateProxy(proxyname)

                If authResult = "OK" Then
                    ProxyConnection(proxyname, proxyip)
                    Cursor = Cursors.Default
                    lipaddress.Text = My.Resources.YourIpAddress & proxyip
                    lipaddress.BackColor = Color.Green
                ElseIf authResult = "KO" Then
                    Cursor = Cursors.Default
                    MsgBox(My.Resources.ProxyConnError)
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Same flow as usa_Button_Click, with this button's entry name and host. Its name and host
    ''' strings must stay in step with each other, as in every other button.
    ''' </summary>
    Private Sub Spain_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Spain_Button.Click

        ConnectLastServerToolStripMenuItem.Enabled = True
        Dim servername As String = "Vpn-SP"
        lastServerUsed = servername
        lastServerIpUsed = "ip-sp.tunnel.example"
        Dim test = check_elite()
        If test = 1 Then
            Exit Sub
        Else
        End If
        If Dialer.IsBusy = True Then
            MsgBox(My.Resources.AlreadyConnection)
        Else
            disconnectVpn(servername)
            If connectionMode = 0 Then
                addVpnConfiguration(servername, "ip-sp.tunnel.example")
                DialVpn(servername)
            ElseIf connectionMode = 1 Then
                Cursor = Cursors.WaitCursor
                proxyname = getServerAddressByName(lastServerIpUsed)
                proxyip = getipaddressbyname(lastServerIpUsed)
                Dim authResult As String = AuthenticateProxy(proxyname)

                If authResult = "OK" Then
                    ProxyConnection(proxyname, proxyip)
                    Cursor = Cursors.Default
                    lipaddress.Text = My.Resources.YourIpAddress & proxyip
                    lipaddress.BackColor = Color.Green
                ElseIf authResult = "KO" Then
                    Cursor = Cursors.Default
                    MsgBox(My.Resources.ProxyConnError)
                End If
            End If
        End If

    End Sub

End Class
End Namespace
