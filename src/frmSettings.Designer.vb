Partial Class frmSettings
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.tabControlMain = New System.Windows.Forms.TabControl()
        Me.tabMyobConnection = New System.Windows.Forms.TabPage()
        Me.grbMyobLocal = New System.Windows.Forms.GroupBox()
        Me.txtMyobLocalApiUrl = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.rdbUseMyobLocal = New System.Windows.Forms.RadioButton()
        Me.rdbUseMyobCloud = New System.Windows.Forms.RadioButton()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.chkMyobNeedAuthorized = New System.Windows.Forms.CheckBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.lblCompanyName = New System.Windows.Forms.Label()
        Me.btnMyobCompanyFile = New System.Windows.Forms.Button()
        Me.txtMyobCompanyFile = New System.Windows.Forms.TextBox()
        Me.lblMyobCompanyFileLabel = New System.Windows.Forms.Label()
        Me.txtMyobPassword = New System.Windows.Forms.TextBox()
        Me.lblMyobUsernameLabel = New System.Windows.Forms.Label()
        Me.lblMyobPasswordLabel = New System.Windows.Forms.Label()
        Me.txtMyobUsername = New System.Windows.Forms.TextBox()
        Me.grbMyobDeveloper = New System.Windows.Forms.GroupBox()
        Me.btnLoginToMyOB = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtMyobDeveloperKey = New System.Windows.Forms.TextBox()
        Me.txtMyobDeveloperSecret = New System.Windows.Forms.TextBox()
        Me.tabXeroConnection = New System.Windows.Forms.TabPage()
        Me.grbDeveloperXero20 = New System.Windows.Forms.GroupBox()
        Me.chkXeroOAuth20EnablePayrollAU = New System.Windows.Forms.CheckBox()
        Me.txtXeroOAuth20TenantID = New System.Windows.Forms.TextBox()
        Me.lblXeroOAuth20TenantName = New System.Windows.Forms.Label()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.btnBrowseTenantID = New System.Windows.Forms.Button()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.txtXeroOAuth20RedirectURL = New System.Windows.Forms.TextBox()
        Me.txtXeroOAuth20ClientSecret = New System.Windows.Forms.TextBox()
        Me.btnLoginToXero = New System.Windows.Forms.Button()
        Me.txtXeroOAuth20ClientID = New System.Windows.Forms.TextBox()
        Me.rdbXeroUseOAuth20 = New System.Windows.Forms.RadioButton()
        Me.rdbXeroUseOAuth10 = New System.Windows.Forms.RadioButton()
        Me.grbDeveloperXero10 = New System.Windows.Forms.GroupBox()
        Me.txtXeroCertificate = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.txtXeroBaseURL = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.btnXeroCertificate = New System.Windows.Forms.Button()
        Me.btnTestXeroConnection = New System.Windows.Forms.Button()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.txtXeroDeveloperKey = New System.Windows.Forms.TextBox()
        Me.txtXeroDeveloperSecret = New System.Windows.Forms.TextBox()
        Me.tabReckon = New System.Windows.Forms.TabPage()
        Me.rdbUseReckonAccDesktop = New System.Windows.Forms.RadioButton()
        Me.rdbUseReckonAccHosted = New System.Windows.Forms.RadioButton()
        Me.grbRecAccDesktop = New System.Windows.Forms.GroupBox()
        Me.lnkReckonAccHelp = New System.Windows.Forms.LinkLabel()
        Me.btnReckonAccAllowAccess = New System.Windows.Forms.Button()
        Me.lblReckonAccCompanyName = New System.Windows.Forms.Label()
        Me.btnReckonAccCompanyFile = New System.Windows.Forms.Button()
        Me.txtReckonAccCompanyFile = New System.Windows.Forms.TextBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.grbRecAccHosted = New System.Windows.Forms.GroupBox()
        Me.btnReckonAccHostedAllowAccess = New System.Windows.Forms.Button()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.lblReckonAccHostedCompanyName = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.txtReckonAccHostedClientSecret = New System.Windows.Forms.TextBox()
        Me.txtReckonAccHostedClientID = New System.Windows.Forms.TextBox()
        Me.txtReckonAccHostedRedirectURL = New System.Windows.Forms.TextBox()
        Me.txtReckonAccHostedAPIUrl = New System.Windows.Forms.TextBox()
        Me.txtReckonAccHostedCompanyFile = New System.Windows.Forms.TextBox()
        Me.txtReckonAccHostedUsername = New System.Windows.Forms.TextBox()
        Me.txtReckonAccHostedPassword = New System.Windows.Forms.TextBox()
        Me.tabSage50 = New System.Windows.Forms.TabPage()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.btnSage50PayrollFolderPath = New System.Windows.Forms.Button()
        Me.txtSage50PayrollFolderPath = New System.Windows.Forms.TextBox()
        Me.btnSage50PayrollTestConnection = New System.Windows.Forms.Button()
        Me.btnSage50PayrollSelectCompany = New System.Windows.Forms.Button()
        Me.lblSage50PayrollCompanyFilePath = New System.Windows.Forms.Label()
        Me.lblSage50PayrollCompanyName = New System.Windows.Forms.Label()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.txtSage50PayrollPass = New System.Windows.Forms.TextBox()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.txtSage50PayrollUsername = New System.Windows.Forms.TextBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.btnSage50AccFolderPath = New System.Windows.Forms.Button()
        Me.txtSage50AccFolderPath = New System.Windows.Forms.TextBox()
        Me.btnSage50AccTestConnection = New System.Windows.Forms.Button()
        Me.btnSage50AccSelectCompany = New System.Windows.Forms.Button()
        Me.lblSage50AccCompanyFilePath = New System.Windows.Forms.Label()
        Me.lblSage50AccCompanyName = New System.Windows.Forms.Label()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.txtSage50AccPass = New System.Windows.Forms.TextBox()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.txtSage50AccUsername = New System.Windows.Forms.TextBox()
        Me.tabBrivoRix = New System.Windows.Forms.TabPage()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.lblBrivoRixSyncDataStatus = New System.Windows.Forms.Label()
        Me.btnBrivoRixManuallySycData = New System.Windows.Forms.Button()
        Me.dtpBrivoRixScheduleAt = New System.Windows.Forms.DateTimePicker()
        Me.Label32 = New System.Windows.Forms.Label()
        Me.grbDatabase = New System.Windows.Forms.GroupBox()
        Me.btnBrivoRixTestDBConnection = New System.Windows.Forms.Button()
        Me.rdbBrivoRixUseSQLAuth = New System.Windows.Forms.RadioButton()
        Me.Label27 = New System.Windows.Forms.Label()
        Me.rdbBrivoRixUseWindowsAuth = New System.Windows.Forms.RadioButton()
        Me.txtBrivoRixServerName = New System.Windows.Forms.TextBox()
        Me.txtBrivoRixConnectionTimeout = New System.Windows.Forms.TextBox()
        Me.Label28 = New System.Windows.Forms.Label()
        Me.Label29 = New System.Windows.Forms.Label()
        Me.txtBrivoRixDatabase = New System.Windows.Forms.TextBox()
        Me.txtBrivoRixPassword = New System.Windows.Forms.TextBox()
        Me.Label30 = New System.Windows.Forms.Label()
        Me.Label31 = New System.Windows.Forms.Label()
        Me.txtBrivoRixUserName = New System.Windows.Forms.TextBox()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.lblPleaseWait = New System.Windows.Forms.Label()
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog()
        Me.Label33 = New System.Windows.Forms.Label()
        Me.txtReckonAccHostedSubKey = New System.Windows.Forms.TextBox()
        Me.tabControlMain.SuspendLayout()
        Me.tabMyobConnection.SuspendLayout()
        Me.grbMyobLocal.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.grbMyobDeveloper.SuspendLayout()
        Me.tabXeroConnection.SuspendLayout()
        Me.grbDeveloperXero20.SuspendLayout()
        Me.grbDeveloperXero10.SuspendLayout()
        Me.tabReckon.SuspendLayout()
        Me.grbRecAccDesktop.SuspendLayout()
        Me.grbRecAccHosted.SuspendLayout()
        Me.tabSage50.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.tabBrivoRix.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.grbDatabase.SuspendLayout()
        Me.SuspendLayout()
        '
        'tabControlMain
        '
        Me.tabControlMain.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tabControlMain.Controls.Add(Me.tabMyobConnection)
        Me.tabControlMain.Controls.Add(Me.tabXeroConnection)
        Me.tabControlMain.Controls.Add(Me.tabReckon)
        Me.tabControlMain.Controls.Add(Me.tabSage50)
        Me.tabControlMain.Controls.Add(Me.tabBrivoRix)
        Me.tabControlMain.Location = New System.Drawing.Point(12, 12)
        Me.tabControlMain.Name = "tabControlMain"
        Me.tabControlMain.SelectedIndex = 0
        Me.tabControlMain.Size = New System.Drawing.Size(536, 525)
        Me.tabControlMain.TabIndex = 0
        '
        'tabMyobConnection
        '
        Me.tabMyobConnection.Controls.Add(Me.grbMyobLocal)
        Me.tabMyobConnection.Controls.Add(Me.rdbUseMyobLocal)
        Me.tabMyobConnection.Controls.Add(Me.rdbUseMyobCloud)
        Me.tabMyobConnection.Controls.Add(Me.GroupBox1)
        Me.tabMyobConnection.Controls.Add(Me.grbMyobDeveloper)
        Me.tabMyobConnection.Location = New System.Drawing.Point(4, 22)
        Me.tabMyobConnection.Name = "tabMyobConnection"
        Me.tabMyobConnection.Padding = New System.Windows.Forms.Padding(3)
        Me.tabMyobConnection.Size = New System.Drawing.Size(528, 479)
        Me.tabMyobConnection.TabIndex = 1
        Me.tabMyobConnection.Text = "MYOB  Connection"
        Me.tabMyobConnection.UseVisualStyleBackColor = True
        '
        'grbMyobLocal
        '
        Me.grbMyobLocal.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grbMyobLocal.Controls.Add(Me.txtMyobLocalApiUrl)
        Me.grbMyobLocal.Controls.Add(Me.Label3)
        Me.grbMyobLocal.Location = New System.Drawing.Point(29, 169)
        Me.grbMyobLocal.Name = "grbMyobLocal"
        Me.grbMyobLocal.Size = New System.Drawing.Size(469, 41)
        Me.grbMyobLocal.TabIndex = 19
        Me.grbMyobLocal.TabStop = False
        '
        'txtMyobLocalApiUrl
        '
        Me.txtMyobLocalApiUrl.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtMyobLocalApiUrl.Location = New System.Drawing.Point(109, 15)
        Me.txtMyobLocalApiUrl.Name = "txtMyobLocalApiUrl"
        Me.txtMyobLocalApiUrl.Size = New System.Drawing.Size(341, 20)
        Me.txtMyobLocalApiUrl.TabIndex = 4
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(23, 18)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(68, 13)
        Me.Label3.TabIndex = 13
        Me.Label3.Text = "Myob's URL:"
        '
        'rdbUseMyobLocal
        '
        Me.rdbUseMyobLocal.AutoSize = True
        Me.rdbUseMyobLocal.Checked = True
        Me.rdbUseMyobLocal.Location = New System.Drawing.Point(16, 153)
        Me.rdbUseMyobLocal.Name = "rdbUseMyobLocal"
        Me.rdbUseMyobLocal.Size = New System.Drawing.Size(73, 17)
        Me.rdbUseMyobLocal.TabIndex = 3
        Me.rdbUseMyobLocal.TabStop = True
        Me.rdbUseMyobLocal.Text = "Use Local"
        Me.rdbUseMyobLocal.UseVisualStyleBackColor = True
        '
        'rdbUseMyobCloud
        '
        Me.rdbUseMyobCloud.AutoSize = True
        Me.rdbUseMyobCloud.Location = New System.Drawing.Point(16, 7)
        Me.rdbUseMyobCloud.Name = "rdbUseMyobCloud"
        Me.rdbUseMyobCloud.Size = New System.Drawing.Size(74, 17)
        Me.rdbUseMyobCloud.TabIndex = 0
        Me.rdbUseMyobCloud.Text = "Use Cloud"
        Me.rdbUseMyobCloud.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.chkMyobNeedAuthorized)
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.lblCompanyName)
        Me.GroupBox1.Controls.Add(Me.btnMyobCompanyFile)
        Me.GroupBox1.Controls.Add(Me.txtMyobCompanyFile)
        Me.GroupBox1.Controls.Add(Me.lblMyobCompanyFileLabel)
        Me.GroupBox1.Controls.Add(Me.txtMyobPassword)
        Me.GroupBox1.Controls.Add(Me.lblMyobUsernameLabel)
        Me.GroupBox1.Controls.Add(Me.lblMyobPasswordLabel)
        Me.GroupBox1.Controls.Add(Me.txtMyobUsername)
        Me.GroupBox1.Location = New System.Drawing.Point(29, 219)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(469, 141)
        Me.GroupBox1.TabIndex = 17
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Myob's detail"
        '
        'chkMyobNeedAuthorized
        '
        Me.chkMyobNeedAuthorized.AutoSize = True
        Me.chkMyobNeedAuthorized.Location = New System.Drawing.Point(26, 65)
        Me.chkMyobNeedAuthorized.Name = "chkMyobNeedAuthorized"
        Me.chkMyobNeedAuthorized.Size = New System.Drawing.Size(111, 17)
        Me.chkMyobNeedAuthorized.TabIndex = 18
        Me.chkMyobNeedAuthorized.Text = "Need Authorized?"
        Me.chkMyobNeedAuthorized.UseVisualStyleBackColor = True
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.ForeColor = System.Drawing.Color.DimGray
        Me.Label5.Location = New System.Drawing.Point(135, 66)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(214, 13)
        Me.Label5.TabIndex = 19
        Me.Label5.Text = "(Checked if your company file requires login)"
        '
        'lblCompanyName
        '
        Me.lblCompanyName.AutoSize = True
        Me.lblCompanyName.Location = New System.Drawing.Point(106, 42)
        Me.lblCompanyName.Name = "lblCompanyName"
        Me.lblCompanyName.Size = New System.Drawing.Size(122, 13)
        Me.lblCompanyName.TabIndex = 17
        Me.lblCompanyName.Text = "Unknown. Please select"
        '
        'btnMyobCompanyFile
        '
        Me.btnMyobCompanyFile.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnMyobCompanyFile.Location = New System.Drawing.Point(425, 20)
        Me.btnMyobCompanyFile.Name = "btnMyobCompanyFile"
        Me.btnMyobCompanyFile.Size = New System.Drawing.Size(25, 20)
        Me.btnMyobCompanyFile.TabIndex = 6
        Me.btnMyobCompanyFile.Text = "..."
        Me.btnMyobCompanyFile.UseVisualStyleBackColor = True
        '
        'txtMyobCompanyFile
        '
        Me.txtMyobCompanyFile.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtMyobCompanyFile.Location = New System.Drawing.Point(109, 19)
        Me.txtMyobCompanyFile.Name = "txtMyobCompanyFile"
        Me.txtMyobCompanyFile.Size = New System.Drawing.Size(310, 20)
        Me.txtMyobCompanyFile.TabIndex = 5
        '
        'lblMyobCompanyFileLabel
        '
        Me.lblMyobCompanyFileLabel.AutoSize = True
        Me.lblMyobCompanyFileLabel.Location = New System.Drawing.Point(23, 24)
        Me.lblMyobCompanyFileLabel.Name = "lblMyobCompanyFileLabel"
        Me.lblMyobCompanyFileLabel.Size = New System.Drawing.Size(73, 13)
        Me.lblMyobCompanyFileLabel.TabIndex = 15
        Me.lblMyobCompanyFileLabel.Text = "Company File:"
        '
        'txtMyobPassword
        '
        Me.txtMyobPassword.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtMyobPassword.Location = New System.Drawing.Point(109, 112)
        Me.txtMyobPassword.Name = "txtMyobPassword"
        Me.txtMyobPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtMyobPassword.Size = New System.Drawing.Size(341, 20)
        Me.txtMyobPassword.TabIndex = 8
        Me.txtMyobPassword.UseSystemPasswordChar = True
        '
        'lblMyobUsernameLabel
        '
        Me.lblMyobUsernameLabel.AutoSize = True
        Me.lblMyobUsernameLabel.Location = New System.Drawing.Point(23, 89)
        Me.lblMyobUsernameLabel.Name = "lblMyobUsernameLabel"
        Me.lblMyobUsernameLabel.Size = New System.Drawing.Size(58, 13)
        Me.lblMyobUsernameLabel.TabIndex = 11
        Me.lblMyobUsernameLabel.Text = "Username:"
        '
        'lblMyobPasswordLabel
        '
        Me.lblMyobPasswordLabel.AutoSize = True
        Me.lblMyobPasswordLabel.Location = New System.Drawing.Point(23, 115)
        Me.lblMyobPasswordLabel.Name = "lblMyobPasswordLabel"
        Me.lblMyobPasswordLabel.Size = New System.Drawing.Size(56, 13)
        Me.lblMyobPasswordLabel.TabIndex = 13
        Me.lblMyobPasswordLabel.Text = "Password:"
        '
        'txtMyobUsername
        '
        Me.txtMyobUsername.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtMyobUsername.Location = New System.Drawing.Point(109, 86)
        Me.txtMyobUsername.Name = "txtMyobUsername"
        Me.txtMyobUsername.Size = New System.Drawing.Size(341, 20)
        Me.txtMyobUsername.TabIndex = 7
        '
        'grbMyobDeveloper
        '
        Me.grbMyobDeveloper.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grbMyobDeveloper.Controls.Add(Me.btnLoginToMyOB)
        Me.grbMyobDeveloper.Controls.Add(Me.Label1)
        Me.grbMyobDeveloper.Controls.Add(Me.Label2)
        Me.grbMyobDeveloper.Controls.Add(Me.txtMyobDeveloperKey)
        Me.grbMyobDeveloper.Controls.Add(Me.txtMyobDeveloperSecret)
        Me.grbMyobDeveloper.Enabled = False
        Me.grbMyobDeveloper.Location = New System.Drawing.Point(29, 30)
        Me.grbMyobDeveloper.Name = "grbMyobDeveloper"
        Me.grbMyobDeveloper.Size = New System.Drawing.Size(469, 117)
        Me.grbMyobDeveloper.TabIndex = 16
        Me.grbMyobDeveloper.TabStop = False
        Me.grbMyobDeveloper.Text = "Developer Information"
        '
        'btnLoginToMyOB
        '
        Me.btnLoginToMyOB.Location = New System.Drawing.Point(109, 80)
        Me.btnLoginToMyOB.Name = "btnLoginToMyOB"
        Me.btnLoginToMyOB.Size = New System.Drawing.Size(99, 23)
        Me.btnLoginToMyOB.TabIndex = 15
        Me.btnLoginToMyOB.Text = "Login To Myob"
        Me.btnLoginToMyOB.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(23, 31)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(28, 13)
        Me.Label1.TabIndex = 11
        Me.Label1.Text = "Key:"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(23, 57)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(41, 13)
        Me.Label2.TabIndex = 13
        Me.Label2.Text = "Secret:"
        '
        'txtMyobDeveloperKey
        '
        Me.txtMyobDeveloperKey.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtMyobDeveloperKey.Location = New System.Drawing.Point(109, 28)
        Me.txtMyobDeveloperKey.Name = "txtMyobDeveloperKey"
        Me.txtMyobDeveloperKey.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtMyobDeveloperKey.Size = New System.Drawing.Size(341, 20)
        Me.txtMyobDeveloperKey.TabIndex = 1
        '
        'txtMyobDeveloperSecret
        '
        Me.txtMyobDeveloperSecret.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtMyobDeveloperSecret.Location = New System.Drawing.Point(109, 54)
        Me.txtMyobDeveloperSecret.Name = "txtMyobDeveloperSecret"
        Me.txtMyobDeveloperSecret.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtMyobDeveloperSecret.Size = New System.Drawing.Size(341, 20)
        Me.txtMyobDeveloperSecret.TabIndex = 2
        Me.txtMyobDeveloperSecret.UseSystemPasswordChar = True
        '
        'tabXeroConnection
        '
        Me.tabXeroConnection.Controls.Add(Me.grbDeveloperXero20)
        Me.tabXeroConnection.Controls.Add(Me.rdbXeroUseOAuth20)
        Me.tabXeroConnection.Controls.Add(Me.rdbXeroUseOAuth10)
        Me.tabXeroConnection.Controls.Add(Me.grbDeveloperXero10)
        Me.tabXeroConnection.Location = New System.Drawing.Point(4, 22)
        Me.tabXeroConnection.Name = "tabXeroConnection"
        Me.tabXeroConnection.Padding = New System.Windows.Forms.Padding(3)
        Me.tabXeroConnection.Size = New System.Drawing.Size(528, 479)
        Me.tabXeroConnection.TabIndex = 2
        Me.tabXeroConnection.Text = "Xero Connection"
        Me.tabXeroConnection.UseVisualStyleBackColor = True
        '
        'grbDeveloperXero20
        '
        Me.grbDeveloperXero20.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grbDeveloperXero20.Controls.Add(Me.chkXeroOAuth20EnablePayrollAU)
        Me.grbDeveloperXero20.Controls.Add(Me.txtXeroOAuth20TenantID)
        Me.grbDeveloperXero20.Controls.Add(Me.lblXeroOAuth20TenantName)
        Me.grbDeveloperXero20.Controls.Add(Me.Label26)
        Me.grbDeveloperXero20.Controls.Add(Me.btnBrowseTenantID)
        Me.grbDeveloperXero20.Controls.Add(Me.Label25)
        Me.grbDeveloperXero20.Controls.Add(Me.Label21)
        Me.grbDeveloperXero20.Controls.Add(Me.Label20)
        Me.grbDeveloperXero20.Controls.Add(Me.txtXeroOAuth20RedirectURL)
        Me.grbDeveloperXero20.Controls.Add(Me.txtXeroOAuth20ClientSecret)
        Me.grbDeveloperXero20.Controls.Add(Me.btnLoginToXero)
        Me.grbDeveloperXero20.Controls.Add(Me.txtXeroOAuth20ClientID)
        Me.grbDeveloperXero20.Location = New System.Drawing.Point(29, 232)
        Me.grbDeveloperXero20.Name = "grbDeveloperXero20"
        Me.grbDeveloperXero20.Size = New System.Drawing.Size(469, 210)
        Me.grbDeveloperXero20.TabIndex = 4
        Me.grbDeveloperXero20.TabStop = False
        Me.grbDeveloperXero20.Text = "OAuth 2.0 credentials"
        '
        'chkXeroOAuth20EnablePayrollAU
        '
        Me.chkXeroOAuth20EnablePayrollAU.AutoSize = True
        Me.chkXeroOAuth20EnablePayrollAU.Location = New System.Drawing.Point(109, 98)
        Me.chkXeroOAuth20EnablePayrollAU.Name = "chkXeroOAuth20EnablePayrollAU"
        Me.chkXeroOAuth20EnablePayrollAU.Size = New System.Drawing.Size(93, 17)
        Me.chkXeroOAuth20EnablePayrollAU.TabIndex = 21
        Me.chkXeroOAuth20EnablePayrollAU.Text = "Enable Payroll"
        Me.chkXeroOAuth20EnablePayrollAU.UseVisualStyleBackColor = True
        '
        'txtXeroOAuth20TenantID
        '
        Me.txtXeroOAuth20TenantID.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtXeroOAuth20TenantID.Location = New System.Drawing.Point(109, 155)
        Me.txtXeroOAuth20TenantID.Name = "txtXeroOAuth20TenantID"
        Me.txtXeroOAuth20TenantID.Size = New System.Drawing.Size(301, 20)
        Me.txtXeroOAuth20TenantID.TabIndex = 5
        '
        'lblXeroOAuth20TenantName
        '
        Me.lblXeroOAuth20TenantName.AutoSize = True
        Me.lblXeroOAuth20TenantName.Location = New System.Drawing.Point(106, 178)
        Me.lblXeroOAuth20TenantName.Name = "lblXeroOAuth20TenantName"
        Me.lblXeroOAuth20TenantName.Size = New System.Drawing.Size(124, 13)
        Me.lblXeroOAuth20TenantName.TabIndex = 20
        Me.lblXeroOAuth20TenantName.Text = "Unknown. Please Select"
        '
        'Label26
        '
        Me.Label26.AutoSize = True
        Me.Label26.Location = New System.Drawing.Point(23, 158)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(58, 13)
        Me.Label26.TabIndex = 20
        Me.Label26.Text = "Tenant ID:"
        '
        'btnBrowseTenantID
        '
        Me.btnBrowseTenantID.Location = New System.Drawing.Point(397, 152)
        Me.btnBrowseTenantID.Name = "btnBrowseTenantID"
        Me.btnBrowseTenantID.Size = New System.Drawing.Size(34, 23)
        Me.btnBrowseTenantID.TabIndex = 6
        Me.btnBrowseTenantID.Text = "..."
        Me.btnBrowseTenantID.UseVisualStyleBackColor = True
        '
        'Label25
        '
        Me.Label25.AutoSize = True
        Me.Label25.Location = New System.Drawing.Point(23, 74)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(75, 13)
        Me.Label25.TabIndex = 13
        Me.Label25.Text = "Redirect URL:"
        '
        'Label21
        '
        Me.Label21.AutoSize = True
        Me.Label21.Location = New System.Drawing.Point(23, 48)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(70, 13)
        Me.Label21.TabIndex = 13
        Me.Label21.Text = "Client Secret:"
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.Location = New System.Drawing.Point(23, 22)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(50, 13)
        Me.Label20.TabIndex = 13
        Me.Label20.Text = "Client ID:"
        '
        'txtXeroOAuth20RedirectURL
        '
        Me.txtXeroOAuth20RedirectURL.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtXeroOAuth20RedirectURL.Location = New System.Drawing.Point(109, 71)
        Me.txtXeroOAuth20RedirectURL.Name = "txtXeroOAuth20RedirectURL"
        Me.txtXeroOAuth20RedirectURL.Size = New System.Drawing.Size(341, 20)
        Me.txtXeroOAuth20RedirectURL.TabIndex = 3
        '
        'txtXeroOAuth20ClientSecret
        '
        Me.txtXeroOAuth20ClientSecret.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtXeroOAuth20ClientSecret.Location = New System.Drawing.Point(109, 45)
        Me.txtXeroOAuth20ClientSecret.Name = "txtXeroOAuth20ClientSecret"
        Me.txtXeroOAuth20ClientSecret.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtXeroOAuth20ClientSecret.Size = New System.Drawing.Size(341, 20)
        Me.txtXeroOAuth20ClientSecret.TabIndex = 2
        '
        'btnLoginToXero
        '
        Me.btnLoginToXero.Location = New System.Drawing.Point(109, 121)
        Me.btnLoginToXero.Name = "btnLoginToXero"
        Me.btnLoginToXero.Size = New System.Drawing.Size(99, 23)
        Me.btnLoginToXero.TabIndex = 4
        Me.btnLoginToXero.Text = "Login To Xero"
        Me.btnLoginToXero.UseVisualStyleBackColor = True
        '
        'txtXeroOAuth20ClientID
        '
        Me.txtXeroOAuth20ClientID.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtXeroOAuth20ClientID.Location = New System.Drawing.Point(109, 19)
        Me.txtXeroOAuth20ClientID.Name = "txtXeroOAuth20ClientID"
        Me.txtXeroOAuth20ClientID.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtXeroOAuth20ClientID.Size = New System.Drawing.Size(341, 20)
        Me.txtXeroOAuth20ClientID.TabIndex = 1
        '
        'rdbXeroUseOAuth20
        '
        Me.rdbXeroUseOAuth20.AutoSize = True
        Me.rdbXeroUseOAuth20.Checked = True
        Me.rdbXeroUseOAuth20.Location = New System.Drawing.Point(16, 209)
        Me.rdbXeroUseOAuth20.Name = "rdbXeroUseOAuth20"
        Me.rdbXeroUseOAuth20.Size = New System.Drawing.Size(95, 17)
        Me.rdbXeroUseOAuth20.TabIndex = 3
        Me.rdbXeroUseOAuth20.TabStop = True
        Me.rdbXeroUseOAuth20.Text = "Use OAuth 2.0"
        Me.rdbXeroUseOAuth20.UseVisualStyleBackColor = True
        '
        'rdbXeroUseOAuth10
        '
        Me.rdbXeroUseOAuth10.AutoSize = True
        Me.rdbXeroUseOAuth10.Location = New System.Drawing.Point(16, 7)
        Me.rdbXeroUseOAuth10.Name = "rdbXeroUseOAuth10"
        Me.rdbXeroUseOAuth10.Size = New System.Drawing.Size(95, 17)
        Me.rdbXeroUseOAuth10.TabIndex = 1
        Me.rdbXeroUseOAuth10.Text = "Use OAuth 1.0"
        Me.rdbXeroUseOAuth10.UseVisualStyleBackColor = True
        '
        'grbDeveloperXero10
        '
        Me.grbDeveloperXero10.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grbDeveloperXero10.Controls.Add(Me.txtXeroCertificate)
        Me.grbDeveloperXero10.Controls.Add(Me.Label8)
        Me.grbDeveloperXero10.Controls.Add(Me.txtXeroBaseURL)
        Me.grbDeveloperXero10.Controls.Add(Me.Label7)
        Me.grbDeveloperXero10.Controls.Add(Me.btnXeroCertificate)
        Me.grbDeveloperXero10.Controls.Add(Me.btnTestXeroConnection)
        Me.grbDeveloperXero10.Controls.Add(Me.Label4)
        Me.grbDeveloperXero10.Controls.Add(Me.Label6)
        Me.grbDeveloperXero10.Controls.Add(Me.txtXeroDeveloperKey)
        Me.grbDeveloperXero10.Controls.Add(Me.txtXeroDeveloperSecret)
        Me.grbDeveloperXero10.Enabled = False
        Me.grbDeveloperXero10.Location = New System.Drawing.Point(29, 30)
        Me.grbDeveloperXero10.Name = "grbDeveloperXero10"
        Me.grbDeveloperXero10.Size = New System.Drawing.Size(469, 170)
        Me.grbDeveloperXero10.TabIndex = 2
        Me.grbDeveloperXero10.TabStop = False
        Me.grbDeveloperXero10.Text = "Developer Information"
        '
        'txtXeroCertificate
        '
        Me.txtXeroCertificate.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtXeroCertificate.Location = New System.Drawing.Point(109, 54)
        Me.txtXeroCertificate.Name = "txtXeroCertificate"
        Me.txtXeroCertificate.Size = New System.Drawing.Size(301, 20)
        Me.txtXeroCertificate.TabIndex = 2
        Me.txtXeroCertificate.Text = "Certs\public_privatekey.pfx"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(23, 57)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(82, 13)
        Me.Label8.TabIndex = 17
        Me.Label8.Text = "Certificate Path:"
        '
        'txtXeroBaseURL
        '
        Me.txtXeroBaseURL.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtXeroBaseURL.Location = New System.Drawing.Point(109, 28)
        Me.txtXeroBaseURL.Name = "txtXeroBaseURL"
        Me.txtXeroBaseURL.Size = New System.Drawing.Size(341, 20)
        Me.txtXeroBaseURL.TabIndex = 1
        Me.txtXeroBaseURL.Text = "https://api.xero.com/api.xro/2.0/"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(23, 31)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(79, 13)
        Me.Label7.TabIndex = 17
        Me.Label7.Text = "API Base URL:"
        '
        'btnXeroCertificate
        '
        Me.btnXeroCertificate.Location = New System.Drawing.Point(397, 51)
        Me.btnXeroCertificate.Name = "btnXeroCertificate"
        Me.btnXeroCertificate.Size = New System.Drawing.Size(34, 23)
        Me.btnXeroCertificate.TabIndex = 3
        Me.btnXeroCertificate.Text = "..."
        Me.btnXeroCertificate.UseVisualStyleBackColor = True
        '
        'btnTestXeroConnection
        '
        Me.btnTestXeroConnection.Location = New System.Drawing.Point(109, 134)
        Me.btnTestXeroConnection.Name = "btnTestXeroConnection"
        Me.btnTestXeroConnection.Size = New System.Drawing.Size(99, 23)
        Me.btnTestXeroConnection.TabIndex = 6
        Me.btnTestXeroConnection.Text = "Test Connection"
        Me.btnTestXeroConnection.UseVisualStyleBackColor = True
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(23, 83)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(28, 13)
        Me.Label4.TabIndex = 11
        Me.Label4.Text = "Key:"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(23, 109)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(41, 13)
        Me.Label6.TabIndex = 13
        Me.Label6.Text = "Secret:"
        '
        'txtXeroDeveloperKey
        '
        Me.txtXeroDeveloperKey.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtXeroDeveloperKey.Location = New System.Drawing.Point(109, 80)
        Me.txtXeroDeveloperKey.Name = "txtXeroDeveloperKey"
        Me.txtXeroDeveloperKey.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtXeroDeveloperKey.Size = New System.Drawing.Size(341, 20)
        Me.txtXeroDeveloperKey.TabIndex = 4
        '
        'txtXeroDeveloperSecret
        '
        Me.txtXeroDeveloperSecret.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtXeroDeveloperSecret.Location = New System.Drawing.Point(109, 106)
        Me.txtXeroDeveloperSecret.Name = "txtXeroDeveloperSecret"
        Me.txtXeroDeveloperSecret.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtXeroDeveloperSecret.Size = New System.Drawing.Size(341, 20)
        Me.txtXeroDeveloperSecret.TabIndex = 5
        Me.txtXeroDeveloperSecret.UseSystemPasswordChar = True
        '
        'tabReckon
        '
        Me.tabReckon.Controls.Add(Me.rdbUseReckonAccDesktop)
        Me.tabReckon.Controls.Add(Me.rdbUseReckonAccHosted)
        Me.tabReckon.Controls.Add(Me.grbRecAccDesktop)
        Me.tabReckon.Controls.Add(Me.grbRecAccHosted)
        Me.tabReckon.Location = New System.Drawing.Point(4, 22)
        Me.tabReckon.Name = "tabReckon"
        Me.tabReckon.Padding = New System.Windows.Forms.Padding(3)
        Me.tabReckon.Size = New System.Drawing.Size(528, 499)
        Me.tabReckon.TabIndex = 3
        Me.tabReckon.Text = "Reckon Accounts Connection"
        Me.tabReckon.UseVisualStyleBackColor = True
        '
        'rdbUseReckonAccDesktop
        '
        Me.rdbUseReckonAccDesktop.AutoSize = True
        Me.rdbUseReckonAccDesktop.Checked = True
        Me.rdbUseReckonAccDesktop.Location = New System.Drawing.Point(16, 349)
        Me.rdbUseReckonAccDesktop.Name = "rdbUseReckonAccDesktop"
        Me.rdbUseReckonAccDesktop.Size = New System.Drawing.Size(149, 17)
        Me.rdbUseReckonAccDesktop.TabIndex = 21
        Me.rdbUseReckonAccDesktop.TabStop = True
        Me.rdbUseReckonAccDesktop.Text = "Reckon Account Desktop"
        Me.rdbUseReckonAccDesktop.UseVisualStyleBackColor = True
        '
        'rdbUseReckonAccHosted
        '
        Me.rdbUseReckonAccHosted.AutoSize = True
        Me.rdbUseReckonAccHosted.Location = New System.Drawing.Point(16, 7)
        Me.rdbUseReckonAccHosted.Name = "rdbUseReckonAccHosted"
        Me.rdbUseReckonAccHosted.Size = New System.Drawing.Size(170, 17)
        Me.rdbUseReckonAccHosted.TabIndex = 20
        Me.rdbUseReckonAccHosted.Text = "Use Reckon Accounts Hosted"
        Me.rdbUseReckonAccHosted.UseVisualStyleBackColor = True
        '
        'grbRecAccDesktop
        '
        Me.grbRecAccDesktop.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grbRecAccDesktop.Controls.Add(Me.lnkReckonAccHelp)
        Me.grbRecAccDesktop.Controls.Add(Me.btnReckonAccAllowAccess)
        Me.grbRecAccDesktop.Controls.Add(Me.lblReckonAccCompanyName)
        Me.grbRecAccDesktop.Controls.Add(Me.btnReckonAccCompanyFile)
        Me.grbRecAccDesktop.Controls.Add(Me.txtReckonAccCompanyFile)
        Me.grbRecAccDesktop.Controls.Add(Me.Label12)
        Me.grbRecAccDesktop.Location = New System.Drawing.Point(29, 372)
        Me.grbRecAccDesktop.Name = "grbRecAccDesktop"
        Me.grbRecAccDesktop.Size = New System.Drawing.Size(469, 112)
        Me.grbRecAccDesktop.TabIndex = 23
        Me.grbRecAccDesktop.TabStop = False
        Me.grbRecAccDesktop.Text = "Details"
        '
        'lnkReckonAccHelp
        '
        Me.lnkReckonAccHelp.ActiveLinkColor = System.Drawing.Color.Blue
        Me.lnkReckonAccHelp.AutoSize = True
        Me.lnkReckonAccHelp.Location = New System.Drawing.Point(383, 79)
        Me.lnkReckonAccHelp.Name = "lnkReckonAccHelp"
        Me.lnkReckonAccHelp.Size = New System.Drawing.Size(35, 13)
        Me.lnkReckonAccHelp.TabIndex = 4
        Me.lnkReckonAccHelp.TabStop = True
        Me.lnkReckonAccHelp.Text = "Help?"
        '
        'btnReckonAccAllowAccess
        '
        Me.btnReckonAccAllowAccess.Location = New System.Drawing.Point(109, 74)
        Me.btnReckonAccAllowAccess.Name = "btnReckonAccAllowAccess"
        Me.btnReckonAccAllowAccess.Size = New System.Drawing.Size(133, 23)
        Me.btnReckonAccAllowAccess.TabIndex = 3
        Me.btnReckonAccAllowAccess.Text = "Test and Allow Access"
        Me.btnReckonAccAllowAccess.UseVisualStyleBackColor = True
        '
        'lblReckonAccCompanyName
        '
        Me.lblReckonAccCompanyName.AutoSize = True
        Me.lblReckonAccCompanyName.Location = New System.Drawing.Point(106, 42)
        Me.lblReckonAccCompanyName.Name = "lblReckonAccCompanyName"
        Me.lblReckonAccCompanyName.Size = New System.Drawing.Size(330, 13)
        Me.lblReckonAccCompanyName.TabIndex = 17
        Me.lblReckonAccCompanyName.Text = "Unknown. Please select it then click 'Test and Allow Access' button."
        '
        'btnReckonAccCompanyFile
        '
        Me.btnReckonAccCompanyFile.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnReckonAccCompanyFile.Location = New System.Drawing.Point(425, 20)
        Me.btnReckonAccCompanyFile.Name = "btnReckonAccCompanyFile"
        Me.btnReckonAccCompanyFile.Size = New System.Drawing.Size(25, 20)
        Me.btnReckonAccCompanyFile.TabIndex = 2
        Me.btnReckonAccCompanyFile.Text = "..."
        Me.btnReckonAccCompanyFile.UseVisualStyleBackColor = True
        '
        'txtReckonAccCompanyFile
        '
        Me.txtReckonAccCompanyFile.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtReckonAccCompanyFile.Location = New System.Drawing.Point(109, 19)
        Me.txtReckonAccCompanyFile.Name = "txtReckonAccCompanyFile"
        Me.txtReckonAccCompanyFile.Size = New System.Drawing.Size(310, 20)
        Me.txtReckonAccCompanyFile.TabIndex = 1
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(16, 24)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(73, 13)
        Me.Label12.TabIndex = 15
        Me.Label12.Text = "Company File:"
        '
        'grbRecAccHosted
        '
        Me.grbRecAccHosted.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grbRecAccHosted.Controls.Add(Me.Label33)
        Me.grbRecAccHosted.Controls.Add(Me.txtReckonAccHostedSubKey)
        Me.grbRecAccHosted.Controls.Add(Me.btnReckonAccHostedAllowAccess)
        Me.grbRecAccHosted.Controls.Add(Me.Label14)
        Me.grbRecAccHosted.Controls.Add(Me.lblReckonAccHostedCompanyName)
        Me.grbRecAccHosted.Controls.Add(Me.Label13)
        Me.grbRecAccHosted.Controls.Add(Me.Label11)
        Me.grbRecAccHosted.Controls.Add(Me.Label15)
        Me.grbRecAccHosted.Controls.Add(Me.Label9)
        Me.grbRecAccHosted.Controls.Add(Me.Label10)
        Me.grbRecAccHosted.Controls.Add(Me.Label16)
        Me.grbRecAccHosted.Controls.Add(Me.txtReckonAccHostedClientSecret)
        Me.grbRecAccHosted.Controls.Add(Me.txtReckonAccHostedClientID)
        Me.grbRecAccHosted.Controls.Add(Me.txtReckonAccHostedRedirectURL)
        Me.grbRecAccHosted.Controls.Add(Me.txtReckonAccHostedAPIUrl)
        Me.grbRecAccHosted.Controls.Add(Me.txtReckonAccHostedCompanyFile)
        Me.grbRecAccHosted.Controls.Add(Me.txtReckonAccHostedUsername)
        Me.grbRecAccHosted.Controls.Add(Me.txtReckonAccHostedPassword)
        Me.grbRecAccHosted.Enabled = False
        Me.grbRecAccHosted.Location = New System.Drawing.Point(29, 30)
        Me.grbRecAccHosted.Name = "grbRecAccHosted"
        Me.grbRecAccHosted.Size = New System.Drawing.Size(469, 297)
        Me.grbRecAccHosted.TabIndex = 22
        Me.grbRecAccHosted.TabStop = False
        Me.grbRecAccHosted.Text = "Developer Information"
        '
        'btnReckonAccHostedAllowAccess
        '
        Me.btnReckonAccHostedAllowAccess.Location = New System.Drawing.Point(109, 259)
        Me.btnReckonAccHostedAllowAccess.Name = "btnReckonAccHostedAllowAccess"
        Me.btnReckonAccHostedAllowAccess.Size = New System.Drawing.Size(133, 23)
        Me.btnReckonAccHostedAllowAccess.TabIndex = 9
        Me.btnReckonAccHostedAllowAccess.Text = "Test and Allow Access"
        Me.btnReckonAccHostedAllowAccess.UseVisualStyleBackColor = True
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(16, 109)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(70, 13)
        Me.Label14.TabIndex = 11
        Me.Label14.Text = "Client Secret:"
        '
        'lblReckonAccHostedCompanyName
        '
        Me.lblReckonAccHostedCompanyName.AutoSize = True
        Me.lblReckonAccHostedCompanyName.Location = New System.Drawing.Point(107, 181)
        Me.lblReckonAccHostedCompanyName.Name = "lblReckonAccHostedCompanyName"
        Me.lblReckonAccHostedCompanyName.Size = New System.Drawing.Size(330, 13)
        Me.lblReckonAccHostedCompanyName.TabIndex = 17
        Me.lblReckonAccHostedCompanyName.Text = "Unknown. Please select it then click 'Test and Allow Access' button."
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(16, 83)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(50, 13)
        Me.Label13.TabIndex = 11
        Me.Label13.Text = "Client ID:"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(16, 57)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(75, 13)
        Me.Label11.TabIndex = 11
        Me.Label11.Text = "Redirect URL:"
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(16, 31)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(52, 13)
        Me.Label15.TabIndex = 11
        Me.Label15.Text = "API URL:"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(16, 161)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(73, 13)
        Me.Label9.TabIndex = 13
        Me.Label9.Text = "Company File:"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(16, 210)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(90, 13)
        Me.Label10.TabIndex = 13
        Me.Label10.Text = "Admin Username:"
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(16, 236)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(56, 13)
        Me.Label16.TabIndex = 13
        Me.Label16.Text = "Password:"
        '
        'txtReckonAccHostedClientSecret
        '
        Me.txtReckonAccHostedClientSecret.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtReckonAccHostedClientSecret.Location = New System.Drawing.Point(109, 106)
        Me.txtReckonAccHostedClientSecret.Name = "txtReckonAccHostedClientSecret"
        Me.txtReckonAccHostedClientSecret.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtReckonAccHostedClientSecret.Size = New System.Drawing.Size(341, 20)
        Me.txtReckonAccHostedClientSecret.TabIndex = 4
        '
        'txtReckonAccHostedClientID
        '
        Me.txtReckonAccHostedClientID.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtReckonAccHostedClientID.Location = New System.Drawing.Point(109, 80)
        Me.txtReckonAccHostedClientID.Name = "txtReckonAccHostedClientID"
        Me.txtReckonAccHostedClientID.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtReckonAccHostedClientID.Size = New System.Drawing.Size(341, 20)
        Me.txtReckonAccHostedClientID.TabIndex = 3
        '
        'txtReckonAccHostedRedirectURL
        '
        Me.txtReckonAccHostedRedirectURL.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtReckonAccHostedRedirectURL.Location = New System.Drawing.Point(109, 54)
        Me.txtReckonAccHostedRedirectURL.Name = "txtReckonAccHostedRedirectURL"
        Me.txtReckonAccHostedRedirectURL.Size = New System.Drawing.Size(341, 20)
        Me.txtReckonAccHostedRedirectURL.TabIndex = 2
        '
        'txtReckonAccHostedAPIUrl
        '
        Me.txtReckonAccHostedAPIUrl.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtReckonAccHostedAPIUrl.Location = New System.Drawing.Point(109, 28)
        Me.txtReckonAccHostedAPIUrl.Name = "txtReckonAccHostedAPIUrl"
        Me.txtReckonAccHostedAPIUrl.Size = New System.Drawing.Size(341, 20)
        Me.txtReckonAccHostedAPIUrl.TabIndex = 1
        Me.txtReckonAccHostedAPIUrl.Text = "https://api.reckon.com/RAH/v2/"
        '
        'txtReckonAccHostedCompanyFile
        '
        Me.txtReckonAccHostedCompanyFile.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtReckonAccHostedCompanyFile.Location = New System.Drawing.Point(109, 158)
        Me.txtReckonAccHostedCompanyFile.Name = "txtReckonAccHostedCompanyFile"
        Me.txtReckonAccHostedCompanyFile.Size = New System.Drawing.Size(341, 20)
        Me.txtReckonAccHostedCompanyFile.TabIndex = 6
        '
        'txtReckonAccHostedUsername
        '
        Me.txtReckonAccHostedUsername.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtReckonAccHostedUsername.Location = New System.Drawing.Point(109, 207)
        Me.txtReckonAccHostedUsername.Name = "txtReckonAccHostedUsername"
        Me.txtReckonAccHostedUsername.Size = New System.Drawing.Size(341, 20)
        Me.txtReckonAccHostedUsername.TabIndex = 7
        '
        'txtReckonAccHostedPassword
        '
        Me.txtReckonAccHostedPassword.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtReckonAccHostedPassword.Location = New System.Drawing.Point(109, 233)
        Me.txtReckonAccHostedPassword.Name = "txtReckonAccHostedPassword"
        Me.txtReckonAccHostedPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtReckonAccHostedPassword.Size = New System.Drawing.Size(341, 20)
        Me.txtReckonAccHostedPassword.TabIndex = 8
        Me.txtReckonAccHostedPassword.UseSystemPasswordChar = True
        '
        'tabSage50
        '
        Me.tabSage50.Controls.Add(Me.GroupBox3)
        Me.tabSage50.Controls.Add(Me.GroupBox2)
        Me.tabSage50.Location = New System.Drawing.Point(4, 22)
        Me.tabSage50.Name = "tabSage50"
        Me.tabSage50.Size = New System.Drawing.Size(528, 479)
        Me.tabSage50.TabIndex = 4
        Me.tabSage50.Text = "Sage 50"
        Me.tabSage50.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        Me.GroupBox3.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox3.Controls.Add(Me.btnSage50PayrollFolderPath)
        Me.GroupBox3.Controls.Add(Me.txtSage50PayrollFolderPath)
        Me.GroupBox3.Controls.Add(Me.btnSage50PayrollTestConnection)
        Me.GroupBox3.Controls.Add(Me.btnSage50PayrollSelectCompany)
        Me.GroupBox3.Controls.Add(Me.lblSage50PayrollCompanyFilePath)
        Me.GroupBox3.Controls.Add(Me.lblSage50PayrollCompanyName)
        Me.GroupBox3.Controls.Add(Me.Label22)
        Me.GroupBox3.Controls.Add(Me.txtSage50PayrollPass)
        Me.GroupBox3.Controls.Add(Me.Label23)
        Me.GroupBox3.Controls.Add(Me.Label24)
        Me.GroupBox3.Controls.Add(Me.txtSage50PayrollUsername)
        Me.GroupBox3.Location = New System.Drawing.Point(16, 208)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(469, 195)
        Me.GroupBox3.TabIndex = 1
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Sage 50 Payroll"
        '
        'btnSage50PayrollFolderPath
        '
        Me.btnSage50PayrollFolderPath.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSage50PayrollFolderPath.Location = New System.Drawing.Point(408, 29)
        Me.btnSage50PayrollFolderPath.Name = "btnSage50PayrollFolderPath"
        Me.btnSage50PayrollFolderPath.Size = New System.Drawing.Size(25, 20)
        Me.btnSage50PayrollFolderPath.TabIndex = 23
        Me.btnSage50PayrollFolderPath.Text = "..."
        Me.btnSage50PayrollFolderPath.UseVisualStyleBackColor = True
        '
        'txtSage50PayrollFolderPath
        '
        Me.txtSage50PayrollFolderPath.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtSage50PayrollFolderPath.Location = New System.Drawing.Point(109, 28)
        Me.txtSage50PayrollFolderPath.Name = "txtSage50PayrollFolderPath"
        Me.txtSage50PayrollFolderPath.Size = New System.Drawing.Size(293, 20)
        Me.txtSage50PayrollFolderPath.TabIndex = 22
        '
        'btnSage50PayrollTestConnection
        '
        Me.btnSage50PayrollTestConnection.Location = New System.Drawing.Point(109, 155)
        Me.btnSage50PayrollTestConnection.Name = "btnSage50PayrollTestConnection"
        Me.btnSage50PayrollTestConnection.Size = New System.Drawing.Size(131, 23)
        Me.btnSage50PayrollTestConnection.TabIndex = 21
        Me.btnSage50PayrollTestConnection.Text = "Test Connection"
        Me.btnSage50PayrollTestConnection.UseVisualStyleBackColor = True
        Me.btnSage50PayrollTestConnection.Visible = False
        '
        'btnSage50PayrollSelectCompany
        '
        Me.btnSage50PayrollSelectCompany.Location = New System.Drawing.Point(109, 74)
        Me.btnSage50PayrollSelectCompany.Name = "btnSage50PayrollSelectCompany"
        Me.btnSage50PayrollSelectCompany.Size = New System.Drawing.Size(131, 23)
        Me.btnSage50PayrollSelectCompany.TabIndex = 21
        Me.btnSage50PayrollSelectCompany.Text = "Select Company File"
        Me.btnSage50PayrollSelectCompany.UseVisualStyleBackColor = True
        '
        'lblSage50PayrollCompanyFilePath
        '
        Me.lblSage50PayrollCompanyFilePath.AutoSize = True
        Me.lblSage50PayrollCompanyFilePath.Location = New System.Drawing.Point(17, 51)
        Me.lblSage50PayrollCompanyFilePath.Name = "lblSage50PayrollCompanyFilePath"
        Me.lblSage50PayrollCompanyFilePath.Size = New System.Drawing.Size(16, 13)
        Me.lblSage50PayrollCompanyFilePath.TabIndex = 20
        Me.lblSage50PayrollCompanyFilePath.Text = "..."
        Me.lblSage50PayrollCompanyFilePath.Visible = False
        '
        'lblSage50PayrollCompanyName
        '
        Me.lblSage50PayrollCompanyName.AutoSize = True
        Me.lblSage50PayrollCompanyName.Location = New System.Drawing.Point(106, 51)
        Me.lblSage50PayrollCompanyName.Name = "lblSage50PayrollCompanyName"
        Me.lblSage50PayrollCompanyName.Size = New System.Drawing.Size(122, 13)
        Me.lblSage50PayrollCompanyName.TabIndex = 20
        Me.lblSage50PayrollCompanyName.Text = "Unknown. Please select"
        Me.lblSage50PayrollCompanyName.UseMnemonic = False
        '
        'Label22
        '
        Me.Label22.AutoSize = True
        Me.Label22.Location = New System.Drawing.Point(17, 31)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(86, 13)
        Me.Label22.TabIndex = 20
        Me.Label22.Text = "Company Folder:"
        '
        'txtSage50PayrollPass
        '
        Me.txtSage50PayrollPass.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtSage50PayrollPass.Location = New System.Drawing.Point(109, 129)
        Me.txtSage50PayrollPass.Name = "txtSage50PayrollPass"
        Me.txtSage50PayrollPass.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtSage50PayrollPass.Size = New System.Drawing.Size(324, 20)
        Me.txtSage50PayrollPass.TabIndex = 17
        Me.txtSage50PayrollPass.UseSystemPasswordChar = True
        '
        'Label23
        '
        Me.Label23.AutoSize = True
        Me.Label23.Location = New System.Drawing.Point(17, 106)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(58, 13)
        Me.Label23.TabIndex = 18
        Me.Label23.Text = "Username:"
        '
        'Label24
        '
        Me.Label24.AutoSize = True
        Me.Label24.Location = New System.Drawing.Point(17, 132)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(56, 13)
        Me.Label24.TabIndex = 19
        Me.Label24.Text = "Password:"
        '
        'txtSage50PayrollUsername
        '
        Me.txtSage50PayrollUsername.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtSage50PayrollUsername.Location = New System.Drawing.Point(109, 103)
        Me.txtSage50PayrollUsername.Name = "txtSage50PayrollUsername"
        Me.txtSage50PayrollUsername.Size = New System.Drawing.Size(324, 20)
        Me.txtSage50PayrollUsername.TabIndex = 16
        '
        'GroupBox2
        '
        Me.GroupBox2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox2.Controls.Add(Me.btnSage50AccFolderPath)
        Me.GroupBox2.Controls.Add(Me.txtSage50AccFolderPath)
        Me.GroupBox2.Controls.Add(Me.btnSage50AccTestConnection)
        Me.GroupBox2.Controls.Add(Me.btnSage50AccSelectCompany)
        Me.GroupBox2.Controls.Add(Me.lblSage50AccCompanyFilePath)
        Me.GroupBox2.Controls.Add(Me.lblSage50AccCompanyName)
        Me.GroupBox2.Controls.Add(Me.Label17)
        Me.GroupBox2.Controls.Add(Me.txtSage50AccPass)
        Me.GroupBox2.Controls.Add(Me.Label18)
        Me.GroupBox2.Controls.Add(Me.Label19)
        Me.GroupBox2.Controls.Add(Me.txtSage50AccUsername)
        Me.GroupBox2.Location = New System.Drawing.Point(16, 7)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(469, 195)
        Me.GroupBox2.TabIndex = 0
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Sage 50 Accounts"
        '
        'btnSage50AccFolderPath
        '
        Me.btnSage50AccFolderPath.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSage50AccFolderPath.Location = New System.Drawing.Point(408, 29)
        Me.btnSage50AccFolderPath.Name = "btnSage50AccFolderPath"
        Me.btnSage50AccFolderPath.Size = New System.Drawing.Size(25, 20)
        Me.btnSage50AccFolderPath.TabIndex = 23
        Me.btnSage50AccFolderPath.Text = "..."
        Me.btnSage50AccFolderPath.UseVisualStyleBackColor = True
        '
        'txtSage50AccFolderPath
        '
        Me.txtSage50AccFolderPath.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtSage50AccFolderPath.Location = New System.Drawing.Point(109, 28)
        Me.txtSage50AccFolderPath.Name = "txtSage50AccFolderPath"
        Me.txtSage50AccFolderPath.Size = New System.Drawing.Size(293, 20)
        Me.txtSage50AccFolderPath.TabIndex = 22
        '
        'btnSage50AccTestConnection
        '
        Me.btnSage50AccTestConnection.Location = New System.Drawing.Point(109, 155)
        Me.btnSage50AccTestConnection.Name = "btnSage50AccTestConnection"
        Me.btnSage50AccTestConnection.Size = New System.Drawing.Size(131, 23)
        Me.btnSage50AccTestConnection.TabIndex = 21
        Me.btnSage50AccTestConnection.Text = "Test Connection"
        Me.btnSage50AccTestConnection.UseVisualStyleBackColor = True
        '
        'btnSage50AccSelectCompany
        '
        Me.btnSage50AccSelectCompany.Location = New System.Drawing.Point(109, 74)
        Me.btnSage50AccSelectCompany.Name = "btnSage50AccSelectCompany"
        Me.btnSage50AccSelectCompany.Size = New System.Drawing.Size(131, 23)
        Me.btnSage50AccSelectCompany.TabIndex = 21
        Me.btnSage50AccSelectCompany.Text = "Select Company File"
        Me.btnSage50AccSelectCompany.UseVisualStyleBackColor = True
        '
        'lblSage50AccCompanyFilePath
        '
        Me.lblSage50AccCompanyFilePath.AutoSize = True
        Me.lblSage50AccCompanyFilePath.Location = New System.Drawing.Point(17, 51)
        Me.lblSage50AccCompanyFilePath.Name = "lblSage50AccCompanyFilePath"
        Me.lblSage50AccCompanyFilePath.Size = New System.Drawing.Size(16, 13)
        Me.lblSage50AccCompanyFilePath.TabIndex = 20
        Me.lblSage50AccCompanyFilePath.Text = "..."
        Me.lblSage50AccCompanyFilePath.Visible = False
        '
        'lblSage50AccCompanyName
        '
        Me.lblSage50AccCompanyName.AutoSize = True
        Me.lblSage50AccCompanyName.Location = New System.Drawing.Point(106, 51)
        Me.lblSage50AccCompanyName.Name = "lblSage50AccCompanyName"
        Me.lblSage50AccCompanyName.Size = New System.Drawing.Size(122, 13)
        Me.lblSage50AccCompanyName.TabIndex = 20
        Me.lblSage50AccCompanyName.Text = "Unknown. Please select"
        Me.lblSage50AccCompanyName.UseMnemonic = False
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Location = New System.Drawing.Point(17, 31)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(86, 13)
        Me.Label17.TabIndex = 20
        Me.Label17.Text = "Company Folder:"
        '
        'txtSage50AccPass
        '
        Me.txtSage50AccPass.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtSage50AccPass.Location = New System.Drawing.Point(109, 129)
        Me.txtSage50AccPass.Name = "txtSage50AccPass"
        Me.txtSage50AccPass.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtSage50AccPass.Size = New System.Drawing.Size(324, 20)
        Me.txtSage50AccPass.TabIndex = 17
        Me.txtSage50AccPass.UseSystemPasswordChar = True
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Location = New System.Drawing.Point(17, 106)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(58, 13)
        Me.Label18.TabIndex = 18
        Me.Label18.Text = "Username:"
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Location = New System.Drawing.Point(17, 132)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(56, 13)
        Me.Label19.TabIndex = 19
        Me.Label19.Text = "Password:"
        '
        'txtSage50AccUsername
        '
        Me.txtSage50AccUsername.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtSage50AccUsername.Location = New System.Drawing.Point(109, 103)
        Me.txtSage50AccUsername.Name = "txtSage50AccUsername"
        Me.txtSage50AccUsername.Size = New System.Drawing.Size(324, 20)
        Me.txtSage50AccUsername.TabIndex = 16
        '
        'tabBrivoRix
        '
        Me.tabBrivoRix.Controls.Add(Me.GroupBox4)
        Me.tabBrivoRix.Controls.Add(Me.grbDatabase)
        Me.tabBrivoRix.Location = New System.Drawing.Point(4, 22)
        Me.tabBrivoRix.Name = "tabBrivoRix"
        Me.tabBrivoRix.Size = New System.Drawing.Size(528, 479)
        Me.tabBrivoRix.TabIndex = 5
        Me.tabBrivoRix.Text = "BrivoRix Connection"
        Me.tabBrivoRix.UseVisualStyleBackColor = True
        '
        'GroupBox4
        '
        Me.GroupBox4.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox4.Controls.Add(Me.lblBrivoRixSyncDataStatus)
        Me.GroupBox4.Controls.Add(Me.btnBrivoRixManuallySycData)
        Me.GroupBox4.Controls.Add(Me.dtpBrivoRixScheduleAt)
        Me.GroupBox4.Controls.Add(Me.Label32)
        Me.GroupBox4.Location = New System.Drawing.Point(16, 263)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(469, 124)
        Me.GroupBox4.TabIndex = 25
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Sync Data To Xero Schedule"
        '
        'lblBrivoRixSyncDataStatus
        '
        Me.lblBrivoRixSyncDataStatus.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblBrivoRixSyncDataStatus.AutoSize = True
        Me.lblBrivoRixSyncDataStatus.ForeColor = System.Drawing.Color.Red
        Me.lblBrivoRixSyncDataStatus.Location = New System.Drawing.Point(143, 76)
        Me.lblBrivoRixSyncDataStatus.Name = "lblBrivoRixSyncDataStatus"
        Me.lblBrivoRixSyncDataStatus.Size = New System.Drawing.Size(16, 13)
        Me.lblBrivoRixSyncDataStatus.TabIndex = 2
        Me.lblBrivoRixSyncDataStatus.Text = "..."
        '
        'btnBrivoRixManuallySycData
        '
        Me.btnBrivoRixManuallySycData.Location = New System.Drawing.Point(146, 50)
        Me.btnBrivoRixManuallySycData.Name = "btnBrivoRixManuallySycData"
        Me.btnBrivoRixManuallySycData.Size = New System.Drawing.Size(160, 23)
        Me.btnBrivoRixManuallySycData.TabIndex = 2
        Me.btnBrivoRixManuallySycData.Text = "Manually Sync Data"
        Me.btnBrivoRixManuallySycData.UseVisualStyleBackColor = True
        '
        'dtpBrivoRixScheduleAt
        '
        Me.dtpBrivoRixScheduleAt.CustomFormat = "hh:mm tt"
        Me.dtpBrivoRixScheduleAt.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtpBrivoRixScheduleAt.Location = New System.Drawing.Point(146, 24)
        Me.dtpBrivoRixScheduleAt.Name = "dtpBrivoRixScheduleAt"
        Me.dtpBrivoRixScheduleAt.ShowUpDown = True
        Me.dtpBrivoRixScheduleAt.Size = New System.Drawing.Size(94, 20)
        Me.dtpBrivoRixScheduleAt.TabIndex = 1
        '
        'Label32
        '
        Me.Label32.AutoSize = True
        Me.Label32.Location = New System.Drawing.Point(24, 26)
        Me.Label32.Name = "Label32"
        Me.Label32.Size = New System.Drawing.Size(58, 13)
        Me.Label32.TabIndex = 11
        Me.Label32.Text = "Daily Start:"
        '
        'grbDatabase
        '
        Me.grbDatabase.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grbDatabase.Controls.Add(Me.btnBrivoRixTestDBConnection)
        Me.grbDatabase.Controls.Add(Me.rdbBrivoRixUseSQLAuth)
        Me.grbDatabase.Controls.Add(Me.Label27)
        Me.grbDatabase.Controls.Add(Me.rdbBrivoRixUseWindowsAuth)
        Me.grbDatabase.Controls.Add(Me.txtBrivoRixServerName)
        Me.grbDatabase.Controls.Add(Me.txtBrivoRixConnectionTimeout)
        Me.grbDatabase.Controls.Add(Me.Label28)
        Me.grbDatabase.Controls.Add(Me.Label29)
        Me.grbDatabase.Controls.Add(Me.txtBrivoRixDatabase)
        Me.grbDatabase.Controls.Add(Me.txtBrivoRixPassword)
        Me.grbDatabase.Controls.Add(Me.Label30)
        Me.grbDatabase.Controls.Add(Me.Label31)
        Me.grbDatabase.Controls.Add(Me.txtBrivoRixUserName)
        Me.grbDatabase.Location = New System.Drawing.Point(16, 7)
        Me.grbDatabase.Name = "grbDatabase"
        Me.grbDatabase.Size = New System.Drawing.Size(469, 250)
        Me.grbDatabase.TabIndex = 3
        Me.grbDatabase.TabStop = False
        Me.grbDatabase.Text = "BrivoRix Database"
        '
        'btnBrivoRixTestDBConnection
        '
        Me.btnBrivoRixTestDBConnection.Location = New System.Drawing.Point(146, 213)
        Me.btnBrivoRixTestDBConnection.Name = "btnBrivoRixTestDBConnection"
        Me.btnBrivoRixTestDBConnection.Size = New System.Drawing.Size(160, 23)
        Me.btnBrivoRixTestDBConnection.TabIndex = 21
        Me.btnBrivoRixTestDBConnection.Text = "Test Database Connection"
        Me.btnBrivoRixTestDBConnection.UseVisualStyleBackColor = True
        '
        'rdbBrivoRixUseSQLAuth
        '
        Me.rdbBrivoRixUseSQLAuth.AutoSize = True
        Me.rdbBrivoRixUseSQLAuth.Location = New System.Drawing.Point(26, 109)
        Me.rdbBrivoRixUseSQLAuth.Name = "rdbBrivoRixUseSQLAuth"
        Me.rdbBrivoRixUseSQLAuth.Size = New System.Drawing.Size(173, 17)
        Me.rdbBrivoRixUseSQLAuth.TabIndex = 17
        Me.rdbBrivoRixUseSQLAuth.Text = "Use SQL Server Authentication"
        Me.rdbBrivoRixUseSQLAuth.UseVisualStyleBackColor = True
        '
        'Label27
        '
        Me.Label27.AutoSize = True
        Me.Label27.Location = New System.Drawing.Point(23, 31)
        Me.Label27.Name = "Label27"
        Me.Label27.Size = New System.Drawing.Size(72, 13)
        Me.Label27.TabIndex = 9
        Me.Label27.Text = "Server Name:"
        '
        'rdbBrivoRixUseWindowsAuth
        '
        Me.rdbBrivoRixUseWindowsAuth.AutoSize = True
        Me.rdbBrivoRixUseWindowsAuth.Checked = True
        Me.rdbBrivoRixUseWindowsAuth.Location = New System.Drawing.Point(26, 85)
        Me.rdbBrivoRixUseWindowsAuth.Name = "rdbBrivoRixUseWindowsAuth"
        Me.rdbBrivoRixUseWindowsAuth.Size = New System.Drawing.Size(162, 17)
        Me.rdbBrivoRixUseWindowsAuth.TabIndex = 16
        Me.rdbBrivoRixUseWindowsAuth.TabStop = True
        Me.rdbBrivoRixUseWindowsAuth.Text = "Use Windows Authentication"
        Me.rdbBrivoRixUseWindowsAuth.UseVisualStyleBackColor = True
        '
        'txtBrivoRixServerName
        '
        Me.txtBrivoRixServerName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtBrivoRixServerName.Location = New System.Drawing.Point(146, 28)
        Me.txtBrivoRixServerName.Name = "txtBrivoRixServerName"
        Me.txtBrivoRixServerName.Size = New System.Drawing.Size(295, 20)
        Me.txtBrivoRixServerName.TabIndex = 14
        '
        'txtBrivoRixConnectionTimeout
        '
        Me.txtBrivoRixConnectionTimeout.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtBrivoRixConnectionTimeout.Location = New System.Drawing.Point(146, 187)
        Me.txtBrivoRixConnectionTimeout.Name = "txtBrivoRixConnectionTimeout"
        Me.txtBrivoRixConnectionTimeout.Size = New System.Drawing.Size(295, 20)
        Me.txtBrivoRixConnectionTimeout.TabIndex = 20
        Me.txtBrivoRixConnectionTimeout.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label28
        '
        Me.Label28.AutoSize = True
        Me.Label28.Location = New System.Drawing.Point(23, 57)
        Me.Label28.Name = "Label28"
        Me.Label28.Size = New System.Drawing.Size(56, 13)
        Me.Label28.TabIndex = 10
        Me.Label28.Text = "Database:"
        '
        'Label29
        '
        Me.Label29.AutoSize = True
        Me.Label29.Location = New System.Drawing.Point(23, 190)
        Me.Label29.Name = "Label29"
        Me.Label29.Size = New System.Drawing.Size(101, 13)
        Me.Label29.TabIndex = 11
        Me.Label29.Text = "Connection timeout:"
        '
        'txtBrivoRixDatabase
        '
        Me.txtBrivoRixDatabase.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtBrivoRixDatabase.Location = New System.Drawing.Point(146, 54)
        Me.txtBrivoRixDatabase.Name = "txtBrivoRixDatabase"
        Me.txtBrivoRixDatabase.Size = New System.Drawing.Size(295, 20)
        Me.txtBrivoRixDatabase.TabIndex = 15
        '
        'txtBrivoRixPassword
        '
        Me.txtBrivoRixPassword.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtBrivoRixPassword.Location = New System.Drawing.Point(146, 161)
        Me.txtBrivoRixPassword.Name = "txtBrivoRixPassword"
        Me.txtBrivoRixPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtBrivoRixPassword.Size = New System.Drawing.Size(295, 20)
        Me.txtBrivoRixPassword.TabIndex = 19
        '
        'Label30
        '
        Me.Label30.AutoSize = True
        Me.Label30.Location = New System.Drawing.Point(23, 138)
        Me.Label30.Name = "Label30"
        Me.Label30.Size = New System.Drawing.Size(58, 13)
        Me.Label30.TabIndex = 12
        Me.Label30.Text = "Username:"
        '
        'Label31
        '
        Me.Label31.AutoSize = True
        Me.Label31.Location = New System.Drawing.Point(23, 164)
        Me.Label31.Name = "Label31"
        Me.Label31.Size = New System.Drawing.Size(56, 13)
        Me.Label31.TabIndex = 13
        Me.Label31.Text = "Password:"
        '
        'txtBrivoRixUserName
        '
        Me.txtBrivoRixUserName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtBrivoRixUserName.Location = New System.Drawing.Point(146, 135)
        Me.txtBrivoRixUserName.Name = "txtBrivoRixUserName"
        Me.txtBrivoRixUserName.Size = New System.Drawing.Size(295, 20)
        Me.txtBrivoRixUserName.TabIndex = 18
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.Location = New System.Drawing.Point(469, 543)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 1
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.Location = New System.Drawing.Point(388, 543)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 1
        Me.btnOK.Text = "OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'lblPleaseWait
        '
        Me.lblPleaseWait.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblPleaseWait.AutoSize = True
        Me.lblPleaseWait.ForeColor = System.Drawing.Color.Red
        Me.lblPleaseWait.Location = New System.Drawing.Point(175, 548)
        Me.lblPleaseWait.Name = "lblPleaseWait"
        Me.lblPleaseWait.Size = New System.Drawing.Size(70, 13)
        Me.lblPleaseWait.TabIndex = 2
        Me.lblPleaseWait.Text = "Please wait..."
        Me.lblPleaseWait.Visible = False
        '
        'Label33
        '
        Me.Label33.AutoSize = True
        Me.Label33.Location = New System.Drawing.Point(16, 135)
        Me.Label33.Name = "Label33"
        Me.Label33.Size = New System.Drawing.Size(89, 13)
        Me.Label33.TabIndex = 19
        Me.Label33.Text = "Subscription Key:"
        '
        'txtReckonAccHostedSubKey
        '
        Me.txtReckonAccHostedSubKey.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtReckonAccHostedSubKey.Location = New System.Drawing.Point(109, 132)
        Me.txtReckonAccHostedSubKey.Name = "txtReckonAccHostedSubKey"
        Me.txtReckonAccHostedSubKey.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtReckonAccHostedSubKey.Size = New System.Drawing.Size(341, 20)
        Me.txtReckonAccHostedSubKey.TabIndex = 5
        '
        'frmSettings
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(560, 578)
        Me.Controls.Add(Me.lblPleaseWait)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.tabControlMain)
        Me.Name = "frmSettings"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Configuration"
        Me.tabControlMain.ResumeLayout(False)
        Me.tabMyobConnection.ResumeLayout(False)
        Me.tabMyobConnection.PerformLayout()
        Me.grbMyobLocal.ResumeLayout(False)
        Me.grbMyobLocal.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.grbMyobDeveloper.ResumeLayout(False)
        Me.grbMyobDeveloper.PerformLayout()
        Me.tabXeroConnection.ResumeLayout(False)
        Me.tabXeroConnection.PerformLayout()
        Me.grbDeveloperXero20.ResumeLayout(False)
        Me.grbDeveloperXero20.PerformLayout()
        Me.grbDeveloperXero10.ResumeLayout(False)
        Me.grbDeveloperXero10.PerformLayout()
        Me.tabReckon.ResumeLayout(False)
        Me.tabReckon.PerformLayout()
        Me.grbRecAccDesktop.ResumeLayout(False)
        Me.grbRecAccDesktop.PerformLayout()
        Me.grbRecAccHosted.ResumeLayout(False)
        Me.grbRecAccHosted.PerformLayout()
        Me.tabSage50.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.tabBrivoRix.ResumeLayout(False)
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.grbDatabase.ResumeLayout(False)
        Me.grbDatabase.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
