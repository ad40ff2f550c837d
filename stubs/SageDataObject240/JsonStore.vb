' Stand-in helper shared by both Sage 50 stand-ins (SageDataObject240 and, linked in, PAYSDOLib): reading the records of a company's JSON file and checking its users.
Imports Newtonsoft.Json.Linq

Namespace StandIn.SageJson

    ''' <summary>Base of each company store: field and list reads on JSON records, and the sign-in check against "Users".</summary>
    Friend MustInherit Class JsonStore

        Protected Sub New()
        End Sub

        ''' <summary>The field's text (name ignoring case), or "" when the record or field is missing or null.</summary>
        Friend Shared Function Text(objRecord As JObject, strName As String) As String
            If objRecord Is Nothing Then Return ""
            Dim objToken As JToken = objRecord.GetValue(strName, StringComparison.OrdinalIgnoreCase)
            If objToken Is Nothing OrElse objToken.Type = JTokenType.Null Then Return ""
            Return objToken.ToString()
        End Function

        ''' <summary>The objects of the record's named array (empty when missing); changes to them change the record.</summary>
        Friend Shared Function List(objRecord As JObject, strName As String) As List(Of JObject)
            Dim lstRecords As New List(Of JObject)
            Dim objArray As JArray = TryCast(objRecord.GetValue(strName, StringComparison.OrdinalIgnoreCase), JArray)
            If objArray Is Nothing Then Return lstRecords
            For Each objToken As JToken In objArray
                Dim objItem As JObject = TryCast(objToken, JObject)
                If objItem IsNot Nothing Then lstRecords.Add(objItem)
            Next
            Return lstRecords
        End Function

        ''' <summary>True when "Users" holds the name (ignoring case) with exactly this password.</summary>
        Friend Shared Function CheckUser(objCompany As JObject, strUser As String, strPassword As String) As Boolean
            For Each objUser As JObject In List(objCompany, "Users")
                If String.Equals(Text(objUser, "Name"), If(strUser, ""), StringComparison.OrdinalIgnoreCase) AndAlso
                   Text(objUser, "Password") = If(strPassword, "") Then Return True
            Next
            Return False
        End Function

    End Class

End Namespace
