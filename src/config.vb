Option Strict On
Imports System.Xml

''' <summary>
''' Config reads values through an xmlParser over one file and saves them back to that same file
''' with writeConfig.
''' </summary>
Public Class Config
    Private settings As New Hashtable
    Private xml As xmlParser
    Private file As String

    Public Sub New(ByVal file As String)
        Me.file = file
        xml = New xmlParser(file)
    End Sub

    Public Function val(ByVal name As String) As String
        Return xml.readVal(name)
    End Function

    ''' <summary>
    ''' The change goes only to the parser. writeConfig saves side, inset, skin and the list's
    ''' height and width from the parser, but takes width and height from the form, so setting
    ''' those two here is not saved.
    ''' </summary>
    Public Function setVal(ByVal name As String, ByVal value As String, Optional ByVal attribute As String = "") As Object
        xml.setVal(name, value, attribute)
    End Function

    Public Sub writeConfig()
        ' Creates or overwrites the config file in ASCII encoding.
        Dim tw As New System.Xml.XmlTextWriter(Me.file, System.Text.Encoding.ASCII)


        With tw
            .Formatting = Formatting.Indented
            .QuoteChar = "'"c

            .WriteStartDocument()
            .WriteStartElement("settings")

            .WriteStartElement("layout")
            .WriteStartElement("width")
            ' Width and height come from the live main form, so the current window size is what
            ' gets saved.
            .WriteString(CStr(mainLayout.f_mainForm.Width))
            .WriteEndElement()

            .WriteStartElement("height")
            .WriteString(CStr(mainLayout.f_mainForm.Height))
            .WriteEndElement()

            .WriteStartElement("side")
            .WriteString(Me.xml.readVal("side"))
            .WriteEndElement()

            .WriteStartElement("inset")
            .WriteString(Me.xml.readVal("inset"))
            .WriteEndElement()

            .WriteStartElement("skin")
            .WriteString(Me.xml.readVal("skin"))
            .WriteEndElement()

            .WriteStartElement("list-height")
            .WriteString(Me.xml.readVal("list-height"))
            .WriteEndElement()

            .WriteStartElement("list-width")
            .WriteString(Me.xml.readVal("list-width"))
            .WriteEndElement()

            .WriteEndElement()

            ' This closes settings, after layout was closed above. End calls must follow the
            ' reverse order of the start calls.
            .WriteEndElement()

            ' Close flushes the output and releases the file.
            .Close()
        End With
    End Sub

End Class
