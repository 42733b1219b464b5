''' <summary>
''' Shapes a window after its bitmap: ScanBitmap keeps every pixel that is not the given colour,
''' and the Apply methods hand the bitmap, its size and the outline of the kept pixels on.
''' </summary>
Public Class clippingPath
    Private bitmap As Bitmap
    Private region As Region

    Public Sub ScanBitmap(ByVal image As Bitmap, ByVal cutColor As Color)
        bitmap = image
        region = New Region(Rectangle.Empty)
        For y As Integer = 0 To image.Height - 1
            Dim x As Integer = 0
            While x < image.Width
                ' Each run of kept pixels in a row joins the region as one rectangle.
                Dim start As Integer = x
                While x < image.Width AndAlso image.GetPixel(x, y).ToArgb() <> cutColor.ToArgb()
                    x += 1
                End While
                If x > start Then region.Union(New Rectangle(start, y, x - start, 1))
                x += 1
            End While
        Next
    End Sub

    Public Sub ApplyScannedBitmap(ByRef image As Image)
        image = bitmap
    End Sub

    Public Sub ApplyScannedBitmapSize(ByVal form As Form)
        form.Size = bitmap.Size
    End Sub

    Public Sub ApplyScannedBitmapRegion(ByRef region As Region)
        region = Me.region
    End Sub
End Class
