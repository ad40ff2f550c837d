' Builds accounting requests as XML strings and sends them either to a desktop COM request
' processor or to a hosted service. It returns the replies as XmlDocument objects or as raw XML
' text. The constructor fixes the mode: the two-argument constructor selects desktop mode, and the
' longer one stores API settings and selects hosted mode. OpenConnection must run before any
' request, because it opens the processor in desktop mode and obtains tokens in hosted mode. Every
' query and import goes through PostXML, and the lookup methods then pass the reply to
' GetResponseStatus to decide whether to return a document, return Nothing or throw.
Imports System.Text
Imports System.Xml
Imports Newtonsoft.Json

''' <summary>
''' MYOB Reckon Account Interface
''' </summary>
Partial Public Class clsReckonAccount
    ''' <summary>
    ''' COM request processor used only in desktop mode. OpenConnection creates it on first use and
    ''' keeps it, so a desktop PostXML made before OpenConnection hits a Nothing field and raises
    ''' NullReferenceException.
    ''' </summary>
    Private m_QbXMLRP2 As QBXMLRP2Lib.RequestProcessor2
    ''' <summary>
    ''' Company file path handed to BeginSession for every desktop request. Both constructors set
    ''' it.
    ''' </summary>
    Private m_strQBFilePath As String
    ''' <summary>
    ''' Application name passed to OpenConnection2. Only the desktop constructor sets it.
    ''' </summary>
    Private m_strQBIntegratedAppName As String

    ''' <summary>
    ''' Mode switch read by OpenConnection, CloseConnection and PostXML. It becomes True only in the
    ''' hosted constructor.
    ''' </summary>
    Private m_blnIsRecAccHosted As Boolean = False
    ''' <summary>
    ''' Hosted API settings built by the hosted constructor and exposed through APIConfig.
    ''' OpenConnection hands the current value to a new clsReckonAccountOAuthLogin, so a replacement
    ''' made after a login affects only later logins.
    ''' </summary>
    Private m_apiConfigure As QBAPIConfiguration
    ''' <summary>
    ''' Tokens set by OpenConnection in hosted mode, either from a fresh login or from the service
    ''' object's existing OAuthResponse.
    ''' </summary>
    Private m_apiTokens As QBTokens
    Private m_blnUseAdminCredential As Boolean = False

    Public Property APIConfig As QBAPIConfiguration
        Get
            Return m_apiConfigure
        End Get
        Set(value As QBAPIConfiguration)
            m_apiConfigure = value
        End Set
    End Property

    ''' <summary>
    ''' Desktop-mode constructor. It leaves m_blnIsRecAccHosted False and m_apiConfigure Nothing, so
    ''' OpenConnection and PostXML take their request-processor branches.
    ''' </summary>
    Public Sub New(strQBIntegratedAppName As String, strQBFilePath As String)
        m_strQBFilePath = strQBFilePath
        m_strQBIntegratedAppName = strQBIntegratedAppName
    End Sub

    ''' <summary>
    ''' Hosted-mode constructor. It copies the URLs, client credentials, subscription key and user
    ''' login into a new QBAPIConfiguration and sets hosted mode. It does not set
    ''' m_strQBIntegratedAppName.
    ''' </summary>
    Public Sub New(ByVal strAPIURL As String, ByVal strRedirectURL As String, ByVal strClientID As String, ByVal strClientSecret As String, ByVal strSubscriptionKey As String, ByVal strQBFilePath As String, ByVal strQBUsername As String, ByVal strPassword As String, Optional blnUseAdminCredential As Boolean = False)
        m_strQBFilePath = strQBFilePath

        m_apiConfigure = New QBAPIConfiguration()
        m_apiConfigure.APIURL = strAPIURL
        m_apiConfigure.RedirectURL = strRedirectURL
        m_apiConfigure.ClientID = strClientID
        m_apiConfigure.ClientSecret = strClientSecret
        m_apiConfigure.SubscriptionKey = strSubscriptionKey
        m_apiConfigure.Username = strQBUsername
        m_apiConfigure.Password = strPassword

        m_blnIsRecAccHosted = True
        m_blnUseAdminCredential = blnUseAdminCredential
    End Sub

    ''' <summary>
    ''' Collects the statusCode and statusMessage attributes of every child of the root's
    ''' QBXMLMsgsRs element and appends them to the ByRef outputs. Because it appends rather than
    ''' assigns, callers pass empty strings. A single response coded 0 yields "0", while two
    ''' responses coded 0 and 1 yield "01", which every caller comparing against "0" treats as
    ''' failure. LoadXml throws XmlException when the reply is not well-formed XML.
    ''' </summary>
    Public Sub GetResponseStatus(ByVal strXMLResponse As String, ByRef strStatusCode As String, ByRef strStatusMsg As String)
        Dim strErrMsg As String = ""
        Dim objXMLDoc As New XmlDocument
        objXMLDoc.LoadXml(strXMLResponse)

        ' The relative path matches only a direct child of the root element. If the element is
        ' absent, both outputs stay "", and callers then see a code that is neither "0" nor "500"
        ' and throw with an empty message.
        Dim objNodes As XmlNode = objXMLDoc.DocumentElement.SelectSingleNode("./QBXMLMsgsRs")

        If Not objNodes Is Nothing Then
            For Each objNode As XmlNode In objNodes.ChildNodes
                If Not objNode Is Nothing Then
                    ' Children are not filtered by element name, so every child element's status
                    ' attributes are concatenated, whatever the request type.
                    strStatusCode = strStatusCode & clsXML.GetNodeAttribute(objNode, "statusCode")
                    strStatusMsg = strStatusMsg & clsXML.GetNodeAttribute(objNode, "statusMessage")
                End If
            Next
        End If

    End Sub

    ''' <summary>
    ''' Converts any value with Convert.ToString, which turns Nothing into an empty string, then
    ''' escapes the five XML special characters, so "A&amp;B &lt;1&gt;" becomes "A&amp;amp;B
    ''' &amp;lt;1&amp;gt;". Every free-text value placed inside a request element goes through here.
    ''' Dates and amounts are formatted directly instead.
    ''' </summary>
    Private Shared Function XmlText(ByVal objValue As Object) As String
        Return System.Security.SecurityElement.Escape(Convert.ToString(objValue))
    End Function

    ''' <summary>
    ''' Gets the instance ready for PostXML and returns True whenever it does not throw. Exceptions
    ''' are rethrown to the caller. The default connection type is localQBD, and the argument is
    ''' used only in desktop mode.
    ''' </summary>
    Public Function OpenConnection(Optional ByVal qbConnectionType As QBXMLRP2Lib.QBXMLRPConnectionType = QBXMLRP2Lib.QBXMLRPConnectionType.localQBD) As Boolean
        Try
            If m_blnIsRecAccHosted Then
                ' A new service object is created on each call, so the reuse branch depends on
                ' what that object reports as its OAuthResponse when it is constructed.
                Dim objOAuthService As New clsReckonAccountOAuthService
                ' With no stored response, the method obtains an authorization code and exchanges
                ' it for tokens. It then records the tokens both on the service object and in
                ' m_apiTokens.
                If objOAuthService.OAuthResponse Is Nothing Then
                    Dim objOAuthLogin As New clsReckonAccountOAuthLogin(m_apiConfigure)
                    Dim qbToken As QBTokens = objOAuthLogin.GetAccessToken(objOAuthLogin.GetAuthorizationCode())

                    objOAuthService.OAuthResponse = qbToken
                    m_apiTokens = qbToken
                Else
                    m_apiTokens = objOAuthService.OAuthResponse
                End If
            Else
                ' The processor survives CloseConnection, so a reconnect reuses the same COM
                ' object and calls OpenConnection2 on it again.
                If m_QbXMLRP2 Is Nothing Then
                    m_QbXMLRP2 = New QBXMLRP2Lib.RequestProcessor2
                End If
                ' The application ID argument is an empty string, and only the stored application
                ' name identifies the caller.
                m_QbXMLRP2.OpenConnection2("", m_strQBIntegratedAppName, qbConnectionType)
            End If

            Return True
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Closes the desktop processor if one was ever created. In hosted mode there is nothing to
    ''' close and no Return statement runs, so the function yields Boolean's default value, False.
    ''' </summary>
    Public Function CloseConnection() As Boolean
        Try
            If m_blnIsRecAccHosted Then
            Else
                If Not m_QbXMLRP2 Is Nothing Then m_QbXMLRP2.CloseConnection()
                Return True
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    'Posts an XML request.  Returns XML response
    Public Function PostXML(ByVal strXMLRequest As String) As String
        ' Sends one request and always hands back XML text in either mode. This lets the lookup
        ' methods parse and check status without knowing which mode is active.
        Try
            Dim strXMLResponse As String = ""

            If m_blnIsRecAccHosted Then     'The user connecting to the hosted service depending on the company file path must be on the computer where the service is installed)
                strXMLResponse = PostXMLHosted(strXMLRequest)
                ' The hosted reply is JSON. The code treats its Data field as the XML reply and
                ' falls back to Message when Data is Nothing.
                Dim objResponse As QBHostedResponse = JsonConvert.DeserializeObject(Of QBHostedResponse)(strXMLResponse)
                Dim strErrMsg As String = objResponse.Message.ToString() & ""

                ' When Data is missing, a plain-text Message is wrapped in a one-node response so
                ' GetResponseStatus can still read a status. A message such as "Error: not found"
                ' becomes statusCode 999999, and the lookups throw it. A message without "Error"
                ' becomes statusCode 0, and a lookup then returns this synthetic document with no
                ' records. Both Contains tests are case-sensitive, so a message containing only
                ' "error" is given code 0.
                If objResponse.Data Is Nothing Then
                    If Not strErrMsg.Contains("QBXML") Then     'We assume that if the message is in QBXML format, then it is error
                        strXMLResponse = "<?xml version='1.0' ?>"
                        strXMLResponse += "<QBXML>"
                        strXMLResponse += "     <QBXMLMsgsRs>"
                        ' Escape replaces apostrophes with entities, so the message cannot close
                        ' the single-quoted statusMessage attribute early.
                        If strErrMsg.Contains("Error") Then
                            strXMLResponse += "         <CustomNode statusCode='999999' statusMessage='" & System.Security.SecurityElement.Escape(strErrMsg) & "'>"
                        Else
                            strXMLResponse += "         <CustomNode statusCode='0' statusMessage='" & System.Security.SecurityElement.Escape(strErrMsg) & "'>"
                        End If
                        strXMLResponse += "         </CustomNode>"
                        strXMLResponse += "     </QBXMLMsgsRs>"
                        strXMLResponse += "</QBXML>"
                    Else
                        ' A message that already contains QBXML text is returned as-is and is
                        ' parsed later like any other reply.
                        strXMLResponse = objResponse.Message
                    End If
                Else
                    strXMLResponse = objResponse.Data
                End If
            Else
                ' Desktop mode opens and closes a company-file session around this single request.
                strXMLResponse = PostXMLDesktop(strXMLRequest)
            End If

            Return strXMLResponse
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    'Posts an XML request.  Returns XML response
    Private Function PostXMLDesktop(ByVal strXMLRequest As String) As String
        ' Runs one request inside its own session. It calls BeginSession on the stored file path
        ' with qbFileOpenDoNotCare, passes the returned ticket to ProcessRequest, then ends that
        ' session. It needs m_QbXMLRP2 to have been opened by OpenConnection beforehand.
        Dim strXMLResponse As String = ""
        Dim sTicket As String = m_QbXMLRP2.BeginSession(m_strQBFilePath, QBXMLRP2Lib.QBFileMode.qbFileOpenDoNotCare)
        strXMLResponse = m_QbXMLRP2.ProcessRequest(sTicket, strXMLRequest)
        m_QbXMLRP2.EndSession((sTicket))

        Return strXMLResponse
    End Function

    ''' <summary>
    ''' Queries the company record with no filter. Status "0" returns the parsed reply, "500"
    ''' returns Nothing, and any other code throws an Exception carrying the concatenated status
    ''' messages. The other XmlDocument lookups below repeat this three-way outcome.
    ''' </summary>
    Public Function GetCompany() As XmlDocument
        Dim strXMLRequest As New StringBuilder
        Dim strResponseStatus As String = ""
        Dim strXMLResponse As String = ""

        Try
            With strXMLRequest
                ' Every request in this class starts with the same XML declaration and a
                ' processing instruction naming request version 6.1, followed by QBXML and
                ' QBXMLMsgsRq wrappers set to continueOnError.
                .Append("<?xml version=""1.0"" ?>")
                .Append("<?qbxml version=""6.1""?>")
                .Append("<QBXML>")
                .Append("<QBXMLMsgsRq onError=""continueOnError"">")
                ' GetResponseStatus never reads the requestID, so its value does not affect how
                ' the reply is handled.
                .Append("<CompanyQueryRq  requestID = ""1234abcd"">")
                .Append("</CompanyQueryRq >")
                .Append("</QBXMLMsgsRq>")
                .Append("</QBXML>")
            End With

            strXMLResponse = PostXML(strXMLRequest.ToString)

            Dim strStatusCode As String = ""
            Dim strStatusMsg As String = ""
            GetResponseStatus(strXMLResponse, strStatusCode, strStatusMsg)
            If strStatusCode <> "0" Then
                If strStatusCode = "500" Then
                    Return Nothing
                Else
                    Throw New Exception(strStatusMsg)
                End If
            Else
                Dim objXMLDoc As New XmlDocument
                objXMLDoc.LoadXml(strXMLResponse)

                Return objXMLDoc
            End If

        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Queries a sales tax code by exact FullName, with the name escaped through XmlText. Unlike
    ''' GetCompany, it parses the reply before the status check, so a reply that is not XML fails
    ''' with XmlException here before any status is read.
    ''' </summary>
    Public Function GetTaxRateByName(strName As String) As XmlDocument
        Dim strXMLRequest As New StringBuilder
        Dim strResponseStatus As String = ""
        Dim strXMLResponse As String = ""

        Try
            With strXMLRequest
                .Append("<?xml version=""1.0"" ?>")
                .Append("<?qbxml version=""6.1""?>")
                .Append("<QBXML>")
                .Append("<QBXMLMsgsRq onError=""continueOnError"">")
                ' As in the other lookups, the requestID is not read back by GetResponseStatus.
                .Append("<SalesTaxCodeQueryRq requestID = ""SXRlbVF1ZXJ5fDEyMA=="">")
                .Append("<FullName>")
                .Append(XmlText(strName))
                .Append("</FullName>")
                .Append("</SalesTaxCodeQueryRq>")
                .Append("</QBXMLMsgsRq>")
                .Append("</QBXML>")
            End With

            strXMLResponse = PostXML(strXMLRequest.ToString)

            Dim objResp As New XmlDocument
            objResp.LoadXml(strXMLResponse)

            Dim strStatusCode As String = ""
            Dim strStatusMsg As String = ""
            GetResponseStatus(strXMLResponse, strStatusCode, strStatusMsg)
            ' The outcome follows GetCompany's pattern: "0" returns the document parsed above,
            ' "500" returns Nothing, and any other code throws.
            If strStatusCode <> "0" Then
                If strStatusCode = "500" Then
                    Return Nothing
                Else
                    Throw New Exception(strStatusMsg)
                End If
            Else
                Return objResp
            End If

        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' Looks up a customer by exact FullName and follows GetCompany's status handling. An unmatched
    ''' name produces whatever status the reply carries, so whether the caller gets Nothing or an
    ''' exception depends on that code.
    ''' </summary>
    Public Function GetCustomerByName(strName As String) As XmlDocument
        Dim strXMLRequest As New StringBuilder
        Dim strResponseStatus As String = ""
        Dim strXMLResponse As String = ""

        Try
            With strXMLRequest
                .Append("<?xml version=""1.0"" ?>")
                .Append("<?qbxml version=""6.1""?>")
                .Append("<QBXML>")
                .Append("<QBXMLMsgsRq onError=""continueOnError"">")
                .Append("<CustomerQueryRq requestID = ""1234abcd"">")
                .Append("<FullName>")
                .Append(XmlText(strName))
                .Append("</FullName>")
                .Append("</CustomerQueryRq>")
                .Append("</QBXMLMsgsRq>")
                .Append("</QBXML>")
            End With

            strXMLResponse = PostXML(strXMLRequest.ToString)

            Dim strStatusCode As String = ""
            Dim strStatusMsg As String = ""
            GetResponseStatus(strXMLResponse, strStatusCode, strStatusMsg)
            If strStatusCode <> "0" Then
                If strStatusCode = "500" Then
                    Return Nothing
                Else
                    Throw New Exception(strStatusMsg)
                End If
            Else
                Dim objXMLDoc As New XmlDocument
                objXMLDoc.LoadXml(strXMLResponse)

                Return objXMLDoc
            End If

        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Looks up a supplier by sending a VendorQueryRq filtered on FullName, with GetCompany's
    ''' status handling.
    ''' </summary>
    Public Function GetSupplierByName(strName As String) As XmlDocument
        Dim strXMLRequest As New StringBuilder
        Dim strResponseStatus As String = ""
        Dim strXMLResponse As String = ""

        Try
            With strXMLRequest
                .Append("<?xml version=""1.0"" ?>")
                .Append("<?qbxml version=""6.1""?>")
                .Append("<QBXML>")
                .Append("<QBXMLMsgsRq onError=""continueOnError"">")
                .Append("<VendorQueryRq  requestID = ""1234abcd"">")
                .Append("<FullName>")
                .Append(XmlText(strName))
                .Append("</FullName>")
                .Append("</VendorQueryRq >")
                .Append("</QBXMLMsgsRq>")
                .Append("</QBXML>")
            End With

            strXMLResponse = PostXML(strXMLRequest.ToString)

            Dim strStatusCode As String = ""
            Dim strStatusMsg As String = ""
            GetResponseStatus(strXMLResponse, strStatusCode, strStatusMsg)
            If strStatusCode <> "0" Then
                If strStatusCode = "500" Then
                    Return Nothing
                Else
                    Throw New Exception(strStatusMsg)
                End If
            Else
                Dim objXMLDoc As New XmlDocument
                objXMLDoc.LoadXml(strXMLResponse)

                Return objXMLDoc
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Looks up an item by sending the code as FullName in an ItemQueryRq. Like GetTaxRateByName,
    ''' it parses the reply before reading the status.
    ''' </summary>
    Public Function GetItemByCode(strCode As String) As XmlDocument
        Dim strXMLRequest As New StringBuilder
        Dim strResponseStatus As String = ""
        Dim strXMLResponse As String = ""

        Try
            With strXMLRequest
                .Append("<?xml version=""1.0"" ?>")
                .Append("<?qbxml version=""6.1""?>")
                .Append("<QBXML>")
                .Append("<QBXMLMsgsRq onError=""continueOnError"">")
                .Append("<ItemQueryRq requestID = ""SXRlbVF1ZXJ5fDEyMA=="">")
                .Append("<FullName>")
                .Append(XmlText(strCode))
                .Append("</FullName>")
                .Append("</ItemQueryRq>")
                .Append("</QBXMLMsgsRq>")
                .Append("</QBXML>")
            End With

            strXMLResponse = PostXML(strXMLRequest.ToString)

            Dim objResp As New XmlDocument
            objResp.LoadXml(strXMLResponse)

            Dim strStatusCode As String = ""
            Dim strStatusMsg As String = ""
            GetResponseStatus(strXMLResponse, strStatusCode, strStatusMsg)
            If strStatusCode <> "0" Then
                If strStatusCode = "500" Then
                    Return Nothing
                Else
                    Throw New Exception(strStatusMsg)
                End If
            Else
                Return objResp
            End If

        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Queries invoices with no filter and returns the raw reply string instead of a document.
    ''' Instead of reading statusCode, it throws with the whole reply as the message whenever the
    ''' text "Error" appears anywhere in it. This also happens when a returned field merely contains
    ''' that word.
    ''' </summary>
    Public Function GetInvoice() As String
        Dim strXMLRequest As New StringBuilder
        Dim strResponseStatus As String = ""
        Dim strXMLResponse As String = ""

        Try
            With strXMLRequest
                .Append("<?xml version=""1.0"" ?>")
                .Append("<?qbxml version=""6.1""?>")
                .Append("<QBXML>")
                .Append("<QBXMLMsgsRq onError=""continueOnError"">")
                .Append("<InvoiceQueryRq requestID = ""2"">")

                .Append("</InvoiceQueryRq>")
                .Append("</QBXMLMsgsRq>")
                .Append("</QBXML>")
            End With

            strXMLResponse = PostXML(strXMLRequest.ToString)

        Catch ex As Exception
            Throw ex
        End Try

        ' This check sits outside the Try block, so its exception goes straight to the caller.
        ' InStr without a compare argument follows the project's Option Compare setting.
        If InStr(strXMLResponse, "Error") > 0 Then
            Throw New Exception(strXMLResponse)
        Else
            Return strXMLResponse
        End If
    End Function

    ''' <summary>
    ''' Same as the unfiltered GetInvoice, but limited to one RefNumber. The value is escaped, so
    ''' numbers containing &amp; or &lt; are sent intact.
    ''' </summary>
    Public Function GetInvoice(ByVal strInvoiceNo As String) As String
        Dim strXMLRequest As New StringBuilder
        Dim strResponseStatus As String = ""
        Dim strXMLResponse As String = ""

        Try
            With strXMLRequest
                .Append("<?xml version=""1.0"" ?>")
                .Append("<?qbxml version=""6.1""?>")
                .Append("<QBXML>")
                .Append("<QBXMLMsgsRq onError=""continueOnError"">")
                .Append("<InvoiceQueryRq requestID = ""2"">")

                .Append("<RefNumber>")
                .Append(XmlText(strInvoiceNo))
                .Append("</RefNumber>")
                .Append("</InvoiceQueryRq>")
                .Append("</QBXMLMsgsRq>")
                .Append("</QBXML>")
            End With

            strXMLResponse = PostXML(strXMLRequest.ToString)

        Catch ex As Exception
            Throw ex
        End Try

        If InStr(strXMLResponse, "Error") > 0 Then
            Throw New Exception(strXMLResponse)
        Else
            Return strXMLResponse
        End If
    End Function

    ''' <summary>
    ''' Builds a single InvoiceAddRq from the header and its line items and returns PostXML's raw
    ''' reply without checking the status, so the caller must inspect the statusCode itself.
    ''' IsTaxIncluded is written from Boolean.ToString lowered, giving "true" or "false".
    ''' </summary>
    Public Function ImportInvoice(objInvoice As QBInvoice) As String
        Dim strXMLRequest As New StringBuilder
        Dim strXMLResponse As String = ""
        Try
            With strXMLRequest
                .Append("<?xml version=""1.0"" ?>")
                .Append("<?qbxml version=""6.1""?>")
                .Append("<QBXML>")
                .Append("   <QBXMLMsgsRq onError=""continueOnError"">")
                .Append("       <InvoiceAddRq requestID = ""2"">")
                .Append("           <InvoiceAdd>")
                .Append("               <CustomerRef>")
                .Append("                   <FullName>" & XmlText(objInvoice.CustomerName) & "</FullName>")
                .Append("               </CustomerRef>")
                ' Dates are written as a four-digit year, a two-digit month and a two-digit day
                ' joined by hyphens, whatever the current culture's date format.
                .Append("               <TxnDate>" & objInvoice.Date.ToString("yyyy-MM-dd") & "</TxnDate>")
                .Append("               <RefNumber>" & XmlText(objInvoice.Number) & "</RefNumber>")
                .Append("               <BillAddress>")
                .Append("                   <Addr1>" & XmlText(objInvoice.BillingAddress.Addr1) & "</Addr1>")
                .Append("                   <City>" & XmlText(objInvoice.BillingAddress.City) & "</City>")
                .Append("                   <State>" & XmlText(objInvoice.BillingAddress.State) & "</State>")
                .Append("                   <PostalCode>" & XmlText(objInvoice.BillingAddress.PostalCode) & "</PostalCode>")
                .Append("                   <Country>" & XmlText(objInvoice.BillingAddress.Country) & "</Country>")
                .Append("               </BillAddress>")
                .Append("               <PONumber>" & XmlText(objInvoice.PONumber) & "</PONumber>")
                ' DueDate is nullable. When it has no value the element is left out entirely
                ' rather than sent empty.
                If objInvoice.DueDate.HasValue Then .Append("               <DueDate>" & objInvoice.DueDate.Value.ToString("yyyy-MM-dd") & "</DueDate>")
                .Append("               <Memo>" & XmlText(objInvoice.Memo) & "</Memo>")
                'Many Sales tax countries/regions in the world (including Canada and Australia) actually include taxes inside the prices. You have to look at your prices and discern whether your prices are inclusive or exclusive.
                '    For example, In Australia the prices are always inclusive of a 10% GST. So a $10 item is actually $9.09 + $.91 GST.
                '    In Canada, some provinces have HST (an addition of say 13% to the cost of the item).
                '    If your prices are inclusive set this value to True. Otherwise you should set this to false or not even enter this field.
                .Append("               <IsTaxIncluded>" & objInvoice.TaxInclusive.ToString.ToLower & "</IsTaxIncluded>")

                ' Writes one InvoiceLineAdd per line item, in list order. An empty list produces
                ' an invoice header with no lines. Amount is formatted with two decimals, so 12.5
                ' becomes "12.50" and 3.456 becomes "3.46". Quantity uses the default
                ' number-to-string conversion of the & operator. The tax code is always written,
                ' and a Nothing code becomes an empty FullName via XmlText.
                For Each objLineItem As QBInvoiceLineItem In objInvoice.LineItems
                    .Append("               <InvoiceLineAdd>")
                    .Append("                   <ItemRef>")
                    .Append("                       <FullName>" & XmlText(objLineItem.ItemCode) & "</FullName>")
                    .Append("                   </ItemRef>")
                    .Append("                   <Desc>" & XmlText(objLineItem.Description) & "</Desc>")
                    .Append("                   <Quantity>" & objLineItem.Quantity & "</Quantity>")
                    .Append("                   <Amount>" & Format(objLineItem.Amount, "0.00") & "</Amount>")
                    .Append("                   <SalesTaxCodeRef>")
                    .Append("                       <FullName>" & XmlText(objLineItem.TaxCode) & "</FullName>")
                    .Append("                   </SalesTaxCodeRef>")
                    .Append("               </InvoiceLineAdd>")
                Next

                .Append("           </InvoiceAdd>")
                .Append("       </InvoiceAddRq>")
                .Append("   </QBXMLMsgsRq>")
                .Append("</QBXML>")
            End With
            strXMLResponse = PostXML(strXMLRequest.ToString)
        Catch ex As Exception
            Throw ex
        End Try

        Return strXMLResponse
    End Function

    ''' <summary>
    ''' Queries one purchase order by RefNumber and asks for its line items and linked transactions.
    ''' It uses the same "Error" substring rule as GetInvoice and returns the raw reply.
    ''' </summary>
    Public Function GetPurchaseOrder(ByVal strPONo As String) As String
        Dim strXMLRequest As New StringBuilder
        Dim strResponseStatus As String = ""
        Dim strXMLResponse As String = ""

        Try
            With strXMLRequest
                .Append("<?xml version=""1.0"" ?>")
                .Append("<?qbxml version=""6.1""?>")
                .Append("<QBXML>")
                .Append("<QBXMLMsgsRq onError=""continueOnError"">")
                .Append("<PurchaseOrderQueryRq requestID = ""2"">")
                .Append("<RefNumber>")
                .Append(XmlText(strPONo))
                .Append("</RefNumber>")
                .Append("<IncludeLineItems>true</IncludeLineItems>")
                .Append("<IncludeLinkedTxns>true</IncludeLinkedTxns>")
                .Append("</PurchaseOrderQueryRq>")
                .Append("</QBXMLMsgsRq>")
                .Append("</QBXML>")
            End With

            strXMLResponse = PostXML(strXMLRequest.ToString)

        Catch ex As Exception
            Throw ex
        End Try

        If InStr(strXMLResponse, "Error") > 0 Then
            Throw New Exception(strXMLResponse)
        Else
            Return strXMLResponse
        End If
    End Function

    ''' <summary>
    ''' Builds a single PurchaseOrderAddRq and returns the raw reply unchecked. SupplierName goes to
    ''' VendorRef, the ShipAddress block is filled from objPO.BillingAddress, DeliveryDate is always
    ''' written as ExpectedDate, and Reference is sent as VendorMsg.
    ''' </summary>
    Public Function ImportPurchaseOrder(ByVal objPO As QBPurchaseOrder) As String
        Dim strXMLRequest As New StringBuilder
        Dim strXMLResponse As String = ""
        Try
            With strXMLRequest
                .Append("<?xml version=""1.0"" ?>")
                .Append("<?qbxml version=""6.1""?>")
                .Append("<QBXML>")
                .Append("   <QBXMLMsgsRq onError=""continueOnError"">")
                .Append("       <PurchaseOrderAddRq requestID = ""3"">")
                .Append("           <PurchaseOrderAdd>")
                .Append("               <VendorRef>")
                .Append("                   <FullName>" & XmlText(objPO.SupplierName) & "</FullName>")
                .Append("               </VendorRef>")
                .Append("               <TxnDate>" & objPO.Date.ToString("yyyy-MM-dd") & "</TxnDate>")
                .Append("               <RefNumber>" & XmlText(objPO.Number) & "</RefNumber>")
                .Append("               <ShipAddress>")
                .Append("                   <Addr1>" & XmlText(objPO.BillingAddress.Addr1) & "</Addr1>")
                .Append("                   <City>" & XmlText(objPO.BillingAddress.City) & "</City>")
                .Append("                   <State>" & XmlText(objPO.BillingAddress.State) & "</State>")
                .Append("                   <PostalCode>" & XmlText(objPO.BillingAddress.PostalCode) & "</PostalCode>")
                .Append("                   <Country>" & XmlText(objPO.BillingAddress.Country) & "</Country>")
                .Append("               </ShipAddress>")
                .Append("               <ExpectedDate>" & objPO.DeliveryDate.ToString("yyyy-MM-dd") & "</ExpectedDate>")
                .Append("               <Memo>" & XmlText(objPO.Memo) & "</Memo>")
                .Append("               <VendorMsg>" & XmlText(objPO.Reference) & "</VendorMsg>")
                'Many Sales tax countries/regions in the world (including Canada and Australia) actually include taxes inside the prices. You have to look at your prices and discern whether your prices are inclusive or exclusive.
                '    For example, In Australia the prices are always inclusive of a 10% GST. So a $10 item is actually $9.09 + $.91 GST.
                '    In Canada, some provinces have HST (an addition of say 13% to the cost of the item).
                '    If your prices are inclusive set this value to True. Otherwise you should set this to false or not even enter this field.
                .Append("               <IsTaxIncluded>" & objPO.TaxInclusive.ToString.ToLower & "</IsTaxIncluded>")

                ' A line gets a CustomerRef only when JobName is not Nothing, and an empty string
                ' still writes an empty FullName. SalesTaxCodeRef is always written on these
                ' lines, and a Nothing TaxCode becomes an empty FullName.
                For Each objLineItem As QBPurchaseOrderLineItem In objPO.LineItems
                    .Append("               <PurchaseOrderLineAdd>")
                    .Append("                   <ItemRef>")
                    .Append("                       <FullName>" & XmlText(objLineItem.ItemCode) & "</FullName>")
                    .Append("                   </ItemRef>")
                    .Append("                   <Desc>" & XmlText(objLineItem.Description) & "</Desc>")
                    .Append("                   <Quantity>" & objLineItem.Quantity & "</Quantity>")
                    .Append("                   <Amount>" & Format(objLineItem.Amount, "0.00") & "</Amount>")
                    If objLineItem.JobName IsNot Nothing Then
                        .Append("                   <CustomerRef>")
                        .Append("                       <FullName>" & XmlText(objLineItem.JobName) & "</FullName>")
                        .Append("                   </CustomerRef>")
                    End If
                    .Append("                   <SalesTaxCodeRef>")
                    .Append("                       <FullName>" & XmlText(objLineItem.TaxCode) & "</FullName>")
                    .Append("                   </SalesTaxCodeRef>")
                    .Append("               </PurchaseOrderLineAdd>")
                Next
                .Append("           </PurchaseOrderAdd>")
                .Append("       </PurchaseOrderAddRq>")
                .Append("   </QBXMLMsgsRq>")
                .Append("</QBXML>")
            End With

            strXMLResponse = PostXML(strXMLRequest.ToString)

        Catch ex As Exception
            Throw ex
        End Try

        Return strXMLResponse
    End Function

    ''' <summary>
    ''' Builds a single BillAddRq from a QBBill, despite the parameter name objPO, and returns the
    ''' raw reply unchecked. Unlike the invoice, DueDate here is always written, and there is no
    ''' address, memo or vendor-message element.
    ''' </summary>
    Public Function ImportBill(ByVal objPO As QBBill) As String
        Dim strXMLRequest As New StringBuilder
        Dim strXMLResponse As String = ""

        Try
            With strXMLRequest
                .Append("<?xml version=""1.0"" ?>")
                .Append("<?qbxml version=""6.1""?>")
                .Append("<QBXML>")
                .Append("   <QBXMLMsgsRq onError=""continueOnError"">")
                .Append("       <BillAddRq requestID = ""2"">")
                .Append("           <BillAdd>")
                .Append("               <VendorRef>")
                .Append("                   <FullName>" & XmlText(objPO.SupplierName) & "</FullName>")
                .Append("               </VendorRef>")
                .Append("               <TxnDate>" & objPO.Date.ToString("yyyy-MM-dd") & "</TxnDate>")
                .Append("               <DueDate>" & objPO.DueDate.ToString("yyyy-MM-dd") & "</DueDate>")
                .Append("               <RefNumber>" & XmlText(objPO.Number) & "</RefNumber>")
                'Many Sales tax countries/regions in the world (including Canada and Australia) actually include taxes inside the prices. You have to look at your prices and discern whether your prices are inclusive or exclusive.
                '    For example, In Australia the prices are always inclusive of a 10% GST. So a $10 item is actually $9.09 + $.91 GST.
                '    In Canada, some provinces have HST (an addition of say 13% to the cost of the item).
                '    If your prices are inclusive set this value to True. Otherwise you should set this to false or not even enter this field.
                .Append("               <IsTaxIncluded>" & objPO.TaxInclusive.ToString.ToLower & "</IsTaxIncluded>")

                ' Bill lines use ItemLineAdd, and their job reference is optional in the same way
                ' as on purchase-order lines.
                For Each objLineItem As QBBillLineItem In objPO.LineItems
                    .Append("               <ItemLineAdd>")
                    .Append("                   <ItemRef>")
                    .Append("                       <FullName>" & XmlText(objLineItem.ItemCode) & "</FullName>")
                    .Append("                   </ItemRef>")
                    .Append("                   <Desc>" & XmlText(objLineItem.Description) & "</Desc>")
                    .Append("                   <Quantity>" & objLineItem.Quantity & "</Quantity>")
                    .Append("                   <Amount>" & Format(objLineItem.Amount, "0.00") & "</Amount>")
                    If objLineItem.JobName IsNot Nothing Then
                        .Append("                   <CustomerRef>")
                        .Append("                       <FullName>" & XmlText(objLineItem.JobName) & "</FullName>")
                        .Append("                   </CustomerRef>")
                    End If
                    ' Unlike purchase-order lines, a bill line leaves out SalesTaxCodeRef
                    ' altogether when TaxCode is Nothing.
                    If objLineItem.TaxCode IsNot Nothing Then
                        .Append("                   <SalesTaxCodeRef>")
                        .Append("                       <FullName>" & XmlText(objLineItem.TaxCode) & "</FullName>")
                        .Append("                   </SalesTaxCodeRef>")
                    End If
                    .Append("               </ItemLineAdd>")
                Next
                .Append("           </BillAdd>")
                .Append("       </BillAddRq>")
                .Append("   </QBXMLMsgsRq>")
                .Append("</QBXML>")

            End With

            strXMLResponse = PostXML(strXMLRequest.ToString)

        Catch ex As Exception
            Throw ex
        End Try

        Return strXMLResponse
    End Function

    ''' <summary>
    ''' Looks up an employee by exact FullName with the same status handling as GetCompany.
    ''' </summary>
    Public Function GetEmployeeByName(strName As String) As XmlDocument
        Dim strXMLRequest As New StringBuilder
        Dim strResponseStatus As String = ""
        Dim strXMLResponse As String = ""

        Try
            With strXMLRequest
                .Append("<?xml version=""1.0"" ?>")
                .Append("<?qbxml version=""6.1""?>")
                .Append("<QBXML>")
                .Append("<QBXMLMsgsRq onError=""continueOnError"">")
                .Append("<EmployeeQueryRq  requestID = ""1234abcd"">")
                .Append("<FullName>")
                .Append(XmlText(strName))
                .Append("</FullName>")
                .Append("</EmployeeQueryRq >")
                .Append("</QBXMLMsgsRq>")
                .Append("</QBXML>")
            End With

            strXMLResponse = PostXML(strXMLRequest.ToString)

            Dim strStatusCode As String = ""
            Dim strStatusMsg As String = ""
            GetResponseStatus(strXMLResponse, strStatusCode, strStatusMsg)
            If strStatusCode <> "0" Then
                If strStatusCode = "500" Then
                    Return Nothing
                Else
                    Throw New Exception(strStatusMsg)
                End If
            Else
                Dim objXMLDoc As New XmlDocument
                objXMLDoc.LoadXml(strXMLResponse)

                Return objXMLDoc
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Looks up a payroll wage item by exact FullName with the same status handling as GetCompany.
    ''' </summary>
    Public Function GetPayrollItemWageByName(strName As String) As XmlDocument
        Dim strXMLRequest As New StringBuilder
        Dim strResponseStatus As String = ""
        Dim strXMLResponse As String = ""

        Try
            With strXMLRequest
                .Append("<?xml version=""1.0"" ?>")
                .Append("<?qbxml version=""6.1""?>")
                .Append("<QBXML>")
                .Append("<QBXMLMsgsRq onError=""continueOnError"">")
                .Append("<PayrollItemWageQueryRq  requestID = ""1234abcd"">")
                .Append("<FullName>")
                .Append(XmlText(strName))
                .Append("</FullName>")
                .Append("</PayrollItemWageQueryRq >")
                .Append("</QBXMLMsgsRq>")
                .Append("</QBXML>")
            End With

            strXMLResponse = PostXML(strXMLRequest.ToString)

            Dim strStatusCode As String = ""
            Dim strStatusMsg As String = ""
            GetResponseStatus(strXMLResponse, strStatusCode, strStatusMsg)
            If strStatusCode <> "0" Then
                If strStatusCode = "500" Then
                    Return Nothing
                Else
                    Throw New Exception(strStatusMsg)
                End If
            Else
                Dim objXMLDoc As New XmlDocument
                objXMLDoc.LoadXml(strXMLResponse)

                Return objXMLDoc
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Sends one TimeTrackingAddRq per line item, all inside a single message and all reusing
    ''' requestID "26". The employee and customer come from the header, so only the date, duration,
    ''' payroll item and billable status vary between lines. An empty LineItems list sends a message
    ''' block containing no requests. The raw reply is returned without a status check.
    ''' </summary>
    Public Function ImportTimesheet(ByVal objTimesheet As QBTimesheet) As String
        Dim strXMLRequest As New StringBuilder
        Dim strXMLResponse As String = ""
        Try
            With strXMLRequest
                .Append("<?xml version=""1.0"" ?>")
                .Append("<?qbxml version=""6.1""?>")
                .Append("<QBXML>")
                .Append("   <QBXMLMsgsRq onError=""continueOnError"">")
                For Each objLineItem As QBTimesheetLineItem In objTimesheet.LineItems
                    .Append("       <TimeTrackingAddRq requestID = ""26"">")
                    .Append("           <TimeTrackingAdd>")
                    .Append("               <TxnDate>" & objLineItem.Date.ToString("yyyy-MM-dd") & "</TxnDate>")
                    .Append("               <EntityRef>")
                    .Append("                   <FullName>" & XmlText(objTimesheet.EmployeeName) & "</FullName>")
                    .Append("               </EntityRef>")
                    .Append("               <CustomerRef>")
                    .Append("                   <FullName>" & XmlText(objTimesheet.CustomerName) & "</FullName>")
                    .Append("               </CustomerRef>")
                    ' Duration is written as an ISO 8601 time span holding only minutes, so a line
                    ' with Duration 90 sends "PT0H90M0S". The hour and second fields are always
                    ' zero.
                    .Append("               <Duration>" & "PT0H" & objLineItem.Duration & "M0S" & "</Duration>")
                    .Append("               <PayrollItemWageRef>")
                    .Append("                   <FullName>" & XmlText(objLineItem.PayrollItemName) & "</FullName>")
                    .Append("               </PayrollItemWageRef>")
                    ' BillableStatus receives Billable.ToString exactly as produced. Unlike
                    ' IsTaxIncluded, no lowercasing is applied.
                    .Append("               <BillableStatus>" & objLineItem.Billable.ToString & "</BillableStatus>")
                    .Append("           </TimeTrackingAdd>")
                    .Append("       </TimeTrackingAddRq>")
                Next
                .Append("   </QBXMLMsgsRq>")
                .Append("</QBXML>")
            End With

            strXMLResponse = PostXML(strXMLRequest.ToString)

        Catch ex As Exception
            Throw ex
        End Try

        Return strXMLResponse
    End Function
End Class
