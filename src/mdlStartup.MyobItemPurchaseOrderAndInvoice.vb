' Turns the rows of a DataSet's first table into a MYOB AccountRight item purchase order or item
' bill and submits it through g_maMyob. The first row supplies the header fields: number,
' supplier, date, supplier reference and ship-to address. Every row, the first included, becomes
' one item line. Supplier, item, job and tax codes are resolved to UIDs with GetSupplierList,
' GetItemList, GetJobList and GetTaxCodeList, using the first match, and any failed lookup throws
' before anything is sent. On success each function returns an empty string.
Imports MYOB.AccountRight.SDK
Imports MYOB.AccountRight.SDK.Contracts.Version2
Imports MYOB.AccountRight.SDK.Contracts.Version2.Contact
Imports MYOB.AccountRight.SDK.Contracts.Version2.Purchase
Imports MYOB.AccountRight.SDK.Contracts.Version2.Inventory
Imports MYOB.AccountRight.SDK.Contracts.Version2.Sale
Imports MYOB.AccountRight.SDK.Contracts.Version2.GeneralLedger
Imports Newtonsoft.Json.Linq
Imports BrivoRix.MYOBLiveInterface.mdlQuickbook
Imports Newtonsoft.Json
Imports System.Windows.Forms
Imports Valtatia.Logging
Partial Module mdlStartup

   ''' <summary>
   ''' Builds an ItemPurchaseOrder from the first table of ds and inserts it. A null DataSet or an
   ''' empty table does nothing and returns an empty string.
   ''' </summary>
   Private Function SaveItemPurchaseOrder(ds As DataSet) As String
      Dim strRes = ""
      Dim oPurchaseOrder As New ItemPurchaseOrder
      If ds IsNot Nothing Then
         Try
            Dim dt = ds.Tables(0)
            If dt.Rows.Count > 0 Then
               Dim dRow = dt.Rows(0)
               ' Spaces are removed before the length test, so "PO 1234" becomes "PO1234" (6
               ' characters) and passes, while "PO1234567" (9 characters) is rejected. The test
               ' counts every character, not only digits.
               Dim InvoiceNumber = dRow.Item("InvoiceName").ToString.Replace(" ", "")
               If InvoiceNumber.Length > 8 Then Throw New Exception("Purchase Order '" & InvoiceNumber & "' has more than 8 digits. Please correct it.")

               Dim SupplierName = dRow.Item("Supplier").ToString
               oPurchaseOrder.Number = InvoiceNumber     ' when adding a new purchaseOrder, we try to set the number. But the system does not check for duplication
               ' Only the first supplier returned for the name is used, so a name that matches
               ' several suppliers silently takes the first one.
               Dim Supplier = GetSupplierList(SupplierName)

               If Supplier.Items.Count = 0 Then Throw New Exception("Supplier '" & SupplierName & "' does not exist in MyOb")
               Dim oSupplier = Supplier.Items(0)
               Dim oSupplierLink = New SupplierLink
               oSupplierLink.UID = oSupplier.UID
               oPurchaseOrder.Supplier = oSupplierLink

               ' Parsed with the current culture. A value that cannot be parsed throws and reaches
               ' the general catch below.
               oPurchaseOrder.Date = Date.Parse(dRow("InvoiceDate"))
               If dt.Columns.Contains("SupplierReference") Then oPurchaseOrder.SupplierInvoiceNumber = dRow.Item("SupplierReference").ToString

               Dim strShipTo = ""
               ' Each address column that exists adds its value plus a newline. A blank value
               ' still adds an empty line, so the address always ends with a newline when any
               ' column is present.
               For Each strField In {"SupplierBillingAddressLine1", "SupplierBillingAddressLine2", "SupplierBillingAddressLine3", "SupplierBillingAddressLine4"}
                  If dt.Columns.Contains(strField) Then strShipTo &= dRow(strField) & vbNewLine
               Next
               oPurchaseOrder.ShipToAddress = strShipTo
               oPurchaseOrder.IsReportable = True

               Dim lineList As New List(Of ItemPurchaseOrderLine)

               ' The loop starts at row 0 again, so the row that supplied the header also becomes
               ' the first line.
               For Each dr As DataRow In dt.Rows
                  Dim line As New ItemPurchaseOrderLine
                  line.BillQuantity = CDec(dr("Quantity"))
                  ' Only the billed quantity comes from the data. The received quantity starts at
                  ' zero.
                  line.ReceivedQuantity = 0D
                  ' The LineType column carries the item code that is looked up in MYOB.
                  Dim ItemCode As String = dr("LineType")
                  Dim Items = GetItemList(ItemCode)
                  If Items.Items.Count = 0 Then Throw New Exception("Item Code '" + ItemCode & "' does not exist in Myob.")

                  Dim oACCITem = Items.Items(0)
                  Dim oItemLink = New ItemLink
                  oItemLink.UID = oACCITem.UID
                  line.Item = oItemLink

                  If dt.Columns.Contains("ItemDescription") Then
                     ' Appending "" turns a DBNull field into an empty string. A blank
                     ' ItemDescription falls back to ItemName.
                     line.Description = dr("ItemDescription") & ""
                     If line.Description.Trim.Length = 0 Then
                        line.Description = dr("ItemName") & ""
                     End If
                  Else
                     line.Description = dr("ItemName") & ""
                  End If

                  ' start of job which is set for each line
                  If dt.Columns.Contains("Contract") Then
                     ' The job is optional per line. A missing Contract column or a blank value
                     ' leaves the line without a job, but a non-blank code that MYOB does not know
                     ' throws.
                     Dim JobCode As String = dr("Contract") & ""
                     JobCode = JobCode.Trim
                     If JobCode.Trim.Length > 0 Then
                        Dim JobLst = GetJobList(JobCode)
                        If JobLst.Items.Count = 0 Then Throw New Exception("Job Code (Contract) '" + JobCode & "' does not exist in Myob.")
                        Dim ojobLine = JobLst.Items(0)
                        Dim oJobLineLink = New JobLink
                        oJobLineLink.UID = ojobLine.UID
                        line.Job = oJobLineLink
                     End If
                  End If
                  ' end of job which is set for each line

                  If dt.Columns.Contains("TaxCode") Then
                     ' Unlike the job, a tax code is required on every line. A missing column, a
                     ' blank value or an unknown code all throw.
                     Dim oTaxCodeLink As New TaxCodeLink
                     Dim TaxCode As String = dr("TaxCode") & ""
                     TaxCode = TaxCode.Trim
                     If TaxCode.Length > 0 Then
                        Dim TaxLst = GetTaxCodeList(TaxCode)
                        If TaxLst.Items.Count = 0 Then Throw New Exception("Tax Code '" + TaxCode & "' does not exist in Myob.")
                        Dim oTax = TaxLst.Items(0)
                        oTaxCodeLink.UID = oTax.UID
                        line.TaxCode = oTaxCodeLink
                     Else
                        Throw New Exception("Tax Code was not selected for Item Lines in Brivorix. Please specify it.")
                     End If
                  Else
                     Throw New Exception("Tax Code was not selected for Item Lines in Brivorix. Please specify it.")
                  End If

                  ' Value is treated as the line total. Because IsTaxInclusive is set to True
                  ' after the loop, this total is taken to include tax.
                  line.Total = CDec(dr("Value"))
                  lineList.Add(line)
                  ' Assigned on every row, so the Notes of the last row end up as the order
                  ' comment.
                  oPurchaseOrder.Comment = dr("Notes")
               Next
               oPurchaseOrder.IsTaxInclusive = True
               oPurchaseOrder.Lines = lineList.ToArray
               ' Sent only after every line has resolved, so a bad row anywhere prevents the whole
               ' order from being inserted.
               g_maMyob.InsertPurchaseItemOrder(oPurchaseOrder)

               dRow = Nothing
            End If
         Catch apiEx As ApiValidationException
            ' Only the first validation error's message is kept for the caller.
            Throw New Exception(apiEx.Errors(0).Message)
         Catch apiEx As ApiCommunicationException
            ' The caller sees the underlying cause of the communication failure rather than the
            ' SDK wrapper.
            Throw New Exception(apiEx.InnerException.Message)
         Catch ex As Exception
            ' Exceptions raised by the checks above, such as an unknown code or a long number,
            ' pass through here to the caller.
            Throw ex
         End Try
      End If
      Return strRes
   End Function

   ''' <summary>
   ''' Mirrors SaveItemPurchaseOrder but builds an ItemBill and inserts it with
   ''' InsertPurchaseItemInvoive. The one addition is that each line's tax code is also written as
   ''' the bill's freight tax code.
   ''' </summary>
   Private Function SaveItemPurchaseInvoice(ds As DataSet) As String
      Dim strRes = ""
      Dim oPurchaseBill As New ItemBill
      If ds IsNot Nothing Then
         Try
            Dim dt = ds.Tables(0)
            If dt.Rows.Count > 0 Then
               Dim dRow = dt.Rows(0)
               Dim InvoiceNumber = dRow.Item("InvoiceName").ToString.Replace(" ", "")
               ' The same rule applies as for orders: after spaces are removed, more than 8
               ' characters is rejected.
               If InvoiceNumber.Length > 8 Then Throw New Exception("Purchase Invoice '" & InvoiceNumber & "' has more than 8 digits. Please correct it.")

               Dim SupplierName = dRow.Item("Supplier").ToString
               oPurchaseBill.Number = InvoiceNumber
               Dim Supplier = GetSupplierList(SupplierName)
               If Supplier.Items.Count = 0 Then Throw New Exception("Supplier '" & SupplierName & "' does not exist in MyOb")
               Dim oSupplier = Supplier.Items(0)
               Dim oSupplierLink = New SupplierLink
               oSupplierLink.UID = oSupplier.UID
               oPurchaseBill.Supplier = oSupplierLink

               oPurchaseBill.Date = Date.Parse(dRow("InvoiceDate"))
               If dt.Columns.Contains("SupplierReference") Then oPurchaseBill.SupplierInvoiceNumber = dRow.Item("SupplierReference").ToString

               Dim strShipTo = ""
               For Each strField In {"SupplierBillingAddressLine1", "SupplierBillingAddressLine2", "SupplierBillingAddressLine3", "SupplierBillingAddressLine4"}
                  If dt.Columns.Contains(strField) Then strShipTo &= dRow(strField) & vbNewLine
               Next
               oPurchaseBill.ShipToAddress = strShipTo
               oPurchaseBill.IsReportable = True

               Dim lineList As New List(Of ItemBillLine)

               ' Row 0 supplies both the header and the first bill line.
               For Each dr As DataRow In dt.Rows
                  Dim line As New ItemBillLine
                  line.BillQuantity = CDec(dr("Quantity"))
                  line.ReceivedQuantity = 0D
                  Dim ItemCode As String = dr("LineType")
                  Dim Items = GetItemList(ItemCode)
                  If Items.Items.Count = 0 Then Throw New Exception("Item Code '" + ItemCode & "' does not exist in Myob.")

                  Dim oACCITem = Items.Items(0)
                  Dim oItemLink = New ItemLink
                  oItemLink.UID = oACCITem.UID
                  line.Item = oItemLink

                  If dt.Columns.Contains("ItemDescription") Then
                     line.Description = dr("ItemDescription") & ""
                     If line.Description.Trim.Length = 0 Then
                        line.Description = dr("ItemName") & ""
                     End If
                  Else
                     line.Description = dr("ItemName") & ""
                  End If

                  ' start of job which is set for each line
                  If dt.Columns.Contains("Contract") Then
                     Dim JobCode As String = dr("Contract") & ""
                     JobCode = JobCode.Trim
                     If JobCode.Trim.Length > 0 Then
                        Dim JobLst = GetJobList(JobCode)
                        If JobLst.Items.Count = 0 Then Throw New Exception("Job Code (Contract) '" + JobCode & "' does not exist in Myob.")
                        Dim ojobLine = JobLst.Items(0)
                        Dim oJobLineLink = New JobLink
                        oJobLineLink.UID = ojobLine.UID
                        line.Job = oJobLineLink
                     End If
                  End If
                  ' end of job which is set for each line

                  If dt.Columns.Contains("TaxCode") Then
                     Dim oTaxCodeLink As New TaxCodeLink
                     Dim TaxCode As String = dr("TaxCode") & ""
                     TaxCode = TaxCode.Trim
                     If TaxCode.Length > 0 Then
                        Dim TaxLst = GetTaxCodeList(TaxCode)
                        ' An unknown tax code stops the whole bill before any insert is attempted.
                        If TaxLst.Items.Count = 0 Then Throw New Exception("Tax Code '" + TaxCode & "' does not exist in Myob.")
                        Dim oTax = TaxLst.Items(0)
                        oTaxCodeLink.UID = oTax.UID
                        line.TaxCode = oTaxCodeLink
                        ' The same link object is assigned on every row, so the freight tax code
                        ' ends up as the last row's tax code.
                        oPurchaseBill.FreightTaxCode = oTaxCodeLink
                     Else
                        Throw New Exception("Tax Code was not selected for Item Lines in Brivorix. Please specify it.")
                     End If
                  Else
                     Throw New Exception("Tax Code was not selected for Item Lines in Brivorix. Please specify it.")
                  End If

                  ' Combined with IsTaxInclusive = True below, Value is taken as a tax-inclusive
                  ' line total.
                  line.Total = CDec(dr("Value"))
                  lineList.Add(line)
                  ' Later rows overwrite earlier ones, so the last row's Notes become the bill
                  ' comment.
                  oPurchaseBill.Comment = dr("Notes")
               Next
               oPurchaseBill.IsTaxInclusive = True
               oPurchaseBill.Lines = lineList.ToArray
               ' Reached only when every row has resolved its item, job and tax code.
               g_maMyob.InsertPurchaseItemInvoive(oPurchaseBill)

               dRow = Nothing
            End If
         Catch apiEx As ApiValidationException
            ' Of several validation errors, only the first message reaches the caller.
            Throw New Exception(apiEx.Errors(0).Message)
         Catch apiEx As ApiCommunicationException
            Throw New Exception(apiEx.InnerException.Message)
         Catch ex As Exception
            Throw ex
         End Try
      End If
      ' strRes is never assigned, so success is signalled by returning without an exception.
      Return strRes
   End Function

End Module
