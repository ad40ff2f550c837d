' Posts purchase orders, supplier bills and timesheets from a DataSet into Reckon Accounts, using
' either the hosted API or a local company file as chosen by g_AppSettings.ReckonAccUseHosted.
' Each function builds a clsReckonAccount, opens its connection and reads header fields from the
' first row of the first table. It checks every supplier, item, job, tax code, employee and
' payroll item it refers to with a lookup, and builds one line item per row. It then imports the
' document, checks the returned response code and closes the connection in a Finally block.
' Problems are reported by throwing, not through the returned string.
Imports System.Xml


Partial Module mdlStartup
    ''' <summary>
    ''' Builds a QBPurchaseOrder from ds.Tables(0) and imports it. Any lookup that returns Nothing
    ''' stops the whole order, so nothing is posted unless every referenced record already exists.
    ''' </summary>
    Private Function SaveReckonAccPurchaseOrder(ByVal ds As System.Data.DataSet) As String
        Dim strError As String = ""
        Dim objRA As clsReckonAccount
        If ds IsNot Nothing Then
            Try
                ' Hosted mode passes the API credentials and company file, while local mode only
                ' needs the product name and company file path. Either way the rest of the
                ' function uses the same clsReckonAccount calls.
                If g_AppSettings.ReckonAccUseHosted Then
                    'Using Reckon API
                    objRA = New clsReckonAccount(g_AppSettings.ReckonAccHostedAPIURL, g_AppSettings.ReckonAccHostedRedirectURL, g_AppSettings.ReckonAccHostedClientID, g_AppSettings.ReckonAccHostedClientSecret, g_AppSettings.ReckonAccHostedSubscriptionKey, g_AppSettings.ReckonAccHostedCompanyFile, g_AppSettings.ReckonAccHostedUsername, g_AppSettings.ReckonAccHostedPassword, False)
                Else
                    'Using local Quickbooks
                    objRA = New clsReckonAccount(System.Windows.Forms.Application.ProductName, g_AppSettings.ReckonAccCompanyFile)
                End If

                ' Opened before any lookup, because every Get...ByName/ByCode call below goes
                ' through this connection; the Finally block closes it.
                objRA.OpenConnection(QBXMLRP2Lib.QBXMLRPConnectionType.localQBD)

                Dim qboPurchaseOrder As New QBPurchaseOrder
                Dim objTable As System.Data.DataTable

                objTable = ds.Tables(0)
                ' An empty table skips all lookups and the import, so the function returns
                ' normally with nothing posted, though the connection is still opened and closed.
                If objTable.Rows.Count > 0 Then
                    Dim objDataRow As System.Data.DataRow
                    Dim objItemDataRow As System.Data.DataRow
                    Dim objXmlDocument As XmlDocument

                    ' Header values such as supplier, number, dates and address come only from the
                    ' first row; the same fields on later rows are ignored.
                    objDataRow = objTable.Rows(0)

                    ' Spaces are stripped from the number, so "PO 1001" is sent as "PO1001".
                    Dim strNumber As String = objDataRow("InvoiceName").ToString.Replace(" ", "")
                    Dim strSupplier As String = objDataRow("Supplier").ToString
                    qboPurchaseOrder.Number = strNumber

                    ' A non-Nothing XmlDocument means the supplier exists; the document itself is
                    ' not read, only its presence.
                    objXmlDocument = objRA.GetSupplierByName(strSupplier)
                    If objXmlDocument Is Nothing Then
                        Throw New Exception("Supplier '" & strSupplier & "' does not exist in Reckon Accounts")
                    End If
                    qboPurchaseOrder.SupplierName = strSupplier
                    ' Date.Parse uses the current culture, so the InvoiceDate text must match the
                    ' machine's date format, and a null value fails at CStr.
                    qboPurchaseOrder.Date = Date.Parse(CStr(objDataRow("InvoiceDate")))
                    ' Without a DueDate column the delivery date falls back to the order date.
                    If objTable.Columns.Contains("DueDate") Then
                        qboPurchaseOrder.DeliveryDate = Date.Parse(CStr(objDataRow("DueDate")))
                    Else
                        qboPurchaseOrder.DeliveryDate = qboPurchaseOrder.Date
                    End If
                    If objTable.Columns.Contains("SupplierReference") Then
                        qboPurchaseOrder.Reference = objDataRow("SupplierReference").ToString
                    End If
                    Dim qboBillingAddress As New QBAddress
                    ' The four optional address columns map positionally to Addr1, City, State and
                    ' Country. A column that is present must hold a non-null value, because CStr
                    ' is applied directly.
                    If objTable.Columns.Contains("SupplierBillingAddressLine1") Then
                        qboBillingAddress.Addr1 = CStr(objDataRow("SupplierBillingAddressLine1"))
                    End If
                    If objTable.Columns.Contains("SupplierBillingAddressLine2") Then
                        qboBillingAddress.City = CStr(objDataRow("SupplierBillingAddressLine2"))
                    End If
                    If objTable.Columns.Contains("SupplierBillingAddressLine3") Then
                        qboBillingAddress.State = CStr(objDataRow("SupplierBillingAddressLine3"))
                    End If
                    If objTable.Columns.Contains("SupplierBillingAddressLine4") Then
                        qboBillingAddress.Country = CStr(objDataRow("SupplierBillingAddressLine4"))
                    End If
                    qboPurchaseOrder.BillingAddress = qboBillingAddress

                    Dim qboLineItems As New List(Of QBPurchaseOrderLineItem)
                    ' Every row, including row 0, becomes a line item, so a single-row table gives
                    ' one header and one line from the same row.
                    For Each objItemDataRow In objTable.Rows
                        Dim objQBItem As New QBPurchaseOrderLineItem
                        ' Quantity, like Value and TaxValue below, is parsed with Decimal.Parse
                        ' and must be numeric text in the current culture.
                        objQBItem.Quantity = Decimal.Parse(CStr(objItemDataRow("Quantity")))
                        Dim strItemCode As String = CStr(objItemDataRow("LineType"))

                        ' LineType holds the item code, and it is checked against Reckon Accounts
                        ' for every line before anything is imported.
                        objXmlDocument = objRA.GetItemByCode(strItemCode)
                        If objXmlDocument Is Nothing Then
                            Throw New Exception("Item Code '" & strItemCode & "' does not exist in Reckon Accounts.")
                        End If
                        objQBItem.ItemCode = strItemCode

                        ' Appending "" turns a DBNull into an empty string. A blank or whitespace
                        ' ItemDescription falls back to ItemName, and without the ItemDescription
                        ' column ItemName is used directly.
                        If objTable.Columns.Contains("ItemDescription") Then
                            objQBItem.Description = CStr(objItemDataRow("ItemDescription") & "")
                            If objQBItem.Description.Trim.Length = 0 Then
                                objQBItem.Description = CStr(objItemDataRow("ItemName") & "")
                            End If
                        Else
                            objQBItem.Description = CStr(objItemDataRow("ItemName") & "")
                        End If

                        ' Value is treated as the gross amount and the tax is taken off it. For
                        ' example, Value 110 with TaxValue 10 gives Amount 100. Without a TaxValue
                        ' column the Amount equals Value.
                        Dim decValue As Decimal = Decimal.Parse(CStr(objItemDataRow("Value")))
                        Dim decTaxValue As Decimal = 0
                        If objTable.Columns.Contains("TaxValue") Then
                            decTaxValue = Decimal.Parse(CStr(objItemDataRow("TaxValue")))
                        End If
                        objQBItem.Amount = decValue - decTaxValue 'if TaxInclusive is true, then do not add the tax value.

                        ' A job is attached only when both columns exist and Contract is not
                        ' blank. The job is named "Customer:Contract", for example "Acme:Stage 2".
                        ' With a blank Contract the Customer value on that line is not used at
                        ' all.
                        If objTable.Columns.Contains("Customer") And objTable.Columns.Contains("Contract") Then
                            Dim strCustomer As String = objItemDataRow("Customer") & ""
                            Dim strJob As String = objItemDataRow("Contract") & ""
                            If strJob.Trim.Length > 0 Then
                                Dim strJobName As String = strCustomer & ":" & strJob
                                objXmlDocument = objRA.GetCustomerByName(strJobName) 'Comes through as a job
                                If objXmlDocument Is Nothing Then
                                    Throw New Exception("Job '" & strJobName & "' does not exist in Reckon Accounts")
                                End If
                                objQBItem.JobName = strJobName
                            End If
                        End If

                        ' A tax code is required on every purchase order line. A missing column or
                        ' a blank value aborts the whole order, and a non-blank code must also
                        ' exist as a tax rate.
                        If objTable.Columns.Contains("TaxCode") Then
                            Dim strTaxCode As String = objItemDataRow("TaxCode") & ""
                            strTaxCode = strTaxCode.Trim
                            If strTaxCode.Length > 0 Then
                                objXmlDocument = objRA.GetTaxRateByName(strTaxCode)
                                If objXmlDocument Is Nothing Then
                                    Throw New Exception("Tax Code '" & strTaxCode & "' does not exist in Xero.")
                                End If
                                objQBItem.TaxCode = strTaxCode
                            Else
                                Throw New Exception("Tax Code was not selected for Item Lines in Brivorix. Please specify it.")
                            End If
                        Else
                            Throw New Exception("Tax Code was not selected for Item Lines in Brivorix. Please specify it.")
                        End If

                        ' The line is added only after all its checks have passed, so the list
                        ' holds only fully validated lines.
                        qboLineItems.Add(objQBItem)
                    Next

                    '_____Complete Line Items Reference to the document
                    qboPurchaseOrder.LineItems = qboLineItems

                    ' Set after the lines are built, so the Amount values computed above are sent
                    ' with the order marked as tax inclusive.
                    qboPurchaseOrder.TaxInclusive = True



                    '___Do a XML header callout to reckon accounts, which will save to QB and return (hopefully) a success message
                    Dim strXML As String = objRA.ImportPurchaseOrder(qboPurchaseOrder)
                    Dim strResponseCode As String = ""
                    Dim strStatusMsg As String = ""

                    ' GetResponseStatus fills the code and message through its ByRef arguments
                    ' from the XML returned by the import. Only a code of exactly "0" counts as
                    ' success here, and anything else throws with the returned message.
                    objRA.GetResponseStatus(strXML, strResponseCode, strStatusMsg)
                    If strResponseCode = "0" Then
                        'success
                    Else
                        Throw New Exception(strStatusMsg)
                    End If
                    objDataRow = Nothing
                End If
            Catch ex As Exception
                ' Rethrowing here hands any failure, from a lookup, a parse or the import, back to
                ' the caller, while the Finally block still runs.
                Throw ex
            Finally
                ' Errors from CloseConnection are swallowed so they cannot replace the exception
                ' that is already on its way out. objRA is Nothing if the constructor itself
                ' failed.
                Try
                    If Not objRA Is Nothing Then
                        objRA.CloseConnection()
                    End If
                Catch ex As Exception

                End Try
            End Try
        End If
        ' strError is never changed after it is declared, so a normal return always yields an
        ' empty string. Callers learn of failures only through exceptions.
        SaveReckonAccPurchaseOrder = strError

    End Function

    ''' <summary>
    ''' Builds and imports a QBBill in the same way as the purchase order above. The differences are
    ''' that DueDate replaces DeliveryDate, there is no SupplierReference, TaxInclusive is not set,
    ''' and a tax code is checked only on lines with a positive Value.
    ''' </summary>
    Private Function SaveReckonAccPurchaseInvoice(ByVal ds As System.Data.DataSet) As String
        Dim strError As String = ""
        Dim objRA As clsReckonAccount
        If ds IsNot Nothing Then
            Try
                If g_AppSettings.ReckonAccUseHosted Then
                    'Using Reckon API
                    objRA = New clsReckonAccount(g_AppSettings.ReckonAccHostedAPIURL, g_AppSettings.ReckonAccHostedRedirectURL, g_AppSettings.ReckonAccHostedClientID, g_AppSettings.ReckonAccHostedClientSecret, g_AppSettings.ReckonAccHostedSubscriptionKey, g_AppSettings.ReckonAccHostedCompanyFile, g_AppSettings.ReckonAccHostedUsername, g_AppSettings.ReckonAccHostedPassword, False)
                Else
                    'Using local Quickbooks
                    objRA = New clsReckonAccount(System.Windows.Forms.Application.ProductName, g_AppSettings.ReckonAccCompanyFile)
                End If

                objRA.OpenConnection(QBXMLRP2Lib.QBXMLRPConnectionType.localQBD)

                Dim qboBill As New QBBill
                Dim objTable As System.Data.DataTable

                objTable = ds.Tables(0)
                If objTable.Rows.Count > 0 Then
                    Dim objDataRow As System.Data.DataRow
                    Dim objItemDataRow As System.Data.DataRow
                    Dim objXmlDocument As XmlDocument

                    objDataRow = objTable.Rows(0)

                    ' As with purchase orders, spaces are removed from the bill number and the
                    ' header comes from row 0 only.
                    Dim strNumber As String = objDataRow("InvoiceName").ToString.Replace(" ", "")
                    Dim strSupplier As String = objDataRow("Supplier").ToString
                    qboBill.Number = strNumber

                    objXmlDocument = objRA.GetSupplierByName(strSupplier)
                    If objXmlDocument Is Nothing Then
                        Throw New Exception("Supplier '" & strSupplier & "' does not exist in Reckon Accounts")
                    End If
                    qboBill.SupplierName = strSupplier
                    qboBill.Date = Date.Parse(CStr(objDataRow("InvoiceDate")))
                    If objTable.Columns.Contains("DueDate") Then
                        ' With no DueDate column the bill is due on its own date.
                        qboBill.DueDate = Date.Parse(CStr(objDataRow("DueDate")))
                    Else
                        qboBill.DueDate = qboBill.Date
                    End If
                    Dim qboBillingAddress As New QBAddress
                    If objTable.Columns.Contains("SupplierBillingAddressLine1") Then
                        qboBillingAddress.Addr1 = CStr(objDataRow("SupplierBillingAddressLine1"))
                    End If
                    If objTable.Columns.Contains("SupplierBillingAddressLine2") Then
                        qboBillingAddress.City = CStr(objDataRow("SupplierBillingAddressLine2"))
                    End If
                    If objTable.Columns.Contains("SupplierBillingAddressLine3") Then
                        qboBillingAddress.State = CStr(objDataRow("SupplierBillingAddressLine3"))
                    End If
                    If objTable.Columns.Contains("SupplierBillingAddressLine4") Then
                        qboBillingAddress.Country = CStr(objDataRow("SupplierBillingAddressLine4"))
                    End If
                    qboBill.BillingAddress = qboBillingAddress

                    Dim qboLineItems As New List(Of QBBillLineItem)
                    ' Row 0 supplies both the bill header and the first bill line.
                    For Each objItemDataRow In objTable.Rows
                        Dim objQBItem As New QBBillLineItem
                        objQBItem.Quantity = Decimal.Parse(CStr(objItemDataRow("Quantity")))
                        Dim strItemCode As String = CStr(objItemDataRow("LineType"))

                        objXmlDocument = objRA.GetItemByCode(strItemCode)
                        If objXmlDocument Is Nothing Then
                            Throw New Exception("Item Code '" & strItemCode & "' does not exist in Reckon Accounts.")
                        End If
                        objQBItem.ItemCode = strItemCode

                        If objTable.Columns.Contains("ItemDescription") Then
                            ' A DBNull description becomes an empty string, and a blank one falls
                            ' back to ItemName.
                            objQBItem.Description = objItemDataRow("ItemDescription") & ""
                            If objQBItem.Description.Trim.Length = 0 Then
                                objQBItem.Description = objItemDataRow("ItemName") & ""
                            End If
                        Else
                            objQBItem.Description = objItemDataRow("ItemName") & ""
                        End If

                        Dim decValue As Decimal = Decimal.Parse(CStr(objItemDataRow("Value")))
                        Dim decTaxValue As Decimal = 0
                        If objTable.Columns.Contains("TaxValue") Then
                            decTaxValue = Decimal.Parse(CStr(objItemDataRow("TaxValue")))
                        End If
                        ' For example, Value 55 and TaxValue 5 give a line Amount of 50.
                        objQBItem.Amount = decValue - decTaxValue 'if TaxInclusive is true, then do not add the tax value.

                        ' The job name is built as "Customer:Contract" only when the Contract is
                        ' not blank, and it must already exist as a customer record.
                        If objTable.Columns.Contains("Customer") And objTable.Columns.Contains("Contract") Then
                            Dim strCustomer As String = objItemDataRow("Customer") & ""
                            Dim strJob As String = objItemDataRow("Contract") & ""
                            If strJob.Trim.Length > 0 Then
                                Dim strJobName As String = strCustomer & ":" & strJob
                                objXmlDocument = objRA.GetCustomerByName(strJobName) 'Comes through as a job
                                If objXmlDocument Is Nothing Then
                                    Throw New Exception("Job '" & strJobName & "' does not exist in Reckon Accounts")
                                End If
                                objQBItem.JobName = strJobName
                            End If
                        End If

                        ' A zero or negative Value, such as a -20 credit line, skips both the
                        ' TaxCode column check and the tax rate lookup, so that line is sent with
                        ' no TaxCode.
                        If decValue > 0 Then
                            'Only provide a TaxCode when the amount is positive.
                            If objTable.Columns.Contains("TaxCode") Then
                                Dim strTaxCode As String = objItemDataRow("TaxCode") & ""
                                strTaxCode = strTaxCode.Trim
                                If strTaxCode.Length > 0 Then
                                    objXmlDocument = objRA.GetTaxRateByName(strTaxCode)
                                    If objXmlDocument Is Nothing Then
                                        Throw New Exception("Tax Code '" & strTaxCode & "' does not exist in Xero.")
                                    End If
                                    objQBItem.TaxCode = strTaxCode
                                Else
                                    Throw New Exception("Tax Code was not selected for Item Lines in Brivorix. Please specify it.")
                                End If
                            Else
                                Throw New Exception("Tax Code was not selected for Item Lines in Brivorix. Please specify it.")
                            End If
                        End If
                        qboLineItems.Add(objQBItem)
                    Next

                    '_____Complete Line Items Reference to the document
                    qboBill.LineItems = qboLineItems


                    '___Do a XML header callout to reckon accounts, which will save to QB and return (hopefully) a success message
                    Dim strXML As String = objRA.ImportBill(qboBill)
                    Dim strResponseCode As String = ""
                    Dim strStatusMsg As String = ""

                    ' Success again requires the response code to be exactly "0".
                    objRA.GetResponseStatus(strXML, strResponseCode, strStatusMsg)
                    If strResponseCode = "0" Then
                        'success
                    Else
                        Throw New Exception(strStatusMsg)
                    End If
                    objDataRow = Nothing
                End If
            Catch ex As Exception
                ' The exception is rethrown to the caller after the Finally block closes the
                ' connection.
                Throw ex
            Finally
                Try
                    If Not objRA Is Nothing Then
                        objRA.CloseConnection()
                    End If
                Catch ex As Exception

                End Try
            End Try
        End If
        ' Always an empty string on a normal return; failures come back as exceptions.
        SaveReckonAccPurchaseInvoice = strError

    End Function

    ''' <summary>
    ''' Builds a QBTimesheet for one employee and an optional customer or job from row 0, with one
    ''' line per row carrying a payroll item, a date and a duration. Unlike the other two functions,
    ''' it accepts a response code made of several zeros.
    ''' </summary>
    Private Function SaveReckonAccTimesheet(ByVal ds As System.Data.DataSet) As String
        Dim strError As String = ""
        If ds IsNot Nothing Then
            Dim objRA As clsReckonAccount
            Try
                If g_AppSettings.ReckonAccUseHosted Then
                    'Using Reckon API
                    objRA = New clsReckonAccount(g_AppSettings.ReckonAccHostedAPIURL, g_AppSettings.ReckonAccHostedRedirectURL, g_AppSettings.ReckonAccHostedClientID, g_AppSettings.ReckonAccHostedClientSecret, g_AppSettings.ReckonAccHostedSubscriptionKey, g_AppSettings.ReckonAccHostedCompanyFile, g_AppSettings.ReckonAccHostedUsername, g_AppSettings.ReckonAccHostedPassword, False)
                Else
                    'Using local Quickbooks
                    objRA = New clsReckonAccount(System.Windows.Forms.Application.ProductName, g_AppSettings.ReckonAccCompanyFile)
                End If
                objRA.OpenConnection(QBXMLRP2Lib.QBXMLRPConnectionType.localQBD)

                Dim qboTimesheet As New QBTimesheet
                Dim objTable As System.Data.DataTable

                objTable = ds.Tables(0)
                If objTable.Rows.Count > 0 Then
                    Dim objDataRow As System.Data.DataRow
                    Dim objXmlDocument As XmlDocument

                    objDataRow = objTable.Rows(0)

                    ' The row ID is used only to prefix the error messages, so a failure points
                    ' back to its source timesheet.
                    Dim strTimesheetID As String = objDataRow("ID").ToString
                    Dim strErrPrefix As String = "Timesheet ID '" & strTimesheetID & "' - "

                    Dim strFirstName As String = ""
                    Dim strLastName As String = ""
                    ' The employee name is "FirstName LastName", for example "Jan Novak". If
                    ' either column is missing, both parts stay empty and the lookup name is a
                    ' single space.
                    If objTable.Columns.Contains("FirstName") And objTable.Columns.Contains("LastName") Then
                        strFirstName = objDataRow("FirstName").ToString
                        strLastName = objDataRow("LastName").ToString
                    End If
                    Dim strEmployee As String = strFirstName + " " + strLastName
                    objXmlDocument = objRA.GetEmployeeByName(strEmployee)
                    If objXmlDocument Is Nothing Then
                        Throw New Exception(strErrPrefix & "There is no employee '" + strEmployee & "' in Reckon Accounts.")
                    End If
                    qboTimesheet.EmployeeName = strEmployee

                    ' The customer is optional. Without the Customer column the timesheet has no
                    ' CustomerName, and when the column is present the name or job must already
                    ' exist.
                    If objTable.Columns.Contains("Customer") Then
                        Dim strJob As String = objDataRow("Customer").ToString
                        ' Without a Contract column, or with an empty one, the customer name
                        ' alone is used.
                        If objTable.Columns.Contains("Contract") Then
                            Dim strContract As String = objDataRow("Contract") & ""
                            If strContract.Trim.Length > 0 Then
                                strJob += ":" + strContract
                            End If
                        End If

                        objXmlDocument = objRA.GetCustomerByName(strJob)
                        If objXmlDocument Is Nothing Then
                            Throw New Exception("Customer '" & strJob & "' does not exist in Reckon Accounts")
                        End If
                        qboTimesheet.CustomerName = strJob
                    End If

                    ' Every row, including row 0, becomes one timesheet line, while the employee
                    ' and customer come from row 0 alone.
                    Dim qboLineItems As New List(Of QBTimesheetLineItem)
                    For Each objItemDataRow As System.Data.DataRow In objTable.Rows
                        Dim objQBItem As New QBTimesheetLineItem
                        Dim strPayrollCategory As String = ""

                        ' The column check sits inside the loop, so a table without
                        ' PayrollCategory throws on its first row before any line is built.
                        If objTable.Columns.Contains("PayrollCategory") Then
                            strPayrollCategory = objItemDataRow("PayrollCategory").ToString
                        Else
                            Throw New Exception(strErrPrefix & "There is no Payroll Category for this timesheet in BrivoRix.")
                        End If

                        ' The payroll category must match a wage payroll item by name, or the
                        ' whole timesheet is rejected.
                        objXmlDocument = objRA.GetPayrollItemWageByName(strPayrollCategory)
                        If objXmlDocument Is Nothing Then
                            Throw New Exception(strErrPrefix & "Employee " + strEmployee & " has no payroll item wage '" & strPayrollCategory & "' assigned in Reckon Accounts.")
                        End If
                        objQBItem.PayrollItemName = strPayrollCategory

                        ' Each line carries its own TimesheetDate, parsed with the current
                        ' culture.
                        objQBItem.Date = Date.Parse(CStr(objItemDataRow("TimesheetDate")))

                        ' Minutes is converted with CInt and stored as the duration, for example
                        ' 90 for an hour and a half; a null value fails the conversion.
                        objQBItem.Duration = CInt(objItemDataRow("Minutes"))

                        ' Every line is marked NotBillable, whether or not a customer was
                        ' attached.
                        objQBItem.Billable = QBTimesheetLineItem.BillableStatus.NotBillable
                        qboLineItems.Add(objQBItem)
                    Next

                    '_____Complete Line Items Reference to the document
                    qboTimesheet.LineItems = qboLineItems

                    '___Do a XML header callout to reckon accounts, which will save to QB and return (hopefully) a success message
                    Dim strXML As String = objRA.ImportTimesheet(qboTimesheet)
                    Dim strResponseCode As String = ""
                    Dim strStatusMsg As String = ""

                    ' The code and message are filled through ByRef arguments from the import's
                    ' XML reply.
                    objRA.GetResponseStatus(strXML, strResponseCode, strStatusMsg)
                    ' One code per line is concatenated (two lines give "00"): all zeros count as
                    ' success. Any other code throws with the status message.
                    If strResponseCode <> "" AndAlso strResponseCode.Replace("0", "") = "" Then
                        'success
                    Else
                        Throw New Exception(strStatusMsg)
                    End If
                    objDataRow = Nothing
                End If
            Catch ex As Exception
                ' The exception is rethrown, and the Finally block below still closes the
                ' connection.
                Throw ex
            Finally
                ' Close failures are ignored so the original error, if any, is the one the caller
                ' sees.
                Try
                    If Not objRA Is Nothing Then
                        objRA.CloseConnection()
                    End If
                Catch ex As Exception

                End Try
            End Try
        End If
        ' Returns the empty strError; a failed import surfaces only as an exception.
        SaveReckonAccTimesheet = strError

    End Function


End Module
