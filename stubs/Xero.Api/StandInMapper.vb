' Stand-in for Xero.Api (older Xero OAuth 1.0 library): maps the model classes to and from the store's Xero API JSON names (Number <-> InvoiceNumber, Id <-> InvoiceID, AccountsReceivable <-> "ACCREC", ...).
Imports Newtonsoft.Json.Linq
Imports StandIn.XeroStore
Imports Xero.Api.Core.Model
Imports Xero.Api.Core.Model.Types
Imports Xero.Api.Payroll.Australia.Model.Types
Imports PayrollModel = Xero.Api.Payroll.Australia.Model

Namespace StandIn.XeroApi

    ''' <summary>Enum values as the Xero API's strings.</summary>
    Friend Module ApiEnum

        Friend Function ToApi(objValue As [Enum]) As String
            If TypeOf objValue Is InvoiceType Then
                Return If(DirectCast(objValue, InvoiceType) = InvoiceType.AccountsPayable, "ACCPAY", "ACCREC")
            ElseIf TypeOf objValue Is CreditNoteType Then
                Return If(DirectCast(objValue, CreditNoteType) = CreditNoteType.AccountsPayable, "ACCPAYCREDIT", "ACCRECCREDIT")
            ElseIf TypeOf objValue Is LineAmountType Then
                Return objValue.ToString()
            ElseIf TypeOf objValue Is CalendarType AndAlso DirectCast(objValue, CalendarType) = CalendarType.SemiMonthly Then
                Return "TWICEMONTHLY"
            End If
            Return objValue.ToString().ToUpperInvariant()
        End Function

        ''' <summary>The enum value whose API string is strValue (ignoring case), else the default.</summary>
        Friend Function FromApi(Of T As Structure)(strValue As String, objDefault As T) As T
            If String.IsNullOrEmpty(strValue) Then Return objDefault
            For Each objValue As T In [Enum].GetValues(GetType(T))
                If String.Equals(ToApi(DirectCast(CObj(objValue), [Enum])), strValue, StringComparison.OrdinalIgnoreCase) Then Return objValue
            Next
            Return objDefault
        End Function

    End Module

    ''' <summary>Model &lt;-&gt; store JSON for every record type the endpoints handle.</summary>
    Friend Module Mapper

        ' ---- accounting: read ----

        Friend Function ContactFromJson(o As JObject) As Contact
            If o Is Nothing Then Return Nothing
            ' Only the contact's ID, name and default currency are filled in this stub; the real
            ' library fills every contact field the Xero API returns, so any other Contact
            ' property read from this result stays at its default.
            Return New Contact With {.Id = GuidOf(o, "ContactID").GetValueOrDefault(), .Name = Str(o, "Name"), .DefaultCurrency = Str(o, "DefaultCurrency")}
        End Function

        Friend Function OrganisationFromJson(o As JObject) As Organisation
            ' Only the organisation's name is read here, whereas the real library fills the whole
            ' organisation record the API returns; any other Organisation property stays at its
            ' default.
            Return New Organisation With {.Name = Str(o, "Name")}
        End Function

        Private Function DetailsFromJson(o As JObject) As ItemDetails
            If o Is Nothing Then Return Nothing
            Return New ItemDetails With {.AccountCode = Str(o, "AccountCode"), .UnitPrice = DecOf(o, "UnitPrice")}
        End Function

        Friend Function ItemFromJson(o As JObject) As Item
            Return New Item With {.Id = GuidOf(o, "ItemID").GetValueOrDefault(), .Code = Str(o, "Code"), .Name = Str(o, "Name"),
                .Description = Str(o, "Description"), .SalesDetails = DetailsFromJson(ObjOf(o, "SalesDetails")),
                .PurchaseDetails = DetailsFromJson(ObjOf(o, "PurchaseDetails"))}
        End Function

        Friend Function TaxRateFromJson(o As JObject) As TaxRate
            Return New TaxRate With {.Name = Str(o, "Name"), .TaxType = Str(o, "TaxType")}
        End Function

        Friend Function AccountFromJson(o As JObject) As Account
            Return New Account With {.Id = GuidOf(o, "AccountID").GetValueOrDefault(), .Code = Str(o, "Code"), .Name = Str(o, "Name"), .Type = Str(o, "Type")}
        End Function

        Friend Function JournalFromJson(o As JObject) As Journal
            ' This stub gives a journal only its ID, date and creation time, with no journal lines
            ' or number. The Xero API returns each journal's lines, which the real library reads
            ' into the model.
            Return New Journal With {.Id = GuidOf(o, "JournalID").GetValueOrDefault(), .Date = DateOf(o, "JournalDate"), .CreatedDateUTC = DateOf(o, "CreatedDateUTC")}
        End Function

        Friend Function OptionFromJson(o As JObject) As [Option]
            Return New [Option] With {.Id = GuidOf(o, "TrackingOptionID").GetValueOrDefault(), .Name = Str(o, "Name")}
        End Function

        Friend Function TrackingCategoryFromJson(o As JObject) As TrackingCategory
            Dim objCategory As New TrackingCategory With {.Id = GuidOf(o, "TrackingCategoryID").GetValueOrDefault(), .Name = Str(o, "Name")}
            For Each objOption As JObject In ArrOf(o, "Options").OfType(Of JObject)()
                objCategory.Options.Add(OptionFromJson(objOption))
            Next
            Return objCategory
        End Function

        Private Function TrackingFromJson(o As JObject) As ItemTracking
            Dim colTracking As New ItemTracking
            For Each objTrack As JObject In ArrOf(o, "Tracking").OfType(Of JObject)()
                colTracking.Add(New ItemTrackingCategory With {.Name = Str(objTrack, "Name"), .Option = Str(objTrack, "Option")})
            Next
            Return If(colTracking.Count = 0, Nothing, colTracking)
        End Function

        Private Function LineItemsFromJson(o As JObject) As List(Of LineItem)
            Dim colLines As New List(Of LineItem)
            For Each objLine As JObject In ArrOf(o, "LineItems").OfType(Of JObject)()
                colLines.Add(New LineItem With {.Description = Str(objLine, "Description"), .Quantity = DecOf(objLine, "Quantity"),
                    .UnitAmount = DecOf(objLine, "UnitAmount"), .ItemCode = Str(objLine, "ItemCode"), .AccountCode = Str(objLine, "AccountCode"),
                    .TaxType = Str(objLine, "TaxType"), .LineAmount = DecOf(objLine, "LineAmount"), .DiscountRate = DecOf(objLine, "DiscountRate"),
                    .Tracking = TrackingFromJson(objLine)})
            Next
            Return colLines
        End Function

        Friend Function InvoiceFromJson(o As JObject) As Invoice
            ' This stub sets no totals, tax or amount-due values on the invoice. The Xero API
            ' computes those amounts and returns them, and the real library reads them from its
            ' answer.
            Return New Invoice With {.Id = GuidOf(o, "InvoiceID").GetValueOrDefault(), .Number = Str(o, "InvoiceNumber"),
                .Type = FromApi(Str(o, "Type"), InvoiceType.AccountsPayable), .Contact = ContactFromJson(ObjOf(o, "Contact")),
                .Date = DateOf(o, "Date"), .DueDate = DateOf(o, "DueDate"), .Status = FromApi(Str(o, "Status"), Xero.Api.Core.Model.Status.InvoiceStatus.Draft),
                .LineAmountTypes = FromApi(Str(o, "LineAmountTypes"), LineAmountType.Exclusive), .Reference = Str(o, "Reference"),
                .CurrencyCode = Str(o, "CurrencyCode"), .LineItems = LineItemsFromJson(o)}
        End Function

        Friend Function CreditNoteFromJson(o As JObject) As CreditNote
            ' As with invoices, this stub leaves the credit note's totals and remaining credit
            ' unset, unlike the real library, which reads the amounts the API returns.
            Return New CreditNote With {.Id = GuidOf(o, "CreditNoteID").GetValueOrDefault(), .Number = Str(o, "CreditNoteNumber"),
                .Type = FromApi(Str(o, "Type"), CreditNoteType.AccountsPayable), .Contact = ContactFromJson(ObjOf(o, "Contact")),
                .Date = DateOf(o, "Date"), .DueDate = DateOf(o, "DueDate"), .Status = FromApi(Str(o, "Status"), Xero.Api.Core.Model.Status.InvoiceStatus.Draft),
                .LineAmountTypes = FromApi(Str(o, "LineAmountTypes"), LineAmountType.Exclusive), .Reference = Str(o, "Reference"),
                .CurrencyCode = Str(o, "CurrencyCode"), .LineItems = LineItemsFromJson(o)}
        End Function

        Friend Function PurchaseOrderFromJson(o As JObject) As PurchaseOrder
            Return New PurchaseOrder With {.Id = GuidOf(o, "PurchaseOrderID").GetValueOrDefault(), .Number = Str(o, "PurchaseOrderNumber"),
                .Contact = ContactFromJson(ObjOf(o, "Contact")), .Date = DateOf(o, "Date"), .DeliveryDate = DateOf(o, "DeliveryDate"),
                .DeliveryAddress = Str(o, "DeliveryAddress"), .Reference = Str(o, "Reference"), .CurrencyCode = Str(o, "CurrencyCode"),
                .Status = FromApi(Str(o, "Status"), Xero.Api.Core.Model.Status.PurchaseOrderStatus.Draft),
                .LineAmountTypes = FromApi(Str(o, "LineAmountTypes"), LineAmountType.Exclusive), .LineItems = LineItemsFromJson(o)}
        End Function

        Friend Function ManualJournalFromJson(o As JObject) As ManualJournal
            Dim colLines As New List(Of Line)
            For Each objLine As JObject In ArrOf(o, "JournalLines").OfType(Of JObject)()
                colLines.Add(New Line With {.Description = Str(objLine, "Description"), .AccountCode = Str(objLine, "AccountCode"),
                    .TaxType = Str(objLine, "TaxType"), .Amount = DecOf(objLine, "LineAmount").GetValueOrDefault(),
                    .TaxAmount = DecOf(objLine, "TaxAmount").GetValueOrDefault(), .Tracking = TrackingFromJson(objLine)})
            Next
            Return New ManualJournal With {.Id = GuidOf(o, "ManualJournalID").GetValueOrDefault(), .Narration = Str(o, "Narration"),
                .Date = DateOf(o, "Date"), .Status = FromApi(Str(o, "Status"), Xero.Api.Core.Model.Status.ManualJournalStatus.Draft),
                .LineAmountTypes = FromApi(Str(o, "LineAmountTypes"), LineAmountType.Exclusive), .Lines = colLines}
        End Function

        ' ---- accounting: write ----

        Private Function TrackingToJson(colTracking As ItemTracking) As JArray
            If colTracking Is Nothing OrElse colTracking.Count = 0 Then Return Nothing
            Dim colArray As New JArray
            For Each objTrack As ItemTrackingCategory In colTracking
                Dim o As New JObject
                Put(o, "Name", objTrack.Name)
                Put(o, "Option", objTrack.Option)
                colArray.Add(o)
            Next
            Return colArray
        End Function

        Private Function LineItemsToJson(colLines As List(Of LineItem)) As JArray
            Dim colArray As New JArray
            If colLines Is Nothing Then Return colArray
            For Each objLine As LineItem In colLines
                Dim o As New JObject
                Put(o, "Description", objLine.Description)
                Put(o, "Quantity", objLine.Quantity)
                Put(o, "UnitAmount", objLine.UnitAmount)
                Put(o, "ItemCode", objLine.ItemCode)
                Put(o, "AccountCode", objLine.AccountCode)
                Put(o, "TaxType", objLine.TaxType)
                Put(o, "LineAmount", objLine.LineAmount)
                Put(o, "DiscountRate", objLine.DiscountRate)
                Put(o, "Tracking", TrackingToJson(objLine.Tracking))
                colArray.Add(o)
            Next
            Return colArray
        End Function

        ''' <summary>{ContactID, Name} as given; the store fills the other one in on create.</summary>
        Private Function ContactRefToJson(objContact As Contact) As JObject
            If objContact Is Nothing Then Return Nothing
            Dim o As New JObject
            Put(o, "ContactID", objContact.Id)
            Put(o, "Name", objContact.Name)
            Return o
        End Function

        Friend Function InvoiceToJson(objInvoice As Invoice) As JObject
            Dim o As New JObject
            Put(o, "InvoiceNumber", objInvoice.Number)
            Put(o, "Type", objInvoice.Type)
            Put(o, "Contact", ContactRefToJson(objInvoice.Contact))
            Put(o, "Date", objInvoice.Date)
            Put(o, "DueDate", objInvoice.DueDate)
            Put(o, "Status", objInvoice.Status)
            Put(o, "LineAmountTypes", objInvoice.LineAmountTypes)
            Put(o, "Reference", objInvoice.Reference)
            Put(o, "CurrencyCode", objInvoice.CurrencyCode)
            Put(o, "LineItems", LineItemsToJson(objInvoice.LineItems))
            Return o
        End Function

        Friend Function CreditNoteToJson(objCredit As CreditNote) As JObject
            Dim o As New JObject
            Put(o, "CreditNoteNumber", objCredit.Number)
            Put(o, "Type", objCredit.Type)
            Put(o, "Contact", ContactRefToJson(objCredit.Contact))
            Put(o, "Date", objCredit.Date)
            Put(o, "DueDate", objCredit.DueDate)
            Put(o, "Status", objCredit.Status)
            Put(o, "LineAmountTypes", objCredit.LineAmountTypes)
            Put(o, "Reference", objCredit.Reference)
            Put(o, "CurrencyCode", objCredit.CurrencyCode)
            Put(o, "LineItems", LineItemsToJson(objCredit.LineItems))
            Return o
        End Function

        Friend Function PurchaseOrderToJson(objOrder As PurchaseOrder) As JObject
            Dim o As New JObject
            Put(o, "PurchaseOrderNumber", objOrder.Number)
            Put(o, "Contact", ContactRefToJson(objOrder.Contact))
            Put(o, "Date", objOrder.Date)
            Put(o, "DeliveryDate", objOrder.DeliveryDate)
            Put(o, "DeliveryAddress", objOrder.DeliveryAddress)
            Put(o, "Reference", objOrder.Reference)
            Put(o, "CurrencyCode", objOrder.CurrencyCode)
            Put(o, "Status", objOrder.Status)
            Put(o, "LineAmountTypes", objOrder.LineAmountTypes)
            Put(o, "LineItems", LineItemsToJson(objOrder.LineItems))
            Return o
        End Function

        Friend Function ManualJournalToJson(objJournal As ManualJournal) As JObject
            Dim o As New JObject
            Put(o, "Narration", objJournal.Narration)
            Put(o, "Date", objJournal.Date)
            Put(o, "Status", objJournal.Status)
            Put(o, "LineAmountTypes", objJournal.LineAmountTypes)
            Dim colArray As New JArray
            If objJournal.Lines IsNot Nothing Then
                For Each objLine As Line In objJournal.Lines
                    Dim l As New JObject
                    Put(l, "Description", objLine.Description)
                    Put(l, "AccountCode", objLine.AccountCode)
                    Put(l, "TaxType", objLine.TaxType)
                    Put(l, "LineAmount", objLine.Amount)
                    Put(l, "TaxAmount", objLine.TaxAmount)
                    Put(l, "Tracking", TrackingToJson(objLine.Tracking))
                    colArray.Add(l)
                Next
            End If
            Put(o, "JournalLines", colArray)
            Return o
        End Function

        ' ---- payroll ----

        Friend Function EmployeeFromJson(o As JObject) As PayrollModel.Employee
            Return New PayrollModel.Employee With {.Id = GuidOf(o, "EmployeeID").GetValueOrDefault(), .FirstName = Str(o, "FirstName"),
                .LastName = Str(o, "LastName"), .PayrollCalendarID = GuidOf(o, "PayrollCalendarID")}
        End Function

        Friend Function PayrollCalendarFromJson(o As JObject) As PayrollModel.PayrollCalendar
            Return New PayrollModel.PayrollCalendar With {.Id = GuidOf(o, "PayrollCalendarID").GetValueOrDefault(), .Name = Str(o, "Name"),
                .CalendarType = FromApi(Str(o, "CalendarType"), CalendarType.Weekly), .StartDate = DateOf(o, "StartDate")}
        End Function

        Friend Function PayItemsFromJson(o As JObject) As PayrollModel.PayItems
            Dim objItems As New PayrollModel.PayItems
            For Each objRate As JObject In ArrOf(o, "EarningsRates").OfType(Of JObject)()
                objItems.EarningsRates.Add(New PayrollModel.EarningsRate With {.Id = GuidOf(objRate, "EarningsRateID").GetValueOrDefault(), .Name = Str(objRate, "Name")})
            Next
            Return objItems
        End Function

        Friend Function TimesheetFromJson(o As JObject) As PayrollModel.Timesheet
            Dim colLines As New List(Of PayrollModel.TimesheetLine)
            For Each objLine As JObject In ArrOf(o, "TimesheetLines").OfType(Of JObject)()
                Dim colUnits As New Xero.Api.Payroll.Common.Model.NumberOfUnits
                For Each objUnit As JToken In ArrOf(objLine, "NumberOfUnits")
                    colUnits.Add(ToDec(Raw(objUnit)).GetValueOrDefault())
                Next
                colLines.Add(New PayrollModel.TimesheetLine With {.EarningsRateId = GuidOf(objLine, "EarningsRateID").GetValueOrDefault(), .NumberOfUnits = colUnits})
            Next
            ' A timesheet without StartDate, EndDate or EmployeeID gets DateTime.MinValue or
            ' Guid.Empty in this stub, through GetValueOrDefault, and it raises no error.
            Return New PayrollModel.Timesheet With {.Id = GuidOf(o, "TimesheetID").GetValueOrDefault(), .EmployeeId = GuidOf(o, "EmployeeID").GetValueOrDefault(),
                .StartDate = DateOf(o, "StartDate").GetValueOrDefault(), .EndDate = DateOf(o, "EndDate").GetValueOrDefault(),
                .Status = FromApi(Str(o, "Status"), Xero.Api.Payroll.Australia.Model.Status.TimesheetStatus.Draft), .TimesheetLines = colLines}
        End Function

        ''' <summary>Writes the timesheet's fields into o (a new record or the stored one being updated).</summary>
        Friend Sub TimesheetToJson(objTimesheet As PayrollModel.Timesheet, o As JObject)
            Put(o, "EmployeeID", objTimesheet.EmployeeId)
            Put(o, "StartDate", objTimesheet.StartDate)
            Put(o, "EndDate", objTimesheet.EndDate)
            Put(o, "Status", objTimesheet.Status)
            Dim colArray As New JArray
            If objTimesheet.TimesheetLines IsNot Nothing Then
                For Each objLine As PayrollModel.TimesheetLine In objTimesheet.TimesheetLines
                    Dim l As New JObject
                    Put(l, "EarningsRateID", objLine.EarningsRateId)
                    Dim colUnits As New JArray
                    If objLine.NumberOfUnits IsNot Nothing Then
                        For Each decUnit As Decimal In objLine.NumberOfUnits
                            colUnits.Add(New JValue(decUnit))
                        Next
                    End If
                    Put(l, "NumberOfUnits", colUnits)
                    colArray.Add(l)
                Next
            End If
            Put(o, "TimesheetLines", colArray)
        End Sub

    End Module

End Namespace
