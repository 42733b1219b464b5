Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Xml

''' <summary>
''' Loads a skin's XML once when constructed: size limits, the tile, overlay images and search text
''' settings.
''' </summary>
Public Class SkinningEngine

    Private file As String
    Private xmld As xmlParser
    Private size As Size
    Private minSize As Size
    Private images As ArrayList = New ArrayList

    Private tile As Bitmap
    Protected Friend searchString As searchStringStruct
    Private searchFont As Font
    Private searchBrush As Brushes
    ' location to draw string
    Private searchPoint As Hashtable = New Hashtable
    Protected Friend ReadOnly skinDir As String

    Structure skinImage
        Dim image As Bitmap
        Dim x As String				' x position
        Dim y As String				' y position
        'NOTE: width and height come from the image
    End Structure
    Structure searchStringStruct
        Dim font As String
        Dim align As String
        Dim size As Single
        Dim style As String
        Dim color As String
        Dim x As String				' x position
        Dim y As String				' y position
    End Structure

    Sub New(ByVal xmlFile As String)
        ' set skin directory such that
        ' it ends with '\'
        file = xmlFile
        ' Keeps the trailing backslash, so "skins\blue\skin.xml" gives "skins\blue\". A path with
        ' no backslash gives "", and file names resolve against the current directory. Each
        ' backslash becomes the platform's directory separator, so the bitmaps load outside Windows.
        skinDir = file.Substring(0, file.LastIndexOf("\") + 1).Replace("\"c, System.IO.Path.DirectorySeparatorChar)
        xmld = New xmlParser(xmlFile)
        ' readImages builds paths from skinDir, so skinDir must be set before it runs.
        readSettings()
        readImages()
        readSearchString()
    End Sub

    ' retrieve settings 
    Public Function getVal(ByVal name As String) As String
        ' On failure this is only logged, and the function returns Nothing.
        Try
            Return xmld.readVal(name)
        Catch e As Exception
            Debug.WriteLine(e.ToString)
        End Try
    End Function
    Public Function getNode(ByVal xpath As String) As XmlNode
        Try
            Return xmld.getNode(xpath)
        Catch e As Exception
            Debug.WriteLine(e.ToString)
        End Try
    End Function

    ' get main settings including
    ' overall size and minimum size
    Private Sub readSettings()
        size = New Size(xmld.readVal("width"), xmld.readVal("height"))
        minSize = New Size(xmld.readVal("minWidth"), xmld.readVal("minHeight"))
    End Sub

    ' get all skinning images
    ' tile the main image
    ' then overlay with other images
    Private Sub readImages()
        Dim nlist As ArrayList = xmld.getNodeList("/skin/layout/image")
        ' The skin must contain a tile element with a file attribute, or the constructor throws
        ' here.
        Dim file As String = skinDir & getNode("/skin/layout/tile").Attributes("file").Value

        ' Overlay images load only when the tile file exists.
        If System.IO.File.Exists(file) Then
            tile = New Bitmap(file)
            For Each m As XmlNode In nlist
                file = skinDir & m.Attributes("file").Value
                Dim b As skinImage
                b.image = New Bitmap(file)
                ' Positions stay as strings. They are resolved against the canvas each time
                ' buildImage runs.
                b.x = m.Attributes("x").Value
                b.y = m.Attributes("y").Value
                images.Add(b)
            Next
        End If
    End Sub

    ' setup a new search string font 
    Private Sub readSearchString()
        Dim attrs As Hashtable = xmld.readAttrs("search-string")
        ' All fields share one Try, so the first failure leaves the later fields unset.
        Try
            searchString.font = attrs.Item("font")
            searchString.align = attrs.Item("align")
            searchString.size = attrs.Item("size")
            searchString.style = attrs.Item("style")
            searchString.color = attrs.Item("color")
            searchString.x = attrs.Item("x")
            searchString.y = attrs.Item("y")
        Catch e As Exception
            Debug.WriteLine(e.ToString)
        End Try
        ' If this fails, searchFont stays Nothing and searchPoint may lack keys. drawSearchString
        ' catches the error that follows.
        Try
            searchFont = New Font(searchString.font, searchString.size, getFontStyle(searchString.style))
            searchPoint.Add("x", searchString.x)
            searchPoint.Add("y", searchString.y)
        Catch e As Exception
            Debug.WriteLine("error configuring skin search font")
        End Try
    End Sub

    ''''''''''''''''''''''''''''''''''''''''''''
    '' INIT
    ' build the overlay image given the current size
    ' the side in which the image should be built opposite
    ' note: not rotated, this is only called by setimage before rotating it.
    '       to set rotated images to be built designate that in 
    '       the image's location value
    ' re-orient the bitmap and its coordinates
    Friend Function buildImage(ByVal side As String) As Bitmap
        Dim width As Integer = configXML.val("width")
        Dim height As Integer = configXML.val("height")
        ' swap x & y
        If side = "left" Or side = "right" Then
            Dim t As Integer = width
            width = height
            height = t
        End If
        Dim newImage As Bitmap = New Bitmap(width, height)
        Dim g As Graphics = Graphics.FromImage(newImage)
        ' tile the background image, if the skin's tile file was found
        If Not tile Is Nothing Then
            For y As Integer = 0 To height Step tile.Height
                For x As Integer = 0 To width Step tile.Width
                    g.DrawImage(tile, x, y)
                Next
            Next
        End If
        ' overlay any additional images
        For Each d As skinImage In images
            ' the canvas is horizontal for every side: x runs along its width, y along its height
            Dim ix As Integer = getRelPos(d.x, "top", d.image, newImage)
            Dim iy As Integer = getRelPos(d.y, "left", d.image, newImage)
            g.DrawImage(d.image, ix, iy)
        Next
        g.Dispose()
        Return newImage
    End Function

    Friend Function getMinSize() As Size
        Return minSize
    End Function
    Friend Function getSearchFont() As Font
        Return searchFont
    End Function
    Friend Function getSearchAlign() As String
        Return searchString.align
    End Function
    Friend Function getSearchPoint() As Hashtable
        Return searchPoint
    End Function

    ' returns bytes needed by .net to create a solid brush
    Friend Function getSearchBrush() As SolidBrush
        ' A comma means an "r,g,b" value. Otherwise the text is taken as a color name such as
        ' "White". Each call creates a new brush.
        If searchString.color.IndexOf(",") <> -1 Then
            Return New SolidBrush(rgbToColor(searchString.color))
        Else
            Return New SolidBrush(Color.FromName(searchString.color))
        End If
    End Function
End Class
