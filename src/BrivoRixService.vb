' A Windows service that polls on a timer and, once a day at a configured clock time, syncs data
' with Xero. It pushes customer and supplier rows from the BrivoRix database to Xero as contacts,
' then copies paid status from Xero invoices back onto unpaid BrivoRix sales invoices. OnStart
' loads settings, attaches a file log listener and creates the timer. The Elapsed handler turns
' the timer off while it works and back on in Finally, so runs never overlap. The last sync time
' is saved in g_AppSettings so the scheduled minute triggers only one run.
Imports System.ServiceProcess
Imports System.Data.SqlClient
Imports Valtatia.Logging
Imports Xero.NetStandard.OAuth2.Model.Accounting

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Public Class BrivoRixService
    Inherits System.ServiceProcess.ServiceBase

    ''' <summary>
    ''' Declared WithEvents so the Handles clause on m_Timer_Elapsed can bind to its Elapsed event.
    ''' </summary>
    Dim WithEvents m_Timer As Timers.Timer
    Dim m_strLogFolder As String = "Log"

    Private Const LOG_FILE_PREFIX As String = "BrivoRixSyncServiceLog"
    ''' <summary>
    ''' Holds the polling period in seconds. The default of 1 is replaced by the configured value in
    ''' LoadConfigurations.
    ''' </summary>
    Dim m_intScheduleIntervalInSecond As Integer = 1

    Public Sub New()
        InitializeComponent()
    End Sub

    'UserService overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Component Designer
    Private components As System.ComponentModel.IContainer

    ' NOTE: The following procedure is required by the Component Designer
    ' It can be modified using the Component Designer.  Do not modify it
    ' using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        components = New System.ComponentModel.Container()
        Me.ServiceName = "BrivoRixService"
    End Sub

    ''' <summary>
    ''' Must run before a log listener or timer is created, because both read the folder and
    ''' interval set here. It also stores the BrivoRix connection string in a shared global.
    ''' </summary>
    Public Sub LoadConfigurations()
        m_strLogFolder = g_AppSettings.LoggingFolder
        clsMethods.CheckDir(m_strLogFolder)
        m_intScheduleIntervalInSecond = g_AppSettings.ScheduleIntervalInSecond
        g_strConnectionStringBrivoRix = clsMethods.BuildConnectionString(g_AppSettings.BrivoRixSQLUseWindowAuth, g_AppSettings.BrivoRixSQLServerName, g_AppSettings.BrivoRixSQLDBName,
                                                                        g_AppSettings.BrivoRixSQLConnectionTimeOut, g_AppSettings.BrivoRixSQLUserName, g_AppSettings.BrivoRixSQLUserPass)
    End Sub

    Protected Overrides Sub OnStart(ByVal args() As String)
        LoadConfigurations()

        Log.AddListener(New FileLogListener(LogLevel.Debug, m_strLogFolder, LOG_FILE_PREFIX))

        ' Skips creation if a timer already exists, so a second start cannot attach a second
        ' Elapsed handler.
        If m_Timer Is Nothing Then
            m_Timer = New Timers.Timer
            ' Converts seconds to milliseconds, so 30 becomes 30000. An interval of 60 seconds or
            ' more can skip the one-minute window that the schedule check needs.
            m_Timer.Interval = m_intScheduleIntervalInSecond * 1000
            m_Timer.Enabled = True

        End If
        Log.LogInfo("BrivoRix Sync Service has been started.")
    End Sub

    ''' <summary>
    ''' Upserts one Xero contact per row, matched by name, and sends them all in a single batch. The
    ''' flags mark the whole batch as customers or as suppliers. The returned string is always
    ''' empty.
    ''' </summary>
    Public Async Function SyncContactToXero(dtData As DataTable, blnIsCustomer As Boolean, blnIsSupplier As Boolean) As Task(Of String)
        Dim strResult As String = ""
        Dim aPIs As New clsXeroAPI2()
        Await aPIs.ConnectToXero(False)

        Dim lstContact As List(Of Contact) = New List(Of Contact)

        Dim CtctsExisting As Contacts = Await aPIs.GetAllContacts(3)

        For Each dr As DataRow In dtData.Rows
            ' Concatenating with an empty string turns a database null into empty text, so the
            ' Xero fields get "" instead of DBNull.
            Dim strName = dr("Name") & ""
            Dim strFirstName = dr("FirstName") & ""
            Dim strSurname = dr("Surname") & ""
            Dim strWorkNumber = dr("CompanyNumber") & ""
            Dim strHomeNumber = dr("HomeNumber") & ""
            Dim strMobileNumber = dr("MobileNumber") & ""
            Dim strFax = dr("Fax") & ""
            Dim strEmail = dr("Email1") & ""
            Dim strLine1 = dr("Line1") & ""
            Dim strLine2 = dr("Line2") & ""
            Dim strLine3 = dr("Line3") & ""
            Dim strLine4 = dr("Line4") & ""
            Dim strPostcode = dr("Postcode") & ""
            Dim strCountry = dr("Country") & ""


            Try
                ' The name match ignores case and takes the first hit. Reusing the fetched contact
                ' makes Xero update it instead of creating a duplicate. Two rows with the same
                ' name both resolve to one object, which is then added to the list twice.
                Dim contact As Contact = CtctsExisting._Contacts.Where(Function(c) c.Name.ToUpper = strName.ToUpper).FirstOrDefault
                If contact Is Nothing Then
                    contact = New Contact
                Else
                    'found

                End If

                contact.IsCustomer = blnIsCustomer
                contact.IsSupplier = blnIsSupplier
                contact.Name = strName
                contact.FirstName = strFirstName
                contact.LastName = strSurname
                contact.EmailAddress = strEmail

                ' The phone list is replaced, not merged. Xero ends up with exactly these four
                ' numbers, and blank columns are sent as empty numbers.
                contact.Phones = New List(Of Phone)
                Dim phone1 As New Phone
                phone1.PhoneNumber = strWorkNumber
                phone1.PhoneType = Phone.PhoneTypeEnum.DEFAULT
                contact.Phones.Add(phone1)

                Dim phone2 As New Phone
                phone2.PhoneNumber = strMobileNumber
                phone2.PhoneType = Phone.PhoneTypeEnum.MOBILE
                contact.Phones.Add(phone2)

                Dim phone3 As New Phone
                phone3.PhoneNumber = strHomeNumber
                phone3.PhoneType = Phone.PhoneTypeEnum.DDI
                contact.Phones.Add(phone3)

                Dim phone4 As New Phone
                phone4.PhoneNumber = strFax
                phone4.PhoneType = Phone.PhoneTypeEnum.FAX
                contact.Phones.Add(phone4)

                contact.Addresses = New List(Of Address)

                ' Both address entries are filled from the same four lines, postcode and country.
                ' The POBOX and STREET addresses are therefore identical.
                Dim addrPr As New Address
                addrPr.AddressType = Address.AddressTypeEnum.POBOX
                addrPr.AddressLine1 = strLine1
                addrPr.AddressLine2 = strLine2
                addrPr.AddressLine3 = strLine3
                addrPr.AddressLine4 = strLine4
                addrPr.PostalCode = strPostcode
                addrPr.Country = strCountry
                contact.Addresses.Add(addrPr)

                Dim addrPos As New Address
                addrPos.AddressType = Address.AddressTypeEnum.STREET
                addrPos.AddressLine1 = strLine1
                addrPos.AddressLine2 = strLine2
                addrPos.AddressLine3 = strLine3
                addrPos.AddressLine4 = strLine4
                addrPos.PostalCode = strPostcode
                addrPos.Country = strCountry
                contact.Addresses.Add(addrPos)


                contact.ContactStatus = Contact.ContactStatusEnum.ACTIVE
                lstContact.Add(contact)
            Catch ex As Exception
                Dim strErr = ex.Message
                ' Rethrowing ends the loop before the batch call, so a failure on any row means no
                ' contacts are sent.
                Throw ex


            End Try

        Next

        ' Skips the API call when the table has no rows.
        If lstContact.Count > 0 Then
            Dim ToCreate As Contacts = New Contacts() With
            {
              ._Contacts = lstContact
            }
            Await aPIs.UpdateOrCreateContacts(ToCreate, 3)
        End If

        Return strResult

    End Function

    ''' <summary>
    ''' Each unpaid local invoice is looked up in Xero by the number held in its Name column. Only
    ''' invoices with PAID status are written back. A failure on one invoice is logged and the loop
    ''' moves on.
    ''' </summary>
    Public Async Function SyncPaymentStatusFromXeroToBrivoRix() As Task(Of String)
        Try
            Dim strResult As String = ""
            Dim aPIs As New clsXeroAPI2()
            Await aPIs.ConnectToXero(False)
            Dim dtData = clsDbSMSalesInvoice.GetUnPaidSaleInvoices
            For Each drData As DataRow In dtData.Rows
                Dim strInvoiceNo As String = drData("Name")

                Try
                    Dim _invData As Invoice = Await aPIs.GetInvoiceByInvoiceNumber(strInvoiceNo, 3)
                    If _invData IsNot Nothing Then
                        If _invData.Status = Invoice.StatusEnum.PAID Then
                            Dim intSalesInvoiceID As Integer = drData("SalesInvoiceID")
                            Dim lstKeyPairValues As New List(Of SqlParameter)
                            lstKeyPairValues.Add(New SqlClient.SqlParameter("@PaymentReceived", True))
                            ' Stores Xero's fully-paid date so the local record shows when payment
                            ' completed, not when the sync ran.
                            lstKeyPairValues.Add(New SqlClient.SqlParameter("@PaymentReceivedOn", _invData.FullyPaidOnDate))

                            clsDbSMSalesInvoice.Update(intSalesInvoiceID, lstKeyPairValues.ToArray)

                        End If
                    End If
                Catch ex As Exception
                    Log.LogError("Error in update payment status for invoice#: " & strInvoiceNo & ". Error:" & ex.Message)
                End Try


            Next
            Return strResult
        Catch ex As Exception
            Log.LogError("SyncPaymentStatusFromXeroToBrivoRix Error: " & ex.Message)

        End Try

    End Function

    Private Async Sub m_Timer_Elapsed(sender As Object, e As Timers.ElapsedEventArgs) Handles m_Timer.Elapsed

        Try
            ' Stays disabled for the whole run. Finally runs only after every awaited sync has
            ' finished, so the next tick starts a fresh check.
            m_Timer.Enabled = False


            Dim datCurrentTime As Date = DateTime.Now
            Dim strCurrentTime = datCurrentTime.ToString("hh:mm tt")
            Dim datLastSyncedTime As Date = Date.MinValue
            ' If the saved value is missing or does not parse, the result stays Date.MinValue. The
            ' difference then spans years and the sync is allowed.
            Date.TryParseExact(g_AppSettings.BrivoRixLastSyncedData, "dd/MM/yyyy hh:mm:ss tt", System.Globalization.CultureInfo.CurrentCulture, System.Globalization.DateTimeStyles.None, datLastSyncedTime)

            Dim strSyncScheduleTime = g_AppSettings.BrivoRixSyncScheduleTime

            Dim diff As TimeSpan = datCurrentTime - datLastSyncedTime

            ' The schedule must use the same format, for example "09:00 AM". With a 1-second
            ' interval, ticks from 09:00:00 to 09:00:59 all match. The first one syncs, and later
            ' ones see less than a minute since that sync and are skipped.
            If strCurrentTime = strSyncScheduleTime And diff.TotalMinutes >= 1 Then

                Try
                    Log.LogInfo("Sync Customer to Xero - Start")
                    Dim dtCust = clsDbSMCustomer.GetCustomers

                    Await SyncContactToXero(dtCust, True, False)
                    Log.LogInfo("Sync Customer to Xero - Finished")

                Catch ex As Exception
                    Log.LogError("Sync Customer to Xero Error: " & ex.Message)
                End Try
                ' Runs even if the customer step failed, because each step has its own handler.
                Try
                    Log.LogInfo("Sync Suppier to Xero - Start")
                    Dim dtSupp = clsDbSMSupplier.GetSuppliers
                    Await SyncContactToXero(dtSupp, False, True)
                    Log.LogInfo("Sync Suppier to Xero - Finished")
                Catch ex As Exception
                    Log.LogError("Sync Suppier to Xero Error: " & ex.Message)
                End Try

                Try
                    Log.LogInfo("Sync Payment Status from Xero To BrivoRix - Start")

                    Await SyncPaymentStatusFromXeroToBrivoRix()
                    Log.LogInfo("Sync Payment Status from Xero To BrivoRix - Finished")

                Catch ex As Exception
                    Log.LogError("Sync Payment Status from Xero To BrivoRix Error: " & ex.Message)
                End Try

                ' Saved in the same format and culture that TryParseExact reads above. Changing
                ' one without the other makes every parse fail and removes the one-run-per-minute
                ' guard.
                g_AppSettings.BrivoRixLastSyncedData = DateTime.Now.ToString("dd/MM/yyyy hh:mm:ss tt")
                g_AppSettings.SaveSettings()
                Log.LogInfo("Sync Data Finished")
            End If

        Catch ex As Exception
            Log.LogError("m_Timer_Elapsed Error: " & ex.Message)

        Finally
            m_Timer.Enabled = True

        End Try
    End Sub

    Protected Overrides Sub OnStop()
        Log.LogInfo("BrivoRix Sync Service has been stopped.")
    End Sub


End Class
