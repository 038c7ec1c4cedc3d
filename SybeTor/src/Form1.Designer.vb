Namespace SybeTor
    Partial Class Form1
        Inherits System.Windows.Forms.Form

        'NOTE: The following procedure is required by the Windows Form Designer
        'It can be modified using the Windows Form Designer.  
        'Do not modify it using the code editor.
        <System.Diagnostics.DebuggerStepThrough()> _
        Private Sub InitializeComponent()
            Me.components = New System.ComponentModel.Container()
            Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form1))
            Me.lstatus = New System.Windows.Forms.Label()
            Me.lexpiringdate = New System.Windows.Forms.Label()
            Me.AllUsersPhoneBook = New DotRas.RasPhoneBook(Me.components)
            Me.Dialer = New DotRas.RasDialer(Me.components)
            Me.updateStatus = New System.Windows.Forms.Timer(Me.components)
            Me.lipaddress = New System.Windows.Forms.Label()
            Me.ClickOnFlag = New System.Windows.Forms.Label()
            Me.WorldRandom = New System.Windows.Forms.Label()
            Me.UnlimitedData = New System.Windows.Forms.Label()
            Me.MainScreenTitle = New System.Windows.Forms.Label()
            Me.PictureBox1 = New System.Windows.Forms.PictureBox()
            Me.NotifyIcon1 = New System.Windows.Forms.NotifyIcon(Me.components)
            Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
            Me.OPToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
            Me.ConnectLastServerToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
            Me.DisconnectToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
            Me.HomePToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
            Me.SupportToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
            Me.IPToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
            Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
            Me.ExitToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
            Me.Facebook_button1 = New Facebook_Button.Facebook_button()
            Me.Twitter_Button1 = New Twitter_Button.Twitter_Button()
            Me.Info_Button1 = New Info_Button.Info_Button()
            Me.CoToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
            Me.VoipOneClick_Button1 = New VoipOneClick_Button.VoipOneClick_Button()
            Me.Canada_Button = New Canada_Button.Canada_Button()
            Me.Egypt_Button = New Egypt_Button.Egypt_Button()
            Me.France_Button = New France_Button.France_Button()
            Me.HongKong_Button = New HongKong_Button.HongKong_Button()
            Me.India_Button = New India_Button.India_Button()
            Me.Italy_Button = New Italy_Button.Italy_Button()
            Me.Luxembourg_Btn1 = New Netherlands_Button.Netherlands_Button()
            Me.Random_Button = New Random_Button.Random_Button()
            Me.Russia_Button = New Russia_Button.Russia_Button()
            Me.Singapore_Button = New Singapore_Button.Singapore_Button()
            Me.Spain_Button = New Spain_Button.Spain_Button()
            Me.Sweden_Button = New Sweden_Button.Sweden_Button()
            Me.Swiss_Button = New Swiss_Button.Swiss_Button()
            Me.Turkey_Button = New Turkey_Button.Turkey_Button()
            Me.uk_Button = New United_Kingdoom_Button.United_Kingdoom_Button()
            Me.usa_Button = New ClassLibrary1.United_States_Button()
            Me.Australia_Button = New Australia_Button.Australia_Button()
            Me.lblrandom = New System.Windows.Forms.Label()
            Me.lblusa = New System.Windows.Forms.Label()
            Me.lblcanada = New System.Windows.Forms.Label()
            Me.lblaustralia = New System.Windows.Forms.Label()
            Me.lbluk = New System.Windows.Forms.Label()
            Me.lblfrance = New System.Windows.Forms.Label()
            Me.lblspain = New System.Windows.Forms.Label()
            Me.lblitaly = New System.Windows.Forms.Label()
            Me.lblswiss = New System.Windows.Forms.Label()
            Me.lblnetherlands = New System.Windows.Forms.Label()
            Me.lblsweden = New System.Windows.Forms.Label()
            Me.lblgermany = New System.Windows.Forms.Label()
            Me.lblhongkong = New System.Windows.Forms.Label()
            Me.lblsingapore = New System.Windows.Forms.Label()
            Me.lblindia = New System.Windows.Forms.Label()
            Me.lblegypt = New System.Windows.Forms.Label()
            Me.lblturkey = New System.Windows.Forms.Label()
            Me.lblrussia = New System.Windows.Forms.Label()
            Me.Germany_Button = New Germany_Button.Germany_Button()
            Me.Buy1month = New buy1month.buy1month()
            Me.Buy6months = New buy1month.buy1month()
            Me.Buy1year = New buy1month.buy1month()
            Me.Japan_Button = New Japan_button.Japan_Button()
            Me.lbljapan = New System.Windows.Forms.Label()
            Me.TorrentCheck = New System.Windows.Forms.Timer(Me.components)
            Me.ProxyCheck = New System.Windows.Forms.Timer(Me.components)
            Me.lblromanian = New System.Windows.Forms.Label()
            Me.Romania_Button = New Romania_Button.Romanian_Button()
            Me.Button1 = New System.Windows.Forms.Button()
            Me.ToolTip = New System.Windows.Forms.ToolTip(Me.components)
            Me.Stop_Button = New Stop_Button_new.STOP_Button()
            Me.Change_to = New System.Windows.Forms.Label()
            Me.Button2 = New System.Windows.Forms.Button()
            Me.Netherlands_Button = New Luxembourg.Luxembourg_Btn()
            Me.Bulgaria_Button1 = New Bulgaria_Button.Bulgaria_Button()
            Me.lbl_bulgaria = New System.Windows.Forms.Label()
            Me.lbl_luxemburg = New System.Windows.Forms.Label()
            Me.Mail1Click_Button1 = New Mail1Click_ButtonLink.Mail1Click_Button()
            Me.Panel1 = New System.Windows.Forms.Panel()
            Me.Random_LBL = New System.Windows.Forms.Label()
            Me.AFRICA_lbl = New System.Windows.Forms.Label()
            Me.AUSTRALIA_lbl = New System.Windows.Forms.Label()
            Me.ASIA_lbl = New System.Windows.Forms.Label()
            Me.lblpanama = New System.Windows.Forms.Label()
            Me.lblhungary = New System.Windows.Forms.Label()
            Me.Hungary_Button = New Hungary_BTN.Hungary_Button()
            Me.Panama_Button = New Panama_BTN.Panama_Button()
            Me.lblaustria = New System.Windows.Forms.Label()
            Me.SA_lbl = New System.Windows.Forms.Label()
            Me.Austria_Button = New Austria_BTN.Austria_Button()
            Me.lblpoland = New System.Windows.Forms.Label()
            Me.Poland_Button = New Poland_BTN.Poland_Button()
            Me.lbliceland = New System.Windows.Forms.Label()
            Me.lblchile = New System.Windows.Forms.Label()
            Me.Iceland_Button = New Iceland_BTN.Iceland_Button()
            Me.lblcz = New System.Windows.Forms.Label()
            Me.Czech_Btn = New Czech_Rep.Czech_Btn()
            Me.WE_lbl = New System.Windows.Forms.Label()
            Me.Chile_Button = New Chile_BTN.Chile_Button()
            Me.NA_lbl = New System.Windows.Forms.Label()
            CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
            Me.ContextMenuStrip1.SuspendLayout()
            Me.Panel1.SuspendLayout()
            Me.SuspendLayout()
            '
            'lstatus
            '
            Me.lstatus.BackColor = System.Drawing.Color.Red
            Me.lstatus.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
            resources.ApplyResources(Me.lstatus, "lstatus")
            Me.lstatus.ForeColor = System.Drawing.SystemColors.ButtonHighlight
            Me.lstatus.Name = "lstatus"
            '
            'lexpiringdate
            '
            Me.lexpiringdate.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(94, Byte), Integer), CType(CType(125, Byte), Integer))
            Me.lexpiringdate.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
            resources.ApplyResources(Me.lexpiringdate, "lexpiringdate")
            Me.lexpiringdate.ForeColor = System.Drawing.Color.Snow
            Me.lexpiringdate.Name = "lexpiringdate"
            '
            'Dialer
            '
            Me.Dialer.Credentials = Nothing
            Me.Dialer.EapOptions = New DotRas.RasEapOptions(False, False, False)
            Me.Dialer.HangUpPollingInterval = 0
            Me.Dialer.Options = New DotRas.RasDialOptions(False, False, False, False, False, False, False, False, False, False, False)
            Me.Dialer.SynchronizingObject = Me
            '
            'updateStatus
            '
            Me.updateStatus.Interval = 500
            '
            'lipaddress
            '
            Me.lipaddress.BackColor = System.Drawing.Color.Red
            Me.lipaddress.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
            resources.ApplyResources(Me.lipaddress, "lipaddress")
            Me.lipaddress.ForeColor = System.Drawing.SystemColors.ButtonHighlight
            Me.lipaddress.Name = "lipaddress"
            '
            'ClickOnFlag
            '
            Me.ClickOnFlag.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(94, Byte), Integer), CType(CType(125, Byte), Integer))
            resources.ApplyResources(Me.ClickOnFlag, "ClickOnFlag")
            Me.ClickOnFlag.ForeColor = System.Drawing.Color.White
            Me.ClickOnFlag.Name = "ClickOnFlag"
            '
            'WorldRandom
            '
            Me.WorldRandom.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(94, Byte), Integer), CType(CType(125, Byte), Integer))
            resources.ApplyResources(Me.WorldRandom, "WorldRandom")
            Me.WorldRandom.ForeColor = System.Drawing.Color.White
            Me.WorldRandom.Name = "WorldRandom"
            '
            'UnlimitedData
            '
            Me.UnlimitedData.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(94, Byte), Integer), CType(CType(125, Byte), Integer))
            resources.ApplyResources(Me.UnlimitedData, "UnlimitedData")
            Me.UnlimitedData.ForeColor = System.Drawing.Color.White
            Me.UnlimitedData.Name = "UnlimitedData"
            '
            'MainScreenTitle
            '
            Me.MainScreenTitle.BackColor = System.Drawing.Color.White
            resources.ApplyResources(Me.MainScreenTitle, "MainScreenTitle")
            Me.MainScreenTitle.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(94, Byte), Integer), CType(CType(125, Byte), Integer))
            Me.MainScreenTitle.Name = "MainScreenTitle"
            '
            'PictureBox1
            '
            Me.PictureBox1.BackColor = System.Drawing.Color.White
            Me.PictureBox1.Image = My.Resources.Resources.vpnlogo
            resources.ApplyResources(Me.PictureBox1, "PictureBox1")
            Me.PictureBox1.Name = "PictureBox1"
            Me.PictureBox1.TabStop = False
            '
            'NotifyIcon1
            '
            Me.NotifyIcon1.ContextMenuStrip = Me.ContextMenuStrip1
            resources.ApplyResources(Me.NotifyIcon1, "NotifyIcon1")
            '
            'ContextMenuStrip1
            '
            Me.ContextMenuStrip1.BackColor = System.Drawing.SystemColors.ButtonFace
            Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.OPToolStripMenuItem, Me.ConnectLastServerToolStripMenuItem, Me.DisconnectToolStripMenuItem, Me.HomePToolStripMenuItem, Me.SupportToolStripMenuItem, Me.IPToolStripMenuItem, Me.ToolStripSeparator1, Me.ExitToolStripMenuItem})
            Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
            resources.ApplyResources(Me.ContextMenuStrip1, "ContextMenuStrip1")
            '
            'OPToolStripMenuItem
            '
            resources.ApplyResources(Me.OPToolStripMenuItem, "OPToolStripMenuItem")
            Me.OPToolStripMenuItem.Name = "OPToolStripMenuItem"
            '
            'ConnectLastServerToolStripMenuItem
            '
            Me.ConnectLastServerToolStripMenuItem.Name = "ConnectLastServerToolStripMenuItem"
            resources.ApplyResources(Me.ConnectLastServerToolStripMenuItem, "ConnectLastServerToolStripMenuItem")
            '
            'DisconnectToolStripMenuItem
            '
            Me.DisconnectToolStripMenuItem.Name = "DisconnectToolStripMenuItem"
            resources.ApplyResources(Me.DisconnectToolStripMenuItem, "DisconnectToolStripMenuItem")
            '
            'HomePToolStripMenuItem
            '
            Me.HomePToolStripMenuItem.Name = "HomePToolStripMenuItem"
            resources.ApplyResources(Me.HomePToolStripMenuItem, "HomePToolStripMenuItem")
            '
            'SupportToolStripMenuItem
            '
            Me.SupportToolStripMenuItem.Name = "SupportToolStripMenuItem"
            resources.ApplyResources(Me.SupportToolStripMenuItem, "SupportToolStripMenuItem")
            '
            'IPToolStripMenuItem
            '
            Me.IPToolStripMenuItem.Name = "IPToolStripMenuItem"
            resources.ApplyResources(Me.IPToolStripMenuItem, "IPToolStripMenuItem")
            '
            'ToolStripSeparator1
            '
            Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
            resources.ApplyResources(Me.ToolStripSeparator1, "ToolStripSeparator1")
            '
            'ExitToolStripMenuItem
            '
            Me.ExitToolStripMenuItem.Name = "ExitToolStripMenuItem"
            resources.ApplyResources(Me.ExitToolStripMenuItem, "ExitToolStripMenuItem")
            '
            'Facebook_button1
            '
            Me.Facebook_button1.BackColor = System.Drawing.Color.Transparent
            resources.ApplyResources(Me.Facebook_button1, "Facebook_button1")
            Me.Facebook_button1.FlatAppearance.BorderColor = System.Drawing.Color.Gray
            Me.Facebook_button1.FlatAppearance.BorderSize = 0
            Me.Facebook_button1.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
            Me.Facebook_button1.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
            Me.Facebook_button1.Name = "Facebook_button1"
            Me.Facebook_button1.UseVisualStyleBackColor = False
            '
            'Twitter_Button1
            '
            Me.Twitter_Button1.BackColor = System.Drawing.Color.Transparent
            resources.ApplyResources(Me.Twitter_Button1, "Twitter_Button1")
            Me.Twitter_Button1.FlatAppearance.BorderColor = System.Drawing.Color.Gray
            Me.Twitter_Button1.FlatAppearance.BorderSize = 0
            Me.Twitter_Button1.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
            Me.Twitter_Button1.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
            Me.Twitter_Button1.Name = "Twitter_Button1"
            Me.Twitter_Button1.UseVisualStyleBackColor = False
            '
            'Info_Button1
            '
            Me.Info_Button1.BackColor = System.Drawing.Color.Transparent
            resources.ApplyResources(Me.Info_Button1, "Info_Button1")
            Me.Info_Button1.FlatAppearance.BorderColor = System.Drawing.Color.Gray
            Me.Info_Button1.FlatAppearance.BorderSize = 0
            Me.Info_Button1.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
            Me.Info_Button1.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
            Me.Info_Button1.Name = "Info_Button1"
            Me.Info_Button1.UseVisualStyleBackColor = False
            '
            'CoToolStripMenuItem
            '
            Me.CoToolStripMenuItem.Name = "CoToolStripMenuItem"
            resources.ApplyResources(Me.CoToolStripMenuItem, "CoToolStripMenuItem")
            '
            'VoipOneClick_Button1
            '
            Me.VoipOneClick_Button1.BackColor = System.Drawing.Color.Transparent
            resources.ApplyResources(Me.VoipOneClick_Button1, "VoipOneClick_Button1")
            Me.VoipOneClick_Button1.FlatAppearance.BorderColor = System.Drawing.Color.Gray
            Me.VoipOneClick_Button1.FlatAppearance.BorderSize = 0
            Me.VoipOneClick_Button1.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
            Me.VoipOneClick_Button1.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
            Me.VoipOneClick_Button1.Name = "VoipOneClick_Button1"
            Me.VoipOneClick_Button1.UseVisualStyleBackColor = False
            '
            'Canada_Button
            '
            Me.Canada_Button.BackColor = System.Drawing.Color.Transparent
            resources.ApplyResources(Me.Canada_Button, "Canada_Button")
            Me.Canada_Button.FlatAppearance.BorderColor = System.Drawing.Color.Gray
            Me.Canada_Button.FlatAppearance.BorderSize = 0
            Me.Canada_Button.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
            Me.Canada_Button.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
            Me.Canada_Button.Name = "Canada_Button"
            Me.Canada_Button.UseVisualStyleBackColor = False
            '
            'Egypt_Button
            '
            Me.Egypt_Button.BackColor = System.Drawing.Color.Transparent
            resources.ApplyResources(Me.Egypt_Button, "Egypt_Button")
            Me.Egypt_Button.FlatAppearance.BorderColor = System.Drawing.Color.Gray
            Me.Egypt_Button.FlatAppearance.BorderSize = 0
            Me.Egypt_Button.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
            Me.Egypt_Button.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
            Me.Egypt_Button.Name = "Egypt_Button"
            Me.Egypt_Button.UseVisualStyleBackColor = False
            '
            'France_Button
            '
            Me.France_Button.BackColor = System.Drawing.Color.Transparent
            resources.ApplyResources(Me.France_Button, "France_Button")
            Me.France_Button.FlatAppearance.BorderColor = System.Drawing.Color.Gray
            Me.France_Button.FlatAppearance.BorderSize = 0
            Me.France_Button.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
            Me.France_Button.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
            Me.France_Button.Name = "France_Button"
            Me.France_Button.UseVisualStyleBackColor = False
            '
            'HongKong_Button
            '
            Me.HongKong_Button.BackColor = System.Drawing.Color.Transparent
            resources.ApplyResources(Me.HongKong_Button, "HongKong_Button")
            Me.HongKong_Button.FlatAppearance.BorderColor = System.Drawing.Color.Gray
            Me.HongKong_Button.FlatAppearance.BorderSize = 0
            Me.HongKong_Button.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
            Me.HongKong_Button.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
            Me.HongKong_Button.Name = "HongKong_Button"
            Me.HongKong_Button.UseVisualStyleBackColor = False
            '
            'India_Button
            '
            Me.India_Button.BackColor = System.Drawing.Color.Transparent
            resources.ApplyResources(Me.India_Button, "India_Button")
            Me.India_Button.FlatAppearance.BorderColor = System.Drawing.Color.Gray
            Me.India_Button.FlatAppearance.BorderSize = 0
            Me.India_Button.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
            Me.India_Button.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
            Me.India_Button.Name = "India_Button"
            Me.India_Button.UseVisualStyleBackColor = False
            '
            'Italy_Button
            '
            Me.Italy_Button.BackColor = System.Drawing.Color.Transparent
            resources.ApplyResources(Me.Italy_Button, "Italy_Button")
            Me.Italy_Button.FlatAppearance.BorderColor = System.Drawing.Color.Gray
            Me.Italy_Button.FlatAppearance.BorderSize = 0
            Me.Italy_Button.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
            Me.Italy_Button.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
            Me.Italy_Button.Name = "Italy_Button"
            Me.Italy_Button.UseVisualStyleBackColor = False
            '
            'Luxembourg_Btn1
            '
            Me.Luxembourg_Btn1.BackColor = System.Drawing.Color.Transparent
            resources.ApplyResources(Me.Luxembourg_Btn1, "Luxembourg_Btn1")
            Me.Luxembourg_Btn1.FlatAppearance.BorderColor = System.Drawing.Color.Gray
            Me.Luxembourg_Btn1.FlatAppearance.BorderSize = 0
            Me.Luxembourg_Btn1.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
            Me.Luxembourg_Btn1.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
            Me.Luxembourg_Btn1.Name = "Luxembourg_Btn1"
            Me.Luxembourg_Btn1.UseVisualStyleBackColor = False
            '
            'Random_Button
            '
            Me.Random_Button.BackColor = System.Drawing.Color.Transparent
            resources.ApplyResources(Me.Random_Button, "Random_Button")
            Me.Random_Button.FlatAppearance.BorderColor = System.Drawing.Color.Gray
            Me.Random_Button.FlatAppearance.BorderSize = 0
            Me.Random_Button.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
            Me.Random_Button.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
            Me.Random_Button.Name = "Random_Button"
            Me.Random_Button.UseVisualStyleBackColor = False
            '
            'Russia_Button
            '
            Me.Russia_Button.BackColor = System.Drawing.Color.Transparent
            resources.ApplyResources(Me.Russia_Button, "Russia_Button")
            Me.Russia_Button.FlatAppearance.BorderColor = System.Drawing.Color.Gray
            Me.Russia_Button.FlatAppearance.BorderSize = 0
            Me.Russia_Button.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
            Me.Russia_Button.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
            Me.Russia_Button.Name = "Russia_Button"
            Me.Russia_Button.UseVisualStyleBackColor = False
            '
            'Singapore_Button
            '
            Me.Singapore_Button.BackColor = System.Drawing.Color.Transparent
            resources.ApplyResources(Me.Singapore_Button, "Singapore_Button")
            Me.Singapore_Button.FlatAppearance.BorderColor = System.Drawing.Color.Gray
            Me.Singapore_Button.FlatAppearance.BorderSize = 0
            Me.Singapore_Button.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
            Me.Singapore_Button.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
            Me.Singapore_Button.Name = "Singapore_Button"
            Me.Singapore_Button.UseVisualStyleBackColor = False
            '
            'Spain_Button
            '
            Me.Spain_Button.BackColor = System.Drawing.Color.Transparent
            resources.ApplyResources(Me.Spain_Button, "Spain_Button")
            Me.Spain_Button.FlatAppearance.BorderColor = System.Drawing.Color.Gray
            Me.Spain_Button.FlatAppearance.BorderSize = 0
            Me.Spain_Button.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
            Me.Spain_Button.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
            Me.Spain_Button.Name = "Spain_Button"
            Me.Spain_Button.UseVisualStyleBackColor = False
            '
            'Sweden_Button
            '
            Me.Sweden_Button.BackColor = System.Drawing.Color.Transparent
            resources.ApplyResources(Me.Sweden_Button, "Sweden_Button")
            Me.Sweden_Button.FlatAppearance.BorderColor = System.Drawing.Color.Gray
            Me.Sweden_Button.FlatAppearance.BorderSize = 0
            Me.Sweden_Button.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
            Me.Sweden_Button.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
            Me.Sweden_Button.Name = "Sweden_Button"
            Me.Sweden_Button.UseVisualStyleBackColor = False
            '
            'Swiss_Button
            '
            Me.Swiss_Button.BackColor = System.Drawing.Color.Transparent
            resources.ApplyResources(Me.Swiss_Button, "Swiss_Button")
            Me.Swiss_Button.FlatAppearance.BorderColor = System.Drawing.Color.Gray
            Me.Swiss_Button.FlatAppearance.BorderSize = 0
            Me.Swiss_Button.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
            Me.Swiss_Button.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
            Me.Swiss_Button.Name = "Swiss_Button"
            Me.Swiss_Button.UseVisualStyleBackColor = False
            '
            'Turkey_Button
            '
            Me.Turkey_Button.BackColor = System.Drawing.Color.Transparent
            resources.ApplyResources(Me.Turkey_Button, "Turkey_Button")
            Me.Turkey_Button.FlatAppearance.BorderColor = System.Drawing.Color.Gray
            Me.Turkey_Button.FlatAppearance.BorderSize = 0
            Me.Turkey_Button.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
            Me.Turkey_Button.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
            Me.Turkey_Button.Name = "Turkey_Button"
            Me.Turkey_Button.UseVisualStyleBackColor = False
            '
            'uk_Button
            '
            Me.uk_Button.BackColor = System.Drawing.Color.Transparent
            resources.ApplyResources(Me.uk_Button, "uk_Button")
            Me.uk_Button.FlatAppearance.BorderColor = System.Drawing.Color.Gray
            Me.uk_Button.FlatAppearance.BorderSize = 0
            Me.uk_Button.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
            Me.uk_Button.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
            Me.uk_Button.Name = "uk_Button"
            Me.uk_Button.UseVisualStyleBackColor = False
            '
            'usa_Button
            '
            Me.usa_Button.BackColor = System.Drawing.Color.Transparent
            resources.ApplyResources(Me.usa_Button, "usa_Button")
            Me.usa_Button.FlatAppearance.BorderColor = System.Drawing.Color.Gray
            Me.usa_Button.FlatAppearance.BorderSize = 0
            Me.usa_Button.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
            Me.usa_Button.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
            Me.usa_Button.Name = "usa_Button"
            Me.usa_Button.UseVisualStyleBackColor = False
            '
            'Australia_Button
            '
            Me.Australia_Button.BackColor = System.Drawing.Color.Transparent
            resources.ApplyResources(Me.Australia_Button, "Australia_Button")
            Me.Australia_Button.FlatAppearance.BorderColor = System.Drawing.Color.Gray
            Me.Australia_Button.FlatAppearance.BorderSize = 0
            Me.Australia_Button.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
            Me.Australia_Button.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
            Me.Australia_Button.Name = "Australia_Button"
            Me.Australia_Button.UseVisualStyleBackColor = False
            '
            'lblrandom
            '
            Me.lblrandom.BackColor = System.Drawing.Color.Transparent
            resources.ApplyResources(Me.lblrandom, "lblrandom")
            Me.lblrandom.Name = "lblrandom"
            '
            'lblusa
            '
            Me.lblusa.BackColor = System.Drawing.Color.Transparent
            resources.ApplyResources(Me.lblusa, "lblusa")
            Me.lblusa.Name = "lblusa"
            '
            'lblcanada
            '
            Me.lblcanada.BackColor = System.Drawing.Color.Transparent
            resources.ApplyResources(Me.lblcanada, "lblcanada")
            Me.lblcanada.Name = "lblcanada"
            '
            'lblaustralia
            '
            Me.lblaustralia.BackColor = System.Drawing.Color.Transparent
            resources.ApplyResources(Me.lblaustralia, "lblaustralia")
            Me.lblaustralia.Name = "lblaustralia"
            '
            'lbluk
            '
            Me.lbluk.BackColor = System.Drawing.Color.Transparent
            resources.ApplyResources(Me.lbluk, "lbluk")
            Me.lbluk.Name = "lbluk"
            '
            'lblfrance
            '
            Me.lblfrance.BackColor = System.Drawing.Color.Transparent
            resources.ApplyResources(Me.lblfrance, "lblfrance")
            Me.lblfrance.Name = "lblfrance"
            '
            'lblspain
            '
            Me.lblspain.BackColor = System.Drawing.Color.Transparent
            resources.ApplyResources(Me.lblspain, "lblspain")
            Me.lblspain.Name = "lblspain"
            '
            'lblitaly
            '
            Me.lblitaly.BackColor = System.Drawing.Color.Transparent
            resources.ApplyResources(Me.lblitaly, "lblitaly")
            Me.lblitaly.Name = "lblitaly"
            '
            'lblswiss
            '
            Me.lblswiss.BackColor = System.Drawing.Color.Transparent
            resources.ApplyResources(Me.lblswiss, "lblswiss")
            Me.lblswiss.Name = "lblswiss"
            '
            'lblnetherlands
            '
            Me.lblnetherlands.BackColor = System.Drawing.Color.Transparent
            resources.ApplyResources(Me.lblnetherlands, "lblnetherlands")
            Me.lblnetherlands.Name = "lblnetherlands"
            '
            'lblsweden
            '
            Me.lblsweden.BackColor = System.Drawing.Color.Transparent
            resources.ApplyResources(Me.lblsweden, "lblsweden")
            Me.lblsweden.Name = "lblsweden"
            '
            'lblgermany
            '
            Me.lblgermany.BackColor = System.Drawing.Color.Transparent
            resources.ApplyResources(Me.lblgermany, "lblgermany")
            Me.lblgermany.Name = "lblgermany"
            '
            'lblhongkong
            '
            Me.lblhongkong.BackColor = System.Drawing.Color.Transparent
            resources.ApplyResources(Me.lblhongkong, "lblhongkong")
            Me.lblhongkong.Name = "lblhongkong"
            '
            'lblsingapore
            '
            Me.lblsingapore.BackColor = System.Drawing.Color.Transparent
            resources.ApplyResources(Me.lblsingapore, "lblsingapore")
            Me.lblsingapore.Name = "lblsingapore"
            '
            'lblindia
            '
            Me.lblindia.BackColor = System.Drawing.Color.Transparent
            resources.ApplyResources(Me.lblindia, "lblindia")
            Me.lblindia.Name = "lblindia"
            '
            'lblegypt
            '
            Me.lblegypt.BackColor = System.Drawing.Color.Transparent
            resources.ApplyResources(Me.lblegypt, "lblegypt")
            Me.lblegypt.Name = "lblegypt"
            '
            'lblturkey
            '
            Me.lblturkey.BackColor = System.Drawing.Color.Transparent
            resources.ApplyResources(Me.lblturkey, "lblturkey")
            Me.lblturkey.Name = "lblturkey"
            '
            'lblrussia
            '
            Me.lblrussia.BackColor = System.Drawing.Color.Transparent
            resources.ApplyResources(Me.lblrussia, "lblrussia")
            Me.lblrussia.Name = "lblrussia"
            '
            'Germany_Button
            '
            Me.Germany_Button.BackColor = System.Drawing.Color.Transparent
            resources.ApplyResources(Me.Germany_Button, "Germany_Button")
            Me.Germany_Button.FlatAppearance.BorderColor = System.Drawing.Color.Gray
            Me.Germany_Button.FlatAppearance.BorderSize = 0
            Me.Germany_Button.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
            Me.Germany_Button.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
            Me.Germany_Button.Name = "Germany_Button"
            Me.Germany_Button.UseVisualStyleBackColor = False
            '
            'Buy1month
            '
            Me.Buy1month.BackColor = System.Drawing.Color.Transparent
            resources.ApplyResources(Me.Buy1month, "Buy1month")
            Me.Buy1month.FlatAppearance.BorderColor = System.Drawing.Color.Gray
            Me.Buy1month.FlatAppearance.BorderSize = 0
            Me.Buy1month.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
            Me.Buy1month.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
            Me.Buy1month.Name = "Buy1month"
            Me.Buy1month.UseVisualStyleBackColor = False
            '
            'Buy6months
            '
            Me.Buy6months.BackColor = System.Drawing.Color.Transparent
            resources.ApplyResources(Me.Buy6months, "Buy6months")
            Me.Buy6months.FlatAppearance.BorderColor = System.Drawing.Color.Gray
            Me.Buy6months.FlatAppearance.BorderSize = 0
            Me.Buy6months.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
            Me.Buy6months.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
            Me.Buy6months.Name = "Buy6months"
            Me.Buy6months.UseVisualStyleBackColor = False
            '
            'Buy1year
            '
            Me.Buy1year.BackColor = System.Drawing.Color.Transparent
            resources.ApplyResources(Me.Buy1year, "Buy1year")
            Me.Buy1year.FlatAppearance.BorderColor = System.Drawing.Color.Gray
            Me.Buy1year.FlatAppearance.BorderSize = 0
            Me.Buy1year.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
            Me.Buy1year.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
            Me.Buy1year.Name = "Buy1year"
            Me.Buy1year.UseVisualStyleBackColor = False
            '
            'Japan_Button
            '
            Me.Japan_Button.BackColor = System.Drawing.Color.Transparent
            resources.ApplyResources(Me.Japan_Button, "Japan_Button")
            Me.Japan_Button.FlatAppearance.BorderColor = System.Drawing.Color.Gray
            Me.Japan_Button.FlatAppearance.BorderSize = 0
            Me.Japan_Button.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
            Me.Japan_Button.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
            Me.Japan_Button.Name = "Japan_Button"
            Me.Japan_Button.UseVisualStyleBackColor = False
            '
            'lbljapan
            '
            Me.lbljapan.BackColor = System.Drawing.Color.Transparent
            resources.ApplyResources(Me.lbljapan, "lbljapan")
            Me.lbljapan.Name = "lbljapan"
            '
            'TorrentCheck
            '
            Me.TorrentCheck.Interval = 3000
            '
            'ProxyCheck
            '
            Me.ProxyCheck.Enabled = True
            Me.ProxyCheck.Interval = 500
            '
            'lblromanian
            '
            Me.lblromanian.BackColor = System.Drawing.Color.Transparent
            resources.ApplyResources(Me.lblromanian, "lblromanian")
            Me.lblromanian.Name = "lblromanian"
            '
            'Romania_Button
            '
            Me.Romania_Button.BackColor = System.Drawing.Color.Transparent
            resources.ApplyResources(Me.Romania_Button, "Romania_Button")
            Me.Romania_Button.FlatAppearance.BorderColor = System.Drawing.Color.Gray
            Me.Romania_Button.FlatAppearance.BorderSize = 0
            Me.Romania_Button.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
            Me.Romania_Button.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
            Me.Romania_Button.Name = "Romania_Button"
            Me.Romania_Button.UseVisualStyleBackColor = False
            '
            'Button1
            '
            Me.Button1.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(94, Byte), Integer), CType(CType(125, Byte), Integer))
            resources.ApplyResources(Me.Button1, "Button1")
            Me.Button1.ForeColor = System.Drawing.Color.White
            Me.Button1.Name = "Button1"
            Me.Button1.UseVisualStyleBackColor = False
            '
            'Stop_Button
            '
            Me.Stop_Button.BackColor = System.Drawing.Color.Transparent
            resources.ApplyResources(Me.Stop_Button, "Stop_Button")
            Me.Stop_Button.FlatAppearance.BorderColor = System.Drawing.Color.Gray
            Me.Stop_Button.FlatAppearance.BorderSize = 0
            Me.Stop_Button.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
            Me.Stop_Button.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
            Me.Stop_Button.Name = "Stop_Button"
            Me.Stop_Button.UseVisualStyleBackColor = False
            '
            'Change_to
            '
            resources.ApplyResources(Me.Change_to, "Change_to")
            Me.Change_to.Name = "Change_to"
            '
            'Button2
            '
            resources.ApplyResources(Me.Button2, "Button2")
            Me.Button2.Name = "Button2"
            Me.Button2.UseVisualStyleBackColor = True
            '
            'Netherlands_Button
            '
            Me.Netherlands_Button.BackColor = System.Drawing.Color.Transparent
            resources.ApplyResources(Me.Netherlands_Button, "Netherlands_Button")
            Me.Netherlands_Button.FlatAppearance.BorderColor = System.Drawing.Color.Gray
            Me.Netherlands_Button.FlatAppearance.BorderSize = 0
            Me.Netherlands_Button.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
            Me.Netherlands_Button.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
            Me.Netherlands_Button.Name = "Netherlands_Button"
            Me.Netherlands_Button.UseVisualStyleBackColor = False
            '
            'Bulgaria_Button1
            '
            Me.Bulgaria_Button1.BackColor = System.Drawing.Color.Transparent
            resources.ApplyResources(Me.Bulgaria_Button1, "Bulgaria_Button1")
            Me.Bulgaria_Button1.FlatAppearance.BorderColor = System.Drawing.Color.Gray
            Me.Bulgaria_Button1.FlatAppearance.BorderSize = 0
            Me.Bulgaria_Button1.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
            Me.Bulgaria_Button1.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
            Me.Bulgaria_Button1.Name = "Bulgaria_Button1"
            Me.Bulgaria_Button1.UseVisualStyleBackColor = False
            '
            'lbl_bulgaria
            '
            Me.lbl_bulgaria.BackColor = System.Drawing.Color.Transparent
            resources.ApplyResources(Me.lbl_bulgaria, "lbl_bulgaria")
            Me.lbl_bulgaria.Name = "lbl_bulgaria"
            '
            'lbl_luxemburg
            '
            Me.lbl_luxemburg.BackColor = System.Drawing.Color.Transparent
            resources.ApplyResources(Me.lbl_luxemburg, "lbl_luxemburg")
            Me.lbl_luxemburg.Name = "lbl_luxemburg"
            '
            'Mail1Click_Button1
            '
            Me.Mail1Click_Button1.BackColor = System.Drawing.Color.Transparent
            resources.ApplyResources(Me.Mail1Click_Button1, "Mail1Click_Button1")
            Me.Mail1Click_Button1.FlatAppearance.BorderColor = System.Drawing.Color.Gray
            Me.Mail1Click_Button1.FlatAppearance.BorderSize = 0
            Me.Mail1Click_Button1.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
            Me.Mail1Click_Button1.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
            Me.Mail1Click_Button1.Name = "Mail1Click_Button1"
            Me.Mail1Click_Button1.UseVisualStyleBackColor = False
            '
            'Panel1
            '
            resources.ApplyResources(Me.Panel1, "Panel1")
            Me.Panel1.BackColor = System.Drawing.Color.Transparent
            Me.Panel1.Controls.Add(Me.Random_LBL)
            Me.Panel1.Controls.Add(Me.AFRICA_lbl)
            Me.Panel1.Controls.Add(Me.AUSTRALIA_lbl)
            Me.Panel1.Controls.Add(Me.ASIA_lbl)
            Me.Panel1.Controls.Add(Me.lbl_bulgaria)
            Me.Panel1.Controls.Add(Me.Bulgaria_Button1)
            Me.Panel1.Controls.Add(Me.lblpanama)
            Me.Panel1.Controls.Add(Me.lblhungary)
            Me.Panel1.Controls.Add(Me.Hungary_Button)
            Me.Panel1.Controls.Add(Me.Panama_Button)
            Me.Panel1.Controls.Add(Me.lbljapan)
            Me.Panel1.Controls.Add(Me.lblrandom)
            Me.Panel1.Controls.Add(Me.lblaustria)
            Me.Panel1.Controls.Add(Me.Random_Button)
            Me.Panel1.Controls.Add(Me.Japan_Button)
            Me.Panel1.Controls.Add(Me.SA_lbl)
            Me.Panel1.Controls.Add(Me.lblaustralia)
            Me.Panel1.Controls.Add(Me.lblegypt)
            Me.Panel1.Controls.Add(Me.Austria_Button)
            Me.Panel1.Controls.Add(Me.Australia_Button)
            Me.Panel1.Controls.Add(Me.lblpoland)
            Me.Panel1.Controls.Add(Me.lblrussia)
            Me.Panel1.Controls.Add(Me.lblindia)
            Me.Panel1.Controls.Add(Me.Poland_Button)
            Me.Panel1.Controls.Add(Me.Egypt_Button)
            Me.Panel1.Controls.Add(Me.lbliceland)
            Me.Panel1.Controls.Add(Me.Russia_Button)
            Me.Panel1.Controls.Add(Me.lblchile)
            Me.Panel1.Controls.Add(Me.Iceland_Button)
            Me.Panel1.Controls.Add(Me.HongKong_Button)
            Me.Panel1.Controls.Add(Me.lblcz)
            Me.Panel1.Controls.Add(Me.lblturkey)
            Me.Panel1.Controls.Add(Me.Czech_Btn)
            Me.Panel1.Controls.Add(Me.Singapore_Button)
            Me.Panel1.Controls.Add(Me.WE_lbl)
            Me.Panel1.Controls.Add(Me.lblsingapore)
            Me.Panel1.Controls.Add(Me.Luxembourg_Btn1)
            Me.Panel1.Controls.Add(Me.India_Button)
            Me.Panel1.Controls.Add(Me.lbl_luxemburg)
            Me.Panel1.Controls.Add(Me.lblhongkong)
            Me.Panel1.Controls.Add(Me.uk_Button)
            Me.Panel1.Controls.Add(Me.Turkey_Button)
            Me.Panel1.Controls.Add(Me.Netherlands_Button)
            Me.Panel1.Controls.Add(Me.Chile_Button)
            Me.Panel1.Controls.Add(Me.lbluk)
            Me.Panel1.Controls.Add(Me.France_Button)
            Me.Panel1.Controls.Add(Me.NA_lbl)
            Me.Panel1.Controls.Add(Me.lblcanada)
            Me.Panel1.Controls.Add(Me.lblfrance)
            Me.Panel1.Controls.Add(Me.lblusa)
            Me.Panel1.Controls.Add(Me.Romania_Button)
            Me.Panel1.Controls.Add(Me.Canada_Button)
            Me.Panel1.Controls.Add(Me.lblromanian)
            Me.Panel1.Controls.Add(Me.Germany_Button)
            Me.Panel1.Controls.Add(Me.usa_Button)
            Me.Panel1.Controls.Add(Me.lblgermany)
            Me.Panel1.Controls.Add(Me.Italy_Button)
            Me.Panel1.Controls.Add(Me.lblitaly)
            Me.Panel1.Controls.Add(Me.Spain_Button)
            Me.Panel1.Controls.Add(Me.lblspain)
            Me.Panel1.Controls.Add(Me.Sweden_Button)
            Me.Panel1.Controls.Add(Me.lblsweden)
            Me.Panel1.Controls.Add(Me.lblnetherlands)
            Me.Panel1.Controls.Add(Me.Swiss_Button)
            Me.Panel1.Controls.Add(Me.lblswiss)
            Me.Panel1.Name = "Panel1"
            '
            'Random_LBL
            '
            resources.ApplyResources(Me.Random_LBL, "Random_LBL")
            Me.Random_LBL.Name = "Random_LBL"
            '
            'AFRICA_lbl
            '
            resources.ApplyResources(Me.AFRICA_lbl, "AFRICA_lbl")
            Me.AFRICA_lbl.Name = "AFRICA_lbl"
            '
            'AUSTRALIA_lbl
            '
            resources.ApplyResources(Me.AUSTRALIA_lbl, "AUSTRALIA_lbl")
            Me.AUSTRALIA_lbl.Name = "AUSTRALIA_lbl"
            '
            'ASIA_lbl
            '
            resources.ApplyResources(Me.ASIA_lbl, "ASIA_lbl")
            Me.ASIA_lbl.Name = "ASIA_lbl"
            '
            'lblpanama
            '
            Me.lblpanama.BackColor = System.Drawing.Color.Transparent
            resources.ApplyResources(Me.lblpanama, "lblpanama")
            Me.lblpanama.Name = "lblpanama"
            '
            'lblhungary
            '
            Me.lblhungary.BackColor = System.Drawing.Color.Transparent
            resources.ApplyResources(Me.lblhungary, "lblhungary")
            Me.lblhungary.Name = "lblhungary"
            '
            'Hungary_Button
            '
            Me.Hungary_Button.BackColor = System.Drawing.Color.Transparent
            resources.ApplyResources(Me.Hungary_Button, "Hungary_Button")
            Me.Hungary_Button.FlatAppearance.BorderColor = System.Drawing.Color.Gray
            Me.Hungary_Button.FlatAppearance.BorderSize = 0
            Me.Hungary_Button.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
            Me.Hungary_Button.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
            Me.Hungary_Button.Name = "Hungary_Button"
            Me.Hungary_Button.UseVisualStyleBackColor = False
            '
            'Panama_Button
            '
            Me.Panama_Button.BackColor = System.Drawing.Color.Transparent
            resources.ApplyResources(Me.Panama_Button, "Panama_Button")
            Me.Panama_Button.FlatAppearance.BorderColor = System.Drawing.Color.Gray
            Me.Panama_Button.FlatAppearance.BorderSize = 0
            Me.Panama_Button.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
            Me.Panama_Button.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
            Me.Panama_Button.Name = "Panama_Button"
            Me.Panama_Button.UseVisualStyleBackColor = False
            '
            'lblaustria
            '
            Me.lblaustria.BackColor = System.Drawing.Color.Transparent
            resources.ApplyResources(Me.lblaustria, "lblaustria")
            Me.lblaustria.Name = "lblaustria"
            '
            'SA_lbl
            '
            resources.ApplyResources(Me.SA_lbl, "SA_lbl")
            Me.SA_lbl.Name = "SA_lbl"
            '
            'Austria_Button
            '
            Me.Austria_Button.BackColor = System.Drawing.Color.Transparent
            resources.ApplyResources(Me.Austria_Button, "Austria_Button")
            Me.Austria_Button.FlatAppearance.BorderColor = System.Drawing.Color.Gray
            Me.Austria_Button.FlatAppearance.BorderSize = 0
            Me.Austria_Button.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
            Me.Austria_Button.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
            Me.Austria_Button.Name = "Austria_Button"
            Me.Austria_Button.UseVisualStyleBackColor = False
            '
            'lblpoland
            '
            Me.lblpoland.BackColor = System.Drawing.Color.Transparent
            resources.ApplyResources(Me.lblpoland, "lblpoland")
            Me.lblpoland.Name = "lblpoland"
            '
            'Poland_Button
            '
            Me.Poland_Button.BackColor = System.Drawing.Color.Transparent
            resources.ApplyResources(Me.Poland_Button, "Poland_Button")
            Me.Poland_Button.FlatAppearance.BorderColor = System.Drawing.Color.Gray
            Me.Poland_Button.FlatAppearance.BorderSize = 0
            Me.Poland_Button.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
            Me.Poland_Button.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
            Me.Poland_Button.Name = "Poland_Button"
            Me.Poland_Button.UseVisualStyleBackColor = False
            '
            'lbliceland
            '
            Me.lbliceland.BackColor = System.Drawing.Color.Transparent
            resources.ApplyResources(Me.lbliceland, "lbliceland")
            Me.lbliceland.Name = "lbliceland"
            '
            'lblchile
            '
            Me.lblchile.BackColor = System.Drawing.Color.Transparent
            resources.ApplyResources(Me.lblchile, "lblchile")
            Me.lblchile.Name = "lblchile"
            '
            'Iceland_Button
            '
            Me.Iceland_Button.BackColor = System.Drawing.Color.Transparent
            resources.ApplyResources(Me.Iceland_Button, "Iceland_Button")
            Me.Iceland_Button.FlatAppearance.BorderColor = System.Drawing.Color.Gray
            Me.Iceland_Button.FlatAppearance.BorderSize = 0
            Me.Iceland_Button.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
            Me.Iceland_Button.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
            Me.Iceland_Button.Name = "Iceland_Button"
            Me.Iceland_Button.UseVisualStyleBackColor = False
            '
            'lblcz
            '
            Me.lblcz.BackColor = System.Drawing.Color.Transparent
            resources.ApplyResources(Me.lblcz, "lblcz")
            Me.lblcz.Name = "lblcz"
            '
            'Czech_Btn
            '
            Me.Czech_Btn.BackColor = System.Drawing.Color.Transparent
            resources.ApplyResources(Me.Czech_Btn, "Czech_Btn")
            Me.Czech_Btn.FlatAppearance.BorderColor = System.Drawing.Color.Gray
            Me.Czech_Btn.FlatAppearance.BorderSize = 0
            Me.Czech_Btn.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
            Me.Czech_Btn.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
            Me.Czech_Btn.Name = "Czech_Btn"
            Me.Czech_Btn.UseVisualStyleBackColor = False
            '
            'WE_lbl
            '
            resources.ApplyResources(Me.WE_lbl, "WE_lbl")
            Me.WE_lbl.Name = "WE_lbl"
            '
            'Chile_Button
            '
            Me.Chile_Button.BackColor = System.Drawing.Color.Transparent
            resources.ApplyResources(Me.Chile_Button, "Chile_Button")
            Me.Chile_Button.FlatAppearance.BorderColor = System.Drawing.Color.Gray
            Me.Chile_Button.FlatAppearance.BorderSize = 0
            Me.Chile_Button.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
            Me.Chile_Button.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
            Me.Chile_Button.Name = "Chile_Button"
            Me.Chile_Button.UseVisualStyleBackColor = False
            '
            'NA_lbl
            '
            resources.ApplyResources(Me.NA_lbl, "NA_lbl")
            Me.NA_lbl.Name = "NA_lbl"
            '
            'Form1
            '
            Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
            Me.BackColor = System.Drawing.Color.White
            resources.ApplyResources(Me, "$this")
            Me.Controls.Add(Me.Panel1)
            Me.Controls.Add(Me.Mail1Click_Button1)
            Me.Controls.Add(Me.Button2)
            Me.Controls.Add(Me.Change_to)
            Me.Controls.Add(Me.Stop_Button)
            Me.Controls.Add(Me.Button1)
            Me.Controls.Add(Me.Buy1year)
            Me.Controls.Add(Me.Buy6months)
            Me.Controls.Add(Me.Buy1month)
            Me.Controls.Add(Me.UnlimitedData)
            Me.Controls.Add(Me.WorldRandom)
            Me.Controls.Add(Me.ClickOnFlag)
            Me.Controls.Add(Me.VoipOneClick_Button1)
            Me.Controls.Add(Me.Info_Button1)
            Me.Controls.Add(Me.Twitter_Button1)
            Me.Controls.Add(Me.Facebook_button1)
            Me.Controls.Add(Me.MainScreenTitle)
            Me.Controls.Add(Me.PictureBox1)
            Me.Controls.Add(Me.lipaddress)
            Me.Controls.Add(Me.lexpiringdate)
            Me.Controls.Add(Me.lstatus)
            Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
            Me.MaximizeBox = False
            Me.Name = "Form1"
            CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
            Me.ContextMenuStrip1.ResumeLayout(False)
            Me.Panel1.ResumeLayout(False)
            Me.Panel1.PerformLayout()
            Me.ResumeLayout(False)
            Me.PerformLayout()

        End Sub
    End Class
End Namespace
