' Stand-in for Xero.NetStandard.OAuth2.Model.Accounting (Xero accounting API records): plain classes with the Xero API JSON names, stored by the stand-in API as JSON files.

Imports Newtonsoft.Json
Imports Newtonsoft.Json.Converters

Namespace Xero.NetStandard.OAuth2.Model.Accounting

    ''' <summary>
    ''' The stub lists only fourteen currency codes, while the real enum covers far more; a stored
    ''' code outside these cannot be turned into this enum by the string converter and fails to
    ''' deserialize here.
    ''' </summary>
    <JsonConverter(GetType(StringEnumConverter))>
    Public Enum LineAmountTypes
        Exclusive = 1
        Inclusive = 2
        NoTax = 3
    End Enum

    <JsonConverter(GetType(StringEnumConverter))>
    Public Enum CurrencyCode
        AUD = 1
        CAD
        CHF
        CNY
        EUR
        FJD
        GBP
        HKD
        JPY
        NZD
        PGK
        SGD
        USD
        ZAR
    End Enum

    ''' <summary>
    ''' This Invoice keeps only a subset of the real class's fields; amounts such as SubTotal,
    ''' TotalTax, Total and AmountDue are absent, so they can be neither read nor set through it.
    ''' </summary>
    Public Class Invoice
        <JsonConverter(GetType(StringEnumConverter))>
        Public Enum TypeEnum
            ''' <summary>
            ''' Only the two plain invoice types are listed here; the real enum also has the credit,
            ''' overpayment and prepayment types, which this stub cannot represent.
            ''' </summary>
            ACCPAY = 1
            ACCREC = 2
        End Enum
        <JsonConverter(GetType(StringEnumConverter))>
        Public Enum StatusEnum
            DRAFT = 1
            SUBMITTED
            DELETED
            AUTHORISED
            PAID
            VOIDED
        End Enum

        Public Property InvoiceID As Guid?
        Public Property InvoiceNumber As String
        Public Property [Type] As TypeEnum?
        Public Property Contact As Contact
        Public Property [Date] As DateTime?
        Public Property DueDate As DateTime?
        Public Property Status As StatusEnum?
        Public Property LineAmountTypes As LineAmountTypes?
        Public Property Reference As String
        Public Property CurrencyCode As CurrencyCode?
        Public Property FullyPaidOnDate As DateTime?
        Public Property LineItems As List(Of LineItem)
    End Class

    Public Class Invoices
        <JsonProperty("Invoices")>
        Public Property _Invoices As List(Of Invoice)
    End Class

    Public Class CreditNote
        <JsonConverter(GetType(StringEnumConverter))>
        Public Enum TypeEnum
            ACCPAYCREDIT = 1
            ACCRECCREDIT = 2
        End Enum
        <JsonConverter(GetType(StringEnumConverter))>
        Public Enum StatusEnum
            DRAFT = 1
            SUBMITTED
            DELETED
            AUTHORISED
            PAID
            VOIDED
        End Enum

        Public Property CreditNoteID As Guid?
        Public Property CreditNoteNumber As String
        Public Property [Type] As TypeEnum?
        Public Property Contact As Contact
        Public Property [Date] As DateTime?
        Public Property DueDate As DateTime?
        Public Property Status As StatusEnum?
        Public Property LineAmountTypes As LineAmountTypes?
        Public Property Reference As String
        Public Property CurrencyCode As CurrencyCode?
        Public Property FullyPaidOnDate As DateTime?
        Public Property LineItems As List(Of LineItem)
    End Class

    Public Class CreditNotes
        <JsonProperty("CreditNotes")>
        Public Property _CreditNotes As List(Of CreditNote)
    End Class

    Public Class PurchaseOrder
        <JsonConverter(GetType(StringEnumConverter))>
        Public Enum StatusEnum
            DRAFT = 1
            SUBMITTED
            AUTHORISED
            BILLED
            DELETED
        End Enum

        Public Property PurchaseOrderID As Guid?
        Public Property PurchaseOrderNumber As String
        Public Property Contact As Contact
        Public Property [Date] As DateTime?
        Public Property DeliveryDate As DateTime?
        Public Property DeliveryAddress As String
        Public Property Reference As String
        Public Property CurrencyCode As CurrencyCode?
        Public Property Status As StatusEnum?
        Public Property LineAmountTypes As LineAmountTypes?
        Public Property LineItems As List(Of LineItem)
    End Class

    Public Class PurchaseOrders
        <JsonProperty("PurchaseOrders")>
        Public Property _PurchaseOrders As List(Of PurchaseOrder)
    End Class

    Public Class ManualJournal
        <JsonConverter(GetType(StringEnumConverter))>
        Public Enum StatusEnum
            DRAFT = 1
            POSTED
            DELETED
            VOIDED
            ARCHIVED
        End Enum

        Public Property ManualJournalID As Guid?
        Public Property Narration As String
        Public Property [Date] As DateTime?
        Public Property Status As StatusEnum?
        Public Property LineAmountTypes As LineAmountTypes?
        Public Property JournalLines As List(Of ManualJournalLine)
    End Class

    Public Class ManualJournals
        <JsonProperty("ManualJournals")>
        Public Property _ManualJournals As List(Of ManualJournal)
    End Class

    Public Class ManualJournalLine
        Public Property Description As String
        Public Property AccountCode As String
        Public Property TaxType As String
        Public Property LineAmount As Decimal?
        Public Property TaxAmount As Decimal?
        Public Property Tracking As List(Of TrackingCategory)
    End Class

    Public Class LineItem
        Public Property Description As String
        Public Property Quantity As Decimal?
        Public Property UnitAmount As Decimal?
        Public Property ItemCode As String
        Public Property AccountCode As String
        Public Property TaxType As String
        Public Property LineAmount As Decimal?
        Public Property DiscountRate As Decimal?
        Public Property Tracking As List(Of LineItemTracking)
    End Class

    Public Class LineItemTracking
        Public Property Name As String
        Public Property [Option] As String
    End Class

    Public Class Contact
        <JsonConverter(GetType(StringEnumConverter))>
        Public Enum ContactStatusEnum
            ACTIVE = 1
            ARCHIVED
            GDPRREQUEST
        End Enum

        Public Property ContactID As Guid?
        Public Property Name As String
        Public Property FirstName As String
        Public Property LastName As String
        Public Property EmailAddress As String
        Public Property DefaultCurrency As CurrencyCode?
        Public Property IsCustomer As Boolean?
        Public Property IsSupplier As Boolean?
        Public Property ContactStatus As ContactStatusEnum?
        Public Property Phones As List(Of Phone)
        Public Property Addresses As List(Of Address)
    End Class

    Public Class Contacts
        <JsonProperty("Contacts")>
        Public Property _Contacts As List(Of Contact)
    End Class

    Public Class Phone
        <JsonConverter(GetType(StringEnumConverter))>
        Public Enum PhoneTypeEnum
            [DEFAULT] = 1
            DDI
            MOBILE
            FAX
        End Enum

        Public Property PhoneType As PhoneTypeEnum?
        Public Property PhoneNumber As String
    End Class

    Public Class Address
        <JsonConverter(GetType(StringEnumConverter))>
        Public Enum AddressTypeEnum
            POBOX = 1
            STREET
        End Enum

        Public Property AddressType As AddressTypeEnum?
        Public Property AddressLine1 As String
        Public Property AddressLine2 As String
        Public Property AddressLine3 As String
        Public Property AddressLine4 As String
        Public Property PostalCode As String
        Public Property Country As String
    End Class

    Public Class Item
        Public Property ItemID As Guid?
        Public Property Code As String
        Public Property Name As String
        Public Property Description As String
        Public Property SalesDetails As Purchase
        Public Property PurchaseDetails As Purchase
    End Class

    ''' <summary>Sales or purchase details of an item.</summary>
    Public Class Purchase
        Public Property AccountCode As String
        Public Property UnitPrice As Decimal?
    End Class

    Public Class Items
        <JsonProperty("Items")>
        Public Property _Items As List(Of Item)
    End Class

    Public Class TaxRate
        Public Property Name As String
        Public Property TaxType As String
    End Class

    Public Class TaxRates
        <JsonProperty("TaxRates")>
        Public Property _TaxRates As List(Of TaxRate)
    End Class

    Public Class TrackingCategory
        Public Property TrackingCategoryID As Guid?
        Public Property Name As String
        ''' <summary>The chosen option name, when the category is used as a journal line's tracking.</summary>
        Public Property [Option] As String
        Public Property Options As List(Of TrackingOption)
    End Class

    Public Class TrackingCategories
        <JsonProperty("TrackingCategories")>
        Public Property _TrackingCategories As List(Of TrackingCategory)
    End Class

    Public Class TrackingOption
        Public Property TrackingOptionID As Guid?
        Public Property Name As String
        Public Property TrackingCategoryID As Guid?
    End Class

    Public Class TrackingOptions
        Public Property Options As List(Of TrackingOption)
    End Class

    Public Class Organisation
        Public Property OrganisationID As Guid?
        Public Property Name As String
        Public Property BaseCurrency As CurrencyCode?
    End Class

    Public Class Organisations
        <JsonProperty("Organisations")>
        Public Property _Organisations As List(Of Organisation)
    End Class

End Namespace
