' Writes one invoice row into the SalesInvoice table of a SQL Server database in three ways: from
' a row object with the database supplying the key, from a row object that already carries its
' key, or from separate argument values inside the caller's transaction. Each method builds a
' parameterized INSERT over the same 28 data columns (the manual-key form adds SalesInvoiceID
' first) and binds one typed parameter per column. All three run commands on a connection the
' caller has already opened, since nothing here opens or closes it. The two auto-key paths then
' run a second command on that same connection, reading @@Identity to get the new key back. Any
' failure other than a thread abort is rethrown as an ApplicationException that names the method
' and table and keeps the original as its inner exception.
Option Explicit On
Option Strict On

Imports System.Data.SqlClient
Imports System.Data

Partial Friend NotInheritable Class clsDbSMSalesInvoice


  #Region " Insert specified DataRow "

  '---------------------------------------------------------
  Friend Shared Sub InsertAutoKeys(ByVal scConnection As SqlConnection, ByVal drRow As clsDrSMSalesInvoice)
  '---------------------------------------------------------
    Dim strSQL As String

    ' Both the INSERT and the key read sit inside one Try, so a failure in either is reported the
    ' same way; if the INSERT succeeds and the key read fails, the row is already in the table.
    Try
      ' SQL pairs the column list with the VALUES list by position, so the two lists must keep the
      ' same order; the parameters below are matched to the @ placeholders by name, so the order
      ' of the Add calls does not matter. SalesInvoiceID is left out here, and its value is read
      ' back after the insert.
      strSQL = _
        "INSERT INTO [SalesInvoice]" & _
        " ([Name], [Description], [SalesInvoiceTypeID], [InvoiceDate], [StatusID], [CustomerID], [CustomerBillingAddressID], [CustomerReference], [OrderCategory]," & _
        " [CurrencyID], [ExchangeRateDate], [ExchangeRate], [PaymentTermsID], [PaymentDueBy], [TaxCodeID], [ContractID], [Notes], [Exported]," & _
        " [ExportedBy], [ExportedOn], [CreatedBy], [CreatedOn], [UpdatedBy], [UpdatedOn], [Version], [PaymentReceived], [PaymentReceivedBy], [PaymentReceivedOn])" & _
        " VALUES (@Name, @Description, @SalesInvoiceTypeID, @InvoiceDate, @StatusID, @CustomerID, @CustomerBillingAddressID, @CustomerReference, @OrderCategory," & _
        " @CurrencyID, @ExchangeRateDate, @ExchangeRate, @PaymentTermsID, @PaymentDueBy, @TaxCodeID, @ContractID, @Notes, @Exported," & _
        " @ExportedBy, @ExportedOn, @CreatedBy, @CreatedOn, @UpdatedBy, @UpdatedOn, @Version, @PaymentReceived, @PaymentReceivedBy, @PaymentReceivedOn)"
      ' This command is created without a transaction, unlike the one in Insert, so it runs
      ' directly on the connection as given.
      Using scCommand As New SqlCommand(strSQL, scConnection)
        ' Values are bound straight from the row with no Nothing check, unlike Insert below, so a
        ' database null must already be held in the row as DBNull.Value. No Size is given for the
        ' NVarChar parameters, so SqlClient sizes each one from its value.
        scCommand.Parameters.Add("@Name", SqlDbType.NVarChar).Value = drRow("Name")
        scCommand.Parameters.Add("@Description", SqlDbType.NVarChar).Value = drRow("Description")
        scCommand.Parameters.Add("@SalesInvoiceTypeID", SqlDbType.Int).Value = drRow("SalesInvoiceTypeID")
        scCommand.Parameters.Add("@InvoiceDate", SqlDbType.DateTime).Value = drRow("InvoiceDate")
        scCommand.Parameters.Add("@StatusID", SqlDbType.Int).Value = drRow("StatusID")
        scCommand.Parameters.Add("@CustomerID", SqlDbType.Int).Value = drRow("CustomerID")
        scCommand.Parameters.Add("@CustomerBillingAddressID", SqlDbType.Int).Value = drRow("CustomerBillingAddressID")
        scCommand.Parameters.Add("@CustomerReference", SqlDbType.NVarChar).Value = drRow("CustomerReference")
        scCommand.Parameters.Add("@OrderCategory", SqlDbType.Int).Value = drRow("OrderCategory")
        scCommand.Parameters.Add("@CurrencyID", SqlDbType.Int).Value = drRow("CurrencyID")
        scCommand.Parameters.Add("@ExchangeRateDate", SqlDbType.DateTime).Value = drRow("ExchangeRateDate")
        ' SqlDbType.Float is SQL Server's 64-bit float, so a Double exchange rate such as 1.2345
        ' is passed without conversion to a narrower type.
        scCommand.Parameters.Add("@ExchangeRate", SqlDbType.Float).Value = drRow("ExchangeRate")
        scCommand.Parameters.Add("@PaymentTermsID", SqlDbType.Int).Value = drRow("PaymentTermsID")
        scCommand.Parameters.Add("@PaymentDueBy", SqlDbType.DateTime).Value = drRow("PaymentDueBy")
        scCommand.Parameters.Add("@TaxCodeID", SqlDbType.Int).Value = drRow("TaxCodeID")
        scCommand.Parameters.Add("@ContractID", SqlDbType.Int).Value = drRow("ContractID")
        scCommand.Parameters.Add("@Notes", SqlDbType.NVarChar).Value = drRow("Notes")
        scCommand.Parameters.Add("@Exported", SqlDbType.Bit).Value = drRow("Exported")
        scCommand.Parameters.Add("@ExportedBy", SqlDbType.NVarChar).Value = drRow("ExportedBy")
        scCommand.Parameters.Add("@ExportedOn", SqlDbType.DateTime).Value = drRow("ExportedOn")
        scCommand.Parameters.Add("@CreatedBy", SqlDbType.NVarChar).Value = drRow("CreatedBy")
        scCommand.Parameters.Add("@CreatedOn", SqlDbType.DateTime).Value = drRow("CreatedOn")
        scCommand.Parameters.Add("@UpdatedBy", SqlDbType.NVarChar).Value = drRow("UpdatedBy")
        scCommand.Parameters.Add("@UpdatedOn", SqlDbType.DateTime).Value = drRow("UpdatedOn")
        ' Version is written exactly as the row holds it; nothing in this method sets or
        ' increments it.
        scCommand.Parameters.Add("@Version", SqlDbType.Int).Value = drRow("Version")
        scCommand.Parameters.Add("@PaymentReceived", SqlDbType.Bit).Value = drRow("PaymentReceived")
        scCommand.Parameters.Add("@PaymentReceivedBy", SqlDbType.NVarChar).Value = drRow("PaymentReceivedBy")
        scCommand.Parameters.Add("@PaymentReceivedOn", SqlDbType.DateTime).Value = drRow("PaymentReceivedOn")

        ' ExecuteNonQuery needs the connection to be open already. A constraint or foreign-key
        ' violation raises a SqlException here, which the handler below wraps.
        scCommand.ExecuteNonQuery()
      End Using

      ' Get back the autokey values.
      Using cmdGetKey As New SqlCommand("SELECT @@Identity", scConnection)
        ' @@Identity is the last identity value generated in this connection's session, which is
        ' why the read must use the same connection and must follow the INSERT. ExecuteScalar
        ' returns it boxed as a Decimal (for example 1042D), and it is stored into the row as it
        ' comes back, with no CInt conversion as Insert does.
        drRow("SalesInvoiceID") = cmdGetKey.ExecuteScalar
      End Using

    Catch ex As System.Threading.ThreadAbortException
      ' A thread abort is rethrown unchanged, so callers see the abort itself and not an
      ' ApplicationException.
      Throw
    Catch ex As Exception
      ' The original exception becomes InnerException, so the SqlException details remain
      ' available to callers, while the message prefix identifies the method and table.
      Throw New ApplicationException("clsDbSMSalesInvoice.InsertAutoKeys: Error inserting record to table ""SalesInvoice"": " & ex.Message, ex)
    End Try

  End Sub

  '---------------------------------------------------------
  Friend Shared Sub InsertManualKeys(ByVal scConnection As SqlConnection, ByVal drRow As clsDrSMSalesInvoice)
  '---------------------------------------------------------
    Dim strSQL As String

    Try
      ' The column list includes SalesInvoiceID, so the key comes from the row instead of being
      ' generated and read back. The column and VALUES lists still have to line up by position.
      strSQL = _
        "INSERT INTO [SalesInvoice]" & _
        " ([SalesInvoiceID], [Name], [Description], [SalesInvoiceTypeID], [InvoiceDate], [StatusID], [CustomerID], [CustomerBillingAddressID], [CustomerReference], [OrderCategory], [CurrencyID], [ExchangeRateDate], [ExchangeRate], [PaymentTermsID], [PaymentDueBy], [TaxCodeID], [ContractID], [Notes], [Exported], [ExportedBy], [ExportedOn], [CreatedBy], [CreatedOn], [UpdatedBy], [UpdatedOn], [Version], [PaymentReceived], [PaymentReceivedBy], [PaymentReceivedOn])" & _
        " VALUES (@SalesInvoiceID, @Name, @Description, @SalesInvoiceTypeID, @InvoiceDate, @StatusID, @CustomerID, @CustomerBillingAddressID, @CustomerReference, @OrderCategory, @CurrencyID, @ExchangeRateDate, @ExchangeRate, @PaymentTermsID, @PaymentDueBy, @TaxCodeID, @ContractID, @Notes, @Exported, @ExportedBy, @ExportedOn, @CreatedBy, @CreatedOn, @UpdatedBy, @UpdatedOn, @Version, @PaymentReceived, @PaymentReceivedBy, @PaymentReceivedOn)"
      ' As in InsertAutoKeys, no transaction is passed, and the connection must already be open.
      Using scCommand As New SqlCommand(strSQL, scConnection)
        ' The caller must set SalesInvoiceID in the row before calling. If a row with that key
        ' already exists, the server raises an error, which is rethrown below as an
        ' ApplicationException.
        scCommand.Parameters.Add("@SalesInvoiceID", SqlDbType.Int).Value = drRow("SalesInvoiceID")
        scCommand.Parameters.Add("@Name", SqlDbType.NVarChar).Value = drRow("Name")
        scCommand.Parameters.Add("@Description", SqlDbType.NVarChar).Value = drRow("Description")
        scCommand.Parameters.Add("@SalesInvoiceTypeID", SqlDbType.Int).Value = drRow("SalesInvoiceTypeID")
        scCommand.Parameters.Add("@InvoiceDate", SqlDbType.DateTime).Value = drRow("InvoiceDate")
        scCommand.Parameters.Add("@StatusID", SqlDbType.Int).Value = drRow("StatusID")
        scCommand.Parameters.Add("@CustomerID", SqlDbType.Int).Value = drRow("CustomerID")
        scCommand.Parameters.Add("@CustomerBillingAddressID", SqlDbType.Int).Value = drRow("CustomerBillingAddressID")
        scCommand.Parameters.Add("@CustomerReference", SqlDbType.NVarChar).Value = drRow("CustomerReference")
        scCommand.Parameters.Add("@OrderCategory", SqlDbType.Int).Value = drRow("OrderCategory")
        scCommand.Parameters.Add("@CurrencyID", SqlDbType.Int).Value = drRow("CurrencyID")
        scCommand.Parameters.Add("@ExchangeRateDate", SqlDbType.DateTime).Value = drRow("ExchangeRateDate")
        scCommand.Parameters.Add("@ExchangeRate", SqlDbType.Float).Value = drRow("ExchangeRate")
        scCommand.Parameters.Add("@PaymentTermsID", SqlDbType.Int).Value = drRow("PaymentTermsID")
        scCommand.Parameters.Add("@PaymentDueBy", SqlDbType.DateTime).Value = drRow("PaymentDueBy")
        scCommand.Parameters.Add("@TaxCodeID", SqlDbType.Int).Value = drRow("TaxCodeID")
        scCommand.Parameters.Add("@ContractID", SqlDbType.Int).Value = drRow("ContractID")
        scCommand.Parameters.Add("@Notes", SqlDbType.NVarChar).Value = drRow("Notes")
        scCommand.Parameters.Add("@Exported", SqlDbType.Bit).Value = drRow("Exported")
        scCommand.Parameters.Add("@ExportedBy", SqlDbType.NVarChar).Value = drRow("ExportedBy")
        scCommand.Parameters.Add("@ExportedOn", SqlDbType.DateTime).Value = drRow("ExportedOn")
        scCommand.Parameters.Add("@CreatedBy", SqlDbType.NVarChar).Value = drRow("CreatedBy")
        scCommand.Parameters.Add("@CreatedOn", SqlDbType.DateTime).Value = drRow("CreatedOn")
        scCommand.Parameters.Add("@UpdatedBy", SqlDbType.NVarChar).Value = drRow("UpdatedBy")
        scCommand.Parameters.Add("@UpdatedOn", SqlDbType.DateTime).Value = drRow("UpdatedOn")
        scCommand.Parameters.Add("@Version", SqlDbType.Int).Value = drRow("Version")
        scCommand.Parameters.Add("@PaymentReceived", SqlDbType.Bit).Value = drRow("PaymentReceived")
        scCommand.Parameters.Add("@PaymentReceivedBy", SqlDbType.NVarChar).Value = drRow("PaymentReceivedBy")
        scCommand.Parameters.Add("@PaymentReceivedOn", SqlDbType.DateTime).Value = drRow("PaymentReceivedOn")

        ' Nothing is read back after this insert, because the key sent in the row is the one the
        ' database stores.
        scCommand.ExecuteNonQuery()
      End Using

    Catch ex As System.Threading.ThreadAbortException
      ' The thread abort passes through as itself, matching the other two methods.
      Throw
    Catch ex As Exception
      ' The wrapped message keeps the server's error text, with the original exception attached as
      ' InnerException.
      Throw New ApplicationException("clsDbSMSalesInvoice.Insert: Error inserting record to table ""SalesInvoice"": " & ex.Message, ex)
    End Try

  End Sub

  #End Region ' Insert specified DataRow

  #Region " Insert specified record "

  '---------------------------------------------------------
  Friend Shared Function Insert( _
      ByVal scConnection As SqlConnection, _
      ByVal stTransaction As SqlTransaction, _
      ByVal strName As String, _
      ByVal strDescription As String, _
      ByVal intSalesInvoiceTypeID As Integer, _
      ByVal dtInvoiceDate As Date, _
      ByVal intStatusID As Integer, _
      ByVal intCustomerID As Integer, _
      ByVal intCustomerBillingAddressID As Nullable(Of Integer), _
      ByVal strCustomerReference As String, _
      ByVal intOrderCategory As Nullable(Of Integer), _
      ByVal intCurrencyID As Nullable(Of Integer), _
      ByVal dtExchangeRateDate As Nullable(Of Date), _
      ByVal dblExchangeRate As Nullable(Of Double), _
      ByVal intPaymentTermsID As Nullable(Of Integer), _
      ByVal dtPaymentDueBy As Nullable(Of Date), _
      ByVal intTaxCodeID As Nullable(Of Integer), _
      ByVal intContractID As Nullable(Of Integer), _
      ByVal strNotes As String, _
      ByVal blnExported As Boolean, _
      ByVal strExportedBy As String, _
      ByVal dtExportedOn As Nullable(Of Date), _
      ByVal strCreatedBy As String, _
      ByVal dtCreatedOn As Nullable(Of Date), _
      ByVal strUpdatedBy As String, _
      ByVal dtUpdatedOn As Nullable(Of Date), _
      ByVal intVersion As Integer, _
      ByVal blnPaymentReceived As Boolean, _
      ByVal strPaymentReceivedBy As String, _
      ByVal dtPaymentReceivedOn As Nullable(Of Date) _
    ) As Integer
  '---------------------------------------------------------

    Dim strSQL As String

    ' The function result is set only after the key read succeeds; on any failure the handlers
    ' rethrow, so the caller never receives a partial result.
    Try
      ' This SQL text is the same as in InsertAutoKeys. Here the values come from the arguments
      ' instead of a row object, so a change to the column set must be made in all three methods.
      strSQL = _
        "INSERT INTO [SalesInvoice]" & _
        " ([Name], [Description], [SalesInvoiceTypeID], [InvoiceDate], [StatusID], [CustomerID], [CustomerBillingAddressID], [CustomerReference], [OrderCategory]," & _
        " [CurrencyID], [ExchangeRateDate], [ExchangeRate], [PaymentTermsID], [PaymentDueBy], [TaxCodeID], [ContractID], [Notes], [Exported]," & _
        " [ExportedBy], [ExportedOn], [CreatedBy], [CreatedOn], [UpdatedBy], [UpdatedOn], [Version], [PaymentReceived], [PaymentReceivedBy], [PaymentReceivedOn])" & _
        " VALUES (@Name, @Description, @SalesInvoiceTypeID, @InvoiceDate, @StatusID, @CustomerID, @CustomerBillingAddressID, @CustomerReference, @OrderCategory," & _
        " @CurrencyID, @ExchangeRateDate, @ExchangeRate, @PaymentTermsID, @PaymentDueBy, @TaxCodeID, @ContractID, @Notes, @Exported," & _
        " @ExportedBy, @ExportedOn, @CreatedBy, @CreatedOn, @UpdatedBy, @UpdatedOn, @Version, @PaymentReceived, @PaymentReceivedBy, @PaymentReceivedOn)"
      ' Passing stTransaction puts the INSERT in the caller's transaction, and a commit or
      ' rollback by the caller decides whether the row stays. Nullable(Of T) arguments without a
      ' value are sent as DBNull.Value in the blocks below. Arguments with a value are boxed as
      ' the plain underlying value, so intCurrencyID = 3 is sent as the Integer 3.
      Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)

        ' Not nullable Varchar field
        scCommand.Parameters.Add("@Name", SqlDbType.NVarChar).Value = strName

        ' Nullable Varchar field
        If strDescription Is Nothing Then
          ' A Nothing string becomes SQL NULL. An empty string "" is not Nothing, so it is stored
          ' as an empty string and not as NULL.
          scCommand.Parameters.Add("@Description", SqlDbType.NVarChar).Value = DBNull.Value
        Else
          scCommand.Parameters.Add("@Description", SqlDbType.NVarChar).Value = strDescription
        End If

        ' Not nullable Int field
        scCommand.Parameters.Add("@SalesInvoiceTypeID", SqlDbType.Int).Value = intSalesInvoiceTypeID

        ' Not nullable DateTime field
        scCommand.Parameters.Add("@InvoiceDate", SqlDbType.DateTime).Value = dtInvoiceDate

        ' Not nullable Int field
        scCommand.Parameters.Add("@StatusID", SqlDbType.Int).Value = intStatusID

        ' Not nullable Int field
        scCommand.Parameters.Add("@CustomerID", SqlDbType.Int).Value = intCustomerID

        ' Nullable Int field
        If intCustomerBillingAddressID.HasValue Then _
          scCommand.Parameters.Add("@CustomerBillingAddressID", SqlDbType.Int).Value = intCustomerBillingAddressID _
        Else _
          scCommand.Parameters.Add("@CustomerBillingAddressID", SqlDbType.Int).Value = DBNull.Value

        ' Nullable Varchar field
        If strCustomerReference Is Nothing Then
          ' CustomerReference follows the same rule: Nothing gives NULL, and any other string,
          ' including "", is stored as given.
          scCommand.Parameters.Add("@CustomerReference", SqlDbType.NVarChar).Value = DBNull.Value
        Else
          scCommand.Parameters.Add("@CustomerReference", SqlDbType.NVarChar).Value = strCustomerReference
        End If

        ' Nullable Int field
        If intOrderCategory.HasValue Then _
          scCommand.Parameters.Add("@OrderCategory", SqlDbType.Int).Value = intOrderCategory _
        Else _
          scCommand.Parameters.Add("@OrderCategory", SqlDbType.Int).Value = DBNull.Value

        ' Nullable Int field
        If intCurrencyID.HasValue Then _
          scCommand.Parameters.Add("@CurrencyID", SqlDbType.Int).Value = intCurrencyID _
        Else _
          scCommand.Parameters.Add("@CurrencyID", SqlDbType.Int).Value = DBNull.Value

        ' Nullable DateTime field
        If dtExchangeRateDate.HasValue Then _
          scCommand.Parameters.Add("@ExchangeRateDate", SqlDbType.DateTime).Value = dtExchangeRateDate _
        Else _
          scCommand.Parameters.Add("@ExchangeRateDate", SqlDbType.DateTime).Value = DBNull.Value

        ' Nullable Float field
        If dblExchangeRate.HasValue Then _
          scCommand.Parameters.Add("@ExchangeRate", SqlDbType.Float).Value = dblExchangeRate _
        Else _
          scCommand.Parameters.Add("@ExchangeRate", SqlDbType.Float).Value = DBNull.Value

        ' Nullable Int field
        If intPaymentTermsID.HasValue Then _
          scCommand.Parameters.Add("@PaymentTermsID", SqlDbType.Int).Value = intPaymentTermsID _
        Else _
          scCommand.Parameters.Add("@PaymentTermsID", SqlDbType.Int).Value = DBNull.Value

        ' Nullable DateTime field
        If dtPaymentDueBy.HasValue Then _
          scCommand.Parameters.Add("@PaymentDueBy", SqlDbType.DateTime).Value = dtPaymentDueBy _
        Else _
          scCommand.Parameters.Add("@PaymentDueBy", SqlDbType.DateTime).Value = DBNull.Value

        ' Nullable Int field
        If intTaxCodeID.HasValue Then _
          scCommand.Parameters.Add("@TaxCodeID", SqlDbType.Int).Value = intTaxCodeID _
        Else _
          scCommand.Parameters.Add("@TaxCodeID", SqlDbType.Int).Value = DBNull.Value

        ' Nullable Int field
        If intContractID.HasValue Then _
          scCommand.Parameters.Add("@ContractID", SqlDbType.Int).Value = intContractID _
        Else _
          scCommand.Parameters.Add("@ContractID", SqlDbType.Int).Value = DBNull.Value

        ' Nullable Varchar field
        If strNotes Is Nothing Then
          ' Notes uses the same Nothing-to-NULL test; no length check is made before the value is
          ' sent.
          scCommand.Parameters.Add("@Notes", SqlDbType.NVarChar).Value = DBNull.Value
        Else
          scCommand.Parameters.Add("@Notes", SqlDbType.NVarChar).Value = strNotes
        End If

        ' Not nullable Bit field
        scCommand.Parameters.Add("@Exported", SqlDbType.Bit).Value = blnExported

        ' Nullable Varchar field
        If strExportedBy Is Nothing Then
          ' ExportedBy and ExportedOn are set independently, so this method will store a row with
          ' Exported set to True and both of these columns NULL if that is what is passed.
          scCommand.Parameters.Add("@ExportedBy", SqlDbType.NVarChar).Value = DBNull.Value
        Else
          scCommand.Parameters.Add("@ExportedBy", SqlDbType.NVarChar).Value = strExportedBy
        End If

        ' Nullable DateTime field
        If dtExportedOn.HasValue Then _
          scCommand.Parameters.Add("@ExportedOn", SqlDbType.DateTime).Value = dtExportedOn _
        Else _
          scCommand.Parameters.Add("@ExportedOn", SqlDbType.DateTime).Value = DBNull.Value

        ' Nullable Varchar field
        If strCreatedBy Is Nothing Then
          ' CreatedBy and CreatedOn are nullable arguments here; Nothing or an empty Nullable
          ' sends NULL, and no value is filled in by this method.
          scCommand.Parameters.Add("@CreatedBy", SqlDbType.NVarChar).Value = DBNull.Value
        Else
          scCommand.Parameters.Add("@CreatedBy", SqlDbType.NVarChar).Value = strCreatedBy
        End If

        ' Nullable DateTime field
        If dtCreatedOn.HasValue Then _
          scCommand.Parameters.Add("@CreatedOn", SqlDbType.DateTime).Value = dtCreatedOn _
        Else _
          scCommand.Parameters.Add("@CreatedOn", SqlDbType.DateTime).Value = DBNull.Value

        ' Nullable Varchar field
        If strUpdatedBy Is Nothing Then
          scCommand.Parameters.Add("@UpdatedBy", SqlDbType.NVarChar).Value = DBNull.Value
        Else
          scCommand.Parameters.Add("@UpdatedBy", SqlDbType.NVarChar).Value = strUpdatedBy
        End If

        ' Nullable DateTime field
        If dtUpdatedOn.HasValue Then _
          scCommand.Parameters.Add("@UpdatedOn", SqlDbType.DateTime).Value = dtUpdatedOn _
        Else _
          scCommand.Parameters.Add("@UpdatedOn", SqlDbType.DateTime).Value = DBNull.Value

        ' Not nullable Int field
        scCommand.Parameters.Add("@Version", SqlDbType.Int).Value = intVersion

        ' Not nullable Bit field
        scCommand.Parameters.Add("@PaymentReceived", SqlDbType.Bit).Value = blnPaymentReceived

        ' Nullable Varchar field
        If strPaymentReceivedBy Is Nothing Then
          ' PaymentReceivedBy follows the same pattern, kept separate from the not-nullable
          ' PaymentReceived flag bound just above it.
          scCommand.Parameters.Add("@PaymentReceivedBy", SqlDbType.NVarChar).Value = DBNull.Value
        Else
          scCommand.Parameters.Add("@PaymentReceivedBy", SqlDbType.NVarChar).Value = strPaymentReceivedBy
        End If

        ' Nullable DateTime field
        If dtPaymentReceivedOn.HasValue Then _
          scCommand.Parameters.Add("@PaymentReceivedOn", SqlDbType.DateTime).Value = dtPaymentReceivedOn _
        Else _
          scCommand.Parameters.Add("@PaymentReceivedOn", SqlDbType.DateTime).Value = DBNull.Value

        ' The INSERT runs inside stTransaction, so the new row is visible to the key read that
        ' follows on the same connection and transaction, before any commit.
        scCommand.ExecuteNonQuery()
      End Using

      ' Get back the autokey value.
      Using cmdGetKey As New SqlCommand("SELECT @@Identity", scConnection, stTransaction)
        ' The key read must use the same connection and transaction as the INSERT, both because
        ' @@Identity is scoped to the session and because a command on a connection with an open
        ' transaction must be enlisted in it. For example, a Decimal 1042D becomes the Integer
        ' 1042. If the session has generated no identity value, ExecuteScalar returns DBNull.Value
        ' and CInt throws, which surfaces as an ApplicationException.
        Insert = CInt(cmdGetKey.ExecuteScalar)
      End Using

    Catch ex As System.Threading.ThreadAbortException
      ' The thread abort is rethrown untouched, so the caller can still end or roll back its
      ' transaction on an abort.
      Throw
    Catch ex As Exception
      ' Failures from the INSERT and from the key read both arrive here, so the message alone does
      ' not show which step failed; the inner exception does.
      Throw New ApplicationException("clsDbSMSalesInvoice.Insert: Error inserting record to table ""SalesInvoice"": " & ex.Message, ex)
    End Try

  End Function

  #End Region ' Insert specified record

End Class
