Namespace SybeTor
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    Private Sub Form1_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' A dial still in progress is checked first. While it runs the status label may not yet
        ' read connected, so the label test alone would let the window close mid-dial.
        If (Dialer.IsBusy) Then
            MsgBox(My.Resources.StillConnectedWait)
            e.Cancel = True
        ElseIf (lstatus.Text = My.Resources.StatusConnected) Then
            MsgBox(My.Resources.StillConnectedStop)
            e.Cancel = True
        Else
            ' Cleanup runs only when no connection is active or pending. Any refused close skips
            ' it and leaves this state untouched.
            OpenTorrent()
            closebrowser()
            resetFirefox()
        End If
    End Sub

    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        initial_loading.Show()
        Me.Cursor = Cursors.WaitCursor

        ' This runs before any My.Resources lookup, so every label text below is read after it.
        check_currentculture()

        MainScreenTitle.Text = My.Resources.MainScreenTitle
        ClickOnFlag.Text = My.Resources.ClickOnFlag
        WorldRandom.Text = My.Resources.WorldRandom
        UnlimitedData.Text = My.Resources.UnlimitedData
        Buy1month.Text = My.Resources.buy1month
        Buy6months.Text = My.Resources.buy6months
        Buy1year.Text = My.Resources.buy1year

        lblusa.Text = My.Resources.USA
        lblcanada.Text = My.Resources.Canada
        lblaustralia.Text = My.Resources.Australia
        lbluk.Text = My.Resources.UK
        lblfrance.Text = My.Resources.France
        lblgermany.Text = My.Resources.Germany
        lblsweden.Text = My.Resources.Sweden
        lblnetherlands.Text = My.Resources.Netherlands
        lblswiss.Text = My.Resources.Swiss
        lblitaly.Text = My.Resources.Italy
        lblspain.Text = My.Resources.Spain
        lblrussia.Text = My.Resources.Russia
        lblturkey.Text = My.Resources.Turkey
        lblegypt.Text = My.Resources.Egypt
        lblindia.Text = My.Resources.India
        lblsingapore.Text = My.Resources.Singapore
        lblhongkong.Text = My.Resources.HongKong
        lbljapan.Text = My.Resources.Japan
        lblromanian.Text = My.Resources.Romania
        lbl_bulgaria.Text = My.Resources.Bulgaria
        lbl_luxemburg.Text = My.Resources.Luxembourg
        lblcz.Text = My.Resources.Czech
        lblchile.Text = My.Resources.Chile
        lbliceland.Text = My.Resources.Iceland
        lblpoland.Text = My.Resources.Poland
        lblaustria.Text = My.Resources.Austria
        lblhungary.Text = My.Resources.Hungary
        lblpanama.Text = My.Resources.Panama

        Change_to.Text = My.Resources.ChangeTo

        ' Only the exact value "ELIT" counts as elite. Any other value, including Nothing, shows
        ' "Free".
        If (subscriptiontype = "ELIT") Then
            lblrandom.Text = My.Resources.Random
        Else
            lblrandom.Text = "Free"
        End If


        ' Stays disabled at start until code elsewhere enables it.
        ConnectLastServerToolStripMenuItem.Enabled = False

        'CHECK DNS POISONING
        TorrentCheck.Enabled = True


        ' When the name check reports a redirect, the service addresses are pinned to fixed IPs.
        ' Otherwise these fields keep whatever value they already held.
        If (checkdnspoisoning("garrofen.example")) Then
            garrofenurlbackup = "http://203.0.113.10"
            garrofenurl = "http://203.0.113.11"
        End If
        If (checkdnspoisoning("sybetor.example")) Then
            sybetorurl = "http://203.0.113.12"
        End If

        updateIpaddress()
        ' An empty address means the lookup found nothing. Loading still continues; the user only
        ' gets a warning.
        If (publicIpAddress.Length = 0) Then
            MsgBox(My.Resources.ConnectionError)
        End If

        macAdd = GetMACAddress()


        GetUserNamePassword()
        ' The expiry text is appended as stored. Which prefix is used depends only on the
        ' subscription value set by the call above.
        If (subscriptiontype = "ELIT") Then
            lexpiringdate.Text = My.Resources.EliteSubscriptionTill & expiringDate
        Else
            lexpiringdate.Text = My.Resources.FreeSubscriptionTill & expiringDate
        End If
        check_expiringdate()

        ' This is set only after every startup step above has run.
        initialcheck = True
        initial_loading.Close()
        Me.Cursor = Cursors.Default


        ' The status timer starts only after the address, MAC and subscription fields are filled,
        ' so its ticks never see them unset.
        updateStatus.Enabled = True


        ' Registry failures are ignored so the window still opens. The version value is rewritten
        ' on every load, not only on first run.
        On Error Resume Next
        My.Computer.Registry.CurrentUser.CreateSubKey("SybeTor").Close()
        My.Computer.Registry.SetValue("HKEY_CURRENT_USER\SybeTor", "Version", "2.5")
        On Error GoTo 0

    End Sub

End Class
End Namespace
