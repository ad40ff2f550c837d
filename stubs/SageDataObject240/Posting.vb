' Stand-in for Sage 50 Accounts SDO postings (InvoicePost, PopPost and their items): Update validates against accounts.json and writes one JSON file per document under posted\.
Imports StandIn.SageDataObject240

Namespace SageDataObject240

    ''' <summary>Kind of invoice an InvoicePost creates.</summary>
    Public Enum InvoiceType
        Sales_Invoice = 0
        i_PURCHASE = 1
    End Enum

    ''' <summary>
    ''' A sales invoice (account from "Customers", stored as posted\SalesInvoice-n.json) or, with
    ''' Type i_PURCHASE, a purchase invoice (account from "Suppliers" or "Customers",
    ''' posted\PurchaseInvoice-n.json).
    ''' </summary>
    Public Class InvoicePost

        Private ReadOnly m_oWS As WorkSpace
        Private ReadOnly m_oHeader As New Fields
        Private ReadOnly m_oItems As New InvoiceItems

        Friend Sub New(oWS As WorkSpace)
            m_oWS = oWS
        End Sub

        Public Property Type As InvoiceType = InvoiceType.Sales_Invoice

        Public ReadOnly Property Header As Fields
            Get
                Return m_oHeader
            End Get
        End Property

        Public ReadOnly Property Items As InvoiceItems
            Get
                Return m_oItems
            End Get
        End Property

        ''' <summary>True when posted; False when a check fails (nothing is stored).</summary>
        Public Function Update() As Boolean
            If Type = InvoiceType.i_PURCHASE Then
                Return CompanyStore.Post(m_oWS, "PurchaseInvoice", "Suppliers,Customers", "INVOICE_NUMBER", m_oHeader, m_oItems.AllFields())
            End If
            Return CompanyStore.Post(m_oWS, "SalesInvoice", "Customers", "INVOICE_NUMBER", m_oHeader, m_oItems.AllFields())
        End Function

    End Class

    ''' <summary>The lines of a posting: Add gives a new line, AllFields their fields in order.</summary>
    Public MustInherit Class PostItems(Of TItem As {PostItem, New})

        Private ReadOnly m_lstItems As New List(Of TItem)

        Public Function Add() As TItem
            Dim oItem As New TItem
            m_lstItems.Add(oItem)
            Return oItem
        End Function

        Friend Function AllFields() As List(Of Fields)
            Return m_lstItems.ConvertAll(Function(oItem) oItem.Fields)
        End Function

    End Class

    ''' <summary>One line of a posting.</summary>
    Public MustInherit Class PostItem

        Private ReadOnly m_oFields As New Fields

        Public ReadOnly Property Fields As Fields
            Get
                Return m_oFields
            End Get
        End Property

    End Class

    ''' <summary>The lines of an InvoicePost.</summary>
    Public Class InvoiceItems
        Inherits PostItems(Of InvoiceItem)

        Friend Sub New()
        End Sub

    End Class

    ''' <summary>One invoice line.</summary>
    Public Class InvoiceItem
        Inherits PostItem
    End Class

    ''' <summary>A purchase order (account from "Suppliers"), stored as posted\PurchaseOrder-n.json keyed by ORDER_NUMBER.</summary>
    Public Class PopPost

        Private ReadOnly m_oWS As WorkSpace
        Private ReadOnly m_oHeader As New Fields
        Private ReadOnly m_oItems As New PopItems

        Friend Sub New(oWS As WorkSpace)
            m_oWS = oWS
        End Sub

        Public ReadOnly Property Header As Fields
            Get
                Return m_oHeader
            End Get
        End Property

        Public ReadOnly Property Items As PopItems
            Get
                Return m_oItems
            End Get
        End Property

        ''' <summary>True when posted; False when a check fails (nothing is stored).</summary>
        Public Function Update() As Boolean
            Return CompanyStore.Post(m_oWS, "PurchaseOrder", "Suppliers", "ORDER_NUMBER", m_oHeader, m_oItems.AllFields())
        End Function

    End Class

    ''' <summary>The lines of a PopPost.</summary>
    Public Class PopItems
        Inherits PostItems(Of PopItem)

        Friend Sub New()
        End Sub

    End Class

    ''' <summary>One purchase order line.</summary>
    Public Class PopItem
        Inherits PostItem
    End Class

End Namespace
