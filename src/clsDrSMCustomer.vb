' Typed row for the customer table that reads and writes CustomerID and Name through column
' objects cached on its owning clsDtSMCustomer.
Partial Friend Class clsDbSMCustomer

Partial Friend Class clsDrSMCustomer

  Inherits DataRow

#Region "Private Members"

  Private m_dtCustomer As clsDtSMCustomer

#End Region

#Region "Constructors"

  Friend Sub New(ByVal rb As DataRowBuilder)
    MyBase.New(rb)
    ' This cast fails unless the row belongs to a clsDtSMCustomer, whose NewRowFromBuilder creates
    ' these rows.
    m_dtCustomer = CType(Me.Table, clsDtSMCustomer)
  End Sub

#End Region

#Region "Properties"

  Public Property CustomerID() As Integer
    Get
      Return CType(Me(m_dtCustomer.CustomerIDColumn), Integer)
    End Get
    Set(ByVal value As Integer)
      Me(m_dtCustomer.CustomerIDColumn) = value
    End Set
  End Property

  Public Property Name() As String
    Get
      Return CType(Me(m_dtCustomer.NameColumn), String)
    End Get
    Set(ByVal value As String)
      Me(m_dtCustomer.NameColumn) = value
    End Set
  End Property

#End Region

End Class

End Class
