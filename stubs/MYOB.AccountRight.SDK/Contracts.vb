' Stand-in for MYOB.AccountRight.SDK contracts (company file, tokens, Version2 records and documents): plain classes, stored as JSON with the API's field names.
Imports Newtonsoft.Json

Namespace MYOB.AccountRight.SDK.Contracts

    ''' <summary>A company file; Uri is the file: URI of its folder.</summary>
    Public Class CompanyFile
        ''' <summary>
        ''' CompanyFile and the record classes below keep only a few of the real contracts'
        ''' properties; members such as URI and RowVersion, which the real AccountRight contracts
        ''' carry, are absent here, so they are neither stored nor read back.
        ''' </summary>
        Public Property Id As Guid
        Public Property Name As String
        Public Property Uri As Uri
    End Class

    ''' <summary>What CompanyFileService.Get returns; the program reads none of its members.</summary>
    Public Class CompanyFileWithResources
    End Class

    ''' <summary>OAuth tokens from the sign-in service; ExpiresIn is in seconds from ReceivedTime.</summary>
    Public Class OAuthTokens
        Public Property AccessToken As String
        Public Property RefreshToken As String
        Public Property ExpiresIn As Integer
        Public Property ReceivedTime As DateTime

        <JsonIgnore>
        Public ReadOnly Property HasExpired As Boolean
            Get
                Return ReceivedTime.ToUniversalTime().AddSeconds(ExpiresIn) <= DateTime.UtcNow
            End Get
        End Property
    End Class

End Namespace

Namespace MYOB.AccountRight.SDK.Contracts.Version2

    ''' <summary>One page of records returned by GetRange.</summary>
    Public Class PagedCollection(Of T)
        ''' <summary>
        ''' Only Items is held here; the real PagedCollection also reports Count and NextPageLink,
        ''' so a caller of this stub cannot see whether further pages exist.
        ''' </summary>
        Public Property Items As T()
    End Class

End Namespace

Namespace MYOB.AccountRight.SDK.Contracts.Version2.Inventory

    Public Class Item
        Public Property UID As Guid
        Public Property Number As String
        Public Property Name As String
        Public Property IsActive As Boolean
    End Class

    ''' <summary>
    ''' The link classes in this stub carry only UID (PayrollCategoryLink also has Name), whereas
    ''' the real links also carry display fields such as Name or Number and a URI.
    ''' </summary>
    Public Class ItemLink
        Public Property UID As Guid
    End Class

End Namespace

Namespace MYOB.AccountRight.SDK.Contracts.Version2.Contact

    Public Class Customer
        Public Property UID As Guid
        Public Property DisplayID As String
        Public Property CompanyName As String
        Public Property LastName As String
        Public Property FirstName As String
        Public Property IsActive As Boolean
    End Class

    Public Class CustomerLink
        Public Property UID As Guid
    End Class

    Public Class Supplier
        Public Property UID As Guid
        Public Property DisplayID As String
        Public Property CompanyName As String
        Public Property LastName As String
        Public Property FirstName As String
        Public Property IsActive As Boolean
    End Class

    Public Class SupplierLink
        Public Property UID As Guid
    End Class

    Public Class Employee
        Public Property UID As Guid
        Public Property DisplayID As String
        Public Property LastName As String
        Public Property FirstName As String
        Public Property IsActive As Boolean
        Public Property EmployeePayrollDetails As EmployeePayrollDetailsLink
    End Class

    Public Class EmployeeLink
        Public Property UID As Guid
    End Class

    Public Class EmployeePayrollDetailsLink
        Public Property UID As Guid
    End Class

    ''' <summary>An employee's payroll details; Wage lists the wage categories assigned.</summary>
    Public Class EmployeePayrollDetails
        Public Property UID As Guid
        Public Property Employee As EmployeeLink
        Public Property Wage As Wage
    End Class

    Public Class Wage
        Public Property WageCategories As IList(Of Global.MYOB.AccountRight.SDK.Contracts.Version2.PayrollCategory.PayrollCategoryLink)
    End Class

End Namespace

