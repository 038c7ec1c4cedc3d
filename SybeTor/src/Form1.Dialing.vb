' Dials and hangs up VPN connections through a RAS phonebook entry, tracks their state and shows
' it on the form, with the public IP address looked up from web endpoints. DialVpn starts an
' asynchronous dial and stores the handle in connectionHandle. The Dialer events turn RAS progress
' into the shared messageStatus string. updateStatus_Tick copies that string to the labels on each
' tick, and redials lastServerUsed when a drop was not requested. disconnectVpn sets the
' disconnected flag before hanging up so the tick does not redial. The flag is cleared again once
' the tick sees a fresh connection.
Imports DotRas
Imports System.IO
Imports System.Net
Imports System.Net.Dns
Imports System.Management

Namespace SybeTor
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Marks the chosen server by turning its label lime green and putting its flag on the IP menu
    ''' item, showing the item if it was hidden. The If blocks are independent, and each compares
    ''' against a distinct literal, so at most one matches. A name with no match changes nothing.
    ''' Labels marked earlier are not reset here; disconnectVpn does that through
    ''' clear_server_highlight.
    ''' </summary>
    Private Sub highlight_server(ByVal entryname As String)

        ' Icon Check 1 - Random
        If entryname = "Vpn-RND" Then
            ' Each block sets the same three things and differs only in the label and the flag
            ' resource.
            Me.lblrandom.ForeColor = System.Drawing.Color.LimeGreen
            Me.IPToolStripMenuItem.Image = My.Resources.Resources.flag_random
            If Me.IPToolStripMenuItem.Visible = False Then Me.IPToolStripMenuItem.Visible = True
        End If
        ' Icon Check 2 - USA
        If entryname = "Vpn-US" Then
            Me.lblusa.ForeColor = System.Drawing.Color.LimeGreen
            Me.IPToolStripMenuItem.Image = My.Resources.Resources.flag_usa
            If Me.IPToolStripMenuItem.Visible = False Then Me.IPToolStripMenuItem.Visible = True
        End If

        ' Icon Check 3 - Canada
        If entryname = "Vpn-CA" Then
            Me.lblcanada.ForeColor = System.Drawing.Color.LimeGreen
            Me.IPToolStripMenuItem.Image = My.Resources.Resources.flag_canada
            If Me.IPToolStripMenuItem.Visible = False Then Me.IPToolStripMenuItem.Visible = True
        End If

        ' Icon Check 4 - Australia
        If entryname = "Vpn-AU" Then
            Me.lblaustralia.ForeColor = System.Drawing.Color.LimeGreen
            Me.IPToolStripMenuItem.Image = My.Resources.Resources.flag_australia
            If Me.IPToolStripMenuItem.Visible = False Then Me.IPToolStripMenuItem.Visible = True
        End If

        ' Icon Check 5 - UK
        If entryname = "Vpn-UK" Then
            Me.lbluk.ForeColor = System.Drawing.Color.LimeGreen
            Me.IPToolStripMenuItem.Image = My.Resources.Resources.flag_uk
            If Me.IPToolStripMenuItem.Visible = False Then Me.IPToolStripMenuItem.Visible = True
        End If

        ' Icon Check 6 - France
        If entryname = "Vpn-FR" Then
            Me.lblfrance.ForeColor = System.Drawing.Color.LimeGreen
            Me.IPToolStripMenuItem.Image = My.Resources.Resources.flag_france
            If Me.IPToolStripMenuItem.Visible = False Then Me.IPToolStripMenuItem.Visible = True
        End If

        ' Icon Check 7 - Germany
        If entryname = "Vpn-DE" Then
            Me.lblgermany.ForeColor = System.Drawing.Color.LimeGreen
            Me.IPToolStripMenuItem.Image = My.Resources.Resources.flag_germany
            If Me.IPToolStripMenuItem.Visible = False Then Me.IPToolStripMenuItem.Visible = True
        End If

        ' Icon Check 8 - Sweden
        If entryname = "Vpn-SE" Then
            Me.lblsweden.ForeColor = System.Drawing.Color.LimeGreen
            Me.IPToolStripMenuItem.Image = My.Resources.Resources.flag_sweden
            If Me.IPToolStripMenuItem.Visible = False Then Me.IPToolStripMenuItem.Visible = True
        End If

        ' Icon Check 9 - Netherlands
        If entryname = "Vpn-NL" Then
            Me.lblnetherlands.ForeColor = System.Drawing.Color.LimeGreen
            Me.IPToolStripMenuItem.Image = My.Resources.Resources.flag_netherlands
            If Me.IPToolStripMenuItem.Visible = False Then Me.IPToolStripMenuItem.Visible = True
        End If

        ' Icon Check 10 - Swiss
        If entryname = "Vpn-CH" Then
            Me.lblswiss.ForeColor = System.Drawing.Color.LimeGreen
            Me.IPToolStripMenuItem.Image = My.Resources.Resources.flag_swiss
            If Me.IPToolStripMenuItem.Visible = False Then Me.IPToolStripMenuItem.Visible = True

        End If

        ' Icon Check 11 - Italy
        If entryname = "Vpn-IT" Then
            Me.lblitaly.ForeColor = System.Drawing.Color.LimeGreen
            Me.IPToolStripMenuItem.Image = My.Resources.Resources.flag_italy
            If Me.IPToolStripMenuItem.Visible = False Then Me.IPToolStripMenuItem.Visible = True

        End If

        ' Icon Check 12 - India
        If entryname = "Vpn-IN" Then
            Me.lblindia.ForeColor = System.Drawing.Color.LimeGreen
            Me.IPToolStripMenuItem.Image = My.Resources.Resources.flag_india
            If Me.IPToolStripMenuItem.Visible = False Then Me.IPToolStripMenuItem.Visible = True
        End If

        ' Icon Check 13 - Singapore
        If entryname = "Vpn-SG" Then
            Me.lblsingapore.ForeColor = System.Drawing.Color.LimeGreen
            Me.IPToolStripMenuItem.Image = My.Resources.Resources.flag_singapore
            If Me.IPToolStripMenuItem.Visible = False Then Me.IPToolStripMenuItem.Visible = True
        End If


        ' Icon Check 14 - Russia
        If entryname = "Vpn-RU" Then
            Me.lblrussia.ForeColor = System.Drawing.Color.LimeGreen
            Me.IPToolStripMenuItem.Image = My.Resources.Resources.flag_russia
            If Me.IPToolStripMenuItem.Visible = False Then Me.IPToolStripMenuItem.Visible = True

        End If

        ' Icon Check 15 - Egypt
        If entryname = "Vpn-EG" Then
            Me.lblegypt.ForeColor = System.Drawing.Color.LimeGreen
            Me.IPToolStripMenuItem.Image = My.Resources.Resources.flag_egypt
            If Me.IPToolStripMenuItem.Visible = False Then Me.IPToolStripMenuItem.Visible = True

        End If


        ' Icon Check 16 - Turkey
        If entryname = "Vpn-TK" Then
            Me.lblturkey.ForeColor = System.Drawing.Color.LimeGreen
            Me.IPToolStripMenuItem.Image = My.Resources.Resources.flag_turkey
            If Me.IPToolStripMenuItem.Visible = False Then Me.IPToolStripMenuItem.Visible = True
        End If

        ' Icon Check 17 - Spain

        If entryname = "Vpn-SP" Then
            Me.lblspain.ForeColor = System.Drawing.Color.LimeGreen
            Me.IPToolStripMenuItem.Image = My.Resources.Resources.flag_spain
            If Me.IPToolStripMenuItem.Visible = False Then Me.IPToolStripMenuItem.Visible = True

        End If

        ' Icon Check 18 - Hong Kong

        If entryname = "Vpn-HK" Then
            Me.lblhongkong.ForeColor = System.Drawing.Color.LimeGreen
            Me.IPToolStripMenuItem.Image = My.Resources.Resources.flag_hongkong
            If Me.IPToolStripMenuItem.Visible = False Then Me.IPToolStripMenuItem.Visible = True

        End If


        ' Icon Check 19 - japan

        If entryname = "Vpn-JP" Then
            Me.lbljapan.ForeColor = System.Drawing.Color.LimeGreen
            Me.IPToolStripMenuItem.Image = My.Resources.Resources.flag_japan
            If Me.IPToolStripMenuItem.Visible = False Then Me.IPToolStripMenuItem.Visible = True

        End If


    End Sub

    Private Sub DialVpn(ByVal entryname As String)


        ' The entry name must already exist in the all-users phonebook, because the dial looks it
        ' up there by name.
        Dialer.EntryName = entryname
        Dialer.PhoneBookPath = RasPhoneBook.GetPhoneBookPath(RasPhoneBookType.AllUsers)

        Try
            ' DialAsync returns as soon as the dial starts, so failures found later reach
            ' Dialer_DialCompleted and not this Catch. The handle kept here is what disconnectVpn
            ' and updateStatus_Tick use to find the live connection.
            Dialer.Credentials = New NetworkCredential(userName, passWord)
            connectionHandle = Dialer.DialAsync()


        Catch ex As Exception
            ' Only errors raised while starting the dial land here. The full exception text goes
            ' straight to the status label.
            lstatus.Text = ex.ToString
        End Try
        ' The server is highlighted even when starting the dial threw.
        Call highlight_server(entryname)


        ' The wait cursor stays until DialCompleted, a status change in the tick, or 45 waiting
        ' ticks of the tick's counter resets it.
        Me.Cursor = Cursors.WaitCursor

    End Sub

    ''' <summary>
    ''' Ends the current connection. If a dial is still in progress it cancels it; otherwise it
    ''' hangs up by handle and then runs rasdial with /d against several entry names. Setting
    ''' disconnected first is what keeps updateStatus_Tick from treating the drop as unexpected and
    ''' redialing.
    ''' </summary>
    Public Sub disconnectVpn(ByVal serverDesc As String)

        Dim commandText As String

        disconnected = True
        Me.Cursor = Cursors.WaitCursor

        If (Dialer.IsBusy = True) Then

            ' Cancelling leads Dialer_DialCompleted to receive Cancelled, which resets
            ' flagConnected, the cursor and appwaitCounter.
            Dialer.DialAsyncCancel()

        Else




            ' From here to the end of the method, any runtime error just moves on to the next
            ' statement. So a missing connection or a failed Shell call does not stop the
            ' remaining steps.
            On Error Resume Next

            Dim connection As RasConnection = RasConnection.GetActiveConnectionByHandle(connectionHandle)

            If connection Is Nothing = False Then
                connection.HangUp()
                ' Waits three seconds after the hang-up before the rasdial commands run.
                Threading.Thread.Sleep(3000)
            End If



            ' Double quotes are stripped from the entry name so it stays a single quoted argument
            ' to rasdial.
            commandText = "C:\windows\system32\rasdial.exe " & Chr(34) & Replace(serverDesc, Chr(34), "") & Chr(34) & " /d"

            ' Shell starts rasdial and returns without waiting for it, so all the commands below
            ' are launched one after another and may run at the same time.
            Call Shell(commandText, AppWinStyle.MinimizedNoFocus)

            ' Hangs up the last dialed entry too when it differs from the one passed in. When both
            ' names are equal only one command is sent.
            If lastServerUsed <> serverDesc Then

                commandText = "C:\windows\system32\rasdial.exe " & Chr(34) & Replace(lastServerUsed, Chr(34), "") & Chr(34) & " /d"

                Call Shell(commandText, AppWinStyle.MinimizedNoFocus)

            End If

            ' Every entry name in this fixed list is sent a /d in turn, so whichever of them is
            ' active gets hung up. The names here are spelled differently from the Vpn- names that
            ' DialVpn dials.
            commandText = "C:\windows\system32\rasdial.exe  SybeTor-Random_Servers /d"
            Call Shell(commandText, AppWinStyle.MinimizedNoFocus)


            commandText = "C:\windows\system32\rasdial.exe  SybeTor-Usa_Servers /d"
            Call Shell(commandText, AppWinStyle.MinimizedNoFocus)

            commandText = "C:\windows\system32\rasdial.exe  SybeTor-Canada_Servers /d"
            Call Shell(commandText, AppWinStyle.MinimizedNoFocus)

            commandText = "C:\windows\system32\rasdial.exe  SybeTor-Australia_Servers /d"
            Call Shell(commandText, AppWinStyle.MinimizedNoFocus)

            commandText = "C:\windows\system32\rasdial.exe  SybeTor-UK_Servers /d"
            Call Shell(commandText, AppWinStyle.MinimizedNoFocus)

            commandText = "C:\windows\system32\rasdial.exe  SybeTor-France_Servers /d"
            Call Shell(commandText, AppWinStyle.MinimizedNoFocus)

            commandText = "C:\windows\system32\rasdial.exe  SybeTor-Germany_Servers /d"
            Call Shell(commandText, AppWinStyle.MinimizedNoFocus)


            commandText = "C:\windows\system32\rasdial.exe  SybeTor-Netherlands_Servers /d"
            Call Shell(commandText, AppWinStyle.MinimizedNoFocus)

            commandText = "C:\windows\system32\rasdial.exe  SybeTor-Switzerland_Servers /d"
            Call Shell(commandText, AppWinStyle.MinimizedNoFocus)

            commandText = "C:\windows\system32\rasdial.exe  SybeTor-Italy_Servers /d"
            Call Shell(commandText, AppWinStyle.MinimizedNoFocus)

            commandText = "C:\windows\system32\rasdial.exe  SybeTor-India_Servers /d"
            Call Shell(commandText, AppWinStyle.MinimizedNoFocus)

            commandText = "C:\windows\system32\rasdial.exe  SybeTor-Singapore_Servers /d"
            Call Shell(commandText, AppWinStyle.MinimizedNoFocus)

            commandText = "C:\windows\system32\rasdial.exe  SybeTor-Russia_Servers /d"
            Call Shell(commandText, AppWinStyle.MinimizedNoFocus)

            commandText = "C:\windows\system32\rasdial.exe  SybeTor-Egypt_Servers /d"
            Call Shell(commandText, AppWinStyle.MinimizedNoFocus)


            commandText = "C:\windows\system32\rasdial.exe  SybeTor-Sweden_Servers /d"
            Call Shell(commandText, AppWinStyle.MinimizedNoFocus)

            commandText = "C:\windows\system32\rasdial.exe  SybeTor-Turkey_Servers /d"
            Call Shell(commandText, AppWinStyle.MinimizedNoFocus)

            commandText = "C:\windows\system32\rasdial.exe  SybeTor-Czech_Servers /d"
            Call Shell(commandText, AppWinStyle.MinimizedNoFocus)

            commandText = "C:\windows\system32\rasdial.exe  SybeTor-Chile_Servers /d"
            Call Shell(commandText, AppWinStyle.MinimizedNoFocus)

            commandText = "C:\windows\system32\rasdial.exe  SybeTor-Iceland_Servers /d"
            Call Shell(commandText, AppWinStyle.MinimizedNoFocus)

            commandText = "C:\windows\system32\rasdial.exe  SybeTor-Poland_Servers /d"
            Call Shell(commandText, AppWinStyle.MinimizedNoFocus)

            commandText = "C:\windows\system32\rasdial.exe  SybeTor-Austria_Servers /d"
            Call Shell(commandText, AppWinStyle.MinimizedNoFocus)

            commandText = "C:\windows\system32\rasdial.exe  SybeTor-Hungary_Servers /d"
            Call Shell(commandText, AppWinStyle.MinimizedNoFocus)


            commandText = "C:\windows\system32\rasdial.exe  SybeTor-Panama_Servers /d"
            Call Shell(commandText, AppWinStyle.MinimizedNoFocus)

            commandText = "C:\windows\system32\rasdial.exe  SybeTor-Luxembourg_Servers /d"
            Call Shell(commandText, AppWinStyle.MinimizedNoFocus)

            commandText = "C:\windows\system32\rasdial.exe  SybeTor-Bulgaria_Servers /d"
            Call Shell(commandText, AppWinStyle.MinimizedNoFocus)

            commandText = "C:\windows\system32\rasdial.exe  SybeTor-Spain_Servers /d"
            Call Shell(commandText, AppWinStyle.MinimizedNoFocus)
            commandText = "C:\windows\system32\rasdial.exe  SybeTor-Japan_Servers /d"
            Call Shell(commandText, AppWinStyle.MinimizedNoFocus)
            commandText = "C:\windows\system32\rasdial.exe  SybeTor-Romania_Servers /d"
            Call Shell(commandText, AppWinStyle.MinimizedNoFocus)

        End If
        ' Runs on both branches, so highlights are cleared even when only a pending dial was
        ' cancelled.
        Call clear_server_highlight()
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub Dialer_StateChanged(ByVal sender As Object, ByVal e As StateChangedEventArgs) Handles Dialer.StateChanged


        ' Progress is passed to the form only through messageStatus; the tick copies it into the
        ' label on the UI thread.
        Dim messageType As String = e.State.ToString

        ' Long state names are shown as they are, and shorter ones get the Status prefix and a
        ' trailing ellipsis. For example, Connected has 9 characters, so it becomes the Status
        ' resource followed by "Connected...".
        If messageType.Length > 12 Then

            messageStatus = messageType

        Else

            messageStatus = My.Resources.Resources.Status & e.State.ToString & "..."

        End If


    End Sub

    ''' <summary>
    ''' Turns the final dial outcome into messageStatus and flagConnected. Checks run in the order
    ''' cancelled, timed out, error, connected, and only the first true case applies.
    ''' </summary>
    Private Sub Dialer_DialCompleted(ByVal sender As Object, ByVal e As DialCompletedEventArgs) Handles Dialer.DialCompleted

        If e.Cancelled Then

            flagConnected = False

            messageStatus = My.Resources.Resources.Cancelled
            ' The second assignment replaces the first, so after a cancel the status reads as
            ' disconnected. The tick matches exactly that string.
            messageStatus = My.Resources.Resources.StatusDisconnected
            Me.Cursor = Cursors.Default
            appwaitCounter = 0

        ElseIf e.TimedOut Then

            messageStatus = My.Resources.Resources.ConnectionTimeOut
            flagConnected = False

        ElseIf e.Error IsNot Nothing Then

            messageStatus = e.Error.ToString
            flagConnected = False

        ElseIf e.Connected Then

            messageStatus = My.Resources.Resources.StatusConnected
            Me.Cursor = Cursors.Default
            ' Connecting turns the status timer on, so later drops and IP refreshes are picked up
            ' by updateStatus_Tick.
            updateStatus.Enabled = True
            flagConnected = True
        End If

        ' Any outcome that is not a connection leaves flagConnected False, including one where no
        ' branch above matched.
        If e.Connected = False Then flagConnected = False

    End Sub

    ''' <summary>
    ''' Asks the shell to open the URL with its default handler, using the desktop window as the
    ''' owner.
    ''' </summary>
    Private Sub openUrl(ByVal URL As String)

        Dim RetVal As IntPtr
        Dim handle As IntPtr = GetDesktopWindow()

        ' The return value is not checked.
        RetVal = ShellExecute(handle, "Open", URL, "", "", SW_SHOWNORMAL)

    End Sub

    ''' <summary>
    ''' Runs the periodic status loop. When messageStatus differs from the label, the tick only
    ''' applies the change: colors, IP refresh, and a redial if the drop was unexpected. When
    ''' nothing changed, it polls the connection and counts down cursor and IP-retry waits.
    ''' </summary>
    Private Sub updateStatus_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles updateStatus.Tick

        Try

            ' All status work runs only when connectionMode is 0. The subscription label below is
            ' updated either way.
            If connectionMode = 0 Then

                If Dialer.IsBusy = True Then Me.Cursor = Cursors.WaitCursor

                ' A change in messageStatus is acted on once, because the label is set to it right
                ' away and later ticks then see them equal.
                If lstatus.Text <> messageStatus Then

                    lstatus.Text = messageStatus

                    If messageStatus = My.Resources.Resources.StatusConnected Then

                        lstatus.BackColor = Color.Green
                        lipaddress.BackColor = Color.Green

                        Me.Cursor = Cursors.WaitCursor
                        updateIpaddress()


                        ' The connection object is taken by the stored handle here, so that
                        ' checkConnectionStatus can poll it on later ticks.
                        connectionVar = RasConnection.GetActiveConnectionByHandle(connectionHandle)

                        Me.Cursor = Cursors.Default
                        ' Clearing the flag re-arms automatic redial for the next unexpected drop.
                        disconnected = False

                    ElseIf messageStatus = My.Resources.Resources.StatusDisconnected Then

                        lstatus.BackColor = Color.Red
                        lipaddress.BackColor = Color.Red

                        Me.Cursor = Cursors.WaitCursor
                        updateIpaddress()
                        Me.Cursor = Cursors.Default


                        lstatus.BackColor = Color.Red
                        lipaddress.BackColor = Color.Red

                        ' disconnected is still False only when the drop was not requested through
                        ' disconnectVpn. Setting it True before redialing keeps a second
                        ' disconnected status from starting another dial.
                        If disconnected = False Then

                            disconnected = True

                            DialVpn(lastServerUsed)

                        End If

                    End If

                    ' Returns from the whole handler, so the subscription label code at the end is
                    ' not reached on a tick that applied a status change.
                    Exit Sub

                Else

                    ' Polling here may change messageStatus; the change is applied on the next
                    ' tick, through the branch above.
                    checkConnectionStatus()

                    If Me.Cursor = Cursors.WaitCursor Then

                        ' The counter only goes up on ticks that find the wait cursor. It is reset
                        ' at 45 or by a cancelled dial, so a wait cursor that was left on is
                        ' cleared after 45 such ticks.
                        appwaitCounter += 1

                        If appwaitCounter >= 45 Then

                            Me.Cursor = Cursors.Default

                            appwaitCounter = 0

                        End If

                    End If

                    ' The RoutingInProgress text is set by updateIpaddress when no usable address
                    ' came back. Every fifth tick showing it tries the lookup again.
                    If lipaddress.Text = My.Resources.Resources.RoutingInProgress Then

                        ipaddressCounter += 1

                        If ipaddressCounter >= 5 Then
                            Me.Cursor = Cursors.AppStarting

                            updateIpaddress()
                            Me.Cursor = Cursors.Default
                            ipaddressCounter = 0
                        End If

                    End If


                End If

            End If

            ' The random-server label shows the Random resource only for the ELIT subscription
            ' type and "Free" for any other value.
            If subscriptiontype = "ELIT" Then

                lblrandom.Text = My.Resources.Resources.Random
            Else
                lblrandom.Text = "Free"

            End If


        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Brings messageStatus in line with the real RAS state, but only switches between the
    ''' connected and disconnected strings. Other states leave it alone.
    ''' </summary>
    Public Sub checkConnectionStatus()

        ' With no connection object, a status of connected cannot be confirmed, so it is turned
        ' into disconnected.
        If IsNothing(connectionVar) Then

            If messageStatus = My.Resources.Resources.StatusConnected Then

                messageStatus = My.Resources.Resources.StatusDisconnected

            End If


        Else

            Try

                connectionstatus = connectionVar.GetConnectionStatus

                If (connectionstatus.ConnectionState = RasConnectionState.Connected And (messageStatus <> My.Resources.Resources.StatusConnected)) Then

                    messageStatus = My.Resources.Resources.StatusConnected

                End If

                If (connectionstatus.ConnectionState = RasConnectionState.Disconnected And (messageStatus <> My.Resources.Resources.StatusDisconnected)) Then

                    messageStatus = My.Resources.Resources.StatusDisconnected

                End If

            Catch ex As Exception

                If messageStatus = My.Resources.Resources.StatusConnected Then

                    messageStatus = My.Resources.Resources.StatusDisconnected
                End If
            End Try
        End If

    End Sub

    ''' <summary>
    ''' Fetches the public IP as plain text from up to three endpoints in turn and shows it. The
    ''' same WebClient and header are reused for each try.
    ''' </summary>
    Private Sub updateIpaddress()

        Dim cWeb As New WebClient

        Dim strContents As String

        Dim url As String

        strContents = ""

        url = garrofenurl & "/sybetor_myipaddress.php"

        cWeb.Headers.Add("user-agent", "Mozilla/4.0 (compatible; MSIE 6.0; Windows NT 5.2; .NET CLR 1.0.3705;)")

        Try


            Dim oStream As Stream = cWeb.OpenRead(url)

            Dim oStreamReader As New StreamReader(oStream)

            strContents = oStreamReader.ReadToEnd()

            oStream.Close()
            oStreamReader.Close()


        Catch ex As Exception

            ' A failed request leaves an empty string, so the length checks below treat it as no
            ' answer.
            strContents = ""

        End Try

        If strContents.Length < 7 Then

            url = garrofenurlbackup & "/sybetor_myipaddress.php"

            Try

                Dim oStream As Stream = cWeb.OpenRead(url)

                Dim oStreamReader As New StreamReader(oStream)

                strContents = oStreamReader.ReadToEnd()

                oStream.Close()
                oStreamReader.Close()


            Catch ex As Exception

                strContents = ""

            End Try

        End If

        ' The last endpoint is tried only when the result is empty. A short but non-empty reply
        ' from the backup skips it and ends up as RoutingInProgress.
        If strContents = "" Then

            url = "http://203.0.113.10/sybetor_myipaddress.php"

            Try

                Dim oStream As Stream = cWeb.OpenRead(url)

                Dim oStreamReader As New StreamReader(oStream)

                strContents = oStreamReader.ReadToEnd()

                oStream.Close()
                oStreamReader.Close()


            Catch ex As Exception

                strContents = ""

            End Try

        End If

        If strContents.Length >= 7 Then

            lipaddress.Text = My.Resources.Resources.YourIpAddress & strContents


        Else

            ' This text is what updateStatus_Tick watches to retry the lookup every fifth tick.
            lipaddress.Text = My.Resources.Resources.RoutingInProgress


        End If

        ' Stored and shown on the menu item whatever came back, including an empty or short reply.
        publicIpAddress = strContents
        IPToolStripMenuItem.Text = "IP: " & strContents


    End Sub

    Private Sub lstatus_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstatus.Click
        checkConnectionStatus()

        MsgBox(messageStatus)

    End Sub

    Private Sub lipaddress_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lipaddress.Click

        Me.Cursor = Cursors.WaitCursor

        If connectionMode = 0 Then updateIpaddress()

        Me.Cursor = Cursors.Default

    End Sub

    ''' <summary>
    ''' Resolves a server name to an address through web lookups. The name itself is the failure
    ''' marker: each failed try sets the result back to name, and each later fallback runs only
    ''' while the result still equals name.
    ''' </summary>
    Public Function getipaddressbyname(ByVal name As String) As String

        Dim cWeb As New WebClient

        Dim strContents As String

        Dim url As String


        strContents = ""

        url = garrofenurl & "/sybetor_getipaddress.php?name=" & name
        cWeb.Headers.Add("user-agent", "Mozilla/4.0 (compatible; MSIE 6.0; Windows NT 5.2; .NET CLR 1.0.3705;)")

        Try


            Dim oStream As Stream = cWeb.OpenRead(url)

            Dim oStreamReader As New StreamReader(oStream)

            strContents = oStreamReader.ReadToEnd()

            oStream.Close()
            oStreamReader.Close()


        Catch ex As Exception

            ' Putting name back here is what triggers the next fallback.
            strContents = name

        End Try

        ' A server that answers with an empty body gives a result that differs from name, so no
        ' fallback runs and the empty string is returned.
        If strContents = name Then

            ' The second service gets only the part before the first dot. For example,
            ' "us1.example.net" gives pos 4 and firstLabel "us1". When the name has no dot (pos 0)
            ' or starts with one (pos 1), the whole name is sent.
            Dim pos As Integer = InStr(name, ".")

            Dim firstLabel As String

            If pos > 1 Then

                firstLabel = Mid(name, 1, pos - 1)

            Else

                firstLabel = name

            End If

            url = "http://dns.vpnresolver.example/getip.php?name=" & firstLabel
            cWeb.Headers.Add("user-agent", "Mozilla/4.0 (compatible; MSIE 6.0; Windows NT 5.2; .NET CLR 1.0.3705;)")

            Try

                Dim oStream As Stream = cWeb.OpenRead(url)

                Dim oStreamReader As New StreamReader(oStream)

                strContents = oStreamReader.ReadToEnd()

                oStream.Close()
                oStreamReader.Close()


            Catch ex As Exception

                strContents = name

                ' This message and the one on the last fallback can both appear during a single
                ' call when every lookup fails.
                MsgBox("Impossible to join the Domain Name Translation service, please check your internet connection")

            End Try

        End If

        If strContents = name Then

            url = garrofenurlbackup & "/sybetor_getipaddress.php?name=" & name

            Try


                Dim oStream As Stream = cWeb.OpenRead(url)

                Dim oStreamReader As New StreamReader(oStream)

                strContents = oStreamReader.ReadToEnd()

                oStream.Close()
                oStreamReader.Close()


            Catch ex As Exception

                strContents = name

            End Try

        End If

        If strContents = name Then

            url = "http://203.0.113.10/sybetor_getipaddress.php?name=" & name

            Try


                Dim oStream As Stream = cWeb.OpenRead(url)

                Dim oStreamReader As New StreamReader(oStream)

                strContents = oStreamReader.ReadToEnd()

                oStream.Close()
                oStreamReader.Close()


            Catch ex As Exception

                strContents = name

                MsgBox("Impossible to join the Domain Name Translation service, please check your internet connection")

            End Try

        End If


        ' Returns the resolved text. When every try failed, the unchanged input name comes back,
        ' so callers can compare the result with what they passed.
        Return strContents

    End Function

    ''' <summary>
    ''' Resolves "test." plus the domain and returns False only when the first address found equals
    ''' the expected literal. Any other address, and any lookup failure, returns True.
    ''' </summary>
    Public Function checkdnspoisoning(ByVal domain As String) As Boolean

        Dim hostEntry As System.Net.IPHostEntry

        Dim addressesList As System.Net.IPAddress()

        Dim oneAddress As String

        Dim name As String = "test." & domain

        ' While this is on, a failed lookup, a null entry or an empty address list just skips the
        ' statement. oneAddress is then left as "", which gives True below.
        On Error Resume Next
        hostEntry = GetHostEntry(name)

        addressesList = hostEntry.AddressList

        oneAddress = ""

        oneAddress = addressesList(0).ToString

        ' Error handling is switched back to normal before the comparison, so any later error is
        ' raised to the caller.
        On Error GoTo 0

        If oneAddress.Equals("203.0.113.24") Then

            Return False
        Else


            Return True

        End If

    End Function

    Public Function generate_macaddress() As String
        ' Builds "AUTOGEN-" followed by 20 characters picked at random from this array.
        Dim strChars() As Char = "ABCDEFGHIJKLMNOPQRSTUVZXW0123456789ABCDFE".ToCharArray
        Dim strpassword As String = "AUTOGEN-"
        ' A new Random is made on each call and is seeded from the system clock.
        Dim ri As New Random
        Dim il As Integer
        For il = 1 To 20
            ' Next(0, 33) returns indices 0 to 32, so only the first 33 characters of the array
            ' can ever be picked.
            strpassword &= strChars(ri.Next(0, 33))
        Next
        Return strpassword

    End Function

End Class
End Namespace
