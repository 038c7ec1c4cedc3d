' Partial Form1 members for two jobs: stopping file-sharing clients, and routing a browser through
' the proxy. TorrentCheck_Tick records each client's executable path in the shared path array and
' then kills the client, so OpenTorrent can restart it later. ProxyConnection restarts one browser
' with proxy settings and sets the Chrome or Firefox flag. ProxyCheck_Tick reads those flags,
' together with live process counts, to colour the status labels. Stop_Button_Click undoes the
' proxy setup: closebrowser kills the flagged browser and resetFirefox turns the proxy type off.
' Button1 toggles connectionMode between proxy mode (1) and VPN mode (0).
Imports System
Imports DotRas
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports Microsoft.Win32
Imports System.IO
Namespace SybeTor
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' On every tick, path slot 0, 1 or 2 receives the executable of the matching process name, in
    ''' the order queried here. Slots are never cleared, so a path stays available after its process
    ''' is gone.
    ''' </summary>
    Private Sub TorrentCheck_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TorrentCheck.Tick
        Dim findBittorrent As Process() = Process.GetProcessesByName("BitTorrent")
        Dim findEmule As Process() = Process.GetProcessesByName("emule")
        Dim findUtorrent As Process() = Process.GetProcessesByName("utorrent")

        Dim sizeBittorrent As Integer = findBittorrent.Length
        Dim sizeEmule As Integer = findEmule.Length
        Dim sizeUtorrent As Integer = findUtorrent.Length


        Dim torrentProcess As Process
        Dim eMuleProcess As Process
        Dim utorrentProcess As Process

        ' With several instances of one name, each pass overwrites the same slot, so the last
        ' instance enumerated wins. If MainModule can't be read, the slot keeps its old value and
        ' a message box appears on that tick.
        If (sizeBittorrent > 0) Then
            For Each torrentProcess In findBittorrent
                Try
                    path(0) = torrentProcess.MainModule.FileName()
                Catch ex As Exception
                    MsgBox(ex.Message)
                End Try
            Next

        End If

        If (sizeEmule > 0) Then
            For Each eMuleProcess In findEmule
                Try
                    path(1) = eMuleProcess.MainModule.FileName()
                Catch ex As Exception
                    MsgBox(ex.Message)
                End Try
            Next

        End If

        If (sizeUtorrent > 0) Then
            For Each utorrentProcess In findUtorrent


                Try
                    path(2) = utorrentProcess.MainModule.FileName()
                Catch ex As Exception
                    MsgBox(ex.Message)
                End Try
            Next


        End If


        Dim bittorrent As Process
        Dim emule As Process
        Dim utorrent As Process


        ' The process list is queried again instead of reusing the arrays above, so an instance
        ' started between the two queries is still killed. WaitForExit holds this handler until
        ' each process has ended.
        For Each bittorrent In Diagnostics.Process.GetProcessesByName("BitTorrent")
            Try
                bittorrent.Kill()
                bittorrent.WaitForExit()

            Catch ex As Exception
                MsgBox(ex.Message)
            End Try

        Next

        For Each emule In Diagnostics.Process.GetProcessesByName("emule")
            Try
                emule.Kill()
                emule.WaitForExit()

            Catch ex As Exception
                MsgBox(ex.Message)
            End Try

        Next

        For Each utorrent In Diagnostics.Process.GetProcessesByName("utorrent")
            Try
                utorrent.Kill()
                utorrent.WaitForExit()

            Catch ex As Exception

                MsgBox(ex.Message)

            End Try

        Next


    End Sub

    ''' <summary>
    ''' Relaunches each client whose slot TorrentCheck_Tick filled. In VB a Nothing string compares
    ''' equal to "", so unset slots are skipped too. A single Try covers all three launches, so a
    ''' failure on slot 0 also skips slots 1 and 2.
    ''' </summary>
    Public Sub OpenTorrent()
        Try
            Dim torrent As Process
            Dim emule As Process
            Dim utorrent As Process
            If path(0) = "" Then
            Else
                torrent = Process.Start(path(0))
            End If

            If path(1) = "" Then
            Else
                emule = Process.Start(path(1))
            End If

            If path(2) = "" Then
            Else
                utorrent = Process.Start(path(2))
            End If


        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try

    End Sub

    Public Function AuthenticateProxy(ByVal server_name As String) As String
        Dim request As System.Net.WebRequest
        Dim login_url As String = "https://" + server_name + ":3143/cgi-bin/proxyauth?login=" + userName + "&pwd=" + passWord
        request = System.Net.WebRequest.Create(login_url)
        Try
            Using response As System.Net.WebResponse = request.GetResponse()
                Using data As IO.Stream = response.GetResponseStream()
                    Using reader As New IO.StreamReader(data)
                        Dim responseFromServer As String = reader.ReadToEnd()
                        Return responseFromServer
                    End Using
                End Using
            End Using
        Catch webex As System.Net.WebException
            ' Only WebException is caught here. The cursor is put back to default before the
            ' message, and control then falls through to the "KO" result.
            Cursor = Cursors.Default
            MessageBox.Show(webex.Message & ": " & server_name)
        End Try
        Return "KO"
    End Function

    Delegate Sub SetTextCallback(ByVal [text] As String)

    ''' <summary>
    ''' Asks the script under garrofenurl for the server named name, with a fixed user-agent header.
    ''' Returns the response body unparsed. On any failure it shows the error and returns "".
    ''' </summary>
    Public Function getServerAddressByName(ByVal name As String) As String
        Dim LoadWebSiteIPAddress As New Net.WebClient
        Dim responseFromServer As String = ""
        Dim remoteUri As String = garrofenurl + "/sybetor_getipaddressname2.php?name=" + name
        LoadWebSiteIPAddress.Headers.Add("user-agent", "Mozilla/4.0 (compatible; MSIE 6.0; Windows NT 5.2; .NET CLR 1.0.3705;)")
        Try
            Using stream As IO.Stream = LoadWebSiteIPAddress.OpenRead(remoteUri)
                Dim reader As New IO.StreamReader(stream)
                responseFromServer = reader.ReadToEnd()
                stream.Close()
                reader.Close()
            End Using
        Catch ex As System.Exception
            MessageBox.Show(ex.Message)

        End Try

        Return responseFromServer


    End Function

    ''' <summary>
    ''' Chooses exactly one browser, by priority: Chrome first, then Firefox, otherwise the download
    ''' prompt. Registry.GetValue returns Nothing for a missing key and "" for a key with no default
    ''' value. Because VB compares a Nothing string as equal to "", both cases count as "not
    ''' installed" in the tests below.
    ''' </summary>
    Public Sub ProxyConnection(ByVal ServerProxyName As String, ByVal ServerProxyIP As String)

        Dim hive As String = "HKEY_LOCAL_MACHINE"
        Dim browser_keys() As String = {"SOFTWARE\Clients\StartMenuInternet\Google Chrome\shell\open\command", "SOFTWARE\Clients\StartMenuInternet\FIREFOX.EXE\shell\open\command", "SOFTWARE\Clients\StartMenuInternet\IEXPLORE.EXE\shell\open\command"}
        Dim browser_key_paths() As String = {hive + "\" + browser_keys(0), hive + "\" + browser_keys(1), hive + "\" + browser_keys(2)}
        Dim browsers() As String = {CStr(Registry.GetValue(browser_key_paths(0), "", "")), CStr(Registry.GetValue(browser_key_paths(1), "", "")), CStr(Registry.GetValue(browser_key_paths(2), "", ""))}


        ' Every running Chrome instance is killed, with errors ignored, so the relaunch starts
        ' with the flag. Chrome goes to ServerProxyName over HTTPS on port 3043. It is started by
        ' name, not by the registry command read above. Chrome = 1 tells ProxyCheck_Tick and
        ' closebrowser which browser to watch.
        If browsers(0) <> Nothing Then
            For Each proc As Process In Process.GetProcessesByName("chrome")
                Try
                    Cursor = Cursors.WaitCursor
                    proc.Kill()
                Catch ex As Exception

                End Try
                Cursor = Cursors.Default
            Next
            Process.Start("chrome", " --proxy-server=https://" + ServerProxyName + ":3043")
            Chrome = 1
        ElseIf browsers(1) <> Nothing Then
            ' Unlike the Chrome branch, kill failures here are reported. The kills are not awaited
            ' before prefs.js is edited.
            For Each proc As Process In Process.GetProcessesByName("firefox")

                Try
                    Cursor = Cursors.WaitCursor
                    proc.Kill()
                Catch ex As Exception
                    MsgBox(ex.Message)
                End Try
                Cursor = Cursors.Default
            Next


            Try
                ' Only the first profile folder matching *.default is used. If there is none,
                ' indexing it throws; the error is shown and Firefox is still launched below.
                Dim appDataFolder As New DirectoryInfo(System.Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) + "\Mozilla\Firefox\Profiles\")
                Dim defaultProfiles As DirectoryInfo() = appDataFolder.GetDirectories("*.default")
                Dim prefJsFile As String = defaultProfiles(0).FullName & "\prefs.js"

                If File.Exists(prefJsFile) Then
                    Dim sr As New StreamReader(prefJsFile)
                    Dim fileContents As String = sr.ReadToEnd()
                    sr.Close()

                    ' Firefox uses ServerProxyIP with plain HTTP on port 3080, unlike Chrome's
                    ' host name on 3043. When the manual proxy-type line is missing, the type,
                    ' host and port lines are appended. Otherwise only the host and port are
                    ' appended. Each call adds another host/port pair rather than replacing the
                    ' earlier one.
                    If Not fileContents.Contains("user_pref(""network.proxy.type"", 1);") Then
                        fileContents += (ControlChars.CrLf + "user_pref(""network.proxy.type"", 1);" + ControlChars.CrLf + "user_pref(""network.proxy.http"", """ + ServerProxyIP + """);" + ControlChars.CrLf + "user_pref(""network.proxy.http_port"", 3080);")
                        File.Delete(prefJsFile)
                        File.WriteAllText(prefJsFile, fileContents)
                    ElseIf fileContents.Contains("user_pref(""network.proxy.type"", 1);") Then
                        fileContents += (ControlChars.CrLf + "user_pref(""network.proxy.http"", """ + ServerProxyIP + """);" + ControlChars.CrLf + "user_pref(""network.proxy.http_port"", 3080);")
                        File.Delete(prefJsFile)
                        File.WriteAllText(prefJsFile, fileContents)
                    End If
                End If
            Catch ex As Exception
                MessageBox.Show(ex.Message)
            End Try

            ' Launches the registry's default command string for Firefox. This call is outside the
            ' Try, so a launch failure propagates to the caller.
            Process.Start(browsers(1))
            Firefox = 1

        ElseIf browsers(0) = Nothing And browsers(1) = Nothing Then
            Chrome_Firefox.Show()

        End If

    End Sub


    Private Sub ProxyCheck_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ProxyCheck.Tick
        ' connectionMode is 1 in proxy mode and 0 in VPN mode. Random_Button is disabled only while
        ' in proxy mode.
        If connectionMode = 1 Then

            Random_Button.Enabled = False


            ' The Chrome block runs first and the Firefox block second, so when both set the
            ' label, Firefox's result is the one shown. Example: Chrome = 0 with Firefox = 1 and
            ' running turns red in the first block, then green in the second. With Chrome = 1 and
            ' running and Firefox = 0, no Firefox branch matches, so it stays green.
            Dim findChrome As Process() = Process.GetProcessesByName("chrome")
            Dim findFirefox As Process() = Process.GetProcessesByName("firefox")

            Dim sizechrome As Integer = findChrome.Length
            Dim sizefirefox As Integer = findFirefox.Length


            'Chrome
            If Chrome = 1 And sizechrome = 0 Then
                lstatus.BackColor = Color.Red
                lstatus.Text = My.Resources.proxyDisconnected
                lipaddress.BackColor = Color.Red
                Chrome = 0

            ElseIf Chrome = 1 And sizechrome > 0 Then
                lstatus.BackColor = Color.Green
                lstatus.Text = My.Resources.ProxyConnected

            ElseIf Chrome = 0 Then
                lstatus.BackColor = Color.Red
                lstatus.Text = My.Resources.proxyDisconnected
                lipaddress.BackColor = Color.Red
                Chrome = 0
            ElseIf sizechrome = 0 Then
                lstatus.BackColor = Color.Red
                lstatus.Text = My.Resources.proxyDisconnected
                lipaddress.BackColor = Color.Red
                Chrome = 0

            End If

            'Firefox
            If Firefox = 1 And sizefirefox = 0 Then
                lstatus.BackColor = Color.Red
                lstatus.Text = My.Resources.proxyDisconnected
                lipaddress.BackColor = Color.Red
                Firefox = 0

            ElseIf Firefox = 1 And sizefirefox > 0 Then
                lstatus.BackColor = Color.Green
                lstatus.Text = My.Resources.ProxyConnected

            ElseIf Firefox = 0 And Chrome = 0 Then
                lstatus.BackColor = Color.Red
                lstatus.Text = My.Resources.proxyDisconnected
                lipaddress.BackColor = Color.Red
                Firefox = 0

            ElseIf sizechrome = 0 And sizefirefox = 0 Then
                lstatus.BackColor = Color.Red
                lstatus.Text = My.Resources.proxyDisconnected
                lipaddress.BackColor = Color.Red
                Chrome = 0
                Firefox = 0
            End If
            ' This is disabled on every proxy-mode tick, and the VPN branch below does not
            ' re-enable it.
            ConnectLastServerToolStripMenuItem.Enabled = False

        ElseIf connectionMode = 0 Then
            Random_Button.Enabled = True


        End If


    End Sub

    ''' <summary>
    ''' Turns manual proxy type 1 into 0 in the first *.default profile. The appended host and port
    ''' lines are left in place. Any error, including a missing profile folder, is swallowed
    ''' silently.
    ''' </summary>
    Public Sub resetFirefox()
        'Remove proxy information from pref.js

        Try
            Dim appDataFolder As New DirectoryInfo(System.Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) + "\Mozilla\Firefox\Profiles\")
            Dim defaultProfiles As DirectoryInfo() = appDataFolder.GetDirectories("*.default")

            Dim prefJsFile As String = defaultProfiles(0).FullName & "\prefs.js"

            If File.Exists(prefJsFile) Then
                Dim sr As New StreamReader(prefJsFile)
                Dim fileContents As String = sr.ReadToEnd()
                sr.Close()

                fileContents = fileContents.Replace("user_pref(""network.proxy.type"", 1);", "user_pref(""network.proxy.type"", 0);")

                File.Delete(prefJsFile)
                File.WriteAllText(prefJsFile, fileContents)

            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Kills only the browser flagged by ProxyConnection. Because of the ElseIf, when both flags
    ''' are 1, only Chrome is killed. The flags are not cleared here; ProxyCheck_Tick resets them
    ''' once it sees no process.
    ''' </summary>
    Public Sub closebrowser()

        Dim findChrome As Process() = Process.GetProcessesByName("chrome")
        Dim findFirefox As Process() = Process.GetProcessesByName("firefox")

        Dim sizeChrome As Integer = findChrome.Length
        Dim sizeFirefox As Integer = findFirefox.Length

        Dim cProcess As Process
        Dim fProcess As Process

        If Chrome = 1 Then
            For Each cProcess In findChrome
                Try
                    cProcess.Kill()
                Catch ex As Exception
                    MsgBox(ex.Message)
                End Try
            Next
        ElseIf Firefox = 1 Then
            For Each fProcess In findFirefox
                Try
                    fProcess.Kill()
                Catch ex As Exception
                    MsgBox(ex.Message)
                End Try

            Next
        End If

    End Sub

    ''' <summary>
    ''' The image shows the mode the button would switch to: proxy mode shows the VPN image, and VPN
    ''' mode shows the Proxy image. Button1_MouseHover sets the tooltip with the same mapping.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        If connectionMode = 0 Then
            connectionMode = 1
            Button1.BackgroundImage = My.Resources.VPN
            ClickOnFlag.Text = My.Resources.ClickOnFlagProxy
        ElseIf connectionMode = 1 Then
            connectionMode = 0
            Button1.BackgroundImage = My.Resources.Proxy
            ClickOnFlag.Text = My.Resources.ClickOnFlag
        End If
    End Sub


    Private Sub Button1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Button1.MouseDown
        ' The connection counts as active while Dialer is busy or the status text equals
        ' StatusConnected. This handler only shows messages; it sets nothing that Button1_Click
        ' checks, so the toggle is not blocked.
        If Dialer.IsBusy = True Or lstatus.Text = My.Resources.StatusConnected Then

            MsgBox(My.Resources.StillConnectedStop)

        Else
            If connectionMode = 1 And lstatus.BackColor = Color.Green Then
                MsgBox(My.Resources.ToUseTheVpn)

            End If

        End If

    End Sub

    Private Sub Button1_MouseHover(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.MouseHover

        If connectionMode = 0 Then
            ToolTip.SetToolTip(Button1, "Change to Proxy")
        ElseIf connectionMode = 1 Then
            ToolTip.SetToolTip(Button1, "Change to VPN")
        End If
    End Sub

    ''' <summary>
    ''' This is refused while Dialer is busy. The teardown order matters: closebrowser runs before
    ''' resetFirefox, so a flagged Firefox is killed before its prefs.js is rewritten.
    ''' </summary>
    Private Sub Stop_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Stop_Button.Click
        If Dialer.IsBusy Then
            MsgBox(My.Resources.AlreadyConnection)
            Return

        End If
        Cursor = Cursors.WaitCursor
        disconnectVpn(lastServerUsed)
        checkConnectionStatus()
        Cursor = Cursors.Default
        appwaitCounter = 0
        updateIpaddress()
        closebrowser()
        resetFirefox()

    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Dim webaddress As String = ""

        ' checkdnspoisoning runs twice. If the first call returns True, a fixed address-based URL
        ' is used instead of the host name. If the two calls disagree, webaddress stays "" when it
        ' is passed to Process.Start.
        If checkdnspoisoning("sybetor.example") = True Then
            webaddress = "https://203.0.113.35/sybetor/proxy"
        ElseIf checkdnspoisoning("sybetor.example") = False Then
            webaddress = "https://www.sybetor.example/howitworks/proxy/"
        End If
        Process.Start(webaddress)

    End Sub

    Private Sub Button2_MouseHover(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button2.MouseHover
        ToolTip.SetToolTip(Button2, "Proxy Info")
    End Sub

    Private Sub Mail1Click_Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Mail1Click_Button1.Click
        Process.Start("https://www.mailservice.example/")

    End Sub

    Private Sub Panel1_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles Panel1.MouseEnter
        ' Selecting the panel gives it focus. Windows Forms sends wheel events to the focused
        ' control, so this lets Panel1_MouseWheel fire.
        Panel1.Select()

    End Sub

    Private Sub Panel1_MouseWheel(ByVal sender As Object, ByVal e As MouseEventArgs) Handles Panel1.MouseWheel

        If Panel1.ClientRectangle.Contains(e.Location) Then
            Dim x As Integer = Panel1.VerticalScroll.Value


            ' Each wheel event moves the view by Sensitivity, whatever the size of Delta; only its
            ' sign counts. A positive (upward) Delta lowers the offset. Example: Value 100,
            ' Sensitivity 40 and Delta 120 give 60, while Delta -120 gives 140.
            x -= Math.Sign(e.Delta) * Sensitivity

            ' The value is clamped between 0 and the panel's VerticalScroll.Maximum.
            x = Math.Max(0, x)
            x = Math.Min(x, Panel1.VerticalScroll.Maximum)
            ' The AutoScrollPosition setter takes a positive offset, so x is passed directly. The
            ' horizontal position is kept. Invalidate repaints the panel at the new position.
            Panel1.AutoScrollPosition = New Point(Panel1.AutoScrollPosition.X, x)
            Panel1.Invalidate()

        End If


    End Sub

    Private Sub MainScreenTitle_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MainScreenTitle.Click

    End Sub


End Class
End Namespace
