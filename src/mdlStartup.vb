' Runs as a command-line entry point: it reads an XML file into a DataSet and hands it to a save
' routine chosen by a numeric transaction type, or it opens a settings dialog or runs as a Windows
' service instead. Settings from g_AppSettings are copied into module fields before the arguments
' are parsed. For types 1 to 10 it connects to MYOB and opens the company file before dispatching.
' The MYOB lookup helpers each build an OData $filter string and query through g_maMyob.
' SaveItemSaleInvoice follows one pattern: it resolves the customer, item, job and tax code UIDs
' through those helpers, builds the invoice and its lines, and then inserts it. Main catches every
' failure and writes its message to standard error.
Imports MYOB.AccountRight.SDK
Imports MYOB.AccountRight.SDK.Contracts
Imports MYOB.AccountRight.SDK.Contracts.Version2
Imports MYOB.AccountRight.SDK.Contracts.Version2.Contact
Imports MYOB.AccountRight.SDK.Contracts.Version2.GeneralLedger
Imports MYOB.AccountRight.SDK.Contracts.Version2.Inventory
Imports MYOB.AccountRight.SDK.Contracts.Version2.Sale
Imports System.IO
Imports System.Net
Imports System.Web
Imports System.Xml

Partial Module mdlStartup

    ''' <summary>
    ''' These fields are filled only by LoadConfiguration, which Main calls before it reads any
    ''' argument.
    ''' </summary>
    Private m_strDeveloperKey As String = ""
    Private m_strDeveloperSecret As String = ""
    Private m_blnUseCloud As Boolean = False
    Private m_strMyObLocalApsUrl As String = ""
    Private m_strMyObCompanyFile As String = ""
    Private m_strMyobUserID As String = ""
    Private m_strMyobPassword As String = ""
    Private m_strTaxCodeLinkUID As String = ""
    Private m_strJobUID As String = ""

    ''' <summary>
    ''' Terminates every other running process that has the same name as this one; comparing process
    ''' Ids keeps the current process alive.
    ''' </summary>
    Private Sub KillProcess()
        Dim plAllProcess As Process() = Process.GetProcesses()
        For Each pl As Process In plAllProcess
            If pl.ProcessName = Process.GetCurrentProcess().ProcessName Then
                If Not pl.Id = Process.GetCurrentProcess().Id Then
                    pl.Kill()
                End If
            End If
        Next
    End Sub

    Private Sub LoadConfiguration()
        m_strDeveloperKey = g_AppSettings.MYOBDeveloperKey
        m_strDeveloperSecret = g_AppSettings.MYOBDeveloperSecret
        m_blnUseCloud = g_AppSettings.MYOBUseCloud
        m_strMyObLocalApsUrl = g_AppSettings.MYOBLocalApiUrl
        m_strMyObCompanyFile = g_AppSettings.MYOBCompanyFile
        m_strMyobUserID = g_AppSettings.MYOBUserID
        m_strMyobPassword = g_AppSettings.MYOBPassword
        m_strTaxCodeLinkUID = g_AppSettings.MYOBDefaultTaxCodeLinkUID
        m_strJobUID = g_AppSettings.MYOBDefaultJobUID
    End Sub

    ''' <summary>
    ''' Single quotes are doubled, as an OData string literal needs, and the result is URL-encoded
    ''' so it fits in the query string, so "A B" becomes "A+B". Only active items whose Number
    ''' matches exactly are returned, and callers take the first item.
    ''' </summary>
    Private Function GetItemList(ByVal strItemCode As String) As PagedCollection(Of Item)
        Dim strItemCode2 As String = strItemCode.Replace("'", "''")
        strItemCode2 = System.Web.HttpUtility.UrlEncode(strItemCode2)

        Dim strFilter As String = "$filter=IsActive eq true and Number eq '" & strItemCode2 & "'"

        Return g_maMyob.GetInventoryItems(strFilter)
    End Function

    ''' <summary>
    ''' A supplier matches on either CompanyName or LastName, so a supplier stored as an individual
    ''' is found by surname.
    ''' </summary>
    Private Function GetSupplierList(ByVal strSupplierName As String) As PagedCollection(Of Supplier)
        Dim strSupplierName2 As String = strSupplierName.Replace("'", "''")
        strSupplierName2 = System.Web.HttpUtility.UrlEncode(strSupplierName2)

        Dim strFilter As String = "$filter=IsActive eq true and (CompanyName eq '" & strSupplierName2 & "' or LastName eq '" & strSupplierName2 & "')"

        Return g_maMyob.GetContactSuppliers(strFilter)
    End Function

    ''' <summary>
    ''' Uses the same CompanyName-or-LastName match as the supplier lookup, but queries customers,
    ''' and keeps only active ones.
    ''' </summary>
    Private Function GetCustomerList(ByVal strCustomerName As String) As PagedCollection(Of Customer)
        Dim strCustomerName2 As String = strCustomerName.Replace("'", "''")
        strCustomerName2 = System.Web.HttpUtility.UrlEncode(strCustomerName2)

        Dim strFilter As String = "$filter=IsActive eq true and (CompanyName eq '" & strCustomerName2 & "' or LastName eq '" & strCustomerName2 & "')"

        Return g_maMyob.GetContactCustomers(strFilter)
    End Function

    ''' <summary>
    ''' Both FirstName and LastName must match exactly, and only active employees are returned.
    ''' </summary>
    Private Function GetEmployeeList(ByVal strFirstName As String, ByVal strLastName As String) As PagedCollection(Of Employee)
        Dim strFirstName2 As String = strFirstName.Replace("'", "''")
        strFirstName2 = System.Web.HttpUtility.UrlEncode(strFirstName2)

        Dim strLastName2 As String = strLastName.Replace("'", "''")
        strLastName2 = System.Web.HttpUtility.UrlEncode(strLastName2)

        Dim strFilter As String = "$filter=IsActive eq true and FirstName eq '" & strFirstName2 & "' and LastName eq '" & strLastName2 & "'"

        Return g_maMyob.GetContactEmployees(strFilter)
    End Function

    ''' <summary>
    ''' Matches on the UID as a guid literal, with no IsActive condition.
    ''' </summary>
    Private Function GetEmployeePayrollDetailsList(ByVal strUID As String) As PagedCollection(Of EmployeePayrollDetails)
        Dim strUID2 As String = strUID.Replace("'", "''")
        strUID2 = System.Web.HttpUtility.UrlEncode(strUID2)

        Dim strFilter As String = "$filter=UID eq guid'" & strUID2 & "'"

        Return g_maMyob.GetContactEmployeePayrollDetails(strFilter)
    End Function

    ''' <summary>
    ''' Jobs are matched on their Number, not their name, and only active jobs count.
    ''' </summary>
    Private Function GetJobList(ByVal strJobName As String) As PagedCollection(Of Job)
        Dim strJobName2 As String = strJobName.Replace("'", "''")
        strJobName2 = System.Web.HttpUtility.UrlEncode(strJobName2)

        Dim strFilter As String = "$filter=IsActive eq true and Number eq '" & strJobName2 & "'"

        Return g_maMyob.GetGeneralLedgerJobs(strFilter)
    End Function

    ''' <summary>
    ''' Tax codes are matched on Code alone, with no IsActive condition.
    ''' </summary>
    Private Function GetTaxCodeList(ByVal strTaxCode As String) As PagedCollection(Of TaxCode)
        Dim strTaxCode2 As String = strTaxCode.Replace("'", "''")
        strTaxCode2 = System.Web.HttpUtility.UrlEncode(strTaxCode2)

        Dim strFilter As String = "$filter=Code eq '" & strTaxCode2 & "'"

        Return g_maMyob.GetGeneralLedgerTaxCodes(strFilter)
    End Function

    Private Function GetAccountList(ByVal strAccountCode As String) As PagedCollection(Of Account)
        Dim strAccountCode2 As String = strAccountCode.Replace("'", "''")
        strAccountCode2 = System.Web.HttpUtility.UrlEncode(strAccountCode2)

        Dim strFilter As String = "$filter=IsActive eq true and Number eq '" & strAccountCode2 & "'"

        Return g_maMyob.GetGeneralLedgerAccounts(strFilter)
    End Function

    ''' <summary>
    ''' Payroll categories are matched on Name alone.
    ''' </summary>
    Private Function GetPayrollCategoryList(ByVal strName As String) As PagedCollection(Of MYOB.AccountRight.SDK.Contracts.Version2.PayrollCategory.PayrollCategory)
        Dim strName2 As String = strName.Replace("'", "''")
        strName2 = System.Web.HttpUtility.UrlEncode(strName2)

        Dim strFilter As String = "$filter=Name eq '" & strName2 & "'"

        Return g_maMyob.GetPayrollCategories(strFilter)
    End Function

    <STAThread>
    Public Sub Main()
        Try
            ' The Or adds TLS 1.2 to the protocols already enabled and does not replace them.
            System.Net.ServicePointManager.SecurityProtocol = (System.Net.ServicePointManager.SecurityProtocol Or System.Net.SecurityProtocolType.Tls12)

            Dim args() As String
            ' Element 0 holds the executable path, so the loop below also sees it, but it matches
            ' no case.
            args = System.Environment.GetCommandLineArgs()

            If args.Length <= 0 Then Throw New System.Exception("There are no parameter for XML file and transaction type.")

            ' The configuration is loaded before parsing, so the module fields hold values on
            ' every path, including the settings and service paths.
            LoadConfiguration()

            Dim strXmlFile As String = ""
            Dim strTranType As String = ""

            ' Flags are matched without regard to case. -s and -srv return as soon as they are
            ' handled. -f and -t read the next element, so if either is the last argument the
            ' index fails and the outer handler prints that error.
            For intCount As Integer = 0 To args.Length - 1
                Select Case args(intCount).ToLower()
                    Case "-s"
                        Using ofrmChildParent As New frmSettings()
                            ofrmChildParent.ShowDialog()
                        End Using
                        Exit Sub
                    Case "-srv"
                        ServiceMain()
                        Exit Sub
                    Case "-f"
                        strXmlFile = args(intCount + 1)
                    Case "-t"
                        strTranType = args(intCount + 1)
                End Select
            Next

            ' Both the file path and the type must be non-blank; whitespace alone counts as
            ' missing.
            If strXmlFile.Trim().Length = 0 Or strTranType.Trim().Length = 0 Then Throw New System.Exception("There are no parameter for XML file or transaction type.")

            Dim ds As New System.Data.DataSet
            ' ReadXml infers the tables from the file, and the save routines read Tables(0).
            ds.ReadXml(strXmlFile)

            ' A non-numeric type throws a FormatException here, and the handler below reports it.
            ' With "4", 4 falls in 1 to 10, so MYOB is connected and the company file opened
            ' before the second Select runs. Types 12 and above skip this step.
            Select Case Int32.Parse(strTranType)
                Case 1 To 10   'For Accounting data
                    clsMyobHelper.ConnectToMyob(False)
                    clsMyobHelper.OpenCompanyFile()
            End Select

            ' This Select compares strings, so "04" passes the numeric range above yet matches no
            ' case here. Type "1" connects to MYOB and then does nothing. For types 12 to 17 the
            ' XeroUseOAuth10 setting picks the synchronous routine or the Task-returning one; Wait
            ' blocks on the latter and wraps any failure in an AggregateException.
            Select Case strTranType
                Case "1"

                Case "2"
                    SaveItemSaleInvoice(ds)
                Case "3"
                    SaveItemPurchaseOrder(ds)
                Case "4"
                    SaveItemPurchaseInvoice(ds)
                Case "5"
                    SaveServicePurchaseOrder(ds)
                Case "6"
                    SaveTimesheet(ds)
                Case "12"
                    If (g_AppSettings.XeroUseOAuth10) Then
                        SaveXeroSaleInvoice(ds)
                    Else
                        SaveXeroSaleInvoice2(ds).Wait()
                    End If
                Case "13"
                    If (g_AppSettings.XeroUseOAuth10) Then
                        SaveXeroPurchaseOrder(ds)
                    Else
                        SaveXeroPurchaseOrder2(ds).Wait()
                    End If
                Case "14"
                    If (g_AppSettings.XeroUseOAuth10) Then
                        SaveXeroPurchaseInvoice(ds)
                    Else
                        SaveXeroPurchaseInvoice2(ds).Wait()
                    End If
                Case "16"
                    If (g_AppSettings.XeroUseOAuth10) Then
                        SaveXeroTimesheet(ds)
                    Else
                        SaveXeroTimesheet2(ds).Wait()
                    End If
                Case "17"
                    If (g_AppSettings.XeroUseOAuth10) Then
                        SaveXeroManualJournal(ds)
                    Else
                        SaveXeroManualJournal2(ds).Wait()
                    End If
                Case "22"
                    SaveReckonAccSaleInvoice(ds)
                Case "23"
                    SaveReckonAccPurchaseOrder(ds)
                Case "24"
                    SaveReckonAccPurchaseInvoice(ds)
                Case "26"
                    SaveReckonAccTimesheet(ds)
                Case "32"
                    SaveSage50AccountSaleInvoice(ds)
                Case "33"
                    SaveSage50AccountPurchaseOrder(ds)
                Case "34"
                    SaveSage50AccountPurchaseInvoice(ds)
                Case "36"
                    SaveSage50PayrollTimesheet(ds)
            End Select
        Catch aggregateEx As System.AggregateException
            ' The inner exception messages are joined with no separator after the "AExp: " prefix.
            Dim strErrorMsg As String
            strErrorMsg = "AExp: "
            For Each ex As Exception In aggregateEx.InnerExceptions
                strErrorMsg += ex.Message
            Next
            Console.Error.WriteLine(strErrorMsg)
        Catch ex As Exception
            ' Main returns normally after printing, so a failure only shows on standard error.
            Console.Error.WriteLine(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' ServiceBase.Run hands control to the service control manager and blocks until the service
    ''' stops.
    ''' </summary>
    Public Sub ServiceMain()
        Dim ServicesToRun() As System.ServiceProcess.ServiceBase
        ServicesToRun = New System.ServiceProcess.ServiceBase() {New BrivoRixService()}
        System.ServiceProcess.ServiceBase.Run(ServicesToRun)
    End Sub

    ''' <summary>
    ''' Builds one MYOB item sale invoice: the header comes from the first row of the first table,
    ''' and every row, including the first, becomes a line. strErrorMsg is never changed, so the
    ''' function returns an empty string, and failures surface only as exceptions.
    ''' </summary>
    Private Function SaveItemSaleInvoice(ByVal ds As System.Data.DataSet) As String
        Dim strErrorMsg As String = ""
        Dim objSaleInvoice As New ItemInvoice
        If Not ds Is Nothing Then
            Try
                Dim dt As System.Data.DataTable = ds.Tables(0)
                If dt.Rows.Count > 0 Then
                    Dim dr As System.Data.DataRow = dt.Rows(0)
                    ' Spaces are removed before the length check, so "INV 00012" becomes
                    ' "INV00012", which has 8 characters and passes; a ninth character throws.
                    Dim strInvoiceName As String = (dr.Item("InvoiceName").ToString.Replace(" ", ""))
                    If strInvoiceName.Length > 8 Then Throw New System.Exception("Sale Invoice '" & strInvoiceName & "' has more than 8 digits. Please correct it.")
                    Dim strCustomerName As String = (dr.Item("Customer").ToString)
                    objSaleInvoice.Number = strInvoiceName

                    'Validate and Retrieve data
                    Dim objCustomers As PagedCollection(Of Customer) = GetCustomerList(strCustomerName)
                    ' When several active customers match, the first one returned is used.
                    If objCustomers.Items.Count = 0 Then Throw New System.Exception("Customer '" & strCustomerName & "' does not exist in MyOb")
                    Dim objCustomer As Customer = objCustomers.Items(0)

                    'Relate data
                    'Use those data which were stored in the dataset
                    Dim objCUstomerLink As New CustomerLink
                    objCUstomerLink.UID = objCustomer.UID
                    objSaleInvoice.Customer = objCUstomerLink

                    ' DateTime.Parse reads the value in the current culture.
                    objSaleInvoice.Date = DateTime.Parse(dr.Item("InvoiceDate"))

                    If dt.Columns.Contains("CustomerReference") Then objSaleInvoice.CustomerPurchaseOrderNumber = dr.Item("CustomerReference").ToString

                    Dim strAddress As String = ""
                    ' Only the address columns present in the table are appended, each followed by
                    ' CRLF. With two of the four columns the address has two lines and ends in a
                    ' line break.
                    Dim strFields() As String = {"CustomerBillingAddressLine1", "CustomerBillingAddressLine2", "CustomerBillingAddressLine3", "CustomerBillingAddressLine4"}
                    For Each strField As String In strFields
                        If dt.Columns.Contains(strField) Then strAddress &= dr.Item(strField) & vbCrLf
                    Next

                    objSaleInvoice.ShipToAddress = strAddress

                    Dim objSaleInvoiceLines As New List(Of ItemInvoiceLine)
                    ' Each row must have the Quantity, LineType, Value and Notes columns; a
                    ' missing one throws when it is read.
                    For Each dr1 As System.Data.DataRow In dt.Rows
                        Dim objSaleInvoiceLine As New ItemInvoiceLine
                        objSaleInvoiceLine.ShipQuantity = dr1.Item("Quantity")

                        ' The LineType column holds the item number that is looked up in MYOB.
                        Dim strItemCode As String = dr1.Item("LineType")
                        Dim objItems As PagedCollection(Of Item) = GetItemList(strItemCode)
                        If objItems.Items.Count = 0 Then Throw New System.Exception("Item Code '" & strItemCode & "' does not exist in Myob.")
                        Dim objItem As Item = objItems.Items(0)
                        If objItem Is Nothing Then Throw New System.Exception("Item Code '" & strItemCode & "' does not exist in Myob.")
                        Dim objItemLink As New ItemLink
                        objItemLink.UID = objItem.UID
                        objSaleInvoiceLine.Item = objItemLink
                        ' Appending "" turns a DBNull into an empty string. ItemName is used when
                        ' ItemDescription is absent or blank.
                        If dt.Columns.Contains("ItemDescription") Then
                            objSaleInvoiceLine.Description = (dr1.Item("ItemDescription") & "")
                            If objSaleInvoiceLine.Description.Trim.Length = 0 Then
                                objSaleInvoiceLine.Description = (dr1.Item("ItemName") & "")
                            End If
                        Else
                            objSaleInvoiceLine.Description = (dr1.Item("ItemName") & "")
                        End If


                        ' The DiscountValue column is stored as the line's discount percentage.
                        If dt.Columns.Contains("DiscountValue") Then objSaleInvoiceLine.DiscountPercent = dr1.Item("DiscountValue")

                        ' A blank Contract leaves the line without a job, but a non-blank one must
                        ' match an active job Number.
                        If dt.Columns.Contains("Contract") Then
                            Dim strContract As String = (dr1.Item("Contract") & "")
                            If strContract.Trim.Length > 0 Then
                                Dim objJobs As PagedCollection(Of Job) = GetJobList(strContract)
                                If objJobs.Items.Count = 0 Then Throw New System.Exception("Job Code (Contract) '" & strContract & "' does not exist in Myob.")
                                Dim objJob As Job = objJobs.Items(0)
                                Dim objJobLink As New JobLink
                                objJobLink.UID = objJob.UID
                                objSaleInvoiceLine.Job = objJobLink
                            End If
                        End If

                        ' Every line needs a non-blank tax code. Each line also writes its code
                        ' into FreightTaxCode, so freight takes the code of the last line.
                        If dt.Columns.Contains("TaxCode") Then
                            Dim objTaxCodeLink As New TaxCodeLink
                            Dim strTaxCode As String = (dr1.Item("TaxCode") & "").Trim
                            If strTaxCode.Length > 0 Then
                                Dim objTaxCodes As PagedCollection(Of TaxCode) = GetTaxCodeList(strTaxCode)
                                If objTaxCodes.Items.Count = 0 Then Throw New System.Exception("Tax Code '" & strTaxCode & "' does not exist in Myob.")
                                Dim objTaxCode As TaxCode = objTaxCodes.Items(0)

                                objTaxCodeLink.UID = objTaxCode.UID
                                objSaleInvoiceLine.TaxCode = objTaxCodeLink
                                objSaleInvoice.FreightTaxCode = objTaxCodeLink
                            Else
                                Throw New System.Exception("Tax Code was not selected for Item Lines in Brivorix. Please specify it.")
                            End If
                        Else
                            Throw New System.Exception("Tax Code was not selected for Item Lines in Brivorix. Please specify it.")
                        End If

                        ' Value becomes the line total; the item's unit price is not looked up.
                        objSaleInvoiceLine.Total = dr1.Item("Value")
                        objSaleInvoiceLines.Add(objSaleInvoiceLine)

                        ' Comment is overwritten on each row, so the Notes of the last row end up
                        ' on the invoice.
                        objSaleInvoice.Comment = dr1.Item("Notes")
                    Next
                    ' Lines is assigned only after every row has been resolved, so a failed lookup
                    ' stops the routine before anything is inserted.
                    objSaleInvoice.Lines = objSaleInvoiceLines.ToArray()

                    'Save record

                    g_maMyob.InsertSaleItemInvoice(objSaleInvoice)

                    dr = Nothing

                End If
            Catch ex As ApiValidationException
                ' Only the first validation error's message is passed on.
                Throw New System.Exception(ex.Errors(0).Message)
            Catch ex As ApiCommunicationException
                ' The SDK exception is replaced by its inner exception's message, which is usually
                ' the underlying connection error.
                Throw New System.Exception(ex.InnerException.Message) 'could be connection error
            Catch ex As Exception
                Throw ex
            End Try
        End If
        Return strErrorMsg
    End Function

End Module
