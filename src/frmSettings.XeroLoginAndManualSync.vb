' Event handlers on the settings form run Xero authorisation, tenant selection and a manual
' BrivoRix-to-Xero data sync. Both Xero handlers build a XeroConfiguration from the client ID,
' secret and redirect URL in g_AppSettings and pass it to clsXeroAPI2. The sync handler loads one
' BrivoRixService's configuration and then syncs customers, suppliers and payment status, in that
' order. Each handler is Async Sub, so it catches its own exceptions and shows them in a message
' box.
#Region "Imports"

Imports Xero.NetStandard.OAuth2.Config
Imports Xero.NetStandard.OAuth2.Models

#End Region

Partial Public Class frmSettings
    Inherits Form

#Region "XERO"

    Private Async Sub btnLoginToXero_Click(sender As Object, e As EventArgs) Handles btnLoginToXero.Click
        Try
            Dim text As String = "Warning!!!" & vbCrLf & vbCrLf
            text &= "You only do it if you have not logged in to XERO before" & vbCrLf
            text &= "Or you have changed the Secret key and Developer key" & vbCrLf
            text &= "This requires Xero email and password credential. Make sure you have it." & vbCrLf & vbCrLf
            text &= "Are you sure you want to continue?"
            ' Only a Yes answer goes on; No saves nothing and makes no connection.
            If MessageBox.Show(text, "Confirm", MessageBoxButtons.YesNo) = DialogResult.Yes Then
                ' This runs before the configuration is built, so an exception here stops the
                ' login before any connection attempt.
                SaveXeroSettings()
                Dim xeroConfig As New XeroConfiguration()
                xeroConfig.ClientId = g_AppSettings.XeroOAuth20ClientID
                xeroConfig.ClientSecret = g_AppSettings.XeroOAuth20ClientSecret
                ' New Uri throws on an empty or malformed redirect URL, and the Catch below shows
                ' that message.
                xeroConfig.CallbackUri = New Uri(g_AppSettings.XeroOAuth20RedirectURL)
                Dim myAPIXero As New clsXeroAPI2(xeroConfig)
                Await myAPIXero.ConnectToXero(True)
                MessageBox.Show("Access Granted Sucessfully!")
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error")
        End Try
    End Sub

    Private Async Sub btnBrowseTenantID_Click(sender As Object, e As EventArgs) Handles btnBrowseTenantID.Click
        Try
            Dim xeroConfig As New XeroConfiguration()
            xeroConfig.ClientId = g_AppSettings.XeroOAuth20ClientID
            xeroConfig.ClientSecret = g_AppSettings.XeroOAuth20ClientSecret
            xeroConfig.CallbackUri = New Uri(g_AppSettings.XeroOAuth20RedirectURL)
            Dim myAPIXero As New clsXeroAPI2(xeroConfig)

            Dim tenants As List(Of Tenant) = Await myAPIXero.GetTenants(False)
            ' A Nothing result skips the picker and leaves the current tenant ID and name as they
            ' were.
            Dim listOrgs As List(Of Xero.NetStandard.OAuth2.Model.Accounting.Organisation) = Await myAPIXero.GetOrganisations(tenants, 3)

            If listOrgs IsNot Nothing Then
                Using frmOrganizations As New frmXeroCompanyList(listOrgs)
                    ' Cancel or closing the dialog keeps the current tenant ID and name, and
                    ' nothing is saved.
                    If frmOrganizations.ShowDialog() = DialogResult.OK Then
                        txtXeroOAuth20TenantID.Text = frmOrganizations.MyTenantID
                        lblXeroOAuth20TenantName.Text = frmOrganizations.MyCompanyName
                        SaveXeroSettings()
                    End If
                End Using
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error")
        End Try
    End Sub
#End Region

#Region "BrivoRix Sync Data"

    Private Async Sub btnBrivoRixManuallySycData_Click(sender As Object, e As EventArgs) Handles btnBrivoRixManuallySycData.Click
        Try
            Dim myAPIBrivoRix As New BrivoRixService()
            myAPIBrivoRix.LoadConfigurations()
            lblBrivoRixSyncDataStatus.Text = ""

            ' Each stage has its own Try, so a failure is reported and the next stage still runs.
            ' Because of this, "Synced Finished" appears even when a stage failed.
            Try
                lblBrivoRixSyncDataStatus.Text = "Syncing Customers. Please wait..."
                Dim dt As DataTable = clsDbSMCustomer.GetCustomers()
                ' Customers pass (True, False) and suppliers below pass (False, True), so one call
                ' handles both kinds of contact.
                Await myAPIBrivoRix.SyncContactToXero(dt, True, False)
            Catch ex As Exception
                MessageBox.Show("Sync Customer Error: " & ex.Message, "Syncing Customer")
            End Try

            Try
                lblBrivoRixSyncDataStatus.Text = "Syncing Suppliers. Please wait..."
                Dim dt As DataTable = clsDbSMSupplier.GetSuppliers()
                Await myAPIBrivoRix.SyncContactToXero(dt, False, True)
            Catch ex As Exception
                MessageBox.Show("Sync Supplier Error: " & ex.Message, "Syncing Customer")
            End Try
            Try
                lblBrivoRixSyncDataStatus.Text = "Syncing Payment Status From Xero. Please wait..."
                Await myAPIBrivoRix.SyncPaymentStatusFromXeroToBrivoRix()
            Catch ex As Exception
                MessageBox.Show("Sync Xero Payment Status Error: " & ex.Message, "Syncing Customer")
            End Try

            MessageBox.Show("Synced Finished")
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error")
        Finally
            lblBrivoRixSyncDataStatus.Text = ""
        End Try
    End Sub

#End Region


End Class
