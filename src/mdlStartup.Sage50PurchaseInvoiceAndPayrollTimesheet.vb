' Posts the first table of a DataSet into Sage 50. One function builds a single purchase invoice
' in Sage 50 Accounts, with header fields from the first row and one line item per row. The other
' adds up timesheet minutes into hours per payment element for one employee in Sage 50 Payroll.
' Both open a connection using credentials from the global app settings, throw on the first failed
' lookup or validation, and close the connection in a Finally block whether or not posting
' succeeded.
Imports Newtonsoft.Json
Imports System.Reflection
Imports System.Web
Imports Xero.Api.Example.Applications
Imports Xero.Api.Serialization
Imports System.ServiceProcess
Imports System.Configuration.Install

Partial Module mdlStartup

    ''' <summary>
    ''' Creates one purchase invoice from every row of ds.Tables(0). Invoice-level fields come only
    ''' from row 0, while each row, row 0 included, becomes a line item. A Nothing DataSet skips all
    ''' work, and an empty table opens and closes the connection without posting.
    ''' </summary>
    Private Function SaveSage50AccountPurchaseInvoice(ByVal ds As DataSet) As String
        Dim strSageProduct As String = "Sage 50 Accounts"
        Dim results As String = ""

        If Not (ds Is Nothing) Then

            Dim sage50Connection As clsSage50Accounts = Nothing
            Dim aSageInvoice As SageDataObject240.InvoicePost
            Dim sageWorkSpace As SageDataObject240.WorkSpace
            Dim aBrivorixInvoiceTable As DataTable

            Try

                ' Company file, username and password come from the shared settings, so the
                ' settings must be loaded before this is called.
                sage50Connection = New clsSage50Accounts(MyAppSettingsModule.g_AppSettings.Sage50AccCompanyFilePath _
                                                         , MyAppSettingsModule.g_AppSettings.Sage50AccUsername _
                                                         , MyAppSettingsModule.g_AppSettings.Sage50AccPassword _
                                                         , "Valtatia")
                sage50Connection.OpenConnection()

                sageWorkSpace = sage50Connection.WorkSpace
                aSageInvoice = sageWorkSpace.CreateObject("InvoicePost")
                aBrivorixInvoiceTable = ds.Tables(0)

                If aBrivorixInvoiceTable.Rows.Count > 0 Then

                    Dim arow As DataRow = aBrivorixInvoiceTable.Rows(0)

                    aSageInvoice.Type = SageDataObject240.InvoiceType.i_PURCHASE

                    Dim InvoiceName = arow("InvoiceName").ToString.Trim.Replace(" ", "")
                    ' Spaces are removed before the check, so "12 345" becomes "12345" and passes.
                    ' "12345678" (8 digits) or "A123" throws before anything is posted.
                    If InvoiceName.Length > 7 Or Not IsNumeric(InvoiceName) Then Throw New Exception("Invalid Sale Invoice Number. It must be numeric number and less than or equal 7 digits.")
                    aSageInvoice.Header("INVOICE_NUMBER").Value = InvoiceName

                    Dim custName As String = arow("Customer").ToString()

                    'Validate Customer exists in Sage50
                    Dim customer As SageDataObject240.CustomerAddress = sage50Connection.GetCustomerByName(custName)
                    ' The customer must already exist under this exact name, because ACCOUNT_REF
                    ' is taken from the found record rather than from the row.
                    If customer Is Nothing Then Throw New Exception("Customer '" & custName & "' does not exist in " & strSageProduct)

                    aSageInvoice.Header("ACCOUNT_REF").Value = customer.Customer.Reference
                    aSageInvoice.Header("NAME").Value = custName

                    ' Date.Parse reads the value with the current culture, and an unparsable date
                    ' throws here.
                    aSageInvoice.Header("INVOICE_DATE").Value = Date.Parse(arow("InvoiceDate"))

                    'Invoice Due Date
                    If aBrivorixInvoiceTable.Columns.Contains("DueDate") Then
                        aSageInvoice.Header("PAYMENT_DUE_DATE").Value = Date.Parse(arow("DueDate"))
                    End If

                    If aBrivorixInvoiceTable.Columns.Contains("CustomerReference") Then aSageInvoice.Header("CUST_ORDER_NUMBER").Value = arow("CustomerReference").ToString

                    Dim custAddress As New QBAddress
                    If aBrivorixInvoiceTable.Columns.Contains("CustomerBillingAddressLine1") Then aSageInvoice.Header("ADDRESS_1").Value = arow("CustomerBillingAddressLine1")
                    If aBrivorixInvoiceTable.Columns.Contains("CustomerBillingAddressLine2") Then aSageInvoice.Header("ADDRESS_2").Value = arow("CustomerBillingAddressLine2")
                    If aBrivorixInvoiceTable.Columns.Contains("CustomerBillingAddressLine3") Then aSageInvoice.Header("ADDRESS_3").Value = arow("CustomerBillingAddressLine3")
                    If aBrivorixInvoiceTable.Columns.Contains("CustomerBillingAddressLine4") Then aSageInvoice.Header("ADDRESS_4").Value = arow("CustomerBillingAddressLine4")

                    ' Each row is checked against Sage stock in turn, so a bad code on a later row
                    ' throws before Update and the invoice is not posted.
                    For Each invoiceItemRow As DataRow In aBrivorixInvoiceTable.Rows

                        Dim aSageInvoiceItem As SageDataObject240.InvoiceItem = aSageInvoice.Items.Add
                        Dim itemCode As String = invoiceItemRow("LineType")

                        Dim item As SageDataObject240.StockRecord = sage50Connection.GetItemByCode(itemCode)
                        If item Is Nothing Then Throw New Exception("Item Code '" & itemCode & "' does not exist in " & strSageProduct)

                        aSageInvoiceItem.Fields.Item("STOCK_CODE").Value = itemCode
                        ' The description falls back to ItemName when the ItemDescription column
                        ' is missing or holds only whitespace.
                        If aBrivorixInvoiceTable.Columns.Contains("ItemDescription") Then
                            Dim description As String = invoiceItemRow("ItemDescription") & ""
                            If description.Trim.Length = 0 Then
                                aSageInvoiceItem.Fields.Item("DESCRIPTION").Value = invoiceItemRow("ItemName") & ""
                            Else
                                aSageInvoiceItem.Fields.Item("DESCRIPTION").Value = description
                            End If
                        Else
                            aSageInvoiceItem.Fields.Item("DESCRIPTION").Value = invoiceItemRow("ItemName") & ""
                        End If
                        aSageInvoiceItem.Fields.Item("QTY_ORDER").Value = Decimal.Parse(invoiceItemRow("Quantity"))

                        Dim unitPrice As Decimal = 0
                        Dim amount As Decimal = 0
                        Dim totalValue As Decimal = Decimal.Parse(invoiceItemRow("Value"))
                        Dim taxValue As Decimal = 0

                        If aBrivorixInvoiceTable.Columns.Contains("TaxValue") Then
                            taxValue = Decimal.Parse(invoiceItemRow("TaxValue"))
                            aSageInvoiceItem.Fields.Item("TAX_AMOUNT").Value = taxValue
                        End If
                        aSageInvoiceItem.Fields.Item("TAX_FLAG").Value = 1

                        If aBrivorixInvoiceTable.Columns.Contains("UnitPrice") Then
                            unitPrice = Decimal.Parse(invoiceItemRow("UnitPrice"))
                            aSageInvoiceItem.Fields.Item("UNIT_PRICE").Value = unitPrice
                        End If

                        If aBrivorixInvoiceTable.Columns.Contains("DiscountValue") Then aSageInvoiceItem.Fields.Item("DISCOUNT_AMOUNT").Value = invoiceItemRow("DiscountValue")

                        ' Value is treated as tax-inclusive. With Value 120 and TaxValue 20,
                        ' NET_AMOUNT is 100. Without a TaxValue column, taxValue stays 0 and
                        ' NET_AMOUNT is the full 120.
                        amount = totalValue - taxValue
                        aSageInvoiceItem.Fields.Item("NET_AMOUNT").Value = amount

                    Next

                    ' Update returns False instead of throwing on failure, so the False branch is
                    ' turned into an exception that names the invoice number.
                    If aSageInvoice.Update Then
                    Else
                        Throw New Exception("Failed to create Invoice " & InvoiceName)
                    End If

                    arow = Nothing
                End If

            Catch ex As Exception
                Throw ex
            Finally
                ' Errors while closing are swallowed so they cannot replace an exception already
                ' thrown from the Try block.
                Try
                    If sage50Connection IsNot Nothing Then sage50Connection.CloseConnection()
                Catch ex1 As Exception

                End Try
            End Try

        End If

        Return results

    End Function
    ''' <summary>
    ''' Adds timesheet rows for one employee to that employee's payment elements. The employee and
    ''' timesheet ID come only from row 0, and every row must name a payroll category the employee
    ''' already has.
    ''' </summary>
    Private Function SaveSage50PayrollTimesheet(ByVal ds As DataSet) As String
        Dim strSageProduct As String = "Sage 50 Payroll"
        Dim results As String = ""

        If Not (ds Is Nothing) Then

            Dim sage50Connection As clsSage50Payroll = Nothing
            Dim anEmployee As PAYSDOLib.Employee
            Dim empPayments As PAYSDOLib.EmployeePayment
            Dim payment As PAYSDOLib.Payment
            Dim aBrivorixTimesheetTable As DataTable

            Try

                ' Uses the payroll settings, which are separate from the Accounts settings used
                ' for invoices.
                sage50Connection = New clsSage50Payroll(MyAppSettingsModule.g_AppSettings.Sage50PayrollCompanyFilePath _
                                                         , MyAppSettingsModule.g_AppSettings.Sage50PayrollUsername _
                                                         , MyAppSettingsModule.g_AppSettings.Sage50PayrollPassword)
                sage50Connection.OpenConnection()

                payment = New PAYSDOLib.Payment
                aBrivorixTimesheetTable = ds.Tables(0)

                If aBrivorixTimesheetTable.Rows.Count > 0 Then

                    Dim aBrivorixDataRow As DataRow = aBrivorixTimesheetTable.Rows(0)
                    Dim timesheetId As String = aBrivorixDataRow("ID").ToString

                    Dim errorPrefix As String = "Timesheet ID '" & timesheetId & "' - "

                    'Get the employee from the first timesheet entry
                    Dim firstName As String = ""
                    Dim lastName As String = ""
                    ' Both columns must be present; if either is missing, both names stay empty
                    ' and the lookup runs with empty names.
                    If aBrivorixTimesheetTable.Columns.Contains("FirstName") And aBrivorixTimesheetTable.Columns.Contains("LastName") Then
                        firstName = aBrivorixDataRow("FirstName").ToString
                        lastName = aBrivorixDataRow("LastName").ToString
                    End If
                    Dim fullName As String = firstName & " " & lastName
                    anEmployee = sage50Connection.GetEmployeeByName(firstName, lastName)
                    If anEmployee Is Nothing Then Throw New Exception("There is no employee '" & fullName & "' in " & strSageProduct)

                    ' Loads the company's payment list into payment so that MoveToReference can
                    ' position it on each employee payment's reference below.
                    sage50Connection.GetCompany().GetPayment(payment)
                    Dim hoursByElement As New Dictionary(Of String, Double)

                    For Each timesheetDetail As DataRow In aBrivorixTimesheetTable.Rows

                        'Find the right payment element for time
                        Dim paymentElement As String = ""
                        ' The column check sits inside the loop, so a table without
                        ' PayrollCategory fails on its first row.
                        If Not aBrivorixTimesheetTable.Columns.Contains("PayrollCategory") Then Throw New Exception(errorPrefix & "There is no Payroll Category for this timesheet in BrivoRix.")
                        paymentElement = timesheetDetail("PayrollCategory").ToString

                        anEmployee.GetPayment(empPayments)

                        'Look for the right payment element to assign the hours to
                        Dim paymentFound As Boolean = False
                        ' Walks the employee's own payments and compares each linked company
                        ' payment's description, trimmed and case-insensitive, with the category.
                        ' Exit For leaves empPayments positioned on the match.
                        For payIndex As Integer = 0 To empPayments.Count - 1
                            empPayments.MoveTo(payIndex)
                            payment.MoveToReference(empPayments.Reference)
                            If payment.Description.Trim.ToUpper = paymentElement.Trim.ToUpper Then
                                paymentFound = True
                                Exit For
                            End If
                        Next
                        If Not paymentFound Then Throw New Exception("There is no Payment Element '" & paymentElement & "' assigned to Employee " & fullName & " in " & strSageProduct)

                        'Track the number of Minutes and convert it to Hours (time is recorded in minutes, payroll time is in hours)
                        Dim minutes As Integer = timesheetDetail("Minutes")
                        ' Minutes become decimal hours, so 90 minutes gives 1.5.
                        Dim hours As Decimal = Decimal.Parse(timesheetDetail("Minutes") / 60)

                        'Set payment hours
                        Dim elementKey As String = paymentElement.Trim.ToUpper
                        ' Keys are trimmed and upper-cased, so "Basic " and "BASIC" share one
                        ' total. Two Basic rows of 90 and 30 minutes give 1.5, then 2.0.
                        If hoursByElement.ContainsKey(elementKey) Then hoursByElement(elementKey) += Convert.ToDouble(hours) Else hoursByElement(elementKey) = Convert.ToDouble(hours)
                        ' The running total for the element is written, not just this row's hours,
                        ' so repeated rows for one element add up instead of overwriting each
                        ' other.
                        CType(empPayments, PAYSDOLib.IEmployeePayment)(0) = hoursByElement(elementKey)

                    Next
                    ' Update is called once, after every row has matched an element; an exception
                    ' inside the loop skips it.
                    anEmployee.Update()

                    aBrivorixDataRow = Nothing
                End If

            Catch ex As Exception
                Throw ex
            Finally
                ' Close failures are ignored so that an earlier exception reaches the caller
                ' unchanged.
                Try
                    If sage50Connection IsNot Nothing Then sage50Connection.CloseConnection()
                Catch ex1 As Exception

                End Try
            End Try

        End If

        Return results

    End Function

End Module
