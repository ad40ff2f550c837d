' Stand-in for Xero.Api (older Xero OAuth 1.0 library): XeroCoreApi and its endpoints, reading and writing the organisation folder XERO_STANDIN_DIR/<consumer key>.
Imports Newtonsoft.Json.Linq
Imports StandIn.XeroApi
Imports StandIn.XeroStore
Imports Xero.Api.Core.Endpoints
Imports Xero.Api.Core.Model
Imports Xero.Api.Infrastructure.Exceptions
Imports Xero.Api.Infrastructure.Interfaces
Imports Xero.Api.Infrastructure.RateLimiter

Namespace Xero.Api.Core

    ''' <summary>The accounting API of one organisation: the folder whose name is the consumer key.</summary>
    Public Class XeroCoreApi

        Private ReadOnly m_objStore As OrgStore

        Public Sub New(baseUri As String, auth As IAuthenticator, consumer As IConsumer, user As IUser,
                       readMapper As IJsonObjectMapper, writeMapper As IXmlObjectMapper, rateLimiter As IRateLimiter)
            ' A malformed base URL fails here, as the library's own Uri handling does; the organisation is looked up on the first call.
            Dim objUri As New Uri(baseUri)
            ' Only the consumer key is used. The authenticator, user, mappers and rate limiter are
            ' ignored, so no OAuth signing or throttling takes place, whereas the library sends
            ' signed HTTP requests to Xero.
            m_objStore = New OrgStore(If(consumer Is Nothing, Nothing, consumer.ConsumerKey))
        End Sub

        ''' <summary>The organisation (Organisation.json).</summary>
        Public ReadOnly Property Organisation As Organisation
            Get
                Dim objRecord As JObject = m_objStore.ReadObject("Organisation")
                If objRecord Is Nothing Then Throw New XeroApiException("NotFound", New Exception("The organisation has no Organisation.json."))
                Return Mapper.OrganisationFromJson(objRecord)
            End Get
        End Property

        Public ReadOnly Property Accounts As AccountsEndpoint
            Get
                Return New AccountsEndpoint(m_objStore)
            End Get
        End Property

        Public ReadOnly Property Contacts As ContactsEndpoint
            Get
                Return New ContactsEndpoint(m_objStore)
            End Get
        End Property

        Public ReadOnly Property CreditNotes As CreditNotesEndpoint
            Get
                Return New CreditNotesEndpoint(m_objStore)
            End Get
        End Property

        Public ReadOnly Property Invoices As InvoicesEndpoint
            Get
                Return New InvoicesEndpoint(m_objStore)
            End Get
        End Property

        Public ReadOnly Property Items As ItemsEndpoint
            Get
                Return New ItemsEndpoint(m_objStore)
            End Get
        End Property

        Public ReadOnly Property Journals As JournalsEndpoint
            Get
                Return New JournalsEndpoint(m_objStore)
            End Get
        End Property

        Public ReadOnly Property ManualJournals As ManualJournalsEndpoint
            Get
                Return New ManualJournalsEndpoint(m_objStore)
            End Get
        End Property

        Public ReadOnly Property PurchaseOrders As PurchaseOrdersEndpoint
            Get
                Return New PurchaseOrdersEndpoint(m_objStore)
            End Get
        End Property

        Public ReadOnly Property Reports As ReportsEndpoint
            Get
                Return New ReportsEndpoint(m_objStore)
            End Get
        End Property

        Public ReadOnly Property TaxRates As TaxRatesEndpoint
            Get
                Return New TaxRatesEndpoint(m_objStore)
            End Get
        End Property

        Public ReadOnly Property TrackingCategories As TrackingCategoriesEndpoint
            Get
                Return New TrackingCategoriesEndpoint(m_objStore)
            End Get
        End Property

    End Class

End Namespace

