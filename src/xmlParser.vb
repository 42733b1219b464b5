' Wraps an XmlDocument loaded from one file. It offers XPath lookups, reads of the first element
' with a given tag, attribute reads into a Hashtable, and writes that save back to the same file.
' A failed load is only logged, so later lookups run against an empty document.
Imports System.Xml
Public Class xmlParser
    Private xmld As XmlDocument = New XmlDocument
    Private file As String
    Sub New(ByVal file As String)
        Me.file = file
        ' With no resolver, Load does not fetch external DTDs or entities.
        xmld.XmlResolver = Nothing
        Try
            xmld.Load(Me.file)
        Catch e As Exception
            Debug.WriteLine(e.ToString())
        End Try
    End Sub
    Public Function getNodeList(ByVal xpath As String) As ArrayList
        Dim existing As New ArrayList
        Dim n As XmlNode
        Dim nodes As XmlNodeList = xmld.SelectNodes(xpath)
        For Each n In nodes
            existing.Add(n)
        Next
        Return existing
    End Function
    Public Function getNode(ByVal xpath As String) As XmlNode
        Return xmld.SelectSingleNode(xpath)
    End Function

    Public Function readVal(ByVal name As String) As String
        Try
            ' Only the first element with this tag is read; if none exists, the error is logged
            ' and Nothing is returned.
            Return xmld.GetElementsByTagName(name).Item(0).InnerText
        Catch e As Exception
            Debug.WriteLine(e.ToString)
        End Try
    End Function
    Public Function setVal(ByVal name As String, ByVal value As String,
        Optional ByVal attribute As String = "")
        ' Writes to the first element with this tag, into the named attribute when one is given,
        ' otherwise as its text. Every call then saves the whole document to the loaded path.
        Dim n As XmlNode = xmld.GetElementsByTagName(name)(0)
        If attribute.Length > 0 Then
            n.Attributes(attribute).Value = value
        Else
            n.InnerText = value
        End If
        Try
            ' possibly place everytime an item is added
            ' save config
            xmld.Save(file)
        Catch e As Exception
            ' fix to stop erors from coming up
        End Try
    End Function
    ' read all attributes of a given node and store them in a hash
    ' pass the name of the node
    Public Function readAttrs(ByVal name As String) As Hashtable
        Dim att As XmlAttributeCollection
        Dim attribute As XmlAttribute
        Dim ht As Hashtable
        Try
            ' If the element is missing, the exception comes before ht is created, so Nothing is
            ' returned.
            att = xmld.GetElementsByTagName(name).Item(0).Attributes
            ht = New Hashtable
            For Each attribute In att
                ht.Add(attribute.Name, attribute.Value)
            Next
        Catch e As Exception
            Debug.WriteLine("readAttrs: " & e.ToString)
        End Try
        Return ht
    End Function

End Class
