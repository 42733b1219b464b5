Imports System.Reflection
Imports Xunit
Imports Launcher_2._1

''' <summary>
''' Starts the bar as MyApplication does, with the shipped config.xml and skin from the output
''' folder, and raises its events as a user does, with the cursor where the code reads it. Each
''' test puts the shipped files back when it ends; tests of one class run one at a time.
''' </summary>
Public Class LauncherTests
    Implements IDisposable

    ''' <summary>
    ''' Every path is built from the startup folder, so the tests read and overwrite the same
    ''' config.xml and skin.xml that the program loads when it starts there.
    ''' </summary>
    Private Shared ReadOnly configFile As String = Application.StartupPath & "\config.xml"
    Private Shared ReadOnly skinFile As String = Application.StartupPath & "\skins\default\skin.xml"
    ''' <summary>
    ''' The shipped texts are read once, when the class is first used and before any test has
    ''' changed either file, so Dispose can write the same originals back after every test.
    ''' </summary>
    Private Shared ReadOnly shippedConfig As String = IO.File.ReadAllText(configFile)
    Private Shared ReadOnly shippedSkin As String = IO.File.ReadAllText(skinFile)
    ''' <summary>
    ''' Expected bounds below are computed from this one reading of the primary screen's working
    ''' area. For example, with a width of 1920 the centred default bar starts at (1920 - 400) \ 2 =
    ''' 760.
    ''' </summary>
    Private Shared ReadOnly screenArea As Rectangle = Screen.PrimaryScreen.WorkingArea
    ''' <summary>
    ''' Pixels are compared as ARGB integers because Color equality also compares the colour's name,
    ''' and a pixel read back from a bitmap never equals the named Color.Magenta.
    ''' </summary>
    Private Shared ReadOnly magenta As Integer = Color.Magenta.ToArgb()
    ''' <summary>
    ''' xUnit makes a new instance of the class for each test, so each test has its own bar, and it
    ''' stays Nothing until Start runs.
    ''' </summary>
    Private bar As mainForm

    ''' <summary>
    ''' xUnit calls Dispose after each test, even a failing one. The program is closed before the
    ''' shipped files are written back.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Close()
        IO.File.WriteAllText(configFile, shippedConfig)
        IO.File.WriteAllText(skinFile, shippedSkin)
    End Sub

    ''' <summary>Saves the name/value pairs in config.xml, then starts the program.</summary>
    Private Sub Start(ParamArray settings As String())
        ' The config is loaded and assigned before mainForm is constructed, so the form starts
        ' with these values. Settings come in name, value pairs: Start("side", "left", "width",
        ' "40") sets side to left and width to 40. An odd count makes settings(i + 1) run past the
        ' end of the array.
        general.configXML = New Config(configFile)
        For i As Integer = 0 To settings.Length - 1 Step 2
            general.configXML.setVal(settings(i), settings(i + 1))
        Next
        ' DoEvents after Show handles the queued window messages, so layout and painting are done
        ' before the test asserts anything.
        bar = New mainForm
        bar.Show()
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Close returns at once when Start never ran. Tests also call it in the middle, before a
    ''' second Start.
    ''' </summary>
    Private Sub Close()
        If bar Is Nothing Then Return
        general.item_list.Dispose()
        bar.Dispose()
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' A new Config is read from the file rather than from general.configXML, so the assertions
    ''' check what was written to disk.
    ''' </summary>
    Private Shared Function Saved(ByVal name As String) As String
        Return New Config(configFile).val(name)
    End Function

    ''' <summary>
    ''' Reflection finds the protected On&lt;name&gt; method on the control's runtime type, for
    ''' example OnMouseMove for "MouseMove". Calling it raises the event to the handlers as real
    ''' input would. A name with no such method leaves GetMethod with Nothing, and Invoke then
    ''' throws.
    ''' </summary>
    Private Shared Sub Raise(ByVal target As Control, ByVal name As String, ByVal e As EventArgs)
        target.GetType().GetMethod("On" & name, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(target, {e})
    End Sub

    ''' <summary>Hovers at a screen point, presses the left button, moves to another and releases.</summary>
    Private Shared Sub Drag(ByVal target As Control, ByVal from As Point, ByVal dest As Point)
        ' The cursor is placed first because handlers may read Cursor.Position instead of the
        ' event arguments. The event arguments carry the same point converted to client
        ' coordinates.
        Cursor.Position = from
        Dim c As Point = target.PointToClient(from)
        Raise(target, "MouseMove", New MouseEventArgs(MouseButtons.None, 0, c.X, c.Y, 0))
        Raise(target, "MouseDown", New MouseEventArgs(MouseButtons.Left, 1, c.X, c.Y, 0))
        Cursor.Position = dest
        c = target.PointToClient(dest)
        ' This second move reports the left button as held, so handlers see a drag before the
        ' button is released.
        Raise(target, "MouseMove", New MouseEventArgs(MouseButtons.Left, 0, c.X, c.Y, 0))
        Raise(target, "MouseUp", New MouseEventArgs(MouseButtons.Left, 1, c.X, c.Y, 0))
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Each key is sent only as a KeyUp, with no KeyDown or KeyPress.
    ''' </summary>
    Private Sub Type(ByVal ParamArray keys As Keys())
        For Each k As Keys In keys
            Raise(bar, "KeyUp", New KeyEventArgs(k))
        Next
        Application.DoEvents()
    End Sub

    ''' <summary>The bounds, on the bar, of the screen pixels in this colour.</summary>
    Private Function Drawn(ByVal colour As Color) As Rectangle
        ' The screen under the bar is copied, so the scan sees what is actually shown, not the
        ' form's background image.
        Dim shot As New Bitmap(bar.Width, bar.Height)
        Graphics.FromImage(shot).CopyFromScreen(bar.Location, Point.Empty, bar.Size)
        Dim found As Rectangle = Rectangle.Empty
        For x As Integer = 0 To shot.Width - 1
            For y As Integer = 0 To shot.Height - 1
                If shot.GetPixel(x, y).ToArgb() = colour.ToArgb() Then
                    ' The first match starts the rectangle directly. Passing the empty rectangle
                    ' to Union would stretch the bounds out to the origin. Matches at (10, 17) and
                    ' (12, 22) give Rectangle(10, 17, 3, 6).
                    found = If(found.IsEmpty, New Rectangle(x, y, 1, 1), Rectangle.Union(found, New Rectangle(x, y, 1, 1)))
                End If
            Next
        Next
        ' No matching pixel leaves the result empty.
        Return found
    End Function

    <Fact>
    Public Sub StartShowsTheBarOnItsEdgeWithTheListBeside()
        Start()
        ' The default bar is 400 by 40, centred on the top edge. The list sits right below it, 4
        ' pixels in from each end, which gives 400 - 8 = 392.
        Assert.Equal(New Rectangle((screenArea.Width - 400) \ 2, 0, 400, 40), bar.Bounds)
        Assert.False(bar.Region.IsVisible(395, 20))
        Assert.True(bar.Region.IsVisible(200, 20))
        Assert.True(general.item_list.Visible)
        Assert.Equal(New Rectangle(bar.Left + 4, 40, 392, 250), general.item_list.Bounds)
        Assert.True(bar.m_side_top.Checked And bar.m_inset_center.Checked)
    End Sub

    <Fact>
    Public Sub TypedLettersAndDigitsAreDrawnOnTheBar()
        Start()
        Assert.True(Drawn(Color.White).IsEmpty)
        Dim before As Graphics = mainLayout.g_mainForm
        Type(Keys.A)
        ' A Graphics that has been disposed throws ArgumentException from MeasureString, so this
        ' checks that typing replaced and released the old g_mainForm.
        Assert.Throws(Of ArgumentException)(Sub() before.MeasureString("A", bar.Font))
        Dim a As Rectangle = Drawn(Color.White)
        Assert.InRange(a.Left, 10, 14)
        ' The vertical centre of the drawn letter must fall near the middle of the 40-pixel bar.
        Assert.InRange(a.Top + a.Height \ 2, 17, 23)
        Type(Keys.B, Keys.D3)
        Dim ab3 As Rectangle = Drawn(Color.White)
        Assert.True(ab3.Width > a.Width * 2)
        Type(Keys.A, Keys.B, Keys.Space, Keys.F1, Keys.NumPad4)
        Assert.Equal(ab3, Drawn(Color.White))
        Type(Keys.Back, Keys.Back)
        Assert.Equal(a, Drawn(Color.White))
    End Sub

    <Fact>
    Public Sub SearchStringTakesAColourNameAndRightAlignment()
        Start()
        general.skin.searchString.color = "Red"
        general.skin.searchString.align = "right"
        general.skin.getSearchPoint()("x") = "-10"
        Type(Keys.W)
        Dim w As Rectangle = Drawn(Color.Red)
        ' With right alignment and an x of -10, the text should end near 400 - 10 = 390.
        Assert.InRange(w.Right, 385, 390)
        Assert.True(Drawn(Color.White).IsEmpty)
    End Sub

    <Fact>
    Public Sub LeftDragMovesTheBarAndSavesThePixelInset()
        Start()
        Dim left As Integer = bar.Left
        Drag(bar, New Point(left + 200, 20), New Point(left + 100, 30))
        ' The drag goes 100 pixels left and 10 down. The bar follows only along its edge, so its
        ' top stays 0.
        Assert.Equal(New Point(left - 100, 0), bar.Location)
        Assert.Equal(CStr(left - 100), Saved("inset"))
        Assert.Equal(bar.Left + 4, general.item_list.Left)
        Assert.True(general.item_list.Visible)
    End Sub

    <Fact>
    Public Sub DragStopsAtTheWorkingArea()
        Start("side", "left", "width", "40", "height", "400", "inset", "100")
        Drag(bar, New Point(20, 300), New Point(20, screenArea.Height + 50))
        ' The drop point is below the screen, so the bar stops with its bottom at the working
        ' area's bottom. The next drag would put the top at (H - 400) - (H - 250) = -150, so it
        ' stops at 0.
        Assert.Equal(screenArea.Height - 400, bar.Top)
        Drag(bar, New Point(20, bar.Top + 200), New Point(20, 50))
        Assert.Equal(0, bar.Top)
        Assert.Equal("0", Saved("inset"))
    End Sub

    <Fact>
    Public Sub DragFromAnEndResizesTheBarOnRelease()
        Start()
        Dim right As Integer = bar.Right
        ' The drag starts 2 pixels inside the right end, so it resizes the bar: 400 + 60 = 460.
        ' The bar stays centred, and the list is 460 - 8 = 452 wide.
        Drag(bar, New Point(right - 2, 20), New Point(right + 60, 20))
        Assert.Equal(460, bar.Width)
        Assert.Equal("460", Saved("width"))
        Assert.Equal((screenArea.Width - 460) \ 2, bar.Left)
        Assert.Equal(452, general.item_list.Width)
        Close()
        IO.File.WriteAllText(skinFile, shippedSkin.Replace("<resizable>yes", "<resizable>no"))
        Start("width", "400")
        Dim left As Integer = bar.Left
        ' With resizing off in the skin, the same 60-pixel drag from the end moves the bar instead
        ' and keeps its width at 400.
        Drag(bar, New Point(bar.Right - 2, 20), New Point(bar.Right + 58, 20))
        Assert.Equal(New Rectangle(left + 60, 0, 400, 40), bar.Bounds)
        Assert.Equal("400", Saved("width"))
    End Sub

    <Fact>
    Public Sub ResizeKeepsTheSkinMinimumAndMovesAPixelInset()
        Start("side", "right", "width", "40", "height", "400", "inset", "300")
        Dim x As Integer = bar.Left + 20
        ' The top starts at the saved inset of 300. Dragging its top end up 101 pixels, from 301
        ' to 200, moves the top to 200 and stretches the height from 400 to 500.
        Drag(bar, New Point(x, 301), New Point(x, 200))
        Assert.Equal(New Rectangle(screenArea.Width - 40, 200, 40, 500), bar.Bounds)
        Assert.Equal("200", Saved("inset"))
        Assert.Equal("500", Saved("height"))
        ' The drag starts at 698, just above the bottom (200 + 500 = 700). Pulling it above the
        ' top shrinks the bar only down to 100.
        Drag(bar, New Point(x, 698), New Point(x, 0))
        Assert.Equal(100, bar.Height)
        Assert.Equal("100", Saved("height"))
        ' Dragging the top end down also cannot push the height below 100.
        Drag(bar, New Point(x, 201), New Point(x, 400))
        Assert.Equal(100, bar.Height)
    End Sub

    <Fact>
    Public Sub SideMenuMovesAndTurnsTheBarAndItsList()
        Start()
        bar.m_side_left.PerformClick()
        ' On the left side the bar is turned to 40 by 400 and centred vertically. The cut-out part
        ' of its region turns with it.
        Assert.Equal(New Rectangle(0, (screenArea.Height - 400) \ 2, 40, 400), bar.Bounds)
        Assert.False(bar.Region.IsVisible(20, 5))
        Assert.True(bar.m_side_left.Checked And Not bar.m_side_top.Checked)
        Assert.Equal(New Rectangle(40, bar.Top + 4, 250, 392), general.item_list.Bounds)
        Assert.Equal({"40", "400", "left", "250"}, {Saved("width"), Saved("height"), Saved("side"), Saved("list-width")})
        bar.m_side_right.PerformClick()
        ' On the right side the list opens to the left of the bar: W - 40 - 250 = W - 290.
        Assert.Equal(New Rectangle(screenArea.Width - 290, bar.Top + 4, 250, 392), general.item_list.Bounds)
        bar.m_side_bottom.PerformClick()
        Assert.Equal(New Rectangle(bar.Left, screenArea.Height - 40, 400, 40), bar.Bounds)
        Assert.False(bar.Region.IsVisible(395, 20))
        ' On the bottom side the list opens above the bar, ending at the bar's top.
        Assert.Equal(New Rectangle(bar.Left + 4, bar.Top - 250, 392, 250), general.item_list.Bounds)
        Assert.Equal({"200", "250"}, {Saved("list-width"), Saved("list-height")})
    End Sub

    <Fact>
    Public Sub InsetMenuPlacesTheBarAndTicksTheNamedInset()
        Start()
        bar.m_inset_left.PerformClick()
        Assert.Equal(0, bar.Left)
        bar.m_inset_right.PerformClick()
        Assert.Equal(screenArea.Width - 400, bar.Left)
        Assert.True(bar.m_inset_right.Checked And Not bar.m_inset_left.Checked)
        Assert.Equal("right", Saved("inset"))
        mainLayout.setInsetText()
        ' setInsetText is expected to give the inset items the names Left and Right.
        Assert.Equal({"Left", "Right"}, {bar.m_inset_left.Text, bar.m_inset_right.Text})
        Drag(bar, New Point(bar.Left + 200, 20), New Point(bar.Left + 100, 20))
        ' A drag leaves a pixel inset, so no named inset stays ticked.
        Assert.False(bar.m_inset_left.Checked Or bar.m_inset_center.Checked Or bar.m_inset_right.Checked)
        bar.m_inset_center.PerformClick()
        ' A drag with no movement keeps the named inset, and it is still saved as "center".
        Drag(bar, New Point(bar.Left + 200, 20), New Point(bar.Left + 200, 20))
        Assert.True(bar.m_inset_center.Checked)
        Assert.Equal("center", Saved("inset"))
    End Sub

    <Fact>
    Public Sub ExitMenuEndsTheProgram()
        Start()
        bar.m_exit.PerformClick()
        ' The program's closing runs only once the queued messages are handled.
        Application.DoEvents()
        Assert.True(bar.IsDisposed)
    End Sub

    <Fact>
    Public Sub DraggingTheListEdgeResizesTheList()
        Start()
        Dim list As ItemList = general.item_list
        ' The list's bottom edge, 2 pixels inside, is dragged to 150 below its top.
        Drag(list, New Point(list.Left + 100, list.Bottom - 2), New Point(list.Left + 100, list.Top + 150))
        Assert.Equal(150, list.Height)
        Assert.Equal("150", Saved("list-height"))
        Close()
        Start("side", "bottom", "list-height", "250")
        list = general.item_list
        ' When the list sits above the bar, dragging its top edge up 30 makes it 250 + 30 = 280,
        ' and its bottom stays at the bar's top.
        Drag(list, New Point(list.Left + 100, list.Top + 1), New Point(list.Left + 100, list.Top - 30))
        Assert.Equal(280, list.Height)
        Assert.Equal(bar.Top, list.Bottom)
    End Sub

    <Fact>
    Public Sub ListSizeStaysBetweenOneItemAndAllItems()
        IO.File.WriteAllText(skinFile, shippedSkin.Replace("<list-block-sizing>no", "<list-block-sizing>yes"))
        Start("side", "bottom")
        Dim list As ItemList = general.item_list
        Drag(list, New Point(list.Left + 100, list.Top + 1), New Point(list.Left + 100, list.Top - 30))
        ' With block sizing on, the same 30-pixel drag is expected to end at 286, not 280.
        Assert.Equal(286, list.Height)
        Assert.Equal(bar.Top, list.Bottom)
        Assert.Equal("286", Saved("list-height"))
        Close()
        IO.File.WriteAllText(skinFile, shippedSkin)
        Start("side", "top")
        list = general.item_list
        Drag(list, New Point(list.Left + 100, list.Bottom - 2), New Point(list.Left + 100, 0))
        Assert.Equal(40, list.Height)
        Drag(list, New Point(list.Left + 100, list.Bottom - 2), New Point(list.Left + 100, screenArea.Height))
        ' Pulling past the screen stops at the upper bound written here, 21 * 36 + 4.
        Assert.Equal(21 * 36 + 4, list.Height)
        Close()
        Start("side", "left", "width", "40", "height", "400")
        list = general.item_list
        Drag(list, New Point(list.Right - 2, list.Top + 100), New Point(list.Left + 300, list.Top + 100))
        Assert.Equal(300, list.Width)
        Assert.Equal("300", Saved("list-width"))
    End Sub

    <Fact>
    Public Sub ItemShowsTheActiveImageUnderThePointer()
        Start()
        ' Only Cursor.Position changes here, and no events are raised through Raise. The items
        ' must follow the pointer on their own once DoEvents runs.
        Dim item As Control = CType(general.item_list.items(1), Control)
        Dim first As Control = CType(general.item_list.items(0), Control)
        Cursor.Position = item.PointToScreen(New Point(100, 10))
        Application.DoEvents()
        Assert.Equal(Color.FromArgb(51, 102, 204), CType(item.BackgroundImage, Bitmap).GetPixel(0, 0))
        Assert.Equal(Color.FromArgb(32, 32, 32), CType(first.BackgroundImage, Bitmap).GetPixel(0, 0))
        Cursor.Position = first.PointToScreen(New Point(100, 10))
        Application.DoEvents()
        Assert.Equal(Color.FromArgb(32, 32, 32), CType(item.BackgroundImage, Bitmap).GetPixel(0, 0))
    End Sub

    <Fact>
    Public Sub SettingsAreUsedAtTheNextStart()
        Start("side", "left", "width", "40", "height", "400", "list-width", "200")
        Assert.Equal(New Size(200, 392), general.item_list.Size)
        bar.m_side_bottom.PerformClick()
        bar.m_inset_right.PerformClick()
        ' The config is written out explicitly, so the plain Start() that follows reads the bottom
        ' side and right inset from disk.
        general.configXML.writeConfig()
        Close()
        Start()
        Assert.Equal(New Rectangle(screenArea.Width - 400, screenArea.Height - 40, 400, 40), bar.Bounds)
        ' The list-width of 200 from the left side becomes the list's height once the bar is on
        ' the bottom.
        Assert.Equal(New Size(392, 200), general.item_list.Size)
    End Sub

    <Fact>
    Public Sub SkinTileIsOverlaidWithItsImages()
        Start()
        Dim image As Bitmap = CType(bar.BackgroundImage, Bitmap)
        ' A magenta patch is expected near the right end, from about (390, 15) to (399, 24). The
        ' grey pixels checked next lie just outside it and at the tile's far corners.
        Assert.Equal(magenta, image.GetPixel(390, 15).ToArgb())
        Assert.Equal(magenta, image.GetPixel(399, 24).ToArgb())
        For Each p As Point In {New Point(389, 20), New Point(395, 14), New Point(395, 25), New Point(0, 0), New Point(200, 39)}
            Assert.Equal(Color.FromArgb(64, 64, 64).ToArgb(), image.GetPixel(p.X, p.Y).ToArgb())
        Next
    End Sub
End Class
