' Stand-in for Xero.Api (older Xero OAuth 1.0 library): the accounting model classes the program builds and reads; StandIn.XeroApi.Mapper maps them to the shared JSON store.

Namespace Xero.Api.Core.Model

    ''' <summary>A contact (customer or supplier). Store: Contacts.json.</summary>
    Public Class Contact
        Public Property Id As Guid
        Public Property Name As String
        Public Property DefaultCurrency As String
    End Class

    ''' <summary>The organisation the consumer key names (Organisation.json).</summary>
    Public Class Organisation
        Public Property Name As String
    End Class

    ''' <summary>Sales or purchase details of an item.</summary>
    Public Class ItemDetails
        Public Property AccountCode As String
        Public Property UnitPrice As Decimal?
    End Class

    ''' <summary>An inventory item. Store: Items.json.</summary>
    Public Class Item
        Public Property Id As Guid
        Public Property Code As String
        Public Property Name As String
        Public Property Description As String
        Public Property SalesDetails As ItemDetails
        Public Property PurchaseDetails As ItemDetails
    End Class

    ''' <summary>A tax rate. Store: TaxRates.json.</summary>
    Public Class TaxRate
        Public Property Name As String
        Public Property TaxType As String
    End Class

    ''' <summary>A ledger account. Store: Accounts.json.</summary>
    Public Class Account
        Public Property Id As Guid
        Public Property Code As String
        Public Property Name As String
        Public Property [Type] As String
    End Class

    ''' <summary>A journal. Store: Journals.json (JournalID, JournalDate, CreatedDateUTC).</summary>
    Public Class Journal
        Public Property Id As Guid
        Public Property [Date] As Date?
        Public Property CreatedDateUTC As Date?
    End Class

    ''' <summary>A tracking category with its options. Store: TrackingCategories.json.</summary>
    Public Class TrackingCategory
        Public Property Id As Guid
        Public Property Name As String
        Public Property Options As New List(Of [Option])
    End Class

    ''' <summary>An option of a tracking category.</summary>
    Public Class [Option]
        Public Property Id As Guid
        Public Property Name As String
    End Class

    ''' <summary>Tracking of a line: category name and option name.</summary>
    Public Class ItemTrackingCategory
        Public Property Name As String
        Public Property [Option] As String
    End Class

    ''' <summary>The tracking list of a line.</summary>
    Public Class ItemTracking
        Inherits List(Of ItemTrackingCategory)
    End Class

    ''' <summary>A line of an invoice, credit note or purchase order.</summary>
    Public Class LineItem
        Public Property Description As String
        Public Property Quantity As Decimal?
        Public Property UnitAmount As Decimal?
        Public Property ItemCode As String
        Public Property AccountCode As String
        Public Property TaxType As String
        Public Property LineAmount As Decimal?
        Public Property DiscountRate As Decimal?
        Public Property Tracking As ItemTracking
    End Class

    ''' <summary>An invoice (ACCREC) or bill (ACCPAY). Store: Invoices.json.</summary>
    Public Class Invoice
        Public Property Id As Guid
        Public Property Number As String
        Public Property [Type] As Global.Xero.Api.Core.Model.Types.InvoiceType
        Public Property Contact As Contact
        Public Property [Date] As Date?
        Public Property DueDate As Date?
        Public Property Status As Global.Xero.Api.Core.Model.Status.InvoiceStatus
        Public Property LineAmountTypes As Global.Xero.Api.Core.Model.Types.LineAmountType
        Public Property Reference As String
        Public Property CurrencyCode As String
        Public Property LineItems As List(Of LineItem)
    End Class

    ''' <summary>A credit note (ACCRECCREDIT / ACCPAYCREDIT). Store: CreditNotes.json.</summary>
    Public Class CreditNote
        Public Property Id As Guid
        Public Property Number As String
        Public Property [Type] As Global.Xero.Api.Core.Model.Types.CreditNoteType
        Public Property Contact As Contact
        Public Property [Date] As Date?
        Public Property DueDate As Date?
        Public Property Status As Global.Xero.Api.Core.Model.Status.InvoiceStatus
        Public Property LineAmountTypes As Global.Xero.Api.Core.Model.Types.LineAmountType
        Public Property Reference As String
        Public Property CurrencyCode As String
        Public Property LineItems As List(Of LineItem)
    End Class

    ''' <summary>A purchase order. Store: PurchaseOrders.json.</summary>
    Public Class PurchaseOrder
        Public Property Id As Guid
        Public Property Number As String
        Public Property Contact As Contact
        Public Property [Date] As Date?
        Public Property DeliveryDate As Date?
        Public Property DeliveryAddress As String
        Public Property Reference As String
        Public Property CurrencyCode As String
        Public Property Status As Global.Xero.Api.Core.Model.Status.PurchaseOrderStatus
        Public Property LineAmountTypes As Global.Xero.Api.Core.Model.Types.LineAmountType
        Public Property LineItems As List(Of LineItem)
    End Class

    ''' <summary>A manual journal. Store: ManualJournals.json (Lines = JournalLines).</summary>
    Public Class ManualJournal
        Public Property Id As Guid
        Public Property Narration As String
        Public Property [Date] As Date?
        Public Property Status As Global.Xero.Api.Core.Model.Status.ManualJournalStatus
        Public Property LineAmountTypes As Global.Xero.Api.Core.Model.Types.LineAmountType
        Public Property Lines As List(Of Line)
    End Class

    ''' <summary>A manual journal line (Amount = LineAmount in the store).</summary>
    Public Class Line
        Public Property Description As String
        Public Property AccountCode As String
        Public Property TaxType As String
        Public Property Amount As Decimal
        Public Property TaxAmount As Decimal
        Public Property Tracking As ItemTracking
    End Class

End Namespace

Namespace Xero.Api.Core.Model.Status

    Public Enum InvoiceStatus
        Draft
        Submitted
        Authorised
        Paid
        Voided
        Deleted
    End Enum

    Public Enum PurchaseOrderStatus
        Draft
        Submitted
        Authorised
        Billed
        Deleted
    End Enum

    Public Enum ManualJournalStatus
        Draft
        Posted
        Deleted
        Voided
    End Enum

End Namespace

Namespace Xero.Api.Core.Model.Types

    ''' <summary>ACCPAY / ACCREC (same values as CreditNoteType: the program's late binding relies on it).</summary>
    Public Enum InvoiceType
        AccountsPayable = 0
        AccountsReceivable = 1
    End Enum

    ''' <summary>ACCPAYCREDIT / ACCRECCREDIT.</summary>
    Public Enum CreditNoteType
        AccountsPayable = 0
        AccountsReceivable = 1
    End Enum

    Public Enum LineAmountType
        Exclusive
        Inclusive
        NoTax
    End Enum

End Namespace

Namespace Xero.Api.Core.Model.Reports

    ''' <summary>A report; the stand-in returns it empty, carrying the report name.</summary>
    Public Class Report
        Public Property Name As String
    End Class

End Namespace
