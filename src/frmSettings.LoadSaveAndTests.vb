' Loads connection settings for MYOB, Xero, Reckon Accounts, Sage 50 accounts and payroll, and a
' BrivoRix SQL source from the shared g_AppSettings object into the form's controls, and copies
' them back when OK is pressed. Each product has a Load and Save pair that maps fields one to one.
' The form's Load and OK handlers call these pairs in the same fixed order, and OK calls
' g_AppSettings.SaveSettings to write the settings out only after every Save has run. Test, login
' and company-picker buttons first copy their own section into g_AppSettings, and some also write
' it out. They then call the product's library or helper class and report the result in message
' boxes. Values written out this way are not undone by Cancel.
Imports System.Drawing.Text
Imports SageDataObject240
Imports System.IO
Imports QBXMLRP2Lib

Partial Public Class frmSettings
    Inherits System.Windows.Forms.Form

    Dim m_strDefaultTaxCodeUID As String = "", m_strDefaultJobUID As String = ""

    ''' <summary>
    ''' InitializeComponent creates the designer controls. Every Load and Save method below reads or
    ''' writes those controls, so it has to run before the form is shown.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

#Region "MYOB SETTINGS"
    ''' <summary>
    ''' Copies each stored MYOB value into its control. When a stored value differs from the current
    ''' state, setting rdbUseMyobCloud and chkMyobNeedAuthorized here raises their CheckedChanged
    ''' handlers, which enable or disable the matching group boxes and credential boxes.
    ''' </summary>
    Private Sub LoadMyobSettings()
        rdbUseMyobCloud.Checked = g_AppSettings.MYOBUseCloud
        txtMyobDeveloperKey.Text = g_AppSettings.MYOBDeveloperKey
        txtMyobDeveloperSecret.Text = g_AppSettings.MYOBDeveloperSecret
        txtMyobLocalApiUrl.Text = g_AppSettings.MYOBLocalApiUrl
        txtMyobCompanyFile.Text = g_AppSettings.MYOBCompanyFile
        lblCompanyName.Text = g_AppSettings.MYOBCompanyFileName
        chkMyobNeedAuthorized.Checked = g_AppSettings.MYOBNeedAuthorized
        txtMyobUsername.Text = g_AppSettings.MYOBUserID
        txtMyobPassword.Text = g_AppSettings.MYOBPassword
    End Sub

    ''' <summary>
    ''' Reverses LoadMyobSettings, trimming every text value so spaces typed around a key, URL or
    ''' password are dropped. It updates g_AppSettings in memory only, so callers that need the
    ''' values stored follow it with g_AppSettings.SaveSettings, as btnOK_Click and
    ''' btnMyobCompanyFile_Click do.
    ''' </summary>
    Public Sub SaveMyobSettings()
        g_AppSettings.MYOBUseCloud = rdbUseMyobCloud.Checked
        g_AppSettings.MYOBDeveloperKey = txtMyobDeveloperKey.Text.Trim
        g_AppSettings.MYOBDeveloperSecret = txtMyobDeveloperSecret.Text.Trim
        g_AppSettings.MYOBLocalApiUrl = txtMyobLocalApiUrl.Text.Trim
        g_AppSettings.MYOBCompanyFile = txtMyobCompanyFile.Text.Trim
        g_AppSettings.MYOBCompanyFileName = lblCompanyName.Text.Trim
        g_AppSettings.MYOBNeedAuthorized = chkMyobNeedAuthorized.Checked
        g_AppSettings.MYOBUserID = txtMyobUsername.Text.Trim
        g_AppSettings.MYOBPassword = txtMyobPassword.Text.Trim
    End Sub

#End Region

