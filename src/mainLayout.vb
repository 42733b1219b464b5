' Sizes, skins, places and clips the main window from config values (side, inset, width, height),
' and paints the search string onto it. setupLayout sets the form size and list width, then calls
' updateLayout. updateLayout builds the skin bitmap for the current side, rotates it and sizes the
' form to it. It then moves the form to its screen edge and inset and syncs the menu check marks.
' f_mainForm and g_mainForm are shared fields that must be assigned before any of these run.
Imports System.Drawing
Module mainLayout
    Public f_mainForm As mainForm
    Public g_mainForm As Graphics

    Friend Sub setupLayout()
        Dim width As String = configXML.val("width")
        Dim height As String = configXML.val("height")

        ' The config strings convert implicitly to Integer, and setImage later replaces this size
        ' with the built bitmap's size.
        f_mainForm.Size = New Size(width, height)
        item_list.Width = configXML.val("list-width")
        updateLayout()
    End Sub

    ' set screen position on the desktop
    Private Sub setScreenSide()
        ' Only the coordinate across the chosen edge is set here; setScreenInset sets the other
        ' one. For example, a working area 1040 high and a form 40 high put a bottom bar at Top
        ' 1000.
        Select Case configXML.val("side").ToLower()
            Case "top" : f_mainForm.Top = 0
            Case "bottom" : f_mainForm.Top = Screen.PrimaryScreen.WorkingArea.Height - f_mainForm.Height
            Case "left" : f_mainForm.Left = 0
            Case "right" : f_mainForm.Left = Screen.PrimaryScreen.WorkingArea.Width - f_mainForm.Width
        End Select
    End Sub
    Private Sub setScreenInset()
        Dim side As String = configXML.val("side")
        Dim inset As String = configXML.val("inset")
        Dim offset As Integer = getRelPos(inset, side, f_mainForm, Screen.PrimaryScreen.WorkingArea)

        ' The offset goes on the axis running along the edge: Left for horizontal sides, Top for
        ' vertical ones.
        If side = "top" Or side = "bottom" Then
            f_mainForm.Left = offset
        ElseIf side = "left" Or side = "right" Then
            f_mainForm.Top = offset
        End If
    End Sub
    ''' <summary>
    ''' setImage must come first, because the edge placement reads the form's Width and Height,
    ''' which setImage takes from the bitmap.
    ''' </summary>
    Friend Sub updateLayout()
        setImage()
        setScreenSide()
        setScreenInset()
        setSideChecked()
        setInsetChecked()
        updateListLayout()
    End Sub
    Friend Sub switchDimensions()
        ' w keeps the old width so the second setVal stores it as the new height.
        Dim w As Integer = configXML.val("width")
        configXML.setVal("width", configXML.val("height"))
        configXML.setVal("height", w)
    End Sub

    'NOTE: backgroundImage should be manipulated in the same 
    '      method, in order to scale the image correctly
    ' BackgroundImage = <bitmap>
    ' Width = BackgroundImage.Width
    ' Height = BackgroundImage.Height
    Private Sub setImage()
        ' For left or right, buildImage swaps the canvas axes, and the quarter turn swaps them
        ' back. With width 40, height 800 and side left, the canvas is 800x40 and ends up 40 wide
        ' and 800 tall.
        Dim bi As Bitmap = skin.buildImage(configXML.val("side"))
        Dim c As clippingPath

        ' rotate layout depending on screen
        Dim side As String = configXML.val("side")
        bi = rotateImage(bi, side)

        ' resize main window
        f_mainForm.BackgroundImage = bi
        f_mainForm.Width = bi.Width
        f_mainForm.Height = bi.Height

        ' use clipping path for effect

        c = New clippingPath()
        c.ScanBitmap(f_mainForm.BackgroundImage, Color.Magenta)
        c.ApplyScannedBitmap(f_mainForm.BackgroundImage)
        c.ApplyScannedBitmapSize(f_mainForm)
        c.ApplyScannedBitmapRegion(f_mainForm.Region)

    End Sub
    Private Function rotateImage(ByVal bmp As Bitmap, ByVal side As String) As Bitmap
        Select Case side
            ' RotateFlip changes bmp in place; bottom is mirrored vertically rather than rotated,
            ' so the strip keeps its horizontal orientation.
            Case "bottom" : bmp.RotateFlip(RotateFlipType.RotateNoneFlipY)
            Case "left" : bmp.RotateFlip(RotateFlipType.Rotate270FlipNone)
            Case "right" : bmp.RotateFlip(RotateFlipType.Rotate90FlipNone)
        End Select
        Return bmp
    End Function
    Public Sub drawSearchString(ByVal ss As String)
        Try
            Dim font As Font = skin.getSearchFont()
            Dim align As String = skin.getSearchAlign()
            Dim brush As SolidBrush = skin.getSearchBrush()
            Dim point As Hashtable = skin.getSearchPoint()
            ' The measured size is needed both for relative placement and for right alignment
            ' below.
            Dim strSize As SizeF = g_mainForm.MeasureString(ss, font)
            Dim x As Integer = getRelPos(point.Item("x"), "top", strSize, f_mainForm)
            Dim y As Integer = getRelPos(point.Item("y"), "left", strSize, f_mainForm)

            ' Right alignment counts x from the right edge: form width 400, x of -10 and text 80
            ' wide give 310.
            If align = "right" Then x = f_mainForm.Width + x - strSize.Width

            g_mainForm.TextRenderingHint = System.Drawing.Text.TextRenderingHint.AntiAlias
            g_mainForm.DrawString(ss, font, brush, x, y)
        Catch e As Exception
            Debug.WriteLine(e.ToString)
        End Try
    End Sub

    ' display inset and side checked menu items
    Friend Sub setSideChecked(Optional ByVal active As String = "")
        ' All four side items are cleared first, so at most one stays checked; an unrecognised
        ' side leaves none checked.
        f_mainForm.m_side_top.Checked = False
        f_mainForm.m_side_left.Checked = False
        f_mainForm.m_side_right.Checked = False
        f_mainForm.m_side_bottom.Checked = False
        Dim side As String = configXML.val("side")

        Select Case side
            Case "top" : f_mainForm.m_side_top.Checked = True
            Case "left" : f_mainForm.m_side_left.Checked = True
            Case "right" : f_mainForm.m_side_right.Checked = True
            Case "bottom" : f_mainForm.m_side_bottom.Checked = True
        End Select

    End Sub
    Friend Sub setInsetChecked()
        ' Same pattern as the side items, for the three inset choices.
        f_mainForm.m_inset_left.Checked = False
        f_mainForm.m_inset_center.Checked = False
        f_mainForm.m_inset_right.Checked = False
        Dim inset As String = configXML.val("inset")

        Select Case inset
            Case "left" : f_mainForm.m_inset_left.Checked = True
            Case "right" : f_mainForm.m_inset_right.Checked = True
            Case "center" : f_mainForm.m_inset_center.Checked = True
        End Select

    End Sub

    Friend Sub setInsetText()
        Dim side As String = configXML.val("side")
        ' For vertical sides, the inset items are relabelled to Top and Bottom, because the inset
        ' then runs along the vertical axis.
        If side = "top" Or side = "bottom" Then
            f_mainForm.m_inset_left.Text = "Left"
            f_mainForm.m_inset_right.Text = "Right"
        ElseIf side = "left" Or side = "right" Then
            f_mainForm.m_inset_left.Text = "Top"
            f_mainForm.m_inset_right.Text = "Bottom"
            f_mainForm.Invalidate()
        End If
    End Sub
End Module
