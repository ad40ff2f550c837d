' Reads an XML attribute's text from a node, returning an empty string when the node has no
' attribute by that name.
Imports System.Xml

Public Class clsXML

    Public Shared Function GetNodeAttribute(objXMLNode As XmlNode, strAttributeName As String) As String
        Dim strValue As String = ""
        Dim objAttribute As XmlAttribute = objXMLNode.Attributes(strAttributeName)
        If Not (objAttribute Is Nothing) Then
            strValue = objAttribute.InnerText
        End If
        Return strValue
    End Function

End Class