#Region "Xeror SETTINGS"
    ''' <summary>
    ''' Fills both the OAuth 1.0 and OAuth 2.0 fields whichever radio button is chosen, so switching
    ''' modes on the form keeps both sets of values. The tenant name goes into a label rather than a
    ''' text box, and SaveXeroSettings copies it back.
    ''' </summary>
    Private Sub LoadXeroSettings()
        rdbXeroUseOAuth10.Checked = g_AppSettings.XeroUseOAuth10
        txtXeroDeveloperKey.Text = g_AppSettings.XeroDeveloperKey
        txtXeroDeveloperSecret.Text = g_AppSettings.XeroDeveloperSecret
        txtXeroBaseURL.Text = g_AppSettings.XeroBaseURL
        txtXeroCertificate.Text = g_AppSettings.XeroSigningCertificate

        txtXeroOAuth20ClientID.Text = g_AppSettings.XeroOAuth20ClientID
        txtXeroOAuth20ClientSecret.Text = g_AppSettings.XeroOAuth20ClientSecret
        txtXeroOAuth20RedirectURL.Text = g_AppSettings.XeroOAuth20RedirectURL
        txtXeroOAuth20TenantID.Text = g_AppSettings.XeroOAuth20TenantID
        lblXeroOAuth20TenantName.Text = g_AppSettings.XeroOAuth20TenantName
        chkXeroOAuth20EnablePayrollAU.Checked = g_AppSettings.XeroOAuth20EnablePayrollAU
    End Sub

    ''' <summary>
    ''' Unlike the MYOB and Sage sections, Xero text is stored exactly as typed, without trimming.
    ''' Both OAuth groups are saved whichever mode is selected, and rdbXeroUseOAuth10 records which
    ''' one is chosen.
    ''' </summary>
    Private Sub SaveXeroSettings()
        g_AppSettings.XeroUseOAuth10 = rdbXeroUseOAuth10.Checked
        g_AppSettings.XeroDeveloperKey = txtXeroDeveloperKey.Text
        g_AppSettings.XeroDeveloperSecret = txtXeroDeveloperSecret.Text
        g_AppSettings.XeroBaseURL = txtXeroBaseURL.Text
        g_AppSettings.XeroSigningCertificate = txtXeroCertificate.Text

        g_AppSettings.XeroOAuth20ClientID = txtXeroOAuth20ClientID.Text
        g_AppSettings.XeroOAuth20ClientSecret = txtXeroOAuth20ClientSecret.Text
        g_AppSettings.XeroOAuth20RedirectURL = txtXeroOAuth20RedirectURL.Text
        g_AppSettings.XeroOAuth20TenantID = txtXeroOAuth20TenantID.Text
        g_AppSettings.XeroOAuth20TenantName = lblXeroOAuth20TenantName.Text
        g_AppSettings.XeroOAuth20EnablePayrollAU = chkXeroOAuth20EnablePayrollAU.Checked
    End Sub
#End Region

#Region "RECKON ACCOUNTS SETTINGS"
    ''' <summary>
    ''' Loads the hosted and desktop Reckon Accounts settings together. rdbUseReckonAccHosted
    ''' decides which group is active, and its CheckedChanged handler enables only that group.
    ''' </summary>
    Private Sub LoadReckonAccSettings()
        rdbUseReckonAccHosted.Checked = g_AppSettings.ReckonAccUseHosted

        txtReckonAccHostedAPIUrl.Text = g_AppSettings.ReckonAccHostedAPIURL
        txtReckonAccHostedRedirectURL.Text = g_AppSettings.ReckonAccHostedRedirectURL
        txtReckonAccHostedClientID.Text = g_AppSettings.ReckonAccHostedClientID
        txtReckonAccHostedClientSecret.Text = g_AppSettings.ReckonAccHostedClientSecret
        txtReckonAccHostedSubKey.Text = g_AppSettings.ReckonAccHostedSubscriptionKey
        txtReckonAccHostedCompanyFile.Text = g_AppSettings.ReckonAccHostedCompanyFile
        lblReckonAccHostedCompanyName.Text = g_AppSettings.ReckonAccHostedCompanyFileName
        txtReckonAccHostedUsername.Text = g_AppSettings.ReckonAccHostedUsername
        txtReckonAccHostedPassword.Text = g_AppSettings.ReckonAccHostedPassword

        txtReckonAccCompanyFile.Text = g_AppSettings.ReckonAccCompanyFile
        lblReckonAccCompanyName.Text = g_AppSettings.ReckonAccCompanyFileName
    End Sub

    ''' <summary>
    ''' Values are stored untrimmed. Both company-name labels are saved too, so a name filled in by
    ''' an Allow Access button is kept once the settings are written out.
    ''' </summary>
    Private Sub SaveReckonAccSettings()
        g_AppSettings.ReckonAccUseHosted = rdbUseReckonAccHosted.Checked

        g_AppSettings.ReckonAccHostedAPIURL = txtReckonAccHostedAPIUrl.Text
        g_AppSettings.ReckonAccHostedRedirectURL = txtReckonAccHostedRedirectURL.Text
        g_AppSettings.ReckonAccHostedClientID = txtReckonAccHostedClientID.Text
        g_AppSettings.ReckonAccHostedClientSecret = txtReckonAccHostedClientSecret.Text
        g_AppSettings.ReckonAccHostedSubscriptionKey = txtReckonAccHostedSubKey.Text
        g_AppSettings.ReckonAccHostedCompanyFile = txtReckonAccHostedCompanyFile.Text
        g_AppSettings.ReckonAccHostedCompanyFileName = lblReckonAccHostedCompanyName.Text
        g_AppSettings.ReckonAccHostedUsername = txtReckonAccHostedUsername.Text
        g_AppSettings.ReckonAccHostedPassword = txtReckonAccHostedPassword.Text

        g_AppSettings.ReckonAccCompanyFile = txtReckonAccCompanyFile.Text
        g_AppSettings.ReckonAccCompanyFileName = lblReckonAccCompanyName.Text
    End Sub

