' Runs deletes and customer lookups against the [Customer] table through ADO.NET. The Delete
' overloads use a connection that the caller has already opened, and optionally a transaction on
' that connection. They build a DELETE statement, run it, and leave the connection open. The
' lookup functions instead open and close their own connection from the global connection string
' and return a filled DataTable. Each method wraps a failure in an ApplicationException that keeps
' the original as InnerException, while the deletes let a thread abort pass through unwrapped.
Imports System.Data.SqlClient

Partial Friend NotInheritable Class clsDbSMCustomer

#Region "Database Methods"

  ''' <summary>
  ''' Deletes the rows that match every given parameter, with each parameter ANDed in as a column
  ''' equality. The connection must already be open; this method neither opens nor closes it. With
  ''' no parameters no WHERE clause is added, so every row in [Customer] is deleted.
  ''' </summary>
  Friend Overloads Shared Sub Delete(ByVal scConnection As SqlConnection,
                           ByVal ParamArray aspParams() As SqlParameter)
    Try
      '----- Compose SQL Command Text
      Dim strSQL As String
      Dim sqlParam As SqlParameter
      Dim asColumns As New List(Of String)
      strSQL = "DELETE FROM [Customer]"  '.......table name
      For Each sqlParam In aspParams
        ' Trim removes '@' from both ends of the name, so "@Name" becomes "[Name] = @Name". Each
        ' parameter name must therefore be the column name with a leading '@'.
        With sqlParam

          '----- Check name begins with an "@"
          If Not .ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & .ParameterName)
          '----- Add to Where Clause, e.g. [FieldName]=@FieldName
          asColumns.Add("[" & .ParameterName.Trim("@"c) & "] = " & .ParameterName)
        End With
      Next

      ' Two parameters @Name and @Version give "DELETE FROM [Customer] WHERE [Name] = @Name AND
      ' [Version] = @Version".
      If asColumns.Count > 0 Then strSQL = strSQL & " WHERE " & Join(asColumns.ToArray, " AND ") '................Check there was at least one parameter

      '----- Create and execute Command
      Using cmdDelete As New SqlCommand(strSQL, scConnection)
        cmdDelete.Parameters.AddRange(aspParams)
        ' The affected-row count is discarded, so a delete that matches nothing is not reported as
        ' an error.
        cmdDelete.ExecuteNonQuery()
      End Using
    Catch ex As Threading.ThreadAbortException
      ' Rethrown as is so that a thread abort is not wrapped by the general handler below.
      Throw
    Catch ex As Exception
      ' This also wraps the missing-'@' exception raised above, because that exception is thrown
      ' inside this Try.
      Throw New ApplicationException("clsDbSMCustomer.Delete: Error deleting data from table ""Customer"": " & ex.Message, ex)
    End Try
  End Sub

  ''' <summary>
  ''' Deletes the single customer whose key equals intCustomerID as part of stTransaction. The
  ''' transaction must belong to scConnection, and the caller commits or rolls it back.
  ''' </summary>
  Friend Overloads Shared Sub Delete(ByVal scConnection As SqlConnection,
                           ByVal stTransaction As SqlTransaction,
                           ByVal intCustomerID As Integer
  )
    Try
      '----- Compose SQL Command Text
      Dim strSQL As String = "DELETE FROM [Customer] " &
                              "WHERE [CustomerID] = @CustomerID"

      '----- Create and execute Command
      Using cmdDelete As New SqlCommand(strSQL, scConnection, stTransaction)
        cmdDelete.Parameters.AddWithValue("@CustomerID", intCustomerID)
        cmdDelete.ExecuteNonQuery()
      End Using
    Catch ex As Threading.ThreadAbortException
      Throw
    Catch ex As Exception
      Throw New ApplicationException("clsDbSMCustomer.Delete: Error deleting data from table ""Customer"": " & ex.Message, ex)
    End Try
  End Sub

  ''' <summary>
  ''' Same composition as the overload without a transaction, but the command is enlisted in
  ''' stTransaction so a caller rollback undoes the delete. An empty parameter list again deletes
  ''' every row.
  ''' </summary>
  Friend Overloads Shared Sub Delete(ByVal scConnection As SqlConnection,
                           ByVal stTransaction As SqlTransaction,
                           ByVal ParamArray aspParams() As SqlParameter)
    Try
      '----- Compose SQL Command Text
      Dim strSQL As String
      Dim sqlParam As SqlParameter
      Dim asColumns As New List(Of String)
      strSQL = "DELETE FROM [Customer]"  '.......table name
      For Each sqlParam In aspParams
        With sqlParam

          '----- Check name begins with an "@"
          If Not .ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & .ParameterName)
          '----- Add to Where Clause, e.g. [FieldName]=@FieldName
          asColumns.Add("[" & .ParameterName.Trim("@"c) & "] = " & .ParameterName)
        End With
      Next

      If asColumns.Count > 0 Then strSQL = strSQL & " WHERE " & Join(asColumns.ToArray, " AND ") '................Check there was at least one parameter

      '----- Create and execute Command
      Using cmdDelete As New SqlCommand(strSQL, scConnection, stTransaction)
        cmdDelete.Parameters.AddRange(aspParams)
        cmdDelete.ExecuteNonQuery()
      End Using
    Catch ex As Threading.ThreadAbortException
      Throw
    Catch ex As Exception
      Throw New ApplicationException("clsDbSMCustomer.Delete: Error deleting data from table ""Customer"": " & ex.Message, ex)
    End Try
  End Sub

  ''' <summary>
  ''' Returns one row per joined address/contact combination for customers whose Name equals
  ''' strName. When nothing matches, the result is an empty table rather than Nothing.
  ''' </summary>
  Friend Shared Function GetCustomerByName(ByVal strName As String) As DataTable
    Try

      '----- Compose SQL Command Text
      Dim strSQLParts As New List(Of String)
      Dim strSQL As String
      strSQL = "SELECT [Customer].[Name], [Contact].[FirstName], [Contact].[Surname], [Contact].[CompanyNumber], [Contact].[HomeNumber], [Contact].[MobileNumber], [Contact].[Fax], [Contact].[Email1]"
      strSQL += " ,[Address].[Line1], [Address].[Line2], [Address].[Line3], [Address].[Line4], [Address].[Postcode], [Address].[Country]"
      strSQL += " FROM [Customer]"
      ' The LEFT JOINs keep customers that have no address with source type 2 or no primary
      ' contact, leaving those columns DBNull. A customer with several such addresses yields
      ' several rows.
      strSQL += " LEFT JOIN [Address] ON [Address].[SourceKey] = [Customer].[CustomerID] AND [Address].[AddressSourceTypeID]=2"
      strSQL += " LEFT JOIN [Contact] ON [Contact].[AddressID] = [Address].[AddressID]  AND [Contact].[PrimaryContact]=1"
      strSQL += " WHERE [Customer].[Name]=@Name"

      '----- Create DataAdapter to execute Command and fill a DataTable
      Dim dtResults As DataTable
      Using cnConnection As New SqlConnection(g_strConnectionStringBrivoRix)
        ' The Using block closes the connection even when Fill throws, so the explicit Close below
        ' only matters on success.
        cnConnection.Open()
        Using cmdCommand As New SqlCommand(strSQL, cnConnection)
          cmdCommand.Parameters.Add(New SqlParameter("@Name", strName))
          Using daAdapter As New SqlDataAdapter(cmdCommand)
            dtResults = New DataTable("Customer")
            daAdapter.Fill(dtResults)
          End Using
        End Using
        cnConnection.Close()
      End Using

      '----- return filled datatable
      Return dtResults

    Catch ex As Exception
      Throw New ApplicationException("clsDbSMCustomer.GetCustomerByName: " & _
                                      "Error retrieving data from table ""Customer"": " & ex.Message, ex)
    End Try
  End Function

  ''' <summary>
  ''' Runs the same query as GetCustomerByName without the name filter, so every customer is
  ''' returned, including those without an address or contact.
  ''' </summary>
  Friend Shared Function GetCustomers() As DataTable
    Try

      '----- Compose SQL Command Text
      Dim strSQLParts As New List(Of String)
      Dim strSQL As String
      strSQL = "SELECT [Customer].[Name], [Contact].[FirstName], [Contact].[Surname], [Contact].[CompanyNumber], [Contact].[HomeNumber], [Contact].[MobileNumber], [Contact].[Fax], [Contact].[Email1]"
      strSQL += " ,[Address].[Line1], [Address].[Line2], [Address].[Line3], [Address].[Line4], [Address].[Postcode], [Address].[Country]"
      strSQL += " FROM [Customer]"
      strSQL += " LEFT JOIN [Address] ON [Address].[SourceKey] = [Customer].[CustomerID] AND [Address].[AddressSourceTypeID]=2"
      strSQL += " LEFT JOIN [Contact] ON [Contact].[AddressID] = [Address].[AddressID]  AND [Contact].[PrimaryContact]=1"

      '----- Create DataAdapter to execute Command and fill a DataTable
      Dim dtResults As DataTable
      Using cnConnection As New SqlConnection(g_strConnectionStringBrivoRix)
        cnConnection.Open()
        Using cmdCommand As New SqlCommand(strSQL, cnConnection)
          Using daAdapter As New SqlDataAdapter(cmdCommand)
            dtResults = New DataTable("Customer")
            daAdapter.Fill(dtResults)
          End Using
        End Using
        cnConnection.Close()
      End Using

      '----- return filled datatable
      Return dtResults

    Catch ex As Exception
      Throw New ApplicationException("clsDbSMCustomer.GetCustomers: " & _
                                      "Error retrieving data from table ""Customer"": " & ex.Message, ex)
    End Try
  End Function

#End Region

End Class
