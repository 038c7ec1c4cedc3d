' Holds the declarations for the main window of a dial-up VPN client built on DotRas, with the
' per-country server buttons brought in from separate control libraries by the Imports above.
' Public fields keep the shared session state: account details, subscription expiry, the active
' RAS handle and connection, status text, the last server and proxy used, and counters. Win32
' declarations give access to thread sleeping and launching documents through the shell. The
' constructor builds the controls, and Dispose releases the dialer along with the designer
' container.
Imports VoipOneClick_Button.VoipOneClick_Button
Imports Facebook_Button
Imports Twitter_Button
Imports Canada_Button
Imports Egypt_Button
Imports France_Button
Imports HongKong_Button
Imports Italy_Button
Imports India_Button
Imports Turkey_Button
Imports Swiss_Button
Imports Sweden_Button
Imports Spain_Button
Imports Singapore_Button
Imports Russia_Button
Imports Info_Button.Info_Button
Imports Random_Button.Random_Button
Imports Netherlands_Button.Netherlands_Button
Imports Australia_Button.Australia_Button
Imports United_Kingdoom_Button.United_Kingdoom_Button
Imports ClassLibrary1.United_States_Button
Imports buy1month.buy1month
Imports Germany_Button.Germany_Button
Imports Japan_button.Japan_Button
Imports Romania_Button.Romanian_Button
Imports Stop_Button_new.STOP_Button
Imports Luxembourg.Luxembourg_Btn
Imports Bulgaria_Button.Bulgaria_Button
Imports Mail1Click_ButtonLink.Mail1Click_Button
Imports Czech_Rep.Czech_Btn
Imports Panama_BTN.Panama_Button
Imports Hungary_BTN.Hungary_Button
Imports Austria_BTN.Austria_Button
Imports Chile_BTN.Chile_Button
Imports Poland_BTN.Poland_Button
Imports Iceland_BTN.Iceland_Button