#End Region

#Region "SAGE 50"
    ''' <summary>
    ''' Sage 50 accounts and payroll each keep a folder to browse from and a selected company file
    ''' path. The path and company name are held in labels, which the Select Company buttons fill.
    ''' </summary>
    Private Sub LoadSage50Settings()
        txtSage50AccUsername.Text = g_AppSettings.Sage50AccUsername
        txtSage50AccPass.Text = g_AppSettings.Sage50AccPassword
        txtSage50AccFolderPath.Text = g_AppSettings.Sage50AccCompanyFileFolder
        lblSage50AccCompanyName.Text = g_AppSettings.Sage50AccCompanyName
        lblSage50AccCompanyFilePath.Text = g_AppSettings.Sage50AccCompanyFilePath

        txtSage50PayrollUsername.Text = g_AppSettings.Sage50PayrollUsername
        txtSage50PayrollPass.Text = g_AppSettings.Sage50PayrollPassword
        txtSage50PayrollFolderPath.Text = g_AppSettings.Sage50PayrollCompanyFileFolder
        lblSage50PayrollCompanyName.Text = g_AppSettings.Sage50PayrollCompanyName
        lblSage50PayrollCompanyFilePath.Text = g_AppSettings.Sage50PayrollCompanyFilePath

    End Sub

    ''' <summary>
    ''' All values are trimmed. The company file path comes from its label, so it keeps what the
    ''' last Select Company call found even if the folder text box was edited later.
    ''' </summary>
    Private Sub SaveSage50Settings()
        g_AppSettings.Sage50AccUsername = txtSage50AccUsername.Text.Trim
        g_AppSettings.Sage50AccPassword = txtSage50AccPass.Text.Trim
        g_AppSettings.Sage50AccCompanyFileFolder = txtSage50AccFolderPath.Text.Trim
        g_AppSettings.Sage50AccCompanyFilePath = lblSage50AccCompanyFilePath.Text.Trim
        g_AppSettings.Sage50AccCompanyName = lblSage50AccCompanyName.Text.Trim

        g_AppSettings.Sage50PayrollUsername = txtSage50PayrollUsername.Text.Trim
        g_AppSettings.Sage50PayrollPassword = txtSage50PayrollPass.Text.Trim
        g_AppSettings.Sage50PayrollCompanyFileFolder = txtSage50PayrollFolderPath.Text.Trim
        g_AppSettings.Sage50PayrollCompanyFilePath = lblSage50PayrollCompanyFilePath.Text.Trim
        g_AppSettings.Sage50PayrollCompanyName = lblSage50PayrollCompanyName.Text.Trim
    End Sub
#End Region