Namespace MYOB.AccountRight.SDK.Contracts.Version2.GeneralLedger

    ''' <summary>
    ''' Number is text in this stub, while the real Account holds Number as a whole number beside
    ''' the text DisplayID.
    ''' </summary>
    Public Class Account
        Public Property UID As Guid
        ''' <summary>Held as text so that either 61100 or "6-1100" may be stored.</summary>
        Public Property Number As String
        Public Property DisplayID As String
        Public Property Name As String
        Public Property IsActive As Boolean
    End Class

    Public Class AccountLink
        Public Property UID As Guid
    End Class

    Public Class Job
        Public Property UID As Guid
        Public Property Number As String
        Public Property Name As String
        Public Property IsActive As Boolean
    End Class

    Public Class JobLink
        Public Property UID As Guid
    End Class

    Public Class TaxCode
        Public Property UID As Guid
        Public Property Code As String
        Public Property Description As String
        Public Property Rate As Decimal
    End Class

    Public Class TaxCodeLink
        Public Property UID As Guid
    End Class

End Namespace

Namespace MYOB.AccountRight.SDK.Contracts.Version2.PayrollCategory

    Public Class PayrollCategory
        Public Property UID As Guid
        Public Property Name As String
    End Class

    Public Class PayrollCategoryLink
        Public Property UID As Guid
        Public Property Name As String
    End Class

End Namespace

Namespace MYOB.AccountRight.SDK.Contracts.Version2.Sale

    Public Class ItemInvoice
        Public Property UID As Guid
        Public Property Number As String
        Public Property [Date] As DateTime
        Public Property Customer As Global.MYOB.AccountRight.SDK.Contracts.Version2.Contact.CustomerLink
        Public Property CustomerPurchaseOrderNumber As String
        Public Property ShipToAddress As String
        Public Property IsTaxInclusive As Boolean
        Public Property FreightTaxCode As Global.MYOB.AccountRight.SDK.Contracts.Version2.GeneralLedger.TaxCodeLink
        Public Property Comment As String
        Public Property Lines As IList(Of ItemInvoiceLine)
    End Class

    Public Class ItemInvoiceLine
        Public Property Description As String
        Public Property ShipQuantity As Decimal
        Public Property DiscountPercent As Decimal
        Public Property Total As Decimal
        Public Property Item As Global.MYOB.AccountRight.SDK.Contracts.Version2.Inventory.ItemLink
        Public Property Job As Global.MYOB.AccountRight.SDK.Contracts.Version2.GeneralLedger.JobLink
        Public Property TaxCode As Global.MYOB.AccountRight.SDK.Contracts.Version2.GeneralLedger.TaxCodeLink
    End Class

End Namespace

Namespace MYOB.AccountRight.SDK.Contracts.Version2.Purchase

    Public Class ItemPurchaseOrder
        Public Property UID As Guid
        Public Property Number As String
        Public Property [Date] As DateTime
        Public Property Supplier As Global.MYOB.AccountRight.SDK.Contracts.Version2.Contact.SupplierLink
        Public Property SupplierInvoiceNumber As String
        Public Property ShipToAddress As String
        Public Property IsReportable As Boolean
        Public Property IsTaxInclusive As Boolean
        Public Property Comment As String
        Public Property Lines As IList(Of ItemPurchaseOrderLine)
    End Class

    Public Class ItemPurchaseOrderLine
        Public Property Description As String
        Public Property BillQuantity As Decimal
        Public Property ReceivedQuantity As Decimal
        Public Property Total As Decimal
        Public Property Item As Global.MYOB.AccountRight.SDK.Contracts.Version2.Inventory.ItemLink
        Public Property Job As Global.MYOB.AccountRight.SDK.Contracts.Version2.GeneralLedger.JobLink
        Public Property TaxCode As Global.MYOB.AccountRight.SDK.Contracts.Version2.GeneralLedger.TaxCodeLink
    End Class

    Public Class ItemBill
        Public Property UID As Guid
        Public Property Number As String
        Public Property [Date] As DateTime
        Public Property Supplier As Global.MYOB.AccountRight.SDK.Contracts.Version2.Contact.SupplierLink
        Public Property SupplierInvoiceNumber As String
        Public Property ShipToAddress As String
        Public Property IsReportable As Boolean
        Public Property IsTaxInclusive As Boolean
        Public Property FreightTaxCode As Global.MYOB.AccountRight.SDK.Contracts.Version2.GeneralLedger.TaxCodeLink
        Public Property Comment As String
        Public Property Lines As IList(Of ItemBillLine)
    End Class

    Public Class ItemBillLine
        Public Property Description As String
        Public Property BillQuantity As Decimal
        Public Property ReceivedQuantity As Decimal
        Public Property Total As Decimal
        Public Property Item As Global.MYOB.AccountRight.SDK.Contracts.Version2.Inventory.ItemLink
        Public Property Job As Global.MYOB.AccountRight.SDK.Contracts.Version2.GeneralLedger.JobLink
        Public Property TaxCode As Global.MYOB.AccountRight.SDK.Contracts.Version2.GeneralLedger.TaxCodeLink
    End Class

    Public Class ServicePurchaseOrder
        Public Property UID As Guid
        Public Property Number As String
        Public Property [Date] As DateTime
        Public Property Supplier As Global.MYOB.AccountRight.SDK.Contracts.Version2.Contact.SupplierLink
        Public Property SupplierInvoiceNumber As String
        Public Property ShipToAddress As String
        Public Property IsReportable As Boolean
        Public Property IsTaxInclusive As Boolean
        Public Property Comment As String
        Public Property Lines As IList(Of ServicePurchaseOrderLine)
    End Class

    Public Class ServicePurchaseOrderLine
        Public Property Description As String
        Public Property Total As Decimal
        Public Property Account As Global.MYOB.AccountRight.SDK.Contracts.Version2.GeneralLedger.AccountLink
        Public Property Job As Global.MYOB.AccountRight.SDK.Contracts.Version2.GeneralLedger.JobLink
        Public Property TaxCode As Global.MYOB.AccountRight.SDK.Contracts.Version2.GeneralLedger.TaxCodeLink
    End Class

End Namespace

Namespace MYOB.AccountRight.SDK.Contracts.Version2.Payroll

    ''' <summary>An employee's timesheet for one period (StartDate to EndDate).</summary>
    Public Class Timesheet
        Public Property Employee As Global.MYOB.AccountRight.SDK.Contracts.Version2.Contact.EmployeeLink
        Public Property StartDate As DateTime
        Public Property EndDate As DateTime
        Public Property Lines As IList(Of TimesheetLine)
    End Class

    Public Class TimesheetLine
        Public Property PayrollCategory As Global.MYOB.AccountRight.SDK.Contracts.Version2.PayrollCategory.PayrollCategoryLink
        Public Property Job As Global.MYOB.AccountRight.SDK.Contracts.Version2.GeneralLedger.JobLink
        Public Property Customer As Global.MYOB.AccountRight.SDK.Contracts.Version2.Contact.CustomerLink
        Public Property Notes As String
        Public Property Entries As IList(Of TimesheetEntry)
    End Class

    Public Class TimesheetEntry
        Public Property [Date] As DateTime
        Public Property Hours As Decimal
    End Class

End Namespace
