Imports System.IO
Imports System.Reflection

' File-sharing blocker, buying, links, account box, tray and closing, server-list scroll.
Public Class FormTests
    Implements IDisposable

    ''' <summary>
    ''' Directory given by SYBETOR_PROGRAMS, holding the utorrent program and its utorrent.log; if
    ''' the variable is unset, Path.Combine throws on the Nothing first argument.
    ''' </summary>
    Private ReadOnly programs As String = Environment.GetEnvironmentVariable("SYBETOR_PROGRAMS")
    ''' <summary>
    ''' Captured before New changes the working directory, so Dispose can put it back.
    ''' </summary>
    Private ReadOnly oldDirectory As String = Environment.CurrentDirectory
    ''' <summary>
    ''' A fresh GUID in "N" form (32 hex digits, no dashes) gives each test instance its own folder
    ''' for hand-off scripts and the log.
    ''' </summary>
    Private ReadOnly work As String = Path.Combine(Path.GetTempPath(), "sybetor-links-" & Guid.NewGuid().ToString("N"))

    ''' <summary>
    ''' xUnit builds a new instance for every test, so each test runs with its own empty work folder
    ''' as the current directory.
    ''' </summary>
    Public Sub New()
        Directory.CreateDirectory(work)
        Environment.CurrentDirectory = work
    End Sub

    ''' <summary>
    ''' Mono runs a URL handed to Process.Start as a file under the working directory when one is
    ''' there: a script at the URL's path records each hand-off.
    ''' </summary>
    Private Function HandedOff(click As Action, url As String) As Boolean
        Dim file = Path.Combine(work, url)
        Directory.CreateDirectory(Path.GetDirectoryName(file))
        ' The script appends $0, the exact path it was run as, plus a line feed to handoff.log;
        ' the single quotes keep a work path with spaces as one word.
        IO.File.WriteAllText(file, "#!/bin/sh" & vbLf & "echo ""$0"" >> '" & work & "/handoff.log'" & vbLf)
        ' Waited on so the execute bit is set before the click can run the script.
        Process.Start("chmod", "+x """ & file & """").WaitForExit()
        Ui.Run(click)
        ' The match includes work, the URL and the trailing line feed, so a longer URL that only
        ' starts with this one does not count. The log keeps growing within a test, so a URL
        ' already recorded still matches later.
        Return Ui.WaitFor(Function() IO.File.Exists(work & "/handoff.log") AndAlso IO.File.ReadAllText(work & "/handoff.log").Contains(work & "/" & url & vbLf), 5000)
    End Function

    ''' <summary>
    ''' A URL ending in "/" names a folder, where no script can stand: Mono's Process.Start fails on
    ''' it, and the failure shows that the handler handed its page on.
    ''' </summary>
    Private Shared Function HandOffFailsIn(click As Action, handler As String) As Boolean
        ' Returns True only if the click throws; a click that hands nothing off, or hands it off
        ' without error, returns False.
        Try
            Ui.Run(click)
        Catch ex As Exception
            Dim inner = ex
            ' The exception can arrive wrapped, so the chain is followed down to the innermost
            ' cause.
            While inner.InnerException IsNot Nothing
                inner = inner.InnerException
            End While
            ' Requiring both Process.Start and the handler name in the stack trace ties the
            ' failure to that handler's own hand-off, not to some other error.
            Return TypeOf inner Is ComponentModel.Win32Exception AndAlso inner.StackTrace.Contains("Process.Start") AndAlso inner.StackTrace.Contains(handler)
        End Try
        Return False
    End Function

    <Fact>
    Public Sub FileSharingProgramIsStoppedAndStartedAgainOnClose()
        ' Deleted first so the line count checked after closing starts from zero.
        Dim log = Path.Combine(programs, "utorrent.log")
        File.Delete(log)
        Dim program = Process.Start(Path.Combine(programs, "utorrent"))
        Using ui As New Ui("FREE")
            ' Started before the form opens; its exit within 8000 ms shows the form stopped it,
            ' and path(2) shows where the form saved its full path.
            Assert.True(program.WaitForExit(8000))
            Assert.Equal(Path.Combine(programs, "utorrent"), ui.Form.path(2))
            Ui.Run(Sub() ui.Form.Close())
            ' One running utorrent and a log reaching two lines show the program was started again
            ' after Close.
            Assert.True(Ui.WaitFor(Function() Process.GetProcessesByName("utorrent").Length = 1 AndAlso File.ReadAllLines(log).Length = 2))
        End Using
        ' The restarted program outlives the form, so it is killed here to keep later tests clean.
        For Each p In Process.GetProcessesByName("utorrent")
            p.Kill()
        Next
    End Sub

    <Fact>
    Public Sub BuyButtonsOpenThePaymentPageForTheirPlan()
        Using ui As New Ui("FREE")
            Dim f = ui.Form
            Dim user = f.userName
            ' Looked up at each use, since each buy click may open a new select_payment form;
            ' First throws if none is open.
            Dim payment = Function() Application.OpenForms.OfType(Of SybeTor.select_payment)().First()
            Ui.Click(f.Buy1month)
            Assert.True(HandedOff(Sub() Ui.Click(payment().Paypal_Button), "https://payments.example:8443/paypalpayment.php?code=VPN-WINDOWS-1MONTH&user=" & user))
            Ui.Click(f.Buy1year)
            Assert.True(HandedOff(Sub() Ui.Click(payment().Paypal_Button), "https://payments.example:8443/paypalpayment.php?code=VPN-WINDOWS-12MONTHS&user=" & user))
            Ui.Click(f.Buy6months)
            Assert.True(HandedOff(Sub() Ui.Click(payment().Liberty_Button), "https://sci.libertyreserve.com/en?lr_acc=LR_ACCOUNT_ID&lr_amnt=14.99&lr_currency=LRUSD&lr_merchant_ref=" & user &
                                  "&lr_success_url=https://secure.example/sybetor_libertyreservereturn.php&lr_success_url_method=POST&lr_fail_url=http://www.homepage.example&lr_fail_url_method=GET"))
            ' After each choice, no select_payment form may stay visible.
            Assert.False(Ui.Get(Function() Application.OpenForms.OfType(Of SybeTor.select_payment)().Any(Function(p) p.Visible)))
        End Using
    End Sub

    <Fact>
    Public Sub LinksHandTheirPagesToTheBrowser()
        Using ui As New Ui("FREE")
            Dim f = ui.Form
            Dim support = "https://support.helpdesk.example/app/index.php?name=WINDOWS_NOT_CHANGE_" & f.userName
            Assert.True(HandedOff(Sub() Ui.Click(f.Facebook_button1), "https://www.facebook.com/ExampleTunnelService"))
            Assert.True(HandedOff(Sub() Ui.Click(f.Twitter_Button1), "https://twitter.com/ExampleTunnelService"))
            Assert.True(HandedOff(Sub() Ui.Click(f.Info_Button1), support))
            ' The Info button already logged the support URL; without deleting the log, the menu
            ' item's check below would pass even if it did nothing.
            File.Delete(work & "/handoff.log")
            Assert.True(HandedOff(Sub() f.SupportToolStripMenuItem.PerformClick(), support))
            Assert.True(HandedOff(Sub() Ui.Click(f.VoipOneClick_Button1), "http://www.voip.example"))
            ' These handlers' URLs end in "/", so a failed hand-off inside them is the evidence
            ' they ran.
            Assert.True(HandOffFailsIn(Sub() Ui.Click(f.Mail1Click_Button1), "Mail1Click_Button1_Click"))
            Assert.True(HandedOff(Sub() f.HomePToolStripMenuItem.PerformClick(), "http://203.0.113.10/app/index.html"))
            Assert.True(HandOffFailsIn(Sub() Ui.Click(f.Button2), "Button2_Click"))
            ' Assigned inside the lambda, so it stays Nothing until that lambda has run.
            Dim offer As SybeTor.Chrome_Firefox = Nothing
            Ui.Run(Sub()
                       offer = New SybeTor.Chrome_Firefox()
                       offer.Show()
                   End Sub)
            Assert.True(HandOffFailsIn(Sub() Ui.Click(offer.PictureBox1), "Chrome_Firefox.PictureBox1_Click"))
            Assert.True(HandOffFailsIn(Sub() Ui.Click(offer.PictureBox2), "Chrome_Firefox.PictureBox2_Click"))
        End Using
    End Sub

    <Fact>
    Public Sub AccountPictureShowsTheMacAndTheActivationCode()
        Using ui As New Ui("FREE")
            Ui.Click(ui.Form.PictureBox1)
            ' The expected text joins the two resource strings, macAdd and userName with no
            ' separators.
            Assert.True(Ui.HasBox(Ui.Res("MacAddressIs") & ui.Form.macAdd & Ui.Res("ActivationCodeIs") & ui.Form.userName))
        End Using
    End Sub

    <Fact>
    Public Sub TrayClickAndMinimizeHideTheWindow()
        ' Restoring cannot be seen here: Mono reads a hidden window's WindowState as Normal, so the
        ' restore branches (hidden and minimized) of the tray click and of OP are not reached.
        Using ui As New Ui("FREE")
            Dim f = ui.Form
            ' NotifyIcon has no public way to raise a click, so its protected OnMouseClick is
            ' called by reflection with one left click at (0,0).
            Ui.Run(Sub() GetType(NotifyIcon).GetMethod("OnMouseClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(f.NotifyIcon1, {New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0)}))
            Assert.True(Ui.WaitFor(Function() Not f.Visible))
            Ui.Run(Sub() f.Show())
            ' Minimizing a shown window must hide it as well.
            Ui.Run(Sub() f.WindowState = FormWindowState.Minimized)
            Assert.True(Ui.WaitFor(Function() Not f.Visible))
        End Using
    End Sub

    <Fact>
    Public Sub ExitAndCloseAreRefusedWhileDialingOrConnected()
        ' The dial here must end in a connection, since the form stays refused until Stop is
        ' clicked.
        Using ui As New Ui("ELIT")
            Dim f = ui.Form
            ' Clicking and closing in one lambda makes Close happen while dialing, before the
            ' connection completes; that case gives the StillConnectedWait text.
            Ui.Run(Sub()
                       Ui.Click(f.usa_Button)
                       f.Close()
                   End Sub)
            Assert.True(Ui.HasBox(Ui.Res("StillConnectedWait")))
            Assert.True(Ui.WaitFor(Function() f.lstatus.Text = Ui.Res("StatusConnected")))
            Ui.Run(Sub() f.ExitToolStripMenuItem.PerformClick())
            Ui.Run(Sub() f.Close())
            ' Exactly two StillConnectedStop boxes: one from the Exit item, one from Close, and
            ' the form stays undisposed.
            Assert.Equal(2, Ui.Boxes.Where(Function(b) b = Ui.Res("StillConnectedStop")).Count())
            Assert.False(Ui.Get(Function() f.IsDisposed))
            Ui.Click(f.Stop_Button)
            Assert.True(Ui.WaitFor(Function() f.lstatus.Text = Ui.Res("StatusDisconnected")))
            Ui.Run(Sub() f.ExitToolStripMenuItem.PerformClick())
            ' Once disconnected, the same Exit item closes and disposes the form.
            Assert.True(Ui.Get(Function() f.IsDisposed))
        End Using
    End Sub

    <Fact>
    Public Sub ServerListScrollsWithTheMouseWheel()
        Using ui As New Ui("FREE")
            Dim panel = ui.Form.Panel1
            ' Delta -120 is one notch down; AutoScrollPosition.Y goes negative as the panel
            ' scrolls down, so +120 must bring it back up.
            Dim wheel = Sub(delta As Integer) Ui.Raise(panel, "OnMouseWheel", New MouseEventArgs(MouseButtons.None, 0, 20, 20, delta))
            wheel(-120)
            Dim down = Ui.Get(Function() panel.AutoScrollPosition.Y)
            Assert.True(down < 0)
            wheel(120)
            Assert.True(Ui.Get(Function() panel.AutoScrollPosition.Y) > down)
        End Using
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Restored before the delete so the process is not left in a deleted directory; the
        ' recursive delete removes scripts and the log.
        Environment.CurrentDirectory = oldDirectory
        Directory.Delete(work, True)
    End Sub
End Class