Namespace SybeTor
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Win32 show-window value for a normal, activated window, suitable as the nShowCmd argument of
    ''' ShellExecute below.
    ''' </summary>
    Private Const SW_SHOWNORMAL As Integer = 1

    Public macAdd As String = ""
    Public userName As String = ""
    Public passWord As String = ""
    Public expiringDate As String = ""
    Public subscriptiontype As String = ""
    Public connectionHandle As DotRas.RasHandle
    Public messageStatus As String = My.Resources.StatusDisconnected
    Public flagConnected As Boolean = False
    ''' <summary>
    ''' Declared WithEvents but not constructed here, so it stays Nothing until it is assigned;
    ''' Handles clauses for its events bind once it is set.
    ''' </summary>
    Friend WithEvents Dialer As DotRas.RasDialer
    ''' <summary>
    ''' Unlike Dialer, the watcher is created as the form object is constructed, so it exists before
    ''' InitializeComponent runs.
    ''' </summary>
    Public watcher As New DotRas.RasConnectionWatcher
    ''' <summary>
    ''' The last server name, server IP and proxy start as Nothing rather than an empty string, so
    ''' callers must test for Nothing before using them.
    ''' </summary>
    Public lastServerUsed As String
    Public lastServerIpUsed As String
    Public lastProxyServerUsed As String
    Public disconnected As Boolean = True
    Public connectionVar As DotRas.RasConnection
    Public connectionstatus As DotRas.RasConnectionStatus
    ''' <summary>
    ''' Both counters start at zero for each new form instance and are not reset anywhere in these
    ''' declarations.
    ''' </summary>
    Public appwaitCounter As Integer = 0
    Public ipaddressCounter As Integer = 0
    Public initialcheck As Boolean = False
    Public publicIpAddress As String = ""
    Public dnsPoisoning As Boolean = False
    ''' <summary>
    ''' Primary and backup service base addresses; the pair lets a caller fall back to the second
    ''' when the first cannot be reached.
    ''' </summary>
    Public garrofenurl As String = "https://ssl.service.example"
    Public garrofenurlbackup As String = "https://sslb.service.example"
    Public sybetorurl As String = "https://www.product.example"
    ''' <summary>
    ''' In Visual Basic the bound is the upper index, so this array holds four slots, indexes 0 to
    ''' 3.
    ''' </summary>
    Public path(3) As String
    Public proxyname As String = ""
    Public proxyip As String = ""
    ''' <summary>
    ''' Plain integer flags defaulting to 0, with no enum limiting their values.
    ''' </summary>
    Public Chrome As Integer = 0
    Public Firefox As Integer = 0
    Public connectionMode As Integer = 0
    ''' <summary>
    ''' Private, unlike the other fields, so only members of Form1 can change it from its start
    ''' value of 20.
    ''' </summary>
    Private Sensitivity As Integer = 20

    ''' <summary>
    ''' Blocks the calling thread for the given milliseconds; called on the UI thread it also stops
    ''' message processing and freezes the window.
    ''' </summary>
    Public Declare Sub Sleep Lib "kernel32" (ByVal dwMilliseconds As Integer)
    ''' <summary>
    ''' The "A" alias selects the ANSI entry point, so string arguments are marshalled as ANSI; by
    ''' Win32 convention a returned value of 32 or less signals failure.
    ''' </summary>
    Private Declare Function ShellExecute Lib "shell32.dll" Alias "ShellExecuteA" (ByVal hwnd As IntPtr, ByVal lpOperation As String, ByVal lpFile As String, ByVal lpParameters As String, ByVal lpDirectory As String, ByVal nShowCmd As Integer) As IntPtr
    ''' <summary>
    ''' Returns the desktop window handle, which can serve as the owner hwnd for ShellExecute when
    ''' no form handle is wanted.
    ''' </summary>
    Private Declare Function GetDesktopWindow Lib "user32" () As IntPtr

    ''' <summary>
    ''' InitializeComponent creates every WithEvents control field below; until it runs those fields
    ''' are Nothing and their Handles clauses are not wired.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Try/Finally makes sure the base Form is always disposed, even if disposing the dialer or
        ' the container throws.
        Try
            ' Managed members are released only on an explicit Dispose call; during finalization
            ' disposing is False and they are left alone.
            If disposing AndAlso components IsNot Nothing Then
                Dialer.Dispose()
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents lstatus As System.Windows.Forms.Label
    Friend WithEvents lexpiringdate As System.Windows.Forms.Label
    ''' <summary>
    ''' A Windows Forms timer, so its Tick events run on the UI thread and can update labels such as
    ''' lstatus and lipaddress directly.
    ''' </summary>
    Friend WithEvents updateStatus As System.Windows.Forms.Timer
    Friend WithEvents lipaddress As System.Windows.Forms.Label
    Friend WithEvents UnlimitedData As System.Windows.Forms.Label
    Friend WithEvents WorldRandom As System.Windows.Forms.Label
    Friend WithEvents ClickOnFlag As System.Windows.Forms.Label
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents MainScreenTitle As System.Windows.Forms.Label
    ''' <summary>
    ''' The tray icon pairs with ContextMenuStrip1, whose items below (connect last server,
    ''' disconnect, exit and others) reach the form through WithEvents handlers.
    ''' </summary>
    Friend WithEvents NotifyIcon1 As System.Windows.Forms.NotifyIcon
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents OPToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents HomePToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SupportToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ExitToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents Facebook_button1 As Facebook_Button.Facebook_button
    Friend WithEvents Twitter_Button1 As Twitter_Button.Twitter_Button
    Friend WithEvents Info_Button1 As Info_Button.Info_Button
    Friend WithEvents CoToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ConnectLastServerToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DisconnectToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents VoipOneClick_Button1 As VoipOneClick_Button.VoipOneClick_Button
    Friend WithEvents Canada_Button As Canada_Button.Canada_Button
    Friend WithEvents Egypt_Button As Egypt_Button.Egypt_Button
    Friend WithEvents France_Button As France_Button.France_Button
    Friend WithEvents HongKong_Button As HongKong_Button.HongKong_Button
    Friend WithEvents Italy_Button As Italy_Button.Italy_Button
    Friend WithEvents India_Button As India_Button.India_Button
    Friend WithEvents Turkey_Button As Turkey_Button.Turkey_Button
    Friend WithEvents Swiss_Button As Swiss_Button.Swiss_Button
    Friend WithEvents Sweden_Button As Sweden_Button.Sweden_Button
    Friend WithEvents Spain_Button As Spain_Button.Spain_Button
    Friend WithEvents Singapore_Button As Singapore_Button.Singapore_Button
    Friend WithEvents Russia_Button As Russia_Button.Russia_Button
    Friend WithEvents Random_Button As Random_Button.Random_Button
    Friend WithEvents Luxembourg_Btn1 As Netherlands_Button.Netherlands_Button
    Friend WithEvents Australia_Button As Australia_Button.Australia_Button
    Friend WithEvents usa_Button As ClassLibrary1.United_States_Button
    Friend WithEvents uk_Button As United_Kingdoom_Button.United_Kingdoom_Button
    Friend WithEvents lblhongkong As System.Windows.Forms.Label
    Friend WithEvents lblsingapore As System.Windows.Forms.Label
    Friend WithEvents lblindia As System.Windows.Forms.Label
    Friend WithEvents lblegypt As System.Windows.Forms.Label
    Friend WithEvents lblturkey As System.Windows.Forms.Label
    Friend WithEvents lblrussia As System.Windows.Forms.Label
    Friend WithEvents lblspain As System.Windows.Forms.Label
    Friend WithEvents lblitaly As System.Windows.Forms.Label
    Friend WithEvents lblswiss As System.Windows.Forms.Label
    Friend WithEvents lblnetherlands As System.Windows.Forms.Label
    Friend WithEvents lblsweden As System.Windows.Forms.Label
    Friend WithEvents lblgermany As System.Windows.Forms.Label
    Friend WithEvents lblfrance As System.Windows.Forms.Label
    Friend WithEvents lbluk As System.Windows.Forms.Label
    Friend WithEvents lblaustralia As System.Windows.Forms.Label
    Friend WithEvents lblcanada As System.Windows.Forms.Label
    Friend WithEvents lblusa As System.Windows.Forms.Label
    Friend WithEvents lblrandom As System.Windows.Forms.Label
    Friend WithEvents Germany_Button As Germany_Button.Germany_Button
    ''' <summary>
    ''' All three purchase buttons share the buy1month control type and differ only by field name
    ''' and designer settings.
    ''' </summary>
    Friend WithEvents Buy1year As buy1month.buy1month
    Friend WithEvents Buy6months As buy1month.buy1month
    Friend WithEvents Buy1month As buy1month.buy1month
    Friend WithEvents Japan_Button As Japan_button.Japan_Button
    Friend WithEvents lbljapan As System.Windows.Forms.Label
    Friend WithEvents TorrentCheck As System.Windows.Forms.Timer
    Friend WithEvents IPToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ProxyCheck As System.Windows.Forms.Timer
    Friend WithEvents lblromanian As System.Windows.Forms.Label
    Friend WithEvents Romania_Button As Romania_Button.Romanian_Button
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents ToolTip As System.Windows.Forms.ToolTip
    Friend WithEvents Stop_Button As Stop_Button_new.STOP_Button
    Friend WithEvents Change_to As System.Windows.Forms.Label
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents Netherlands_Button As Luxembourg.Luxembourg_Btn
    Friend WithEvents lbl_luxemburg As System.Windows.Forms.Label
    Friend WithEvents lbl_bulgaria As System.Windows.Forms.Label
    Friend WithEvents Bulgaria_Button1 As Bulgaria_Button.Bulgaria_Button
    Friend WithEvents Mail1Click_Button1 As Mail1Click_ButtonLink.Mail1Click_Button
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents lblcz As System.Windows.Forms.Label
    Friend WithEvents Czech_Btn As Czech_Rep.Czech_Btn
    Friend WithEvents WE_lbl As System.Windows.Forms.Label
    Friend WithEvents NA_lbl As System.Windows.Forms.Label
    Friend WithEvents ASIA_lbl As System.Windows.Forms.Label
    Friend WithEvents lblpanama As System.Windows.Forms.Label
    Friend WithEvents Panama_Button As Panama_BTN.Panama_Button
    Friend WithEvents SA_lbl As System.Windows.Forms.Label
    Friend WithEvents lblhungary As System.Windows.Forms.Label
    Friend WithEvents Hungary_Button As Hungary_BTN.Hungary_Button
    Friend WithEvents lblaustria As System.Windows.Forms.Label
    Friend WithEvents lblchile As System.Windows.Forms.Label
    Friend WithEvents Austria_Button As Austria_BTN.Austria_Button
    Friend WithEvents lblpoland As System.Windows.Forms.Label
    Friend WithEvents Chile_Button As Chile_BTN.Chile_Button
    Friend WithEvents Poland_Button As Poland_BTN.Poland_Button
    Friend WithEvents lbliceland As System.Windows.Forms.Label
    Friend WithEvents Iceland_Button As Iceland_BTN.Iceland_Button
    Friend WithEvents AFRICA_lbl As System.Windows.Forms.Label
    Friend WithEvents AUSTRALIA_lbl As System.Windows.Forms.Label
    Friend WithEvents Random_LBL As System.Windows.Forms.Label

End Class
End Namespace