#Region "BrivoRix Settings"
    ''' <summary>
    ''' Copies the BrivoRix SQL connection values and the schedule time into the form.
    ''' DateTime.Parse throws on a stored time it cannot read. frmSettings_Load then shows the
    ''' message, and the two steps after the parse here do not run: SetStrMISControlStatus and the
    ''' status-label reset.
    ''' </summary>
    Private Sub LoadBrivoRixSettings()
        txtBrivoRixServerName.Text = g_AppSettings.BrivoRixSQLServerName
        txtBrivoRixDatabase.Text = g_AppSettings.BrivoRixSQLDBName
        ' The stored flag picks which of the two radio buttons is set. SetStrMISControlStatus
        ' below reads rdbBrivoRixUseSQLAuth to decide which boxes to enable.
        If g_AppSettings.BrivoRixSQLUseWindowAuth Then
            rdbBrivoRixUseWindowsAuth.Checked = True
        Else
            rdbBrivoRixUseSQLAuth.Checked = True
        End If

        txtBrivoRixUserName.Text = g_AppSettings.BrivoRixSQLUserName
        txtBrivoRixPassword.Text = g_AppSettings.BrivoRixSQLUserPass
        ' The timeout is held as text both in g_AppSettings and in the box, and is shown
        ' unchanged.
        txtBrivoRixConnectionTimeout.Text = g_AppSettings.BrivoRixSQLConnectionTimeOut
        ' Today's date only carries the stored time so the picker can hold it. The string is
        ' parsed with the current culture and must match the "hh:mm tt" format written by
        ' SaveBrivoRixSettings.
        dtpBrivoRixScheduleAt.Value = Date.Today.Add(DateTime.Parse(g_AppSettings.BrivoRixSyncScheduleTime).TimeOfDay)
        ' Runs after the radio button is set so the credential boxes match the chosen
        ' authentication mode.
        SetStrMISControlStatus()

        ' The sync status label always starts blank when settings are loaded.
        lblBrivoRixSyncDataStatus.Text = ""

    End Sub

    ''' <summary>
    ''' Copies the BrivoRix SQL and schedule values into g_AppSettings, trimming the text fields.
    ''' </summary>
    Private Sub SaveBrivoRixSettings()
        ' Only the timeout is checked. A blank value stops before any BrivoRix field is copied, so
        ' the other BrivoRix settings keep their previous values.
        Dim strTemp As String = txtBrivoRixConnectionTimeout.Text.Trim
        ' Trim has already run, so a timeout made only of spaces also counts as blank and sends
        ' focus back to the box.
        If strTemp.Length = 0 Then
            MessageBox.Show("Please enter Connection Timeout!")
            txtBrivoRixConnectionTimeout.Focus()
            Exit Sub
        End If

        g_AppSettings.BrivoRixSQLServerName = txtBrivoRixServerName.Text.Trim
        g_AppSettings.BrivoRixSQLDBName = txtBrivoRixDatabase.Text.Trim
        ' Only the Windows radio button is read. When it is unchecked the flag becomes False and
        ' the SQL user name and password apply.
        g_AppSettings.BrivoRixSQLUseWindowAuth = rdbBrivoRixUseWindowsAuth.Checked
        g_AppSettings.BrivoRixSQLUserName = txtBrivoRixUserName.Text.Trim
        g_AppSettings.BrivoRixSQLUserPass = txtBrivoRixPassword.Text.Trim
        g_AppSettings.BrivoRixSQLConnectionTimeOut = strTemp

        ' This is a 12-hour time with an AM/PM marker, so 19:30 is stored as "07:30 PM".
        ' LoadBrivoRixSettings appends it to a date string, so any change here has to be mirrored
        ' there.
        g_AppSettings.BrivoRixSyncScheduleTime = dtpBrivoRixScheduleAt.Value.ToString("hh:mm tt")
    End Sub

    ''' <summary>
    ''' Enables the user name, password and timeout boxes only while SQL authentication is chosen.
    ''' Example: with Windows authentication chosen, rdbBrivoRixUseSQLAuth is False, so all three
    ''' boxes are disabled and the timeout keeps whatever value was loaded.
    ''' </summary>
    Private Sub SetStrMISControlStatus()
        Dim bTemp As Boolean = rdbBrivoRixUseSQLAuth.Checked

        txtBrivoRixUserName.Enabled = bTemp
        txtBrivoRixPassword.Enabled = bTemp
        txtBrivoRixConnectionTimeout.Enabled = bTemp
    End Sub

