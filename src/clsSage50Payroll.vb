' Wraps a payroll SDO connection for looking up employees, payment types and the company. The
' constructor stores the path and credentials, and OpenConnection connects the connection object
' that the lookups use. Employee and payment lookups fetch a record set and walk it by index,
' matching case-insensitively after trimming. OpenConnection and GetEmployeeByName replace a
' failure with an exception built from m_oLastError's Value and Text.
Imports SDOEngineLib
Imports SageDataObject240
Imports PAYSDOLib

Public Class clsSage50Payroll

    Private m_sage50PayrollFilePath As String = ""
    Private m_sage50PayrollUsername As String = ""
    Private m_sage50PayrollPassword As String = ""
    Private m_oPayrollSDO As New PAYSDOLib.Connection
    ''' <summary>
    ''' Its Value and Text are read into the messages of rethrown exceptions.
    ''' </summary>
    Private m_oLastError As New PAYSDOLib.LastError

    ''' <summary>
    ''' Typed as Object, so callers must cast it or use late binding.
    ''' </summary>
    Public ReadOnly Property PayrollSDOConnection As Object
        Get
            Return m_oPayrollSDO
        End Get
    End Property

    Public Sub New(sage50PayrollFilePath As String, strUsername As String, strPassword As String)
        m_sage50PayrollFilePath = sage50PayrollFilePath
        m_sage50PayrollUsername = strUsername
        m_sage50PayrollPassword = strPassword
    End Sub


    Public Function OpenConnection() As Boolean

        Try
            If m_oPayrollSDO Is Nothing Then m_oPayrollSDO = New PAYSDOLib.Connection
            If m_oLastError Is Nothing Then m_oLastError = New PAYSDOLib.LastError

            ' No False path: success returns True, and any failure becomes an exception.
            m_oPayrollSDO.ConnectToDatabase(m_sage50PayrollFilePath, m_sage50PayrollUsername, m_sage50PayrollPassword)

            Return True

        Catch ex As Exception
            Throw New Exception("Payroll Open Failed: " & m_oLastError.Value & " " & m_oLastError.Text)
        End Try

    End Function


    Public Sub CloseConnection()

        Try
            If m_oPayrollSDO IsNot Nothing Then m_oPayrollSDO.Disconnect()

        Catch ex As Exception
            Throw ex
        End Try

    End Sub


    ''' <summary>
    ''' Both names must match after trimming and upper-casing, so " john " matches "JOHN"; returns
    ''' Nothing when no record matches.
    ''' </summary>
    Public Function GetEmployeeByName(strFirstName As String, strLastName As String) As PAYSDOLib.Employee

        Dim oEmployee As PAYSDOLib.Employee
        Dim nCounter As Integer

        Try
            m_oPayrollSDO.GetEmployee(oEmployee)
            nCounter = 0
            ' Records are visited by index from 0 until the counter reaches Count. Count is
            ' checked before each pass.
            Do While nCounter < oEmployee.Count
                ' MoveTo positions the record set, and on a match that same object is returned,
                ' positioned on the matched employee.
                oEmployee.MoveTo(nCounter)
                If oEmployee.Forename.Trim.ToUpper = strFirstName.Trim.ToUpper And oEmployee.Surname.Trim.ToUpper = strLastName.Trim.ToUpper Then
                    Return oEmployee
                End If
                nCounter = nCounter + 1
            Loop
        Catch ex As Exception
            Throw New Exception("Payroll GetEmployeeByName() Failed: " & m_oLastError.Value & " " & m_oLastError.Text)
        End Try

        Return Nothing

    End Function


    ''' <summary>
    ''' Uses the same indexed scan on Description, but has no Try, so library errors reach the
    ''' caller unchanged.
    ''' </summary>
    Public Function GetPaymentTypeByName(strPaymentName As String) As PAYSDOLib.Payment

        Dim oPayment As PAYSDOLib.Payment
        Dim nCounter As Integer

        m_oPayrollSDO.GetPayment(oPayment)
        nCounter = 0
        Do While nCounter < oPayment.Count
            oPayment.MoveTo(nCounter)
            If oPayment.Description.Trim.ToUpper = strPaymentName.Trim.ToUpper Then
                Return oPayment
            End If
            nCounter = nCounter + 1
        Loop

        Return Nothing

    End Function


    ''' <summary>
    ''' The connection fills oCompany, which is returned as is.
    ''' </summary>
    Public Function GetCompany() As PAYSDOLib.Company

        Dim oCompany As PAYSDOLib.Company

        m_oPayrollSDO.GetCompany(oCompany)

        Return oCompany

    End Function


End Class
