' Stand-in for Xero.NetStandard.OAuth2.Api.AccountingApi (Xero accounting API): reads and writes the tenant's organisation folder (<XERO_STANDIN_DIR>/<org>/<Entity>.json), filtering by the where text.

Imports System.Threading.Tasks
Imports Newtonsoft.Json.Linq
Imports Xero.NetStandard.OAuth2.Client
Imports Xero.NetStandard.OAuth2.Model.Accounting
Imports StandIn.XeroOAuth2
Imports StandIn.XeroStore

Namespace Xero.NetStandard.OAuth2.Api

    ''' <summary>Accounting calls; each checks the access token (401) and the tenant (404) first.</summary>
    Public Class AccountingApi

        ''' <summary>
        ''' ifModifiedSince is ignored in this stub, so every stored invoice that passes the where
        ''' text comes back. The Xero API instead sends it as the If-Modified-Since header and
        ''' returns only records changed after that time. GetContactsAsync and GetItemsAsync ignore
        ''' it in the same way.
        ''' </summary>
        Public Function GetInvoicesAsync(accessToken As String, xeroTenantId As String, Optional ifModifiedSince As DateTime? = Nothing, Optional where As String = Nothing) As Task(Of Invoices)
            Return clsTasks.Run(Function() New Invoices With {._Invoices = Query(Of Invoice)(accessToken, xeroTenantId, "Invoices", where)})
        End Function

        Public Function GetContactsAsync(accessToken As String, xeroTenantId As String, Optional ifModifiedSince As DateTime? = Nothing, Optional where As String = Nothing) As Task(Of Contacts)
            Return clsTasks.Run(Function() New Contacts With {._Contacts = Query(Of Contact)(accessToken, xeroTenantId, "Contacts", where)})
        End Function

        Public Function GetItemsAsync(accessToken As String, xeroTenantId As String, Optional ifModifiedSince As DateTime? = Nothing, Optional where As String = Nothing) As Task(Of Items)
            Return clsTasks.Run(Function() New Items With {._Items = Query(Of Item)(accessToken, xeroTenantId, "Items", where)})
        End Function

        Public Function GetTaxRatesAsync(accessToken As String, xeroTenantId As String, Optional where As String = Nothing) As Task(Of TaxRates)
            Return clsTasks.Run(Function() New TaxRates With {._TaxRates = Query(Of TaxRate)(accessToken, xeroTenantId, "TaxRates", where)})
        End Function

        Public Function GetTrackingCategoriesAsync(accessToken As String, xeroTenantId As String, Optional where As String = Nothing) As Task(Of TrackingCategories)
            Return clsTasks.Run(Function() New TrackingCategories With {._TrackingCategories = Query(Of TrackingCategory)(accessToken, xeroTenantId, "TrackingCategories", where)})
        End Function

        Public Function GetOrganisationsAsync(accessToken As String, xeroTenantId As String) As Task(Of Organisations)
            Return clsTasks.Run(Function()
                                    Dim strOrgDir = clsTokenStore.Open(accessToken, xeroTenantId)
                                    Dim objOrg = ListOrganisationFolders().First(Function(p) p.Key = strOrgDir).Value
                                    Return New Organisations With {._Organisations = New List(Of Organisation) From {objOrg}}
                                End Function)
        End Function

        Public Function CreateInvoicesAsync(accessToken As String, xeroTenantId As String, invoices As Invoices) As Task(Of Invoices)
            Return clsTasks.Run(Function() New Invoices With {._Invoices = CreateDocuments(accessToken, xeroTenantId, "Invoices", "InvoiceID", invoices?._Invoices)})
        End Function

        Public Function CreateCreditNotesAsync(accessToken As String, xeroTenantId As String, creditNotes As CreditNotes) As Task(Of CreditNotes)
            Return clsTasks.Run(Function() New CreditNotes With {._CreditNotes = CreateDocuments(accessToken, xeroTenantId, "CreditNotes", "CreditNoteID", creditNotes?._CreditNotes)})
        End Function

        Public Function CreatePurchaseOrdersAsync(accessToken As String, xeroTenantId As String, purchaseOrders As PurchaseOrders) As Task(Of PurchaseOrders)
            Return clsTasks.Run(Function() New PurchaseOrders With {._PurchaseOrders = CreateDocuments(accessToken, xeroTenantId, "PurchaseOrders", "PurchaseOrderID", purchaseOrders?._PurchaseOrders)})
        End Function

        Public Function CreateManualJournalsAsync(accessToken As String, xeroTenantId As String, manualJournals As ManualJournals) As Task(Of ManualJournals)
            Return clsTasks.Run(Function() New ManualJournals With {._ManualJournals = CreateDocuments(accessToken, xeroTenantId, "ManualJournals", "ManualJournalID", manualJournals?._ManualJournals)})
        End Function

        ''' <summary>Appends the option to the category's Options (400 on a name already there, 404 on an unknown category).</summary>
        Public Function CreateTrackingOptionsAsync(accessToken As String, xeroTenantId As String, trackingCategoryID As Guid, trackingOption As TrackingOption) As Task(Of TrackingOptions)
            Return clsTasks.Run(
                Function()
                    Dim strOrgDir = clsTokenStore.Open(accessToken, xeroTenantId)
                    If trackingOption Is Nothing OrElse String.IsNullOrWhiteSpace(trackingOption.Name) Then
                        Throw New ApiException(400, "A validation exception occurred: a tracking option must have a Name.")
                    End If
                    Dim objNew As New TrackingOption With {.TrackingOptionID = Guid.NewGuid(), .Name = trackingOption.Name}
                    clsStore.Modify(strOrgDir, "TrackingCategories",
                        Sub(arrCats)
                            Dim objCat = arrCats.OfType(Of JObject)().FirstOrDefault(Function(c) HasGuid(c, "TrackingCategoryID", trackingCategoryID))
                            If objCat Is Nothing Then
                                Throw New ApiException(404, "The tracking category '" & trackingCategoryID.ToString() & "' was not found.")
                            End If
                            Dim arrOptions = TryCast(objCat("Options"), JArray)
                            If arrOptions Is Nothing Then
                                arrOptions = New JArray()
                                objCat("Options") = arrOptions
                            End If
                            If arrOptions.OfType(Of JObject)().Any(Function(o) String.Equals(Str(o, "Name"), objNew.Name, StringComparison.OrdinalIgnoreCase)) Then
                                Throw New ApiException(400, "A validation exception occurred: the tracking option name '" & objNew.Name & "' must be unique in the category.")
                            End If
                            arrOptions.Add(ToJObject(objNew))
                        End Sub)
                    Return New TrackingOptions With {.Options = New List(Of TrackingOption) From {objNew}}
                End Function)
        End Function

        ''' <summary>Creates contacts (400 when the name is already taken).</summary>
        Public Function CreateContactsAsync(accessToken As String, xeroTenantId As String, contacts As Contacts) As Task(Of Contacts)
            Return clsTasks.Run(Function() New Contacts With {._Contacts = SaveContacts(accessToken, xeroTenantId, contacts, False)})
        End Function

        ''' <summary>Updates each contact found by ContactID, else by Name ignoring case; creates the rest.</summary>
        Public Function UpdateOrCreateContactsAsync(accessToken As String, xeroTenantId As String, contacts As Contacts) As Task(Of Contacts)
            Return clsTasks.Run(Function() New Contacts With {._Contacts = SaveContacts(accessToken, xeroTenantId, contacts, True)})
        End Function

        '----------------------------------------------------------------------------------------------

        Private Function Query(Of T)(strAccessToken As String, strTenantId As String, strEntity As String, strWhere As String) As List(Of T)
            Dim strOrgDir = clsTokenStore.Open(strAccessToken, strTenantId)
            Return clsTenants.Query(Of T)(strOrgDir, strEntity, strWhere)
        End Function

        ''' <summary>Stores new documents with fresh ids; each names an existing contact (400 otherwise).</summary>
        Private Function CreateDocuments(Of T)(strAccessToken As String, strTenantId As String, strEntity As String, strIdName As String, lstDocs As List(Of T)) As List(Of T)
            Dim strOrgDir = clsTokenStore.Open(strAccessToken, strTenantId)
            If lstDocs Is Nothing OrElse lstDocs.Count = 0 Then
                Throw New ApiException(400, "A validation exception occurred: no " & strEntity & " were given.")
            End If
            Dim arrContacts As JArray = Nothing
            Dim lstNew As New List(Of JObject)
            For Each objDoc In lstDocs
                Dim objRec = ToJObject(objDoc)
                objRec(strIdName) = Guid.NewGuid().ToString()
                If strEntity <> "ManualJournals" Then
                    If arrContacts Is Nothing Then arrContacts = clsStore.ReadArray(strOrgDir, "Contacts")
                    objRec("Contact") = ContactLink(arrContacts, TryCast(objRec("Contact"), JObject), strEntity)
                    ' Only LineAmount is worked out here, so the stored document gets no SubTotal,
                    ' TotalTax or Total. The Xero API calculates and returns these on the invoices
                    ' and credit notes it creates.
                    FillLineAmounts(TryCast(objRec("LineItems"), JArray))
                End If
                ' The id goes first, as the API shows it.
                Dim objOrdered As New JObject(New JProperty(strIdName, objRec(strIdName)))
                For Each objProp In objRec.Properties()
                    If objProp.Name <> strIdName Then objOrdered.Add(objProp.Name, objProp.Value)
                Next
                lstNew.Add(objOrdered)
            Next
            clsStore.Modify(strOrgDir, strEntity, Sub(arr)
                                                      For Each objRec In lstNew
                                                          arr.Add(objRec)
                                                      Next
                                                  End Sub)
            Return lstNew.Select(Function(r) ToModel(Of T)(r)).ToList()
        End Function

        ''' <summary>{ContactID, Name} of the stored contact the document names, by ContactID or else by Name.</summary>
        Private Function ContactLink(arrContacts As JArray, objContact As JObject, strEntity As String) As JObject
            If objContact Is Nothing Then
                Throw New ApiException(400, "A validation exception occurred: each of the " & strEntity & " must have a Contact.")
            End If
            Dim guidId = GuidOf(objContact, "ContactID")
            Dim strName = Str(objContact, "Name")
            Dim objFound As JObject
            If guidId.HasValue Then
                objFound = arrContacts.OfType(Of JObject)().FirstOrDefault(Function(c) HasGuid(c, "ContactID", guidId.Value))
            Else
                objFound = arrContacts.OfType(Of JObject)().FirstOrDefault(Function(c) String.Equals(Str(c, "Name"), strName, StringComparison.OrdinalIgnoreCase))
            End If
            If objFound Is Nothing Then
                Throw New ApiException(400, "A validation exception occurred: the contact '" & If(guidId.HasValue, guidId.Value.ToString(), strName) & "' does not exist in this organisation.")
            End If
            Return New JObject(New JProperty("ContactID", GuidOf(objFound, "ContactID").Value.ToString()),
                               New JProperty("Name", Str(objFound, "Name")))
        End Function

        ''' <summary>LineAmount = Quantity × UnitAmount less the discount, where not given (as Xero works it out).</summary>
        Private Sub FillLineAmounts(arrLines As JArray)
            If arrLines Is Nothing Then Return
            For Each objLine In arrLines.OfType(Of JObject)()
                If objLine("LineAmount") Is Nothing AndAlso objLine("Quantity") IsNot Nothing AndAlso objLine("UnitAmount") IsNot Nothing Then
                    Dim decAmount As Decimal = objLine("Quantity").Value(Of Decimal)() * objLine("UnitAmount").Value(Of Decimal)()
                    If objLine("DiscountRate") IsNot Nothing Then decAmount = decAmount * (100D - objLine("DiscountRate").Value(Of Decimal)()) / 100D
                    objLine("LineAmount") = Math.Round(decAmount, 2, MidpointRounding.AwayFromZero)
                End If
            Next
        End Sub

        Private Function SaveContacts(strAccessToken As String, strTenantId As String, objContacts As Contacts, blnUpdate As Boolean) As List(Of Contact)
            Dim strOrgDir = clsTokenStore.Open(strAccessToken, strTenantId)
            If objContacts Is Nothing OrElse objContacts._Contacts Is Nothing OrElse objContacts._Contacts.Count = 0 Then
                Throw New ApiException(400, "A validation exception occurred: no Contacts were given.")
            End If
            Dim lstSaved As New List(Of JObject)
            clsStore.Modify(strOrgDir, "Contacts",
                Sub(arr)
                    For Each objContact In objContacts._Contacts
                        Dim objRec = ToJObject(objContact)
                        Dim guidId = GuidOf(objRec, "ContactID")
                        Dim strName = Str(objRec, "Name")
                        Dim objFound As JObject = Nothing
                        If blnUpdate AndAlso guidId.HasValue Then
                            objFound = arr.OfType(Of JObject)().FirstOrDefault(Function(c) HasGuid(c, "ContactID", guidId.Value))
                        End If
                        If objFound Is Nothing AndAlso Not String.IsNullOrEmpty(strName) Then
                            Dim objSameName = arr.OfType(Of JObject)().FirstOrDefault(Function(c) String.Equals(Str(c, "Name"), strName, StringComparison.OrdinalIgnoreCase))
                            If objSameName IsNot Nothing AndAlso Not blnUpdate Then
                                Throw New ApiException(400, "A validation exception occurred: the contact name '" & strName & "' is already assigned to another contact.")
                            End If
                            objFound = objSameName
                        End If
                        If objFound IsNot Nothing Then
                            For Each objProp In objRec.Properties().ToList()
                                If objProp.Name <> "ContactID" Then objFound(objProp.Name) = objProp.Value
                            Next
                            lstSaved.Add(objFound)
                        Else
                            If String.IsNullOrWhiteSpace(strName) Then
                                Throw New ApiException(400, "A validation exception occurred: a new contact must have a Name.")
                            End If
                            Dim objNew As New JObject(New JProperty("ContactID", Guid.NewGuid().ToString()))
                            For Each objProp In objRec.Properties()
                                If objProp.Name <> "ContactID" Then objNew.Add(objProp.Name, objProp.Value)
                            Next
                            arr.Add(objNew)
                            lstSaved.Add(objNew)
                        End If
                    Next
                End Sub)
            Return lstSaved.Select(Function(r) ToModel(Of Contact)(r)).ToList()
        End Function

    End Class

End Namespace
