' Lets the user pick one tax code from the company file: it loads all tax codes into a grid and
' returns the chosen one through TaxCode and TaxCodeUID. On form load, clsMyobHelper connects and
' opens the company file. TaxCodeService.GetRange then fetches the codes, and the results arrive
' later through OnTaxCodeComplete or OnError. The success callback hands the list to the UI thread
' before binding the grid. Double-clicking a row copies its code and UID into the backing fields
' and sets DialogResult to OK, so callers should read the properties only after an OK result.
Imports System.IO
Imports MYOB.AccountRight.SDK
Imports MYOB.AccountRight.SDK.Contracts.Version2
Imports MYOB.AccountRight.SDK.Contracts.Version2.GeneralLedger
Imports MYOB.AccountRight.SDK.Services.GeneralLedger
Imports System.Text
Imports System.Net
Imports MYOB.AccountRight.SDK.Services

Public Class frmMyobTaxCodeList
    ''' <summary>
    ''' Matches SetTaxCodesDataSource so that method can be passed to Control.Invoke.
    ''' </summary>
    Public Delegate Sub SetTaxCodesCallback(ByVal customers As PagedCollection(Of TaxCode))

    Private m_strTaxCode As String
    Private m_guidTaxCodeUID As System.Guid

    Public Property TaxCode As String
        Get
            Return m_strTaxCode
        End Get
        Set(value As String)
            m_strTaxCode = value
        End Set
    End Property

    Public Property TaxCodeUID As Guid
        Get
            Return m_guidTaxCodeUID
        End Get
        Set(value As Guid)
            m_guidTaxCodeUID = value
        End Set
    End Property
    Private Sub LoadTaxCodes()

        ' Connecting and opening must come first, because the service below reads
        ' ApiConfiguration, CompanyFile and credentials from g_maMyob.
        clsMyobHelper.ConnectToMyob(False)

        clsMyobHelper.OpenCompanyFile()

        Dim oTaxCodeService As New TaxCodeService(g_maMyob.ApiConfiguration, Nothing, g_oAuthKeyService)
        ' Results are delivered to the two callbacks rather than returned.
        oTaxCodeService.GetRange(g_maMyob.CompanyFile, Nothing, g_maMyob.CompanyFileCredentials, AddressOf OnTaxCodeComplete, AddressOf OnError, Nothing)

    End Sub

    Private Sub OnTaxCodeComplete(statusCode As HttpStatusCode, taxCodes As PagedCollection(Of TaxCode))

        ' The callback may run off the UI thread, and the grid must be changed on the thread that
        ' owns the form; Invoke waits until SetTaxCodesDataSource has run there.
        Dim d As New SetTaxCodesCallback(AddressOf SetTaxCodesDataSource)
        Me.Invoke(d, New Object() {taxCodes})

    End Sub

    Protected Sub OnError(uri As Uri, ex As Exception)
        ' The exact runtime type is compared, so subclasses of these exceptions fall through to
        ' Case Else.
        Select Case ex.GetType()

            Case GetType(WebException)
                Dim webEx As WebException = CType(ex, WebException)
                MessageBox.Show(FormatMessage(webEx))

            Case GetType(ApiCommunicationException)
                Dim commEx As ApiCommunicationException = CType(ex, ApiCommunicationException)
                ' The inner exception is formatted as a WebException, so any HTTP response body is
                ' shown.
                MessageBox.Show(FormatMessage(CType(ex.InnerException, WebException)))

            Case GetType(ApiOperationException)
                Dim commEx As ApiOperationException = CType(ex, ApiOperationException)
                MessageBox.Show(ex.Message)

            Case Else
                MessageBox.Show(ex.Message)
        End Select
    End Sub

    ''' <summary>
    ''' Returns the message, a blank line, then the whole response body decoded as UTF-8; with no
    ''' response, only the message and the blank line are returned.
    ''' </summary>
    Private Function FormatMessage(webEx As WebException) As String
        Dim sb As New System.Text.StringBuilder
        sb.AppendLine(webEx.Message)
        sb.AppendLine()
        Dim response As WebResponse = webEx.Response
        If response Is Nothing Then
            Return sb.ToString()
        End If
        Dim responseStream As Stream = response.GetResponseStream()

        Dim enc As System.Text.Encoding = System.Text.Encoding.GetEncoding("utf-8")
        Dim responseReader As New System.IO.StreamReader(responseStream, enc)

        ' VB array bounds are inclusive, so this holds 257 characters, but each read fills at most
        ' 256.
        Dim buffer As [Char]() = New [Char](256) {}
        Dim count As Integer = responseReader.Read(buffer, 0, 256)
        sb.AppendLine("HTML...")
        While count > 0
            Dim tempString As New [String](buffer, 0, count)
            sb.Append(tempString)
            count = responseReader.Read(buffer, 0, 256)
        End While
        sb.Append("")

        responseReader.Close()
        response.Close()

        Return sb.ToString()
    End Function

    Private Sub SetTaxCodesDataSource(ByVal taxCodes As PagedCollection(Of TaxCode))
        ' The double-click handler casts DataSource back to TaxCode(), so this must stay an array
        ' in grid row order.
        Me.dgvTaxCode.DataSource = taxCodes.Items
    End Sub


    Private Sub frmMyobTaxCodeList_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Try
            LoadTaxCodes()
        Catch exp As Exception
            MessageBox.Show(exp.Message, "Error")

        End Try

    End Sub

    Private Sub dgvTaxCode_CellContentDoubleClick(sender As Object, e As DataGridViewCellEventArgs) Handles dgvTaxCode.CellContentDoubleClick
        ' Clicks on the header row give RowIndex -1.
        If e.RowIndex < 0 Then
            Exit Sub
        End If
        Dim oTaxCodes As TaxCode() = CType(dgvTaxCode.DataSource, TaxCode())
        Dim oTaxCode As TaxCode = oTaxCodes(e.RowIndex)

        m_guidTaxCodeUID = oTaxCode.UID
        m_strTaxCode = oTaxCode.Code
        ' On a modal form, setting DialogResult closes it and makes ShowDialog return OK.
        Me.DialogResult = DialogResult.OK

    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        ' The properties are left unchanged, and a modal ShowDialog returns Cancel.
        Me.Close()
    End Sub
End Class