#End Region

    ''' <summary>
    ''' Titles the window with the product version, then fills each section in a fixed order. One
    ''' Try covers all five loaders, so an exception in one skips the ones after it. For example, a
    ''' failure in LoadReckonAccSettings leaves the Sage 50 and BrivoRix controls at their designer
    ''' values.
    ''' </summary>
    Private Sub frmSettings_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            Text = "Configuration - Version " & Application.ProductVersion

            LoadMyobSettings()

            LoadXeroSettings()

            LoadReckonAccSettings()

            LoadSage50Settings()

            LoadBrivoRixSettings()

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error")
        End Try
    End Sub

    ''' <summary>
    ''' Copies every section into g_AppSettings, writes it out once and closes the form. An
    ''' exception from any Save method or from SaveSettings is shown, and the form stays open with
    ''' the edited values so the user can correct them and press OK again.
    ''' </summary>
    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        Try
            SaveMyobSettings()
            SaveXeroSettings()
            SaveReckonAccSettings()
            SaveSage50Settings()
            SaveBrivoRixSettings()
            ' SaveBrivoRixSettings exits without raising an error when the timeout is blank, so the
            ' same test is repeated here to stop the save. The MYOB, Xero, Reckon and Sage values
            ' have already been copied into g_AppSettings at this point, but they are not written
            ' out.
            If txtBrivoRixConnectionTimeout.Text.Trim.Length = 0 Then Exit Sub

            ' Reached only when the timeout is filled in, after all five sections have been
            ' copied.
            g_AppSettings.SaveSettings()

            MessageBox.Show("Saved Successfully!", "Information")
            Me.Close()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error")
        End Try
    End Sub

    ''' <summary>
    ''' Closes without copying anything from the controls. Values already written out by the MYOB
    ''' company button or the hosted Allow Access button stay stored. Sections copied into
    ''' g_AppSettings by the test or login buttons stay changed in memory.
    ''' </summary>
    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Cloud mode enables the developer key group and disables the local API group, and unchecking
    ''' it reverses both.
    ''' </summary>
    Private Sub rdbUseCloud_CheckedChanged(sender As Object, e As EventArgs) Handles rdbUseMyobCloud.CheckedChanged
        grbMyobDeveloper.Enabled = rdbUseMyobCloud.Checked
        grbMyobLocal.Enabled = Not rdbUseMyobCloud.Checked
    End Sub

    ''' <summary>
    ''' The current MYOB values are copied and written out before the company list opens, so they
    ''' stay stored even if the dialog is cancelled. The chosen file and name go only into the
    ''' controls, and they reach g_AppSettings at the next SaveMyobSettings call.
    ''' </summary>
    Private Sub btnMyobCompanyFile_Click(sender As Object, e As EventArgs) Handles btnMyobCompanyFile.Click
        SaveMyobSettings()
        g_AppSettings.SaveSettings()

        Using dlg As New frmMyobCompanyList
            If dlg.ShowDialog = DialogResult.OK Then
                txtMyobCompanyFile.Text = dlg.MyCompanyFile
                lblCompanyName.Text = dlg.MyCompanyName
            End If
        End Using

    End Sub

    ''' <summary>
    ''' Asks for confirmation because the login needs my.MYOB credentials. It then copies the MYOB
    ''' section into g_AppSettings, without writing it out, and calls ConnectToMyob with True.
    ''' </summary>
    Private Sub btnLoginToMyOB_Click(sender As Object, e As EventArgs) Handles btnLoginToMyOB.Click

        Dim strTemp As String
        strTemp = "Warning!!!" & vbCrLf & vbCrLf
        strTemp += "You only do it if you have not logged in to MYOB before" & vbCrLf
        strTemp += "Or you have changed the Secret key and Developer key" & vbCrLf
        strTemp += "This requires my.MYOB email and password credential. Make sure you have it." & vbCrLf & vbCrLf
        strTemp += "Are you sure you want to continue?"

        ' Any answer other than Yes, including closing the box, ends the handler before any
        ' setting is copied.
        If MessageBox.Show(strTemp, "Confirm", MessageBoxButtons.YesNo) <> DialogResult.Yes Then Exit Sub

        SaveMyobSettings()
        clsMyobHelper.ConnectToMyob(True)
    End Sub

    ''' <summary>
    ''' The user name and password boxes can be edited only while authorisation is required. Their
    ''' text is kept, and SaveMyobSettings still saves it while they are disabled.
    ''' </summary>
    Private Sub chkNeedAuthorized_CheckedChanged(sender As Object, e As EventArgs) Handles chkMyobNeedAuthorized.CheckedChanged
        txtMyobUsername.Enabled = chkMyobNeedAuthorized.Checked
        txtMyobPassword.Enabled = chkMyobNeedAuthorized.Checked
    End Sub

    ''' <summary>
    ''' OpenFileDialog1 is shared with the Reckon file picker, so the filter and single selection
    ''' are set again on every use. Only the chosen path is stored; the file is not opened here.
    ''' </summary>
    Private Sub btnXeroCertificate_Click(sender As Object, e As EventArgs) Handles btnXeroCertificate.Click
        OpenFileDialog1.Filter = "Public Key Certificate|*.pfx"
        OpenFileDialog1.Multiselect = False

        If OpenFileDialog1.ShowDialog = DialogResult.OK Then
            txtXeroCertificate.Text = OpenFileDialog1.FileName
        End If
    End Sub

    ''' <summary>
    ''' Copies the Xero section into g_AppSettings in memory, then builds clsXeroApiCore with False
    ''' and reads the organisation name. Any failure in that chain lands in the Catch and is shown
    ''' as an error, including an Organisation that is Nothing.
    ''' </summary>
    Private Sub btnTestXeroConnection_Click(sender As Object, e As EventArgs) Handles btnTestXeroConnection.Click
        Try
            'Save infomation to Configuration
            SaveXeroSettings()

            'Get and Show company name to screen

            Dim core As New clsXeroApiCore(False)

            Dim strTemp As String
            strTemp = "Tested Successfully!" & vbCrLf & vbCrLf
            strTemp += "Company Name: " & core.Organisation.Name

            MessageBox.Show(strTemp, "Information")

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error")
        End Try
    End Sub

    ''' <summary>
    ''' Enables the OAuth 1.0 group when that mode is chosen and the OAuth 2.0 group otherwise.
    ''' </summary>
    Private Sub rdbXeroUseOAuth10_CheckedChanged(sender As Object, e As EventArgs) Handles rdbXeroUseOAuth10.CheckedChanged
        grbDeveloperXero10.Enabled = rdbXeroUseOAuth10.Checked
        grbDeveloperXero20.Enabled = Not rdbXeroUseOAuth10.Checked
    End Sub

    ''' <summary>
    ''' Stores the chosen path and shows the file name, extension included, as the company name
    ''' until a test succeeds. Example: a file named Shop.QBW in any folder shows Shop.QBW.
    ''' btnReckonAccAllowAccess_Click then replaces it with the name from the company record.
    ''' </summary>
    Private Sub btnReckonAccCompanyFile_Click(sender As Object, e As EventArgs) Handles btnReckonAccCompanyFile.Click
        OpenFileDialog1.Filter = "Reckon Accounts Files|*.QBW;*.QBA"
        OpenFileDialog1.Multiselect = False

        If OpenFileDialog1.ShowDialog = DialogResult.OK Then
            txtReckonAccCompanyFile.Text = OpenFileDialog1.FileName

            Dim fi As New FileInfo(OpenFileDialog1.FileName)
            lblReckonAccCompanyName.Text = fi.Name
        End If
    End Sub

    ''' <summary>
    ''' Tests the desktop company file named in the text box, not the stored setting, over a local
    ''' connection and asks for the company record. A name it puts in the label is stored only when
    ''' the Reckon section is next saved.
    ''' </summary>
    Private Sub btnReckonAccAllowAccess_Click(sender As Object, e As EventArgs) Handles btnReckonAccAllowAccess.Click
        Dim ra As New clsReckonAccount(Application.ProductName, txtReckonAccCompanyFile.Text.Trim)

        Try
            lblPleaseWait.Visible = True
            ' DoEvents lets the wait label repaint before the blocking connection call.
            Application.DoEvents()
            ra.OpenConnection(QBXMLRPConnectionType.localQBD)

            Dim response As Xml.XmlDocument = ra.GetCompany
            If Not response Is Nothing Then
                ' The XPath //CompanyName takes the first CompanyName element anywhere in the
                ' reply. If there is none, the label keeps its previous text.
                Dim node As Xml.XmlNode = response.DocumentElement.SelectSingleNode("//CompanyName")
                If Not node Is Nothing Then
                    lblReckonAccCompanyName.Text = node.InnerText
                End If
            Else
                MessageBox.Show("Tested Failed! Please click Help button and follow the instruction.", "Information")
                ' Exit Sub still runs the Finally block, so the wait label is hidden and the
                ' connection is closed.
                Exit Sub
            End If

            MessageBox.Show("Tested Successfully!", "Information")
        Catch ex As Exception
            ' A permission refusal is recognised by this text inside the exception message and is
            ' replaced by a pointer to the Help steps. Any other message is shown as it is.
            Dim strTemp As String = "This application is not allowed to log into this Reckon Accounts company data file automatically."
            If ex.Message.Contains(strTemp) Then
                MessageBox.Show(strTemp & vbCrLf & vbCrLf & "Please click Help button and follow the instruction.", "Error")
            Else
                MessageBox.Show(ex.Message, "Error")
            End If
        Finally
            lblPleaseWait.Visible = False
            ' Errors from CloseConnection are swallowed so they cannot replace the message already
            ' shown for the test.
            Try
                If ra IsNot Nothing Then
                    ra.CloseConnection()
                End If
            Catch ex As Exception
            End Try
        End Try
    End Sub

    ''' <summary>
    ''' Builds the numbered steps for granting the application access in Reckon Accounts and shows
    ''' them in a modal frmHelp dialog. The failure messages of both Allow Access buttons send the
    ''' user here.
    ''' </summary>
    Private Sub lnkReckonAccHelp_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles lnkReckonAccHelp.LinkClicked
        Dim strTemp As String = ""
        strTemp += "1. From your computer, go to Reckon Accounts application's installation folder." & vbCrLf
        strTemp += "   i.e. C:\Program Files (x86)\Intuit\Reckon Accounts 2017.'" & vbCrLf & vbCrLf
        strTemp += "2. Run the QBW32.EXE file" & vbCrLf & vbCrLf
        strTemp += "3. Open company file from Reckon Accounts application." & vbCrLf & vbCrLf
        strTemp += "4. Keeps the Reckon Accounts application running. Click the 'Test and Allow Access' button again." & vbCrLf & vbCrLf
        strTemp += "5. Reckon Accounts - Application Certificate form appears." & vbCrLf & vbCrLf
        strTemp += "   - Choose 'Yes, always; allow access even if Reckon Accounts is not running.'" & vbCrLf
        strTemp += "   - Tick 'Allow this application to access bank account number, customer credit card information, and other personal data.'" & vbCrLf
        strTemp += "6. Click Continue button then click Done." & vbCrLf & vbCrLf


        Using dlg As New frmHelp("How to allow the application to access Company File!", strTemp)
            dlg.ShowDialog()
        End Using

    End Sub

    ''' <summary>
    ''' Hosted mode enables the hosted group and disables the desktop group, and unchecking it
    ''' reverses both.
    ''' </summary>
    Private Sub rdbUseReckonAccHosted_CheckedChanged(sender As Object, e As EventArgs) Handles rdbUseReckonAccHosted.CheckedChanged
        grbRecAccHosted.Enabled = rdbUseReckonAccHosted.Checked
        grbRecAccDesktop.Enabled = Not rdbUseReckonAccHosted.Checked
    End Sub

    ''' <summary>
    ''' Writes the Reckon section out first, then runs the OAuth login with the client values from
    ''' the text boxes. GetAuthorizationCode supplies a code and GetAccessToken exchanges it for
    ''' tokens. The test connection after that is built from g_AppSettings, which matches the text
    ''' boxes because of the save above.
    ''' </summary>
    Private Sub btnReckonAccHostedAllowAccess_Click(sender As Object, e As EventArgs) Handles btnReckonAccHostedAllowAccess.Click
        Try
            'Save configuration
            SaveReckonAccSettings()
            g_AppSettings.SaveSettings()

            'Authentication and access token
            lblPleaseWait.Visible = True
            Application.DoEvents()

            Dim config As New QBAPIConfiguration
            config.APIURL = txtReckonAccHostedAPIUrl.Text
            config.RedirectURL = txtReckonAccHostedRedirectURL.Text
            config.ClientID = txtReckonAccHostedClientID.Text
            config.ClientSecret = txtReckonAccHostedClientSecret.Text


            Dim objLogin As New clsReckonAccountOAuthLogin(config)
            Dim code As String = objLogin.GetAuthorizationCode
            Dim token As QBTokens = objLogin.GetAccessToken(code)

            'OAUTH WRAPPER SERVICE.
            Dim accountService As New clsReckonAccountOAuthService()
            accountService.OAuthResponse = token

            ' Every hosted setting is passed in from g_AppSettings, including the subscription
            ' key, user name and password.
            Dim ra As New clsReckonAccount(g_AppSettings.ReckonAccHostedAPIURL, _
                                           g_AppSettings.ReckonAccHostedRedirectURL, _
                                           g_AppSettings.ReckonAccHostedClientID, _
                                           g_AppSettings.ReckonAccHostedClientSecret, _
                                           g_AppSettings.ReckonAccHostedSubscriptionKey, _
                                           g_AppSettings.ReckonAccHostedCompanyFile, _
                                           g_AppSettings.ReckonAccHostedUsername, _
                                           g_AppSettings.ReckonAccHostedPassword, True)
            ' The inner Try handles failures of the company test and always closes the connection.
            ' Failures in the OAuth steps above go to the outer Catch instead. Exit Sub below
            ' still runs both Finally blocks.
            Try
                ra.OpenConnection(QBXMLRPConnectionType.localQBD)

                Dim response As Xml.XmlDocument = ra.GetCompany
                If Not response Is Nothing Then
                    Dim node As Xml.XmlNode = response.DocumentElement.SelectSingleNode("//CompanyName")
                    If Not node Is Nothing Then
                        lblReckonAccHostedCompanyName.Text = node.InnerText
                    End If
                Else
                    MessageBox.Show("Tested Failed! Please click Help button and follow the instruction.", "Information")
                    Exit Sub
                End If

                MessageBox.Show("Tested Successfully!", "Information")
            Catch ex As Exception
                Dim strTemp As String = "This application is not allowed to log into this Reckon Accounts company data file automatically."
                If ex.Message.Contains(strTemp) Then
                    MessageBox.Show(strTemp & vbCrLf & vbCrLf & "Please click Help button and follow the instruction.", "Error")
                Else
                    MessageBox.Show(ex.Message, "Error")
                End If
            Finally
                Try
                    If ra IsNot Nothing Then
                        ra.CloseConnection()
                    End If
                Catch ex As Exception
                End Try
            End Try
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error")
        Finally
            ' Hides the wait label on every path, including OAuth failures that never reach the
            ' inner Try.
            lblPleaseWait.Visible = False
        End Try
    End Sub

    ''' <summary>
    ''' FolderBrowserDialog1 is shared with the payroll folder button and keeps its SelectedPath, so
    ''' it opens at the last folder chosen on this form.
    ''' </summary>
    Private Sub btnSage50AccFolderPath_Click(sender As Object, e As EventArgs) Handles btnSage50AccFolderPath.Click
        If FolderBrowserDialog1.ShowDialog = DialogResult.OK Then
            txtSage50AccFolderPath.Text = FolderBrowserDialog1.SelectedPath
        End If
    End Sub

    ''' <summary>
    ''' SelectCompany is given the folder from the text box and returns a company path. An empty
    ''' string ends the handler and leaves both labels unchanged.
    ''' </summary>
    Private Sub btnSage50AccSelectCompany_Click(sender As Object, e As EventArgs) Handles btnSage50AccSelectCompany.Click
        Dim strTemp As String
        Dim strUsername As String = txtSage50AccUsername.Text.Trim
        Dim strPass As String = txtSage50AccPass.Text.Trim
        Dim strCompanyFileFolder As String = txtSage50AccFolderPath.Text.Trim

        Try
            Dim engine As New SageDataObject240.SDOEngine
            Dim com As SageDataObject240.Company
            Dim coms As SageDataObject240.Companies
            Dim count As Integer

            strTemp = engine.SelectCompany(strCompanyFileFolder)
            If (strTemp = "") Then Exit Sub

            coms = engine.GetCompanies(strTemp)

            ' Walks the list with MoveFirst and MoveNext, Count times, to find the entry whose
            ' Path equals the selected path. Example: if the third of five companies matches, its
            ' name goes into the label and the loop ends. If none matches, the name label keeps
            ' its old text while the path label below is still updated.
            com = coms.MoveFirst
            count = coms.Count

            For i As Integer = 1 To count
                If com.Path = strTemp Then
                    lblSage50AccCompanyName.Text = com.Name
                    Exit For
                End If

                com = coms.MoveNext()
            Next

            lblSage50AccCompanyFilePath.Text = strTemp

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error")
        End Try
    End Sub

    Private Sub btnSage50AccTestConnection_Click(sender As Object, e As EventArgs) Handles btnSage50AccTestConnection.Click
        Dim strUsername As String = txtSage50AccUsername.Text.Trim
        Dim strPass As String = txtSage50AccPass.Text.Trim
        Dim strCompanyFilePath As String = lblSage50AccCompanyFilePath.Text.Trim

        Try
            lblPleaseWait.Visible = True
            Application.DoEvents()

            ' Each test adds a new workspace to a fresh engine and connects with the path from the
            ' label, so Select Company has to have filled it. The credentials are the trimmed text
            ' box values, not the saved settings.
            Dim engine As New SageDataObject240.SDOEngine
            Dim wsp As SageDataObject240.WorkSpace
            wsp = engine.Workspaces.Add("Valtatia")
            Select Case strCompanyFilePath
                Case ""
                    MessageBox.Show("Please select a valid company", "Informtion")
                Case Else
                    ' Connect reports failure by returning False rather than by throwing. The
                    ' workspace is disconnected right after a successful test.
                    If wsp.Connect(strCompanyFilePath, strUsername, strPass, "Valtatia") Then
                        wsp.Disconnect()

                        MessageBox.Show("Tested Successfully!", "Informtion")
                    Else
                        MessageBox.Show("Tested Failed!", "Informtion")
                    End If

            End Select
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error")
        Finally
            lblPleaseWait.Visible = False
            ' DoEvents lets the hidden label repaint straight away.
            Application.DoEvents()
        End Try
    End Sub

    Private Sub btnSage50PayrollFolderPath_Click(sender As Object, e As EventArgs) Handles btnSage50PayrollFolderPath.Click
        If FolderBrowserDialog1.ShowDialog = DialogResult.OK Then
            txtSage50PayrollFolderPath.Text = FolderBrowserDialog1.SelectedPath
        End If
    End Sub

    ''' <summary>
    ''' Uses the payroll library rather than SageDataObject240. SelectCompany returns a company
    ''' path, or an empty string that ends the handler. The handler then connects with the typed
    ''' credentials and asks for the company record.
    ''' </summary>
    Private Sub btnSage50PayrollSelectCompany_Click(sender As Object, e As EventArgs) Handles btnSage50PayrollSelectCompany.Click
        Dim strTemp As String
        Dim strUsername As String = txtSage50PayrollUsername.Text.Trim
        Dim strPass As String = txtSage50PayrollPass.Text.Trim
        Dim strCompanyFileFolder As String = txtSage50PayrollFolderPath.Text.Trim
        Dim payrollEngine As PAYSDOLib.Connection
        Dim LastError As PAYSDOLib.LastError = Nothing
        Dim com As PAYSDOLib.Company = Nothing

        Try
            payrollEngine = New PAYSDOLib.Connection
            LastError = New PAYSDOLib.LastError

            strTemp = payrollEngine.SelectCompany(strCompanyFileFolder)
            If strTemp = "" Then Exit Sub

            payrollEngine.ConnectToDatabase(strTemp, strUsername, strPass) ' does a connection

            ' com is passed in as Nothing and read afterwards, so this call is relied on to fill
            ' it through its argument.
            payrollEngine.GetCompany(com)

            lblSage50PayrollCompanyName.Text = com.Name
            lblSage50PayrollCompanyFilePath.Text = strTemp

        Catch ex As Exception
            ' LastError exists as soon as both library objects are built, so from then on its Text
            ' is shown instead of the exception message. ex.Message appears only when creating the
            ' Connection or the LastError object itself fails.
            If LastError Is Nothing Then
                MessageBox.Show(ex.Message, "Error")
            Else
                MessageBox.Show(LastError.Text, "Error")
            End If
        End Try
    End Sub

End Class
