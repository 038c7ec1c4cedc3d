Option Strict On
Option Explicit On

Namespace My.Resources

    'My.Resources: the strings and pictures of My Project\Resources.resx, read through the module so that
    'both My.Resources.X and My.Resources.Resources.X resolve.
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then
                    resourceMan = New Global.System.Resources.ResourceManager("Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property ActivationCodeIs() As String
            Get
                Return ResourceManager.GetString("ActivationCodeIs")
            End Get
        End Property

        Friend ReadOnly Property AlreadyConnection() As String
            Get
                Return ResourceManager.GetString("AlreadyConnection")
            End Get
        End Property

        Friend ReadOnly Property Australia() As String
            Get
                Return ResourceManager.GetString("Australia")
            End Get
        End Property

        Friend ReadOnly Property Austria() As String
            Get
                Return ResourceManager.GetString("Austria")
            End Get
        End Property

        Friend ReadOnly Property Bulgaria() As String
            Get
                Return ResourceManager.GetString("Bulgaria")
            End Get
        End Property

        Friend ReadOnly Property buy1month() As String
            Get
                Return ResourceManager.GetString("buy1month")
            End Get
        End Property

        Friend ReadOnly Property buy1year() As String
            Get
                Return ResourceManager.GetString("buy1year")
            End Get
        End Property

        Friend ReadOnly Property buy6months() As String
            Get
                Return ResourceManager.GetString("buy6months")
            End Get
        End Property

        Friend ReadOnly Property Canada() As String
            Get
                Return ResourceManager.GetString("Canada")
            End Get
        End Property

        Friend ReadOnly Property Cancelled() As String
            Get
                Return ResourceManager.GetString("Cancelled")
            End Get
        End Property

        Friend ReadOnly Property ChangeTo() As String
            Get
                Return ResourceManager.GetString("ChangeTo")
            End Get
        End Property

        Friend ReadOnly Property Chile() As String
            Get
                Return ResourceManager.GetString("Chile")
            End Get
        End Property

        Friend ReadOnly Property ClickOnFlag() As String
            Get
                Return ResourceManager.GetString("ClickOnFlag")
            End Get
        End Property

        Friend ReadOnly Property ClickOnFlagProxy() As String
            Get
                Return ResourceManager.GetString("ClickOnFlagProxy")
            End Get
        End Property

        Friend ReadOnly Property ConnectionError() As String
            Get
                Return ResourceManager.GetString("ConnectionError")
            End Get
        End Property

        Friend ReadOnly Property ConnectionTimeOut() As String
            Get
                Return ResourceManager.GetString("ConnectionTimeOut")
            End Get
        End Property

        Friend ReadOnly Property Czech() As String
            Get
                Return ResourceManager.GetString("Czech")
            End Get
        End Property

        Friend ReadOnly Property DownloadBrowser() As String
            Get
                Return ResourceManager.GetString("DownloadBrowser")
            End Get
        End Property

        Friend ReadOnly Property Egypt() As String
            Get
                Return ResourceManager.GetString("Egypt")
            End Get
        End Property

        Friend ReadOnly Property EliteSubscriptionTill() As String
            Get
                Return ResourceManager.GetString("EliteSubscriptionTill")
            End Get
        End Property

        Friend ReadOnly Property France() As String
            Get
                Return ResourceManager.GetString("France")
            End Get
        End Property

        Friend ReadOnly Property FreeSubscriptionTill() As String
            Get
                Return ResourceManager.GetString("FreeSubscriptionTill")
            End Get
        End Property

        Friend ReadOnly Property Germany() As String
            Get
                Return ResourceManager.GetString("Germany")
            End Get
        End Property

        Friend ReadOnly Property HongKong() As String
            Get
                Return ResourceManager.GetString("HongKong")
            End Get
        End Property

        Friend ReadOnly Property Hungary() As String
            Get
                Return ResourceManager.GetString("Hungary")
            End Get
        End Property

        Friend ReadOnly Property Iceland() As String
            Get
                Return ResourceManager.GetString("Iceland")
            End Get
        End Property

        Friend ReadOnly Property ImmediateActivation() As String
            Get
                Return ResourceManager.GetString("ImmediateActivation")
            End Get
        End Property

        Friend ReadOnly Property India() As String
            Get
                Return ResourceManager.GetString("India")
            End Get
        End Property

        Friend ReadOnly Property InternetConnectionError() As String
            Get
                Return ResourceManager.GetString("InternetConnectionError")
            End Get
        End Property

        Friend ReadOnly Property Italy() As String
            Get
                Return ResourceManager.GetString("Italy")
            End Get
        End Property

        Friend ReadOnly Property Japan() As String
            Get
                Return ResourceManager.GetString("Japan")
            End Get
        End Property

        Friend ReadOnly Property Luxembourg() As String
            Get
                Return ResourceManager.GetString("Luxembourg")
            End Get
        End Property

        Friend ReadOnly Property MacAddressIs() As String
            Get
                Return ResourceManager.GetString("MacAddressIs")
            End Get
        End Property

        Friend ReadOnly Property MainScreenTitle() As String
            Get
                Return ResourceManager.GetString("MainScreenTitle")
            End Get
        End Property

        Friend ReadOnly Property NeedEliteToConnect() As String
            Get
                Return ResourceManager.GetString("NeedEliteToConnect")
            End Get
        End Property

        Friend ReadOnly Property Netherlands() As String
            Get
                Return ResourceManager.GetString("Netherlands")
            End Get
        End Property

        Friend ReadOnly Property NotAllowed() As String
            Get
                Return ResourceManager.GetString("NotAllowed")
            End Get
        End Property

        Friend ReadOnly Property Panama() As String
            Get
                Return ResourceManager.GetString("Panama")
            End Get
        End Property

        Friend ReadOnly Property PaymentMethod() As String
            Get
                Return ResourceManager.GetString("PaymentMethod")
            End Get
        End Property

        Friend ReadOnly Property Poland() As String
            Get
                Return ResourceManager.GetString("Poland")
            End Get
        End Property

        Friend ReadOnly Property ProxyConnected() As String
            Get
                Return ResourceManager.GetString("ProxyConnected")
            End Get
        End Property

        Friend ReadOnly Property ProxyConnError() As String
            Get
                Return ResourceManager.GetString("ProxyConnError")
            End Get
        End Property

        Friend ReadOnly Property proxyDisconnected() As String
            Get
                Return ResourceManager.GetString("proxyDisconnected")
            End Get
        End Property

        Friend ReadOnly Property Random() As String
            Get
                Return ResourceManager.GetString("Random")
            End Get
        End Property

        Friend ReadOnly Property Romania() As String
            Get
                Return ResourceManager.GetString("Romania")
            End Get
        End Property

        Friend ReadOnly Property RoutingInProgress() As String
            Get
                Return ResourceManager.GetString("RoutingInProgress")
            End Get
        End Property

        Friend ReadOnly Property Russia() As String
            Get
                Return ResourceManager.GetString("Russia")
            End Get
        End Property

        Friend ReadOnly Property Singapore() As String
            Get
                Return ResourceManager.GetString("Singapore")
            End Get
        End Property

        Friend ReadOnly Property Spain() As String
            Get
                Return ResourceManager.GetString("Spain")
            End Get
        End Property

        Friend ReadOnly Property Status() As String
            Get
                Return ResourceManager.GetString("Status")
            End Get
        End Property

        Friend ReadOnly Property StatusConnected() As String
            Get
                Return ResourceManager.GetString("StatusConnected")
            End Get
        End Property

        Friend ReadOnly Property StatusDisconnected() As String
            Get
                Return ResourceManager.GetString("StatusDisconnected")
            End Get
        End Property

        Friend ReadOnly Property StillConnectedStop() As String
            Get
                Return ResourceManager.GetString("StillConnectedStop")
            End Get
        End Property

        Friend ReadOnly Property StillConnectedWait() As String
            Get
                Return ResourceManager.GetString("StillConnectedWait")
            End Get
        End Property

        Friend ReadOnly Property SubscriptionExpired() As String
            Get
                Return ResourceManager.GetString("SubscriptionExpired")
            End Get
        End Property

        Friend ReadOnly Property Sweden() As String
            Get
                Return ResourceManager.GetString("Sweden")
            End Get
        End Property

        Friend ReadOnly Property Swiss() As String
            Get
                Return ResourceManager.GetString("Swiss")
            End Get
        End Property

        Friend ReadOnly Property ToUseTheVpn() As String
            Get
                Return ResourceManager.GetString("ToUseTheVpn")
            End Get
        End Property

        Friend ReadOnly Property Turkey() As String
            Get
                Return ResourceManager.GetString("Turkey")
            End Get
        End Property

        Friend ReadOnly Property UK() As String
            Get
                Return ResourceManager.GetString("UK")
            End Get
        End Property

        Friend ReadOnly Property UnlimitedData() As String
            Get
                Return ResourceManager.GetString("UnlimitedData")
            End Get
        End Property

        Friend ReadOnly Property USA() As String
            Get
                Return ResourceManager.GetString("USA")
            End Get
        End Property

        Friend ReadOnly Property WorldRandom() As String
            Get
                Return ResourceManager.GetString("WorldRandom")
            End Get
        End Property

        Friend ReadOnly Property YourIpAddress() As String
            Get
                Return ResourceManager.GetString("YourIpAddress")
            End Get
        End Property

        Friend ReadOnly Property chrome() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("chrome"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property firefox() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("firefox"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property vpnlogo() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("vpnlogo"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property VPN() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("VPN"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Proxy() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Proxy"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property flag_random() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("flag_random"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property flag_usa() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("flag_usa"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property flag_canada() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("flag_canada"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property flag_australia() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("flag_australia"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property flag_uk() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("flag_uk"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property flag_france() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("flag_france"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property flag_germany() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("flag_germany"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property flag_sweden() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("flag_sweden"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property flag_netherlands() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("flag_netherlands"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property flag_swiss() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("flag_swiss"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property flag_italy() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("flag_italy"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property flag_india() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("flag_india"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property flag_singapore() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("flag_singapore"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property flag_russia() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("flag_russia"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property flag_egypt() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("flag_egypt"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property flag_turkey() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("flag_turkey"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property flag_spain() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("flag_spain"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property flag_hongkong() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("flag_hongkong"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property flag_japan() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("flag_japan"), Global.System.Drawing.Bitmap)
            End Get
        End Property

    End Module
End Namespace
