' Connects the user to a chosen server and opens the payment form for the three subscription
' periods. Every server button handler records its choice in lastServerUsed and lastServerIpUsed,
' then passes the check_elite gate and a Dialer.IsBusy guard, then calls disconnectVpn, then
' branches on connectionMode. Mode 0 writes a local VPN entry with addVpnConfiguration and dials
' it through DialVpn. Mode 1 turns the stored host into proxyname and proxyip, runs
' AuthenticateProxy and starts ProxyConnection on an "OK" result. The purchase handlers pass
' userName, a month count as text and garrofenurl to select_payment.setup, then show that form.
Namespace SybeTor
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Connect flow for the "Vpn-RU" entry. Each handler below repeats this flow and changes only
    ''' the entry name and host, so any change to the flow has to be made in every copy.
    ''' </summary>
    Private Sub Russia_Button_Click(sender As System.Object, e As System.EventArgs) Handles Russia_Button.Click

        ' These three assignments run before any check. The menu item and the remembered server
        ' therefore reflect this click even when check_elite or the busy guard ends the handler
        ' early.
        Me.ConnectLastServerToolStripMenuItem.Enabled = True
        Dim serverName As String = "Vpn-RU"
        lastServerUsed = serverName
        ' lastServerIpUsed holds a host name, not a numeric address; the proxy branch resolves it
        ' further down. This literal and the one passed to addVpnConfiguration must match.
        lastServerIpUsed = "ip-ru.sybetor.com"

        Dim elite As Integer
        ' check_elite is evaluated once per click. A return of 1 ends the handler here with no
        ' message, and any other value lets the connection go ahead.
        elite = check_elite() 'check if user can use elite servers
        If elite = 1 Then
            Exit Sub
        End If

        ' While Dialer reports a dial in progress, the handler refuses the new server and leaves
        ' the existing attempt alone; nothing is disconnected on this path.
        If Dialer.IsBusy Then
            MsgBox(My.Resources.AlreadyConnection)
            Exit Sub
        End If

        ' Runs for both connection modes, so choosing a server drops the current VPN link even
        ' when the new route is a proxy. It is reached only after both guards pass.
        disconnectVpn(serverName)

        ' connectionMode picks the route: 0 dials a local VPN entry and 1 takes the HTTP proxy
        ' path. Any other value does nothing after the disconnect.
        If connectionMode = 0 Then
            'adding locally the selected vpn configuration
            addVpnConfiguration(serverName, "ip-ru.sybetor.com")
            ' The entry is added first, and then DialVpn is called with the same serverName that
            ' addVpnConfiguration just received.
            DialVpn(serverName)

        ElseIf connectionMode = 1 Then
            'HTTP PROXY SELECTED
            Me.Cursor = Cursors.WaitCursor
            ' Both lookups start from the stored host name: proxyname comes from
            ' getServerAddressByName and proxyip from getipaddressbyname. Both are form fields and
            ' keep their values after the handler returns.
            proxyname = getServerAddressByName(lastServerIpUsed) 'getting the proxy to be used
            proxyip = getipaddressbyname(lastServerIpUsed)
            Dim authResult As String
            ' AuthenticateProxy returns a text status. Only "OK" and "KO" are acted on; any other
            ' result leaves the wait cursor showing and displays no message.
            authResult = AuthenticateProxy(proxyname)
            If (authResult = "OK") Then
                ' The cursor is reset only after ProxyConnection returns, so the wait cursor
                ' covers the lookups, the authentication and the connection setup.
                ProxyConnection(proxyname, proxyip) 'start routine Proxy Connection
                Me.Cursor = Cursors.Default
                lipaddress.Text = My.Resources.YourIpAddress & proxyip
                lipaddress.BackColor = Color.Green
            ElseIf (authResult = "KO") Then
                ' The cursor is reset before the message box, so the dialog is not shown under a
                ' wait cursor.
                Me.Cursor = Cursors.Default
                MsgBox(My.Resources.ProxyConnError)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Same steps as Russia_Button_Click. The host ip-tk.sybetor.com is written twice, once in
    ''' lastServerIpUsed and once in addVpnConfiguration, and both must change together.
    ''' </summary>
    Private Sub Turkey_Button_Click(sender As System.Object, e As System.EventArgs) Handles Turkey_Button.Click

        ' As in the Russia handler, the menu item and lastServerUsed change before the gates run.
        Me.ConnectLastServerToolStripMenuItem.Enabled = True
        Dim serverName As String = "Vpn-TK"
        lastServerUsed = serverName
        lastServerIpUsed = "ip-tk.sybetor.com"

        Dim elite As Integer
        ' A return of 1 leaves the handler with lastServerUsed already set to "Vpn-TK" and the
        ' menu item enabled.
        elite = check_elite() 'check if user can use elite servers
        If elite = 1 Then
            Exit Sub
        End If

        If Dialer.IsBusy Then
            MsgBox(My.Resources.AlreadyConnection)
            Exit Sub
        End If

        ' Reached only when check_elite did not return 1 and Dialer was idle.
        disconnectVpn(serverName)

        If connectionMode = 0 Then
            'adding locally the selected vpn configuration
            addVpnConfiguration(serverName, "ip-tk.sybetor.com")
            DialVpn(serverName)

        ElseIf connectionMode = 1 Then
            'HTTP PROXY SELECTED
            Me.Cursor = Cursors.WaitCursor
            proxyname = getServerAddressByName(lastServerIpUsed) 'getting the proxy to be used
            proxyip = getipaddressbyname(lastServerIpUsed)
            Dim authResult As String
            ' Same text status test as in Russia_Button_Click: only "OK" connects and only "KO"
            ' reports an error.
            authResult = AuthenticateProxy(proxyname)
            If (authResult = "OK") Then
                ProxyConnection(proxyname, proxyip) 'start routine Proxy Connection
                Me.Cursor = Cursors.Default
                lipaddress.Text = My.Resources.YourIpAddress & proxyip
                lipaddress.BackColor = Color.Green
            ElseIf (authResult = "KO") Then
                Me.Cursor = Cursors.Default
                MsgBox(My.Resources.ProxyConnError)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Same steps as Russia_Button_Click. The host ip-eg.sybetor.com appears in lastServerIpUsed
    ''' and in addVpnConfiguration, so keep the two in step.
    ''' </summary>
    Private Sub Egypt_Button_Click(sender As System.Object, e As System.EventArgs) Handles Egypt_Button.Click

        Me.ConnectLastServerToolStripMenuItem.Enabled = True
        Dim serverName As String = "Vpn-EG"
        lastServerUsed = serverName
        ' The host name is stored before the gates run, so it stays as the remembered host even
        ' when check_elite stops the click.
        lastServerIpUsed = "ip-eg.sybetor.com"

        Dim elite As Integer
        elite = check_elite() 'check if user can use elite servers
        If elite = 1 Then
            Exit Sub
        End If

        If Dialer.IsBusy Then
            MsgBox(My.Resources.AlreadyConnection)
            Exit Sub
        End If

        ' Any current link is dropped before either route is tried, whichever mode is active.
        disconnectVpn(serverName)

        If connectionMode = 0 Then
            'adding locally the selected vpn configuration
            addVpnConfiguration(serverName, "ip-eg.sybetor.com")
            DialVpn(serverName)

        ElseIf connectionMode = 1 Then
            'HTTP PROXY SELECTED
            Me.Cursor = Cursors.WaitCursor
            ' proxyname and proxyip are overwritten on each proxy-mode click, so they hold the
            ' values for the latest server chosen in that mode.
            proxyname = getServerAddressByName(lastServerIpUsed) 'getting the proxy to be used
            proxyip = getipaddressbyname(lastServerIpUsed)
            Dim authResult As String
            authResult = AuthenticateProxy(proxyname)
            If (authResult = "OK") Then
                ProxyConnection(proxyname, proxyip) 'start routine Proxy Connection
                Me.Cursor = Cursors.Default
                lipaddress.Text = My.Resources.YourIpAddress & proxyip
                lipaddress.BackColor = Color.Green
            ElseIf (authResult = "KO") Then
                Me.Cursor = Cursors.Default
                MsgBox(My.Resources.ProxyConnError)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Same connect flow for the "Vpn-IN" entry. Its host literal is set below and repeated in the
    ''' addVpnConfiguration call, and the two must stay identical.
    ''' </summary>
    Private Sub India_Button_Click(sender As System.Object, e As System.EventArgs) Handles India_Button.Click

        Me.ConnectLastServerToolStripMenuItem.Enabled = True
        Dim serverName As String = "Vpn-IN"
        lastServerUsed = serverName
        lastServerIpUsed = "ip-in.sybetor.com"

        Dim elite As Integer
        elite = check_elite() 'check if user can use elite servers
        If elite = 1 Then
            Exit Sub
        End If

        ' The busy test comes after check_elite, so a refused elite check exits before this
        ' message can appear.
        If Dialer.IsBusy Then
            MsgBox(My.Resources.AlreadyConnection)
            Exit Sub
        End If

        disconnectVpn(serverName)

        If connectionMode = 0 Then
            'adding locally the selected vpn configuration
            addVpnConfiguration(serverName, "ip-in.sybetor.com")
            DialVpn(serverName)

        ElseIf connectionMode = 1 Then
            'HTTP PROXY SELECTED
            Me.Cursor = Cursors.WaitCursor
            proxyname = getServerAddressByName(lastServerIpUsed) 'getting the proxy to be used
            ' proxyip is the value the status label shows on success, so this lookup decides which
            ' address the user sees.
            proxyip = getipaddressbyname(lastServerIpUsed)
            Dim authResult As String
            authResult = AuthenticateProxy(proxyname)
            If (authResult = "OK") Then
                ProxyConnection(proxyname, proxyip) 'start routine Proxy Connection
                Me.Cursor = Cursors.Default
                lipaddress.Text = My.Resources.YourIpAddress & proxyip
                lipaddress.BackColor = Color.Green
            ElseIf (authResult = "KO") Then
                Me.Cursor = Cursors.Default
                MsgBox(My.Resources.ProxyConnError)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Same connect flow for the "Vpn-SG" entry and its host.
    ''' </summary>
    Private Sub Singapore_Button_Click(sender As System.Object, e As System.EventArgs) Handles Singapore_Button.Click

        Me.ConnectLastServerToolStripMenuItem.Enabled = True
        Dim serverName As String = "Vpn-SG"
        lastServerUsed = serverName
        lastServerIpUsed = "ip-sg.sybetor.com"

        Dim elite As Integer
        elite = check_elite() 'check if user can use elite servers
        If elite = 1 Then
            Exit Sub
        End If

        If Dialer.IsBusy Then
            MsgBox(My.Resources.AlreadyConnection)
            Exit Sub
        End If

        ' The disconnect targets serverName. The handler does not read back whether it succeeded
        ' before going on to connect.
        disconnectVpn(serverName)

        If connectionMode = 0 Then
            'adding locally the selected vpn configuration
            addVpnConfiguration(serverName, "ip-sg.sybetor.com")
            DialVpn(serverName)

        ElseIf connectionMode = 1 Then
            'HTTP PROXY SELECTED
            Me.Cursor = Cursors.WaitCursor
            ' In proxy mode no local VPN entry is created; the stored host is only used to find
            ' the proxy.
            proxyname = getServerAddressByName(lastServerIpUsed) 'getting the proxy to be used
            proxyip = getipaddressbyname(lastServerIpUsed)
            Dim authResult As String
            authResult = AuthenticateProxy(proxyname)
            If (authResult = "OK") Then
                ProxyConnection(proxyname, proxyip) 'start routine Proxy Connection
                Me.Cursor = Cursors.Default
                lipaddress.Text = My.Resources.YourIpAddress & proxyip
                lipaddress.BackColor = Color.Green
            ElseIf (authResult = "KO") Then
                Me.Cursor = Cursors.Default
                MsgBox(My.Resources.ProxyConnError)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Same connect flow for the "Vpn-HK" entry. The entry name and the host literal are the only
    ''' differences from the other server handlers.
    ''' </summary>
    Private Sub HongKong_Button_Click(sender As System.Object, e As System.EventArgs) Handles HongKong_Button.Click

        Me.ConnectLastServerToolStripMenuItem.Enabled = True
        Dim serverName As String = "Vpn-HK"
        lastServerUsed = serverName
        lastServerIpUsed = "ip-hk.sybetor.com"

        Dim elite As Integer
        elite = check_elite() 'check if user can use elite servers
        If elite = 1 Then
            Exit Sub
        End If

        If Dialer.IsBusy Then
            MsgBox(My.Resources.AlreadyConnection)
            Exit Sub
        End If

        ' Disconnect comes after both guards, so a refused click leaves any existing link as it
        ' was.
        disconnectVpn(serverName)

        If connectionMode = 0 Then
            'adding locally the selected vpn configuration
            addVpnConfiguration(serverName, "ip-hk.sybetor.com")
            DialVpn(serverName)

        ElseIf connectionMode = 1 Then
            'HTTP PROXY SELECTED
            Me.Cursor = Cursors.WaitCursor
            proxyname = getServerAddressByName(lastServerIpUsed) 'getting the proxy to be used
            proxyip = getipaddressbyname(lastServerIpUsed)
            Dim authResult As String
            ' proxyname, not proxyip, is what gets authenticated; proxyip is only used for the
            ' connection and the label.
            authResult = AuthenticateProxy(proxyname)
            If (authResult = "OK") Then
                ProxyConnection(proxyname, proxyip) 'start routine Proxy Connection
                Me.Cursor = Cursors.Default
                lipaddress.Text = My.Resources.YourIpAddress & proxyip
                lipaddress.BackColor = Color.Green
            ElseIf (authResult = "KO") Then
                Me.Cursor = Cursors.Default
                MsgBox(My.Resources.ProxyConnError)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Same connect flow for the "Vpn-JP" entry and its host.
    ''' </summary>
    Private Sub Japan_Button_Click(sender As System.Object, e As System.EventArgs) Handles Japan_Button.Click

        Me.ConnectLastServerToolStripMenuItem.Enabled = True
        Dim serverName As String = "Vpn-JP"
        lastServerUsed = serverName
        lastServerIpUsed = "ip-jp.sybetor.com"

        Dim elite As Integer
        elite = check_elite() 'check if user can use elite servers
        If elite = 1 Then
            Exit Sub
        End If

        ' Refusing while Dialer is busy keeps two dials from overlapping through this handler.
        If Dialer.IsBusy Then
            MsgBox(My.Resources.AlreadyConnection)
            Exit Sub
        End If

        disconnectVpn(serverName)

        If connectionMode = 0 Then
            'adding locally the selected vpn configuration
            addVpnConfiguration(serverName, "ip-jp.sybetor.com")
            DialVpn(serverName)

        ElseIf connectionMode = 1 Then
            'HTTP PROXY SELECTED
            Me.Cursor = Cursors.WaitCursor
            proxyname = getServerAddressByName(lastServerIpUsed) 'getting the proxy to be used
            proxyip = getipaddressbyname(lastServerIpUsed)
            Dim authResult As String
            ' On a status other than "OK" or "KO", proxyname and proxyip still hold this server's
            ' values even though no connection was made.
            authResult = AuthenticateProxy(proxyname)
            If (authResult = "OK") Then
                ProxyConnection(proxyname, proxyip) 'start routine Proxy Connection
                Me.Cursor = Cursors.Default
                lipaddress.Text = My.Resources.YourIpAddress & proxyip
                lipaddress.BackColor = Color.Green
            ElseIf (authResult = "KO") Then
                Me.Cursor = Cursors.Default
                MsgBox(My.Resources.ProxyConnError)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Same connect flow for the "Vpn-BG" entry. The control is named Bulgaria_Button1, and the
    ''' Handles clause must keep that name.
    ''' </summary>
    Private Sub Bulgaria_Button1_Click(sender As System.Object, e As System.EventArgs) Handles Bulgaria_Button1.Click

        Me.ConnectLastServerToolStripMenuItem.Enabled = True
        Dim serverName As String = "Vpn-BG"
        lastServerUsed = serverName
        lastServerIpUsed = "ip-bg.sybetor.com"

        Dim elite As Integer
        elite = check_elite() 'check if user can use elite servers
        If elite = 1 Then
            Exit Sub
        End If

        If Dialer.IsBusy Then
            MsgBox(My.Resources.AlreadyConnection)
            Exit Sub
        End If

        ' Called before the connectionMode test, so the mode decides only how the new link is
        ' built, not whether the old one is dropped.
        disconnectVpn(serverName)

        If connectionMode = 0 Then
            'adding locally the selected vpn configuration
            addVpnConfiguration(serverName, "ip-bg.sybetor.com")
            DialVpn(serverName)

        ElseIf connectionMode = 1 Then
            'HTTP PROXY SELECTED
            Me.Cursor = Cursors.WaitCursor
            proxyname = getServerAddressByName(lastServerIpUsed) 'getting the proxy to be used
            proxyip = getipaddressbyname(lastServerIpUsed)
            Dim authResult As String
            authResult = AuthenticateProxy(proxyname)
            If (authResult = "OK") Then
                ProxyConnection(proxyname, proxyip) 'start routine Proxy Connection
                Me.Cursor = Cursors.Default
                ' The label turns green only on the "OK" path; a "KO" result leaves its text and
                ' color unchanged.
                lipaddress.Text = My.Resources.YourIpAddress & proxyip
                lipaddress.BackColor = Color.Green
            ElseIf (authResult = "KO") Then
                Me.Cursor = Cursors.Default
                MsgBox(My.Resources.ProxyConnError)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Same connect flow for the "Vpn-RO" entry and its host.
    ''' </summary>
    Private Sub Romania_Button_Click(sender As System.Object, e As System.EventArgs) Handles Romania_Button.Click

        Me.ConnectLastServerToolStripMenuItem.Enabled = True
        Dim serverName As String = "Vpn-RO"
        lastServerUsed = serverName
        lastServerIpUsed = "ip-ro.sybetor.com"

        Dim elite As Integer
        elite = check_elite() 'check if user can use elite servers
        If elite = 1 Then
            Exit Sub
        End If

        If Dialer.IsBusy Then
            MsgBox(My.Resources.AlreadyConnection)
            Exit Sub
        End If

        ' Runs only after check_elite did not return 1 and Dialer was idle.
        disconnectVpn(serverName)

        If connectionMode = 0 Then
            'adding locally the selected vpn configuration
            addVpnConfiguration(serverName, "ip-ro.sybetor.com")
            DialVpn(serverName)

        ElseIf connectionMode = 1 Then
            'HTTP PROXY SELECTED
            Me.Cursor = Cursors.WaitCursor
            proxyname = getServerAddressByName(lastServerIpUsed) 'getting the proxy to be used
            proxyip = getipaddressbyname(lastServerIpUsed)
            Dim authResult As String
            ' Authentication happens before ProxyConnection, so a rejected proxy is never
            ' connected.
            authResult = AuthenticateProxy(proxyname)
            If (authResult = "OK") Then
                ProxyConnection(proxyname, proxyip) 'start routine Proxy Connection
                Me.Cursor = Cursors.Default
                lipaddress.Text = My.Resources.YourIpAddress & proxyip
                lipaddress.BackColor = Color.Green
            ElseIf (authResult = "KO") Then
                Me.Cursor = Cursors.Default
                MsgBox(My.Resources.ProxyConnError)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Same connect flow for the "Vpn-CZ" entry. The control is Czech_Btn, unlike the _Button
    ''' naming of the others.
    ''' </summary>
    Private Sub Czech_Btn_Click(sender As System.Object, e As System.EventArgs) Handles Czech_Btn.Click

        Me.ConnectLastServerToolStripMenuItem.Enabled = True
        Dim serverName As String = "Vpn-CZ"
        lastServerUsed = serverName
        lastServerIpUsed = "ip-cz.sybetor.com"

        Dim elite As Integer
        elite = check_elite() 'check if user can use elite servers
        If elite = 1 Then
            Exit Sub
        End If

        If Dialer.IsBusy Then
            MsgBox(My.Resources.AlreadyConnection)
            Exit Sub
        End If

        disconnectVpn(serverName)

        If connectionMode = 0 Then
            'adding locally the selected vpn configuration
            addVpnConfiguration(serverName, "ip-cz.sybetor.com")
            ' The dial uses the entry name, not the host; the host reaches the entry only through
            ' addVpnConfiguration.
            DialVpn(serverName)

        ElseIf connectionMode = 1 Then
            'HTTP PROXY SELECTED
            Me.Cursor = Cursors.WaitCursor
            proxyname = getServerAddressByName(lastServerIpUsed) 'getting the proxy to be used
            proxyip = getipaddressbyname(lastServerIpUsed)
            Dim authResult As String
            ' Status is compared as exact text, so "ok" or "OK " with a trailing space would match
            ' neither branch.
            authResult = AuthenticateProxy(proxyname)
            If (authResult = "OK") Then
                ProxyConnection(proxyname, proxyip) 'start routine Proxy Connection
                Me.Cursor = Cursors.Default
                lipaddress.Text = My.Resources.YourIpAddress & proxyip
                lipaddress.BackColor = Color.Green
            ElseIf (authResult = "KO") Then
                Me.Cursor = Cursors.Default
                MsgBox(My.Resources.ProxyConnError)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Same connect flow for the "Vpn-CL" entry and its host.
    ''' </summary>
    Private Sub Chile_Button_Click(sender As System.Object, e As System.EventArgs) Handles Chile_Button.Click

        Me.ConnectLastServerToolStripMenuItem.Enabled = True
        Dim serverName As String = "Vpn-CL"
        lastServerUsed = serverName
        lastServerIpUsed = "ip-cl.sybetor.com"

        Dim elite As Integer
        elite = check_elite() 'check if user can use elite servers
        If elite = 1 Then
            Exit Sub
        End If

        If Dialer.IsBusy Then
            MsgBox(My.Resources.AlreadyConnection)
            Exit Sub
        End If

        ' The busy guard has already passed, so disconnecting here cannot interrupt a dial in
        ' progress through this handler.
        disconnectVpn(serverName)

        If connectionMode = 0 Then
            'adding locally the selected vpn configuration
            addVpnConfiguration(serverName, "ip-cl.sybetor.com")
            DialVpn(serverName)

        ElseIf connectionMode = 1 Then
            'HTTP PROXY SELECTED
            Me.Cursor = Cursors.WaitCursor
            proxyname = getServerAddressByName(lastServerIpUsed) 'getting the proxy to be used
            proxyip = getipaddressbyname(lastServerIpUsed)
            Dim authResult As String
            ' Only "OK" and "KO" change the cursor; any other status keeps the wait cursor set on
            ' entry to this branch.
            authResult = AuthenticateProxy(proxyname)
            If (authResult = "OK") Then
                ProxyConnection(proxyname, proxyip) 'start routine Proxy Connection
                Me.Cursor = Cursors.Default
                lipaddress.Text = My.Resources.YourIpAddress & proxyip
                lipaddress.BackColor = Color.Green
            ElseIf (authResult = "KO") Then
                Me.Cursor = Cursors.Default
                MsgBox(My.Resources.ProxyConnError)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same connect flow for the "Vpn-IS" entry and its host.
    ''' </summary>
    Private Sub Iceland_Button_Click(sender As System.Object, e As System.EventArgs) Handles Iceland_Button.Click

        Me.ConnectLastServerToolStripMenuItem.Enabled = True
        Dim serverName As String = "Vpn-IS"
        lastServerUsed = serverName
        lastServerIpUsed = "ip-is.sybetor.com"

        Dim elite As Integer
        elite = check_elite() 'check if user can use elite servers
        If elite = 1 Then
            Exit Sub
        End If

        If Dialer.IsBusy Then
            MsgBox(My.Resources.AlreadyConnection)
            Exit Sub
        End If

        ' Whichever route follows, the previous link is closed first.
        disconnectVpn(serverName)

        If connectionMode = 0 Then
            'adding locally the selected vpn configuration
            addVpnConfiguration(serverName, "ip-is.sybetor.com")
            DialVpn(serverName)

        ElseIf connectionMode = 1 Then
            'HTTP PROXY SELECTED
            Me.Cursor = Cursors.WaitCursor
            proxyname = getServerAddressByName(lastServerIpUsed) 'getting the proxy to be used
            ' Both lookups read lastServerIpUsed rather than a literal, so they follow the host
            ' assigned at the top of this handler.
            proxyip = getipaddressbyname(lastServerIpUsed)
            Dim authResult As String
            authResult = AuthenticateProxy(proxyname)
            If (authResult = "OK") Then
                ProxyConnection(proxyname, proxyip) 'start routine Proxy Connection
                Me.Cursor = Cursors.Default
                lipaddress.Text = My.Resources.YourIpAddress & proxyip
                lipaddress.BackColor = Color.Green
            ElseIf (authResult = "KO") Then
                Me.Cursor = Cursors.Default
                MsgBox(My.Resources.ProxyConnError)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Same connect flow for the "Vpn-PL" entry and its host.
    ''' </summary>
    Private Sub Poland_Button_Click(sender As System.Object, e As System.EventArgs) Handles Poland_Button.Click

        Me.ConnectLastServerToolStripMenuItem.Enabled = True
        Dim serverName As String = "Vpn-PL"
        lastServerUsed = serverName
        lastServerIpUsed = "ip-pl.sybetor.com"

        Dim elite As Integer
        elite = check_elite() 'check if user can use elite servers
        If elite = 1 Then
            Exit Sub
        End If

        If Dialer.IsBusy Then
            MsgBox(My.Resources.AlreadyConnection)
            Exit Sub
        End If

        ' Reached only after both guards pass.
        disconnectVpn(serverName)

        If connectionMode = 0 Then
            'adding locally the selected vpn configuration
            addVpnConfiguration(serverName, "ip-pl.sybetor.com")
            DialVpn(serverName)

        ElseIf connectionMode = 1 Then
            'HTTP PROXY SELECTED
            Me.Cursor = Cursors.WaitCursor
            proxyname = getServerAddressByName(lastServerIpUsed) 'getting the proxy to be used
            proxyip = getipaddressbyname(lastServerIpUsed)
            Dim authResult As String
            authResult = AuthenticateProxy(proxyname)
            If (authResult = "OK") Then
                ProxyConnection(proxyname, proxyip) 'start routine Proxy Connection
                Me.Cursor = Cursors.Default
                ' The label shows the resolved proxyip, not the host name from lastServerIpUsed.
                lipaddress.Text = My.Resources.YourIpAddress & proxyip
                lipaddress.BackColor = Color.Green
            ElseIf (authResult = "KO") Then
                Me.Cursor = Cursors.Default
                MsgBox(My.Resources.ProxyConnError)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Same connect flow for the "Vpn-AS" entry and its host; the entry name passed to
    ''' addVpnConfiguration and DialVpn is exactly "Vpn-AS".
    ''' </summary>
    Private Sub Austria_Button_Click(sender As System.Object, e As System.EventArgs) Handles Austria_Button.Click

        Me.ConnectLastServerToolStripMenuItem.Enabled = True
        Dim serverName As String = "Vpn-AS"
        lastServerUsed = serverName
        lastServerIpUsed = "ip-as.sybetor.com"

        Dim elite As Integer
        elite = check_elite() 'check if user can use elite servers
        If elite = 1 Then
            Exit Sub
        End If

        If Dialer.IsBusy Then
            MsgBox(My.Resources.AlreadyConnection)
            Exit Sub
        End If

        disconnectVpn(serverName)

        ' With connectionMode 0, this entry is written locally each time the button is clicked.
        If connectionMode = 0 Then
            'adding locally the selected vpn configuration
            addVpnConfiguration(serverName, "ip-as.sybetor.com")
            DialVpn(serverName)

        ElseIf connectionMode = 1 Then
            'HTTP PROXY SELECTED
            Me.Cursor = Cursors.WaitCursor
            proxyname = getServerAddressByName(lastServerIpUsed) 'getting the proxy to be used
            proxyip = getipaddressbyname(lastServerIpUsed)
            Dim authResult As String
            authResult = AuthenticateProxy(proxyname)
            ' The "OK" path connects, resets the cursor and updates the label in that order.
            If (authResult = "OK") Then
                ProxyConnection(proxyname, proxyip) 'start routine Proxy Connection
                Me.Cursor = Cursors.Default
                lipaddress.Text = My.Resources.YourIpAddress & proxyip
                lipaddress.BackColor = Color.Green
            ElseIf (authResult = "KO") Then
                Me.Cursor = Cursors.Default
                MsgBox(My.Resources.ProxyConnError)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Same connect flow for the "Vpn-HG" entry and its host; the name and host use "hg", and both
    ''' must stay as written for the entry to match.
    ''' </summary>
    Private Sub Hungary_Button_Click(sender As System.Object, e As System.EventArgs) Handles Hungary_Button.Click

        Me.ConnectLastServerToolStripMenuItem.Enabled = True
        Dim serverName As String = "Vpn-HG"
        lastServerUsed = serverName
        lastServerIpUsed = "ip-hg.sybetor.com"

        Dim elite As Integer
        elite = check_elite() 'check if user can use elite servers
        If elite = 1 Then
            Exit Sub
        End If

        If Dialer.IsBusy Then
            MsgBox(My.Resources.AlreadyConnection)
            Exit Sub
        End If

        ' Closing the old link happens before either route, so the user is briefly without a
        ' connection while the new one is set up.
        disconnectVpn(serverName)

        If connectionMode = 0 Then
            'adding locally the selected vpn configuration
            addVpnConfiguration(serverName, "ip-hg.sybetor.com")
            DialVpn(serverName)

        ElseIf connectionMode = 1 Then
            'HTTP PROXY SELECTED
            Me.Cursor = Cursors.WaitCursor
            proxyname = getServerAddressByName(lastServerIpUsed) 'getting the proxy to be used
            proxyip = getipaddressbyname(lastServerIpUsed)
            Dim authResult As String
            authResult = AuthenticateProxy(proxyname)
            If (authResult = "OK") Then
                ProxyConnection(proxyname, proxyip) 'start routine Proxy Connection
                Me.Cursor = Cursors.Default
                lipaddress.Text = My.Resources.YourIpAddress & proxyip
                lipaddress.BackColor = Color.Green
            ElseIf (authResult = "KO") Then
                ' Reset before the error dialog, as in the other handlers.
                Me.Cursor = Cursors.Default
                MsgBox(My.Resources.ProxyConnError)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Same connect flow for the "Vpn-PA" entry and its host.
    ''' </summary>
    Private Sub Panama_Button_Click(sender As System.Object, e As System.EventArgs) Handles Panama_Button.Click

        Me.ConnectLastServerToolStripMenuItem.Enabled = True
        Dim serverName As String = "Vpn-PA"
        lastServerUsed = serverName
        lastServerIpUsed = "ip-pa.sybetor.com"

        Dim elite As Integer
        elite = check_elite() 'check if user can use elite servers
        If elite = 1 Then
            Exit Sub
        End If

        If Dialer.IsBusy Then
            MsgBox(My.Resources.AlreadyConnection)
            Exit Sub
        End If

        disconnectVpn(serverName)

        If connectionMode = 0 Then
            'adding locally the selected vpn configuration
            addVpnConfiguration(serverName, "ip-pa.sybetor.com")
            DialVpn(serverName)

        ElseIf connectionMode = 1 Then
            'HTTP PROXY SELECTED
            Me.Cursor = Cursors.WaitCursor
            ' Proxy name lookup from the stored host, as in the other handlers.
            proxyname = getServerAddressByName(lastServerIpUsed)
            proxyip = getipaddressbyname(lastServerIpUsed)
            Dim authResult As String
            authResult = AuthenticateProxy(proxyname)
            ' Success path: the proxy is started, then the cursor and label are updated.
            If (authResult = "OK") Then
                ProxyConnection(proxyname, proxyip) 'start routine Proxy Connection
                Me.Cursor = Cursors.Default
                lipaddress.Text = My.Resources.YourIpAddress & proxyip
                lipaddress.BackColor = Color.Green
            ElseIf (authResult = "KO") Then
                Me.Cursor = Cursors.Default
                MsgBox(My.Resources.ProxyConnError)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Opens the payment form for one month. The period is passed as the text "1", while Buy6months
    ''' and Buy1year pass "6" and "12", so the value is a month count held as a string.
    ''' </summary>
    Private Sub Buy1month_Click(sender As System.Object, e As System.EventArgs) Handles Buy1month.Click

        ' setup is called before Show, so userName, the period and garrofenurl are handed over
        ' before the form appears. userName is read at click time.
        select_payment.setup(userName, "1", garrofenurl)
        select_payment.Show()

    End Sub

    ''' <summary>
    ''' This handler is bound to Buy6months through its Handles clause.
    ''' </summary>
    Private Sub Buy6months_Click(sender As System.Object, e As System.EventArgs) Handles Buy6months.Click

        ' Six months is passed as "6", in the same setup-then-Show order as the one-month
        ' purchase.
        select_payment.setup(userName, "6", garrofenurl)
        select_payment.Show()

    End Sub

    ''' <summary>
    ''' This handler is bound to Buy1year through its Handles clause.
    ''' </summary>
    Private Sub Buy1year_Click(sender As System.Object, e As System.EventArgs) Handles Buy1year.Click

        ' One year is passed as "12" months, following the month-count convention of the other two
        ' buttons.
        select_payment.setup(userName, "12", garrofenurl)
        select_payment.Show()

    End Sub

End Class
End Namespace
