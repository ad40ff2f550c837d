' Stand-in for Xero.Api (older Xero OAuth 1.0 library): validates and appends created documents (contact must exist, document numbers unique per type) to the organisation's JSON files.
Imports Newtonsoft.Json.Linq
Imports StandIn.XeroStore
Imports Xero.Api.Infrastructure.Exceptions
Imports Xero.Api.Infrastructure.Model

Namespace StandIn.XeroApi

    Friend Module DocumentStore

        Private Function NewError(strMessage As String) As ValidationError
            Return New ValidationError With {.Message = strMessage}
        End Function

        ''' <summary>
        ''' Checks each new document (its Contact must name a stored contact by ContactID or, failing
        ''' that, by Name; when strNumberName is given its number must be unique among stored and new
        ''' documents of the same Type), then gives each a fresh id, appends them all and rewrites the
        ''' file under its lock. Any problem: ValidationException with one ValidationError each, and nothing is stored.
        ''' </summary>
        Friend Function CreateDocuments(objStore As OrgStore, strEntity As String, strIdName As String, strNumberName As String,
                                        strNumberLabel As String, colNew As List(Of JObject)) As List(Of JObject)
            objStore.Modify(strEntity, Sub(colRecords) AddDocuments(objStore, colRecords, strIdName, strNumberName, strNumberLabel, colNew))
            Return colNew
        End Function

        Private Sub AddDocuments(objStore As OrgStore, colRecords As JArray, strIdName As String, strNumberName As String,
                                 strNumberLabel As String, colNew As List(Of JObject))
            Dim colContacts As List(Of JObject) = objStore.ReadList("Contacts").OfType(Of JObject)().ToList()
            Dim colSeen As List(Of JObject) = colRecords.OfType(Of JObject)().ToList()
            Dim colErrors As New List(Of ValidationError)

            For Each objDoc As JObject In colNew
                Dim objRef As JObject = ObjOf(objDoc, "Contact")
                Dim guiContact As Guid? = GuidOf(objRef, "ContactID")
                Dim strContact As String = Str(objRef, "Name")
                If objRef Is Nothing OrElse (Not guiContact.HasValue AndAlso String.IsNullOrEmpty(strContact)) Then
                    colErrors.Add(NewError("A Contact must be specified for this type of transaction"))
                Else
                    Dim objContact As JObject
                    If guiContact.HasValue Then
                        objContact = colContacts.FirstOrDefault(Function(c) GuidOf(c, "ContactID").Equals(guiContact))
                    Else
                        objContact = colContacts.FirstOrDefault(Function(c) String.Equals(Str(c, "Name"), strContact, StringComparison.OrdinalIgnoreCase))
                    End If
                    If objContact Is Nothing Then
                        colErrors.Add(NewError("The contact '" & If(strContact, guiContact.ToString()) & "' does not exist in this organisation."))
                    Else
                        Dim objStored As New JObject
                        Put(objStored, "ContactID", GuidOf(objContact, "ContactID"))
                        Put(objStored, "Name", Str(objContact, "Name"))
                        objDoc("Contact") = objStored
                    End If
                End If

                If strNumberName IsNot Nothing Then
                    Dim strNumber As String = Str(objDoc, strNumberName)
                    Dim strType As String = Str(objDoc, "Type")
                    If Not String.IsNullOrEmpty(strNumber) AndAlso colSeen.Any(Function(r) String.Equals(Str(r, "Type"), strType, StringComparison.OrdinalIgnoreCase) AndAlso
                                                                                        String.Equals(Str(r, strNumberName), strNumber, StringComparison.OrdinalIgnoreCase)) Then
                        colErrors.Add(NewError(strNumberLabel & " # must be unique."))
                    End If
                End If
                colSeen.Add(objDoc)
            Next
            If colErrors.Count > 0 Then Throw New ValidationException(colErrors)

            For Each objDoc As JObject In colNew
                objDoc.AddFirst(New JProperty(strIdName, Guid.NewGuid().ToString("D")))
                colRecords.Add(objDoc)
            Next
        End Sub

    End Module

End Namespace