Namespace Xero.Api.Core.Endpoints

    ''' <summary>
    ''' Base of the stand-in endpoints: one JSON file of records; Where(filter) narrows (and returns
    ''' a copy), Find() lists the matching records, Find(id) gets one by its id property.
    ''' </summary>
    Public MustInherit Class XeroReadEndpoint(Of TEndpoint As XeroReadEndpoint(Of TEndpoint, TModel), TModel As Class)

        Friend ReadOnly m_objStore As OrgStore
        Private ReadOnly m_strEntity As String
        Private ReadOnly m_strIdName As String
        Private ReadOnly m_delFromJson As Func(Of JObject, TModel)
        Private m_strWhere As String

        Friend Sub New(objStore As OrgStore, strEntity As String, strIdName As String, delFromJson As Func(Of JObject, TModel))
            m_objStore = objStore
            m_strEntity = strEntity
            m_strIdName = strIdName
            m_delFromJson = delFromJson
        End Sub

        ''' <summary>The stored records (overridden where the file is not an array).</summary>
        Friend Overridable Function Records() As IEnumerable(Of JObject)
            Return m_objStore.ReadList(m_strEntity).OfType(Of JObject)()
        End Function

        ''' <summary>Extra narrowing besides the where string (DateFrom/DateTo).</summary>
        Friend Overridable Function Matches(objRecord As JObject) As Boolean
            Return True
        End Function

        Friend Function CopyOf() As TEndpoint
            Return DirectCast(MemberwiseClone(), TEndpoint)
        End Function

        Public Function Where(whereClause As String) As TEndpoint
            Dim objCopy As TEndpoint = CopyOf()
            objCopy.m_strWhere = If(String.IsNullOrWhiteSpace(m_strWhere), whereClause, "(" & m_strWhere & ") && (" & whereClause & ")")
            Return objCopy
        End Function

        Public Function Find() As IEnumerable(Of TModel)
            ' The where string is applied locally to the stored records by Filter instead of being
            ' sent to the Xero API.
            Return Filter(Records().Where(AddressOf Matches), m_strWhere).Select(m_delFromJson).ToList()
        End Function

        ''' <summary>The record with this id, or Nothing.</summary>
        Public Function Find(id As Guid) As TModel
            If m_strIdName Is Nothing Then Return Nothing
            Dim objRecord As JObject = Records().FirstOrDefault(Function(r) GuidOf(r, m_strIdName).Equals(id))
            Return If(objRecord Is Nothing, Nothing, m_delFromJson(objRecord))
        End Function

    End Class

    Public Class AccountsEndpoint
        Inherits XeroReadEndpoint(Of AccountsEndpoint, Account)
        Friend Sub New(objStore As OrgStore)
            MyBase.New(objStore, "Accounts", "AccountID", AddressOf Mapper.AccountFromJson)
        End Sub
    End Class

    Public Class ContactsEndpoint
        Inherits XeroReadEndpoint(Of ContactsEndpoint, Contact)
        Friend Sub New(objStore As OrgStore)
            MyBase.New(objStore, "Contacts", "ContactID", AddressOf Mapper.ContactFromJson)
        End Sub
    End Class

    Public Class ItemsEndpoint
        Inherits XeroReadEndpoint(Of ItemsEndpoint, Item)
        Friend Sub New(objStore As OrgStore)
            MyBase.New(objStore, "Items", "ItemID", AddressOf Mapper.ItemFromJson)
        End Sub
    End Class

    Public Class JournalsEndpoint
        Inherits XeroReadEndpoint(Of JournalsEndpoint, Journal)
        Friend Sub New(objStore As OrgStore)
            MyBase.New(objStore, "Journals", "JournalID", AddressOf Mapper.JournalFromJson)
        End Sub
    End Class

    Public Class TaxRatesEndpoint
        Inherits XeroReadEndpoint(Of TaxRatesEndpoint, TaxRate)
        Friend Sub New(objStore As OrgStore)
            MyBase.New(objStore, "TaxRates", Nothing, AddressOf Mapper.TaxRateFromJson)
        End Sub
    End Class

    Public Class TrackingCategoriesEndpoint
        Inherits XeroReadEndpoint(Of TrackingCategoriesEndpoint, TrackingCategory)
        Friend Sub New(objStore As OrgStore)
            MyBase.New(objStore, "TrackingCategories", "TrackingCategoryID", AddressOf Mapper.TrackingCategoryFromJson)
        End Sub

        ''' <summary>The options of the stored category with this id.</summary>
        Default Public ReadOnly Property Item(trackingCategoryId As Guid) As TrackingCategoryOptions
            Get
                Return New TrackingCategoryOptions(m_objStore, trackingCategoryId)
            End Get
        End Property
    End Class

    ''' <summary>The options of one tracking category: Add appends an option to the stored category.</summary>
    Public Class TrackingCategoryOptions

        Private ReadOnly m_objStore As OrgStore
        Private ReadOnly m_guiCategory As Guid

        Friend Sub New(objStore As OrgStore, guiCategory As Guid)
            m_objStore = objStore
            m_guiCategory = guiCategory
        End Sub

        ''' <summary>Stores the option under the category (fresh TrackingOptionID) and returns it; the name must be new in the category.</summary>
        Public Function Add(item As [Option]) As [Option]
            Dim objOption As New JObject
            m_objStore.Modify("TrackingCategories",
                Sub(colCategories)
                    Dim objCategory As JObject = colCategories.OfType(Of JObject)().FirstOrDefault(Function(c) GuidOf(c, "TrackingCategoryID").Equals(m_guiCategory))
                    If objCategory Is Nothing Then
                        Throw New XeroApiException("NotFound", New Exception("The tracking category '" & m_guiCategory.ToString() & "' does not exist."))
                    End If
                    Dim colOptions As JArray = TryCast(Prop(objCategory, "Options"), JArray)
                    If colOptions Is Nothing Then
                        colOptions = New JArray()
                        objCategory("Options") = colOptions
                    End If
                    If String.IsNullOrWhiteSpace(item.Name) Then
                        Throw New ValidationException({New Global.Xero.Api.Infrastructure.Model.ValidationError With {.Message = "A tracking option must have a name."}})
                    End If
                    If colOptions.OfType(Of JObject)().Any(Function(o) String.Equals(Str(o, "Name"), item.Name, StringComparison.OrdinalIgnoreCase)) Then
                        Throw New ValidationException({New Global.Xero.Api.Infrastructure.Model.ValidationError With {.Message = "For each specified tracking option the name must be unique."}})
                    End If
                    Put(objOption, "TrackingOptionID", Guid.NewGuid())
                    Put(objOption, "Name", item.Name)
                    colOptions.Add(objOption)
                End Sub)
            Return Mapper.OptionFromJson(objOption)
        End Function

    End Class

    Public Class InvoicesEndpoint
        Inherits XeroReadEndpoint(Of InvoicesEndpoint, Invoice)
        Friend Sub New(objStore As OrgStore)
            MyBase.New(objStore, "Invoices", "InvoiceID", AddressOf Mapper.InvoiceFromJson)
        End Sub

        ''' <summary>Stores the invoice and returns the stored record (ValidationException for an unknown contact or a number already used by an invoice of the same type).</summary>
        Public Function Create(item As Invoice) As Invoice
            Return Create({item}).First()
        End Function

        Public Function Create(items As IEnumerable(Of Invoice)) As IEnumerable(Of Invoice)
            Dim colNew As List(Of JObject) = items.Select(AddressOf Mapper.InvoiceToJson).ToList()
            Return DocumentStore.CreateDocuments(m_objStore, "Invoices", "InvoiceID", "InvoiceNumber", "Invoice", colNew).Select(AddressOf Mapper.InvoiceFromJson).ToList()
        End Function
    End Class

    Public Class CreditNotesEndpoint
        Inherits XeroReadEndpoint(Of CreditNotesEndpoint, CreditNote)
        Friend Sub New(objStore As OrgStore)
            MyBase.New(objStore, "CreditNotes", "CreditNoteID", AddressOf Mapper.CreditNoteFromJson)
        End Sub

        ''' <summary>Stores the credit note and returns the stored record (same checks as invoices).</summary>
        Public Function Create(item As CreditNote) As CreditNote
            Dim colNew As New List(Of JObject) From {Mapper.CreditNoteToJson(item)}
            Return Mapper.CreditNoteFromJson(DocumentStore.CreateDocuments(m_objStore, "CreditNotes", "CreditNoteID", "CreditNoteNumber", "Credit Note", colNew).First())
        End Function
    End Class

    Public Class PurchaseOrdersEndpoint
        Inherits XeroReadEndpoint(Of PurchaseOrdersEndpoint, PurchaseOrder)

        Private m_dtFrom As Date?
        Private m_dtTo As Date?

        Friend Sub New(objStore As OrgStore)
            MyBase.New(objStore, "PurchaseOrders", "PurchaseOrderID", AddressOf Mapper.PurchaseOrderFromJson)
        End Sub

        ''' <summary>Only orders dated on or after this date.</summary>
        Public Function DateFrom(from As Date) As PurchaseOrdersEndpoint
            Dim objCopy As PurchaseOrdersEndpoint = CopyOf()
            objCopy.m_dtFrom = from.Date
            Return objCopy
        End Function

        ''' <summary>Only orders dated on or before this date.</summary>
        Public Function DateTo([to] As Date) As PurchaseOrdersEndpoint
            Dim objCopy As PurchaseOrdersEndpoint = CopyOf()
            objCopy.m_dtTo = [to].Date
            Return objCopy
        End Function

        Friend Overrides Function Matches(objRecord As JObject) As Boolean
            If Not m_dtFrom.HasValue AndAlso Not m_dtTo.HasValue Then Return True
            Dim dtDate As Date? = DateOf(objRecord, "Date")
            If Not dtDate.HasValue Then Return False
            Return (Not m_dtFrom.HasValue OrElse dtDate.Value.Date >= m_dtFrom.Value) AndAlso (Not m_dtTo.HasValue OrElse dtDate.Value.Date <= m_dtTo.Value)
        End Function

        ''' <summary>Stores the order and returns the stored record (ValidationException for an unknown contact).</summary>
        Public Function Create(item As PurchaseOrder) As PurchaseOrder
            Return Create({item}).First()
        End Function

        Public Function Create(items As IEnumerable(Of PurchaseOrder)) As IEnumerable(Of PurchaseOrder)
            Dim colNew As List(Of JObject) = items.Select(AddressOf Mapper.PurchaseOrderToJson).ToList()
            Return DocumentStore.CreateDocuments(m_objStore, "PurchaseOrders", "PurchaseOrderID", Nothing, Nothing, colNew).Select(AddressOf Mapper.PurchaseOrderFromJson).ToList()
        End Function
    End Class

    Public Class ManualJournalsEndpoint
        Inherits XeroReadEndpoint(Of ManualJournalsEndpoint, ManualJournal)
        Friend Sub New(objStore As OrgStore)
            MyBase.New(objStore, "ManualJournals", "ManualJournalID", AddressOf Mapper.ManualJournalFromJson)
        End Sub

        ''' <summary>Stores the journal (fresh ManualJournalID) and returns the stored record.</summary>
        Public Function Create(item As ManualJournal) As ManualJournal
            ' The journal lines get no balance check here, whereas the Xero API rejects a manual
            ' journal whose lines do not total zero.
            Dim objRecord As JObject = Mapper.ManualJournalToJson(item)
            objRecord.AddFirst(New JProperty("ManualJournalID", Guid.NewGuid().ToString("D")))
            m_objStore.Modify("ManualJournals", Sub(colRecords) colRecords.Add(objRecord))
            Return Mapper.ManualJournalFromJson(objRecord)
        End Function
    End Class

    ''' <summary>Reports: returned empty, carrying the report name (nothing in the program calls them).</summary>
    Public Class ReportsEndpoint

        Private ReadOnly m_objStore As OrgStore

        Friend Sub New(objStore As OrgStore)
            m_objStore = objStore
        End Sub

        Private Function EmptyReport(strName As String) As Global.Xero.Api.Core.Model.Reports.Report
            ' XeroApiException for an unknown organisation, as for every other call.
            Dim strFolder As String = m_objStore.Folder
            ' The date arguments of the report methods never reach this point, so the returned
            ' report is the same for any date.
            Return New Global.Xero.Api.Core.Model.Reports.Report With {.Name = strName}
        End Function

        Public Function TrailBalance([date] As Date) As Global.Xero.Api.Core.Model.Reports.Report
            Return EmptyReport("Trial Balance")
        End Function

        Public Function ExecutiveSummary([date] As Date) As Global.Xero.Api.Core.Model.Reports.Report
            Return EmptyReport("Executive Summary")
        End Function

        Public Function ProfitAndLoss([date] As Date, from As Date, [to] As Date) As Global.Xero.Api.Core.Model.Reports.Report
            Return EmptyReport("Profit and Loss")
        End Function

    End Class

End Namespace
