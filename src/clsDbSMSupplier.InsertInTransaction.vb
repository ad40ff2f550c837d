' Adds one row to the Supplier table inside a transaction the caller has already opened on an open
' SqlConnection. The caller keeps ownership of that transaction: neither overload commits, rolls
' back, opens or closes anything. The Function lets the database assign the key and reads it back
' with a second command on the same connection and transaction. The Sub takes the key from the
' caller and writes it into SupplierID, so it has nothing to read back. Both overloads turn
' Nothing strings and empty nullables into SQL NULL, and wrap any failure except a thread abort in
' an ApplicationException.
Option Explicit On
Option Strict On

Imports System
Imports System.Data
Imports System.Data.SqlClient


Partial Friend NotInheritable Class clsDbSMSupplier

#Region "Supplier - Insert"

	''' -------------------------------------------------------------------------------
	''' <Description>
	''' Inserts a record into the "Supplier" table.
	''' </Description>
	''' <Returns>	Integer	- Database key. </Returns>
	''' -------------------------------------------------------------------------------
	Friend Overloads Shared Function Insert(ByVal scConnection As SqlConnection, _
                                          ByVal stTransaction As SqlTransaction, _
                                          ByVal strName As String, _
                                          ByVal intSupplierTypeID As Integer?, _
                                          ByVal intCurrencyID As Integer, _
                                          ByVal strExternalReference As String, _
                                          ByVal intTaxCodeID As Integer?, _
                                          ByVal strCreatedBy As String, _
                                          ByVal dtCreatedOn As Date?, _
                                          ByVal strUpdatedBy As String, _
                                          ByVal dtUpdatedOn As Date?, _
                                          ByVal bytSystem As Byte, _
                                          ByVal bytSystemKey As Byte, _
                                          ByVal intVersion As Integer, _
                                          ByVal intPaymentTermsID As Integer?, _
                                          ByVal blnIsMill As Boolean, _
                                          ByVal blnIsTransport As Boolean, _
                                          ByVal intEDIFileFormat As Integer?, _
                                          ByVal strEDIReference As String, _
                                          ByVal strEDIEMail As String, _
                                          ByVal strEDISubjectHeaderSuffix As String, _
                                          ByVal strRollRefReference As String, _
                                          ByVal strRollRefEDIEmail As String, _
                                          ByVal intRollReferenceInterface As Integer?, _
                                          ByVal strPOEDIReference As String, _
                                          ByVal strPOEDIEmail As String, _
                                          ByVal intPOEDIInterfaceOut As Integer?, _
                                          ByVal intPOEDIInterfaceIn As Integer?, _
                                          ByVal strPOEDIReferenceReturn As String, _
                                          ByVal strPOEDIEmailReturn As String, _
                                          ByVal intFacilityID As Integer?, _
                                          ByVal blnIsEstimateSupplier As Boolean?) As Integer

    ' Gets its value only from the identity query after the INSERT succeeds. Any failure before
    ' that leaves by the catch blocks, so the default 0 is never returned.
    Dim intNewIdentity As Integer
    Dim strSQL As String

    ' The INSERT and the identity query share one Try, so a failure in either step reaches the
    ' caller as the same wrapped ApplicationException.
    Try
      '   Compose the INSERT statement.

			strSQL = "INSERT INTO " & _
							"[Supplier] (" & _
								"[Name], " & _
								"[SupplierTypeID], " & _
								"[CurrencyID], " & _
								"[ExternalReference], " & _
								"[TaxCodeID], " & _
								"[CreatedBy], " & _
								"[CreatedOn], " & _
								"[UpdatedBy], " & _
								"[UpdatedOn], " & _
								"[System], " & _
								"[SystemKey], " & _
								"[Version], " & _
								"[PaymentTermsID], " & _
								"[IsMill], " & _
								"[IsTransport], " & _
								"[EDIFileFormat], " & _
								"[EDIReference], " & _
								"[EDIEMail], " & _
								"[EDISubjectHeaderSuffix], " & _
								"[RollRefReference], " & _
								"[RollRefEDIEmail], " & _
								"[RollReferenceInterface], " & _
								"[POEDIReference], " & _
								"[POEDIEmail], " & _
								"[POEDIInterfaceOut], " & _
								"[POEDIInterfaceIn], " & _
								"[POEDIReferenceReturn], " & _
								"[POEDIEmailReturn], " & _
								"[FacilityID], " & _
								"[IsEstimateSupplier]" & _
							") " & _
						"VALUES (" & _
							"@Name, " & _
							"@SupplierTypeID, " & _
							"@CurrencyID, " & _
							"@ExternalReference, " & _
							"@TaxCodeID, " & _
							"@CreatedBy, " & _
							"@CreatedOn, " & _
							"@UpdatedBy, " & _
							"@UpdatedOn, " & _
							"@System, " & _
							"@SystemKey, " & _
							"@Version, " & _
							"@PaymentTermsID, " & _
							"@IsMill, " & _
							"@IsTransport, " & _
							"@EDIFileFormat, " & _
							"@EDIReference, " & _
							"@EDIEMail, " & _
							"@EDISubjectHeaderSuffix, " & _
							"@RollRefReference, " & _
							"@RollRefEDIEmail, " & _
							"@RollReferenceInterface, " & _
							"@POEDIReference, " & _
							"@POEDIEmail, " & _
							"@POEDIInterfaceOut, " & _
							"@POEDIInterfaceIn, " & _
							"@POEDIReferenceReturn, " & _
							"@POEDIEmailReturn, " & _
							"@FacilityID, " & _
							"@IsEstimateSupplier" & _
						")"

      '   Compose the SqlCommand
			Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
				' The name is bound with no Nothing check, so strName must not be Nothing. A
				' parameter whose Value is Nothing rather than DBNull.Value is not sent, and the
				' server then rejects the statement. No size is given, so SqlClient takes the
				' NVarChar length from the string itself.
				scCommand.Parameters.Add("@Name", SqlDbType.NVarChar).Value = strName
				' Each nullable argument follows the same rule. If it has a value, that value is
				' boxed as a plain Integer and sent; if not, DBNull.Value is sent so the column is
				' stored as NULL. For example, a Nothing supplier type gives SupplierTypeID =
				' NULL, and 5 gives 5. Setting Value straight from an empty nullable would leave
				' the parameter unsent, as described for the name.
				If intSupplierTypeID.HasValue Then scCommand.Parameters.Add("@SupplierTypeID", SqlDbType.Int).Value = intSupplierTypeID Else scCommand.Parameters.Add("@SupplierTypeID", SqlDbType.Int).Value = DBNull.Value
				' CurrencyID is a plain Integer, so this column always receives a value. An unset
				' argument arrives as 0, not NULL.
				scCommand.Parameters.Add("@CurrencyID", SqlDbType.Int).Value = intCurrencyID
				' Only Nothing becomes NULL for string columns. An empty string "" is a real
				' value, so it is stored as an empty string, not as NULL. Every optional string
				' parameter below follows this rule.
				If strExternalReference Is Nothing Then scCommand.Parameters.Add("@ExternalReference", SqlDbType.NVarChar).Value = DBNull.Value Else scCommand.Parameters.Add("@ExternalReference", SqlDbType.NVarChar).Value = strExternalReference
				If intTaxCodeID.HasValue Then scCommand.Parameters.Add("@TaxCodeID", SqlDbType.Int).Value = intTaxCodeID Else scCommand.Parameters.Add("@TaxCodeID", SqlDbType.Int).Value = DBNull.Value
				If strCreatedBy Is Nothing Then scCommand.Parameters.Add("@CreatedBy", SqlDbType.NVarChar).Value = DBNull.Value Else scCommand.Parameters.Add("@CreatedBy", SqlDbType.NVarChar).Value = strCreatedBy
				' SqlDbType.DateTime is the older SQL Server datetime type. A Date outside its
				' range, such as Date.MinValue (year 1), fails when the command runs, and the
				' catch turns that into the wrapped ApplicationException.
				If dtCreatedOn.HasValue Then scCommand.Parameters.Add("@CreatedOn", SqlDbType.DateTime).Value = dtCreatedOn Else scCommand.Parameters.Add("@CreatedOn", SqlDbType.DateTime).Value = DBNull.Value
				If strUpdatedBy Is Nothing Then scCommand.Parameters.Add("@UpdatedBy", SqlDbType.NVarChar).Value = DBNull.Value Else scCommand.Parameters.Add("@UpdatedBy", SqlDbType.NVarChar).Value = strUpdatedBy
				If dtUpdatedOn.HasValue Then scCommand.Parameters.Add("@UpdatedOn", SqlDbType.DateTime).Value = dtUpdatedOn Else scCommand.Parameters.Add("@UpdatedOn", SqlDbType.DateTime).Value = DBNull.Value
				' TinyInt holds 0 to 255, the same range as Byte, so any bytSystem or bytSystemKey
				' value fits without conversion errors.
				scCommand.Parameters.Add("@System", SqlDbType.TinyInt).Value = bytSystem
				scCommand.Parameters.Add("@SystemKey", SqlDbType.TinyInt).Value = bytSystemKey
				' Version is whatever the caller passes. This method does not compute or increment
				' it.
				scCommand.Parameters.Add("@Version", SqlDbType.Int).Value = intVersion
				If intPaymentTermsID.HasValue Then scCommand.Parameters.Add("@PaymentTermsID", SqlDbType.Int).Value = intPaymentTermsID Else scCommand.Parameters.Add("@PaymentTermsID", SqlDbType.Int).Value = DBNull.Value
				' Boolean flags map to Bit: True is stored as 1 and False as 0. IsMill and
				' IsTransport are not nullable here, so they are never NULL.
				scCommand.Parameters.Add("@IsMill", SqlDbType.Bit).Value = blnIsMill
				scCommand.Parameters.Add("@IsTransport", SqlDbType.Bit).Value = blnIsTransport
				If intEDIFileFormat.HasValue Then scCommand.Parameters.Add("@EDIFileFormat", SqlDbType.Int).Value = intEDIFileFormat Else scCommand.Parameters.Add("@EDIFileFormat", SqlDbType.Int).Value = DBNull.Value
				If strEDIReference Is Nothing Then scCommand.Parameters.Add("@EDIReference", SqlDbType.NVarChar).Value = DBNull.Value Else scCommand.Parameters.Add("@EDIReference", SqlDbType.NVarChar).Value = strEDIReference
				If strEDIEMail Is Nothing Then scCommand.Parameters.Add("@EDIEMail", SqlDbType.NVarChar).Value = DBNull.Value Else scCommand.Parameters.Add("@EDIEMail", SqlDbType.NVarChar).Value = strEDIEMail
				If strEDISubjectHeaderSuffix Is Nothing Then scCommand.Parameters.Add("@EDISubjectHeaderSuffix", SqlDbType.NVarChar).Value = DBNull.Value Else scCommand.Parameters.Add("@EDISubjectHeaderSuffix", SqlDbType.NVarChar).Value = strEDISubjectHeaderSuffix
				If strRollRefReference Is Nothing Then scCommand.Parameters.Add("@RollRefReference", SqlDbType.NVarChar).Value = DBNull.Value Else scCommand.Parameters.Add("@RollRefReference", SqlDbType.NVarChar).Value = strRollRefReference
				If strRollRefEDIEmail Is Nothing Then scCommand.Parameters.Add("@RollRefEDIEmail", SqlDbType.NVarChar).Value = DBNull.Value Else scCommand.Parameters.Add("@RollRefEDIEmail", SqlDbType.NVarChar).Value = strRollRefEDIEmail
				If intRollReferenceInterface.HasValue Then scCommand.Parameters.Add("@RollReferenceInterface", SqlDbType.Int).Value = intRollReferenceInterface Else scCommand.Parameters.Add("@RollReferenceInterface", SqlDbType.Int).Value = DBNull.Value
				If strPOEDIReference Is Nothing Then scCommand.Parameters.Add("@POEDIReference", SqlDbType.NVarChar).Value = DBNull.Value Else scCommand.Parameters.Add("@POEDIReference", SqlDbType.NVarChar).Value = strPOEDIReference
				If strPOEDIEmail Is Nothing Then scCommand.Parameters.Add("@POEDIEmail", SqlDbType.NVarChar).Value = DBNull.Value Else scCommand.Parameters.Add("@POEDIEmail", SqlDbType.NVarChar).Value = strPOEDIEmail
				If intPOEDIInterfaceOut.HasValue Then scCommand.Parameters.Add("@POEDIInterfaceOut", SqlDbType.Int).Value = intPOEDIInterfaceOut Else scCommand.Parameters.Add("@POEDIInterfaceOut", SqlDbType.Int).Value = DBNull.Value
				If intPOEDIInterfaceIn.HasValue Then scCommand.Parameters.Add("@POEDIInterfaceIn", SqlDbType.Int).Value = intPOEDIInterfaceIn Else scCommand.Parameters.Add("@POEDIInterfaceIn", SqlDbType.Int).Value = DBNull.Value
				If strPOEDIReferenceReturn Is Nothing Then scCommand.Parameters.Add("@POEDIReferenceReturn", SqlDbType.NVarChar).Value = DBNull.Value Else scCommand.Parameters.Add("@POEDIReferenceReturn", SqlDbType.NVarChar).Value = strPOEDIReferenceReturn
				If strPOEDIEmailReturn Is Nothing Then scCommand.Parameters.Add("@POEDIEmailReturn", SqlDbType.NVarChar).Value = DBNull.Value Else scCommand.Parameters.Add("@POEDIEmailReturn", SqlDbType.NVarChar).Value = strPOEDIEmailReturn
				If intFacilityID.HasValue Then scCommand.Parameters.Add("@FacilityID", SqlDbType.Int).Value = intFacilityID Else scCommand.Parameters.Add("@FacilityID", SqlDbType.Int).Value = DBNull.Value
				' IsEstimateSupplier is the only nullable flag. With no value it is stored as
				' NULL, which is not the same as False. SqlClient matches parameters to the @
				' names in the SQL by name, so the order of these Add calls does not matter.
				' However, every name in the VALUES list must be added exactly once.
				If blnIsEstimateSupplier.HasValue Then scCommand.Parameters.Add("@IsEstimateSupplier", SqlDbType.Bit).Value = blnIsEstimateSupplier Else scCommand.Parameters.Add("@IsEstimateSupplier", SqlDbType.Bit).Value = DBNull.Value
				'   Execute the SqlCommand
				scCommand.ExecuteNonQuery()
			End Using

      '   Get the new Identity.
      Using scCommand As New SqlCommand("SELECT @@Identity", scConnection, stTransaction)
        ' @@Identity gives the last identity value this session generated in any table. That is
        ' why the query must run right after the INSERT on the same connection. The query must
        ' also be given the same transaction, because SqlClient refuses to run a command on a
        ' connection with an open transaction unless the command is enlisted in it. The server
        ' returns a numeric value, which arrives as a Decimal, and CInt narrows it to Integer. If
        ' the session has generated no identity, the result is DBNull, CInt throws, and the catch
        ' below wraps that error.
        intNewIdentity = CInt(scCommand.ExecuteScalar)
      End Using

    Catch ex As System.Threading.ThreadAbortException
      ' A thread abort is rethrown unchanged instead of being wrapped, so code higher up still
      ' sees a ThreadAbortException and not an ApplicationException.
      Throw
    Catch ex As Exception
      ' Any other failure, such as a constraint violation, a closed connection or a bad cast, is
      ' wrapped with the inner exception kept. The message reads: clsDbSMSupplier.Insert: Error
      ' inserting record to table "Supplier": followed by the original message. For example, a
      ' foreign key error on CurrencyID keeps the server's text after that prefix, and the
      ' original exception stays available as InnerException. The caller still owns the
      ' transaction and decides whether to roll back.
      Throw New ApplicationException("clsDbSMSupplier.Insert: Error inserting record to table ""Supplier"": " & _
                                      ex.Message, ex)
    End Try

    ' Reached only when both commands succeed, so the returned key belongs to the row just
    ' inserted in this transaction. It is visible to other sessions only after the caller commits.
    Return intNewIdentity

  End Function

	''' <summary>
	''' This overload takes the same arguments as the Function plus intSupplierID, which is written
	''' into SupplierID directly. It does not query for an identity and returns nothing, so the
	''' caller already knows the key. The connection must be open and stTransaction must belong to
	''' it. Commit and rollback stay with the caller.
	''' </summary>
	Friend Overloads Shared Sub Insert(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal intSupplierID As Integer, ByVal strName As String, ByVal intSupplierTypeID As Integer?, ByVal intCurrencyID As Integer, ByVal strExternalReference As String, ByVal intTaxCodeID As Integer?, ByVal strCreatedBy As String, ByVal dtCreatedOn As Date?, ByVal strUpdatedBy As String, ByVal dtUpdatedOn As Date?, ByVal bytSystem As Byte, ByVal bytSystemKey As Byte, ByVal intVersion As Integer, ByVal intPaymentTermsID As Integer?, ByVal blnIsMill As Boolean, ByVal blnIsTransport As Boolean, ByVal intEDIFileFormat As Integer?, ByVal strEDIReference As String, ByVal strEDIEMail As String, ByVal strEDISubjectHeaderSuffix As String, ByVal strRollRefReference As String, ByVal strRollRefEDIEmail As String, ByVal intRollReferenceInterface As Integer?, ByVal strPOEDIReference As String, ByVal strPOEDIEmail As String, ByVal intPOEDIInterfaceOut As Integer?, ByVal intPOEDIInterfaceIn As Integer?, ByVal strPOEDIReferenceReturn As String, ByVal strPOEDIEmailReturn As String, ByVal intFacilityID As Integer?, ByVal blnIsEstimateSupplier As Boolean?)

		Dim strSQL As String

		' Unlike the Function, only the INSERT is inside the Try, because there is no follow-up
		' query. The catch handling is the same.
		Try
			'   Compose the INSERT statement.

      strSQL = "INSERT INTO " & _
              "[Supplier] (" & _
                "[SupplierID], " & _
                "[Name], " & _
                "[SupplierTypeID], " & _
                "[CurrencyID], " & _
                "[ExternalReference], " & _
                "[TaxCodeID], " & _
                "[CreatedBy], " & _
                "[CreatedOn], " & _
                "[UpdatedBy], " & _
                "[UpdatedOn], " & _
                "[System], " & _
                "[SystemKey], " & _
                "[Version], " & _
                "[PaymentTermsID], " & _
                "[IsMill], " & _
                "[IsTransport], " & _
                "[EDIFileFormat], " & _
                "[EDIReference], " & _
                "[EDIEMail], " & _
                "[EDISubjectHeaderSuffix], " & _
                "[RollRefReference], " & _
                "[RollRefEDIEmail], " & _
                "[RollReferenceInterface], " & _
                "[POEDIReference], " & _
                "[POEDIEmail], " & _
                "[POEDIInterfaceOut], " & _
                "[POEDIInterfaceIn], " & _
                "[POEDIReferenceReturn], " & _
                "[POEDIEmailReturn], " & _
                "[FacilityID], " & _
                "[IsEstimateSupplier]" & _
              ") " & _
            "VALUES (" & _
              "@SupplierID, " & _
              "@Name, " & _
              "@SupplierTypeID, " & _
              "@CurrencyID, " & _
              "@ExternalReference, " & _
              "@TaxCodeID, " & _
              "@CreatedBy, " & _
              "@CreatedOn, " & _
              "@UpdatedBy, " & _
              "@UpdatedOn, " & _
              "@System, " & _
              "@SystemKey, " & _
              "@Version, " & _
              "@PaymentTermsID, " & _
              "@IsMill, " & _
              "@IsTransport, " & _
              "@EDIFileFormat, " & _
              "@EDIReference, " & _
              "@EDIEMail, " & _
              "@EDISubjectHeaderSuffix, " & _
              "@RollRefReference, " & _
              "@RollRefEDIEmail, " & _
              "@RollReferenceInterface, " & _
              "@POEDIReference, " & _
              "@POEDIEmail, " & _
              "@POEDIInterfaceOut, " & _
              "@POEDIInterfaceIn, " & _
              "@POEDIReferenceReturn, " & _
              "@POEDIEmailReturn, " & _
              "@FacilityID, " & _
              "@IsEstimateSupplier" & _
            ")"


      '   Compose the SqlCommand
			Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
				' The caller's key is always sent as given. If a row with that SupplierID already
				' exists, or the server does not accept an explicit value for that column, the
				' INSERT fails and the error is wrapped below.
				scCommand.Parameters.Add("@SupplierID", SqlDbType.Int).Value = intSupplierID
				' As in the Function, strName must not be Nothing, because it is bound with no
				' DBNull fallback.
				scCommand.Parameters.Add("@Name", SqlDbType.NVarChar).Value = strName
				' Optional values use the same HasValue and Is Nothing checks as the Function, so
				' for the same arguments both overloads store the same values in every column
				' except SupplierID.
				If intSupplierTypeID.HasValue Then scCommand.Parameters.Add("@SupplierTypeID", SqlDbType.Int).Value = intSupplierTypeID Else scCommand.Parameters.Add("@SupplierTypeID", SqlDbType.Int).Value = DBNull.Value
				scCommand.Parameters.Add("@CurrencyID", SqlDbType.Int).Value = intCurrencyID
				' As in the Function, a Nothing string becomes NULL and an empty string is stored
				' as an empty string.
				If strExternalReference Is Nothing Then scCommand.Parameters.Add("@ExternalReference", SqlDbType.NVarChar).Value = DBNull.Value Else scCommand.Parameters.Add("@ExternalReference", SqlDbType.NVarChar).Value = strExternalReference
				If intTaxCodeID.HasValue Then scCommand.Parameters.Add("@TaxCodeID", SqlDbType.Int).Value = intTaxCodeID Else scCommand.Parameters.Add("@TaxCodeID", SqlDbType.Int).Value = DBNull.Value
				If strCreatedBy Is Nothing Then scCommand.Parameters.Add("@CreatedBy", SqlDbType.NVarChar).Value = DBNull.Value Else scCommand.Parameters.Add("@CreatedBy", SqlDbType.NVarChar).Value = strCreatedBy
				' CreatedOn and UpdatedOn are stored exactly as passed. This method does not set
				' either date to the current time, so an empty value becomes NULL rather than a
				' timestamp.
				If dtCreatedOn.HasValue Then scCommand.Parameters.Add("@CreatedOn", SqlDbType.DateTime).Value = dtCreatedOn Else scCommand.Parameters.Add("@CreatedOn", SqlDbType.DateTime).Value = DBNull.Value
				If strUpdatedBy Is Nothing Then scCommand.Parameters.Add("@UpdatedBy", SqlDbType.NVarChar).Value = DBNull.Value Else scCommand.Parameters.Add("@UpdatedBy", SqlDbType.NVarChar).Value = strUpdatedBy
				If dtUpdatedOn.HasValue Then scCommand.Parameters.Add("@UpdatedOn", SqlDbType.DateTime).Value = dtUpdatedOn Else scCommand.Parameters.Add("@UpdatedOn", SqlDbType.DateTime).Value = DBNull.Value
				scCommand.Parameters.Add("@System", SqlDbType.TinyInt).Value = bytSystem
				scCommand.Parameters.Add("@SystemKey", SqlDbType.TinyInt).Value = bytSystemKey
				scCommand.Parameters.Add("@Version", SqlDbType.Int).Value = intVersion
				If intPaymentTermsID.HasValue Then scCommand.Parameters.Add("@PaymentTermsID", SqlDbType.Int).Value = intPaymentTermsID Else scCommand.Parameters.Add("@PaymentTermsID", SqlDbType.Int).Value = DBNull.Value
				' The Bit flags again map True to 1 and False to 0, and because they are plain
				' Booleans they are never NULL.
				scCommand.Parameters.Add("@IsMill", SqlDbType.Bit).Value = blnIsMill
				scCommand.Parameters.Add("@IsTransport", SqlDbType.Bit).Value = blnIsTransport
				If intEDIFileFormat.HasValue Then scCommand.Parameters.Add("@EDIFileFormat", SqlDbType.Int).Value = intEDIFileFormat Else scCommand.Parameters.Add("@EDIFileFormat", SqlDbType.Int).Value = DBNull.Value
				If strEDIReference Is Nothing Then scCommand.Parameters.Add("@EDIReference", SqlDbType.NVarChar).Value = DBNull.Value Else scCommand.Parameters.Add("@EDIReference", SqlDbType.NVarChar).Value = strEDIReference
				If strEDIEMail Is Nothing Then scCommand.Parameters.Add("@EDIEMail", SqlDbType.NVarChar).Value = DBNull.Value Else scCommand.Parameters.Add("@EDIEMail", SqlDbType.NVarChar).Value = strEDIEMail
				If strEDISubjectHeaderSuffix Is Nothing Then scCommand.Parameters.Add("@EDISubjectHeaderSuffix", SqlDbType.NVarChar).Value = DBNull.Value Else scCommand.Parameters.Add("@EDISubjectHeaderSuffix", SqlDbType.NVarChar).Value = strEDISubjectHeaderSuffix
				If strRollRefReference Is Nothing Then scCommand.Parameters.Add("@RollRefReference", SqlDbType.NVarChar).Value = DBNull.Value Else scCommand.Parameters.Add("@RollRefReference", SqlDbType.NVarChar).Value = strRollRefReference
				If strRollRefEDIEmail Is Nothing Then scCommand.Parameters.Add("@RollRefEDIEmail", SqlDbType.NVarChar).Value = DBNull.Value Else scCommand.Parameters.Add("@RollRefEDIEmail", SqlDbType.NVarChar).Value = strRollRefEDIEmail
				If intRollReferenceInterface.HasValue Then scCommand.Parameters.Add("@RollReferenceInterface", SqlDbType.Int).Value = intRollReferenceInterface Else scCommand.Parameters.Add("@RollReferenceInterface", SqlDbType.Int).Value = DBNull.Value
				If strPOEDIReference Is Nothing Then scCommand.Parameters.Add("@POEDIReference", SqlDbType.NVarChar).Value = DBNull.Value Else scCommand.Parameters.Add("@POEDIReference", SqlDbType.NVarChar).Value = strPOEDIReference
				If strPOEDIEmail Is Nothing Then scCommand.Parameters.Add("@POEDIEmail", SqlDbType.NVarChar).Value = DBNull.Value Else scCommand.Parameters.Add("@POEDIEmail", SqlDbType.NVarChar).Value = strPOEDIEmail
				If intPOEDIInterfaceOut.HasValue Then scCommand.Parameters.Add("@POEDIInterfaceOut", SqlDbType.Int).Value = intPOEDIInterfaceOut Else scCommand.Parameters.Add("@POEDIInterfaceOut", SqlDbType.Int).Value = DBNull.Value
				If intPOEDIInterfaceIn.HasValue Then scCommand.Parameters.Add("@POEDIInterfaceIn", SqlDbType.Int).Value = intPOEDIInterfaceIn Else scCommand.Parameters.Add("@POEDIInterfaceIn", SqlDbType.Int).Value = DBNull.Value
				If strPOEDIReferenceReturn Is Nothing Then scCommand.Parameters.Add("@POEDIReferenceReturn", SqlDbType.NVarChar).Value = DBNull.Value Else scCommand.Parameters.Add("@POEDIReferenceReturn", SqlDbType.NVarChar).Value = strPOEDIReferenceReturn
				If strPOEDIEmailReturn Is Nothing Then scCommand.Parameters.Add("@POEDIEmailReturn", SqlDbType.NVarChar).Value = DBNull.Value Else scCommand.Parameters.Add("@POEDIEmailReturn", SqlDbType.NVarChar).Value = strPOEDIEmailReturn
				If intFacilityID.HasValue Then scCommand.Parameters.Add("@FacilityID", SqlDbType.Int).Value = intFacilityID Else scCommand.Parameters.Add("@FacilityID", SqlDbType.Int).Value = DBNull.Value
				' The parameter names here must stay in step with the VALUES list above, which has
				' one more entry, @SupplierID, than the Function's list. A column added to
				' Supplier has to be added in four places: both SQL strings and both parameter
				' blocks.
				If blnIsEstimateSupplier.HasValue Then scCommand.Parameters.Add("@IsEstimateSupplier", SqlDbType.Bit).Value = blnIsEstimateSupplier Else scCommand.Parameters.Add("@IsEstimateSupplier", SqlDbType.Bit).Value = DBNull.Value
				'   Execute the SqlCommand
				scCommand.ExecuteNonQuery()
			End Using

    Catch ex As System.Threading.ThreadAbortException
      ' A thread abort passes through unwrapped, as in the Function.
      Throw
    Catch ex As Exception
      ' Uses the same message prefix as the Function, so a caller cannot tell from the text which
      ' overload failed. The InnerException and its stack trace show that.
      Throw New ApplicationException("clsDbSMSupplier.Insert: Error inserting record to table ""Supplier"": " & _
                                      ex.Message, ex)
    End Try

  End Sub

#End Region

End Class
