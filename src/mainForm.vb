''' <summary>
''' A skinnable bar window that docks against the screen edge named by the "side" setting. It can be
''' dragged along that edge, resized from its two ends, and it collects typed letters and digits
''' into a search string that it draws on each paint. The constructor hands this form and a Graphics
''' to mainLayout and creates the item list, and Load builds the skin before laying out. Mouse
''' handling is a press-move-release sequence sharing mouseAction, sizeSide and insetChanged, and
''' releases save "inset", "height" or "width" through general.configXML. The right-click menu
''' handlers change "side" or "inset" and then call mainLayout.updateLayout.
''' </summary>
Public Class mainForm

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        mainLayout.f_mainForm = Me
        ' The Graphics lives in shared mainLayout state so layout and drawing code can paint on
        ' this form; Paint replaces it on every repaint.
        mainLayout.g_mainForm = Me.CreateGraphics()
        mainLayout.g_mainForm.TextRenderingHint = System.Drawing.Text.TextRenderingHint.AntiAliasGridFit

        ' The item list is created here, before Load, because Load calls Show on it.
        general.item_list = New ItemList
    End Sub

    Dim searchText As New SearchString
    ''' <summary>
    ''' Holds which end the pointer is over, "left", "right", "top" or "bottom", or empty for
    ''' neither. MouseMove sets it while no button action is running, and MouseUp reads it to pick
    ''' the end to resize.
    ''' </summary>
    Dim sizeSide As String = ""

    Sub mainForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The skin path is built from the startup folder and the configured skin name. It must
        ' exist before setupLayout and the mouse handlers, which all read general.skin.
        general.skin = New SkinningEngine(Application.StartupPath & "\skins\" & general.configXML.val("skin") & "\skin.xml")
        mainLayout.setupLayout()
        general.item_list.Show()

    End Sub
    ''' <summary>
    ''' Backspace removes a character, and digit or letter keys append one; every key ends in
    ''' Refresh, so Paint redraws the string.
    ''' </summary>
    Private Sub mainForm_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyUp

        If e.KeyCode = Keys.Back Then
            searchText.removeLastChar()
        End If

        ' Only top-row digit keys. Their KeyCode names are "D0" to "D9", so Substring(1)
        ' leaves the digit. A String passed as a Char gives its first character.
        If (e.KeyValue >= Keys.D0 And e.KeyValue <= Keys.D9) Then
            searchText.updateString(e.KeyCode.ToString().Substring(1))
        End If

        ' Letter keys. KeyCode names are single capitals, so Shift makes no difference.
        If (e.KeyValue >= Keys.A And e.KeyValue <= Keys.Z) Then
            searchText.updateString(e.KeyCode.ToString())
        End If

        ' Refresh repaints at once, so Paint runs with the updated search text.
        Refresh()
    End Sub

    Private Sub mainForm_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint
        ' The shared Graphics is disposed and recreated on each paint, here with AntiAlias rather
        ' than the constructor's AntiAliasGridFit.
        mainLayout.g_mainForm.Dispose()
        mainLayout.g_mainForm = mainLayout.f_mainForm.CreateGraphics
        mainLayout.g_mainForm.TextRenderingHint = System.Drawing.Text.TextRenderingHint.AntiAlias
        mainLayout.drawSearchString(searchText.getString())
    End Sub

#Region " Menu options code "
    ''' <summary>
    ''' Holds "move" or "size" between a left press and its release, and Nothing otherwise. In VB
    ''' string comparison Nothing equals "", so the MouseMove check for "" passes.
    ''' </summary>
    Dim mouseAction As String
    Dim mouseDownX As Integer
    Dim mouseDownY As Integer
    ''' <summary>
    ''' Set during a drag once the position actually changes; MouseUp saves the inset only when it
    ''' is set, then clears it.
    ''' </summary>
    Dim insetChanged As Boolean

    Private Sub mainForm_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseMove
        Dim resize_width As Boolean = False
        Dim resize_height As Boolean = False
        Dim resizable As Boolean = False

        Dim s_side As String = general.configXML.val("side")

        ' Resize cursors are offered only on resizable skins and only while no press is in
        ' progress.
        If general.skin.getVal("resizable") = "yes" And mouseAction = "" Then
            resizable = True
            If s_side = "left" Or s_side = "right" Then resize_height = True
            If s_side = "top" Or s_side = "bottom" Then resize_width = True
        End If

        If mouseAction = "move" Then
            If s_side = "left" Or s_side = "right" Then
                ' mouseDownY is the press point inside the form, so the grabbed spot stays under
                ' the pointer. For example, a press at Y 10 with the pointer at screen Y 300 gives
                ' Top 290. With a working area 1000 high and a form 200 high, Top is clamped to
                ' 0..800.
                Dim newTop As Integer = MousePosition.Y - mouseDownY
                If newTop < 0 Then
                    newTop = 0
                ElseIf newTop > System.Windows.Forms.Screen.PrimaryScreen.WorkingArea.Height - Me.Height Then
                    newTop = System.Windows.Forms.Screen.PrimaryScreen.WorkingArea.Height - Me.Height
                End If
                If newTop <> Me.Top Then _
                    insetChanged = True
                Me.Top = newTop
            ElseIf s_side = "top" Or s_side = "bottom" Then
                Dim newLeft As Integer = MousePosition.X - mouseDownX
                If newLeft < 0 Then
                    newLeft = 0
                ElseIf newLeft > System.Windows.Forms.Screen.PrimaryScreen.WorkingArea.Width - Me.Width Then
                    newLeft = System.Windows.Forms.Screen.PrimaryScreen.WorkingArea.Width - Me.Width
                End If
                If newLeft <> Me.Left Then _
                    insetChanged = True
                Me.Left = newLeft
            End If

            ' Once the position has changed, setInsetChecked is called on every later move event
            ' of the drag.
            If insetChanged = True Then _
                mainLayout.setInsetChecked()
        ElseIf resizable = True Then
            ' sizeSide is cleared on each move, so it only names an end while the pointer is
            ' inside its 5-pixel zone. With Width 400, e.X 397 gives "right".
            sizeSide = ""
            Me.Cursor = Cursors.Default
            If resize_width Then
                If e.X < 5 Then sizeSide = "left"
                If e.X > Me.Width - 5 Then sizeSide = "right"
                If sizeSide.Length > 0 Then
                    Me.Cursor = Cursors.SizeWE
                End If
            ElseIf resize_height Then
                If e.Y < 5 Then sizeSide = "top"
                If e.Y > Me.Height - 5 Then sizeSide = "bottom"
                If sizeSide.Length > 0 Then
                    Me.Cursor = Cursors.SizeNS
                End If
            End If
        End If
    End Sub

    Private Sub mainForm_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseDown
        If e.Button = Windows.Forms.MouseButtons.Left Then
            ' The item list stays hidden for the whole drag and is shown again at release.
            general.item_list.Hide()

            Dim s_side As String = general.configXML.val("side")

            ' These are the same 5-pixel end zones as MouseMove. On a resizable skin a press there
            ' starts a resize; anywhere else it starts a move.
            Dim resizable As Boolean = general.skin.getVal("resizable") = "yes"
            If resizable And (s_side = "left" Or s_side = "right") And (e.Y < 5 Or e.Y > Me.Height - 5) Then
                mouseAction = "size"
            ElseIf resizable And (s_side = "top" Or s_side = "bottom") And (e.X < 5 Or e.X > Me.Width - 5) Then
                mouseAction = "size"
                Debug.WriteLine("Asdf")
            Else
                mouseAction = "move"
                ' Only a move needs the press offset; a resize reads the screen pointer at
                ' release.
                mouseDownX = e.X
                mouseDownY = e.Y
            End If
        End If
    End Sub

    Private Sub mainForm_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseUp
        Dim s_side As String = general.configXML.val("side")

        If e.Button = Windows.Forms.MouseButtons.Left Then
            If mouseAction = "size" Then
                ' The resize is applied once, on release, and not while dragging.
                Dim minSize As Size = general.skin.getMinSize()

                If s_side = "left" Or s_side = "right" Then
                    ' For the top end the offset from Top is negated, so dragging upward grows the
                    ' bar. With Top 100 and Height 300, a release at Y 60 gives 40, so the height
                    ' becomes 340. For the bottom end, a release at 450 gives 450 - 400 = 50, so
                    ' the height becomes 350.
                    Dim heightChanged As Integer = MousePosition.Y - Me.Top
                    Dim newHeight As Integer

                    If sizeSide = "top" Then heightChanged = heightChanged * -1
                    If sizeSide = "bottom" Then heightChanged = MousePosition.Y - (Me.Top + Me.Height)

                    newHeight = Me.Height + heightChanged

                    ' Clamped to the skin minimum, and heightChanged is recomputed to match. With
                    ' minimum 200 and Height 250, a result of 150 becomes 200 and the change
                    ' becomes -50.
                    If newHeight < minSize.Height Then
                        newHeight = minSize.Height
                        heightChanged = newHeight - Me.Height
                    End If

                    Me.Height = newHeight

                    ' Only a numeric inset is moved. The form's Top is not changed here; the new
                    ' position goes into the stored inset before updateLayout runs.
                    If sizeSide = "top" And IsNumeric(general.configXML.val("inset")) Then
                        general.configXML.setVal("inset", CStr(Me.Top - heightChanged), "")
                    ElseIf sizeSide = "bottom" And IsNumeric(general.configXML.val("inset")) Then
                        ' Trims the height so the bottom edge stays inside the working area. With
                        ' Top 700, Height 400 and an area 1000 high, the height becomes 300.
                        If Me.Top + Me.Height > System.Windows.Forms.Screen.PrimaryScreen.WorkingArea.Height Then
                            Me.Height = Me.Height - ((Me.Top + Me.Height) - System.Windows.Forms.Screen.PrimaryScreen.WorkingArea.Height)
                        End If
                    End If

                    general.configXML.setVal("height", CStr(Me.Height), "")
                ElseIf s_side = "top" Or s_side = "bottom" Then
                    ' Any sizeSide other than "right" uses this left-end formula, a negated offset
                    ' from Left.
                    Dim widthChanged As Integer = (MousePosition.X - Me.Left) * -1
                    Dim newWidth As Integer

                    If sizeSide = "right" Then widthChanged = MousePosition.X - (Me.Left + Me.Width)

                    newWidth = Me.Width + widthChanged
                    If newWidth < minSize.Width Then
                        newWidth = minSize.Width
                        widthChanged = newWidth - Me.Width
                    End If
                    Me.Width = newWidth

                    If sizeSide = "left" And IsNumeric(general.configXML.val("inset")) Then general.configXML.setVal("inset", CStr(Me.Left - widthChanged), "")

                    general.configXML.setVal("width", CStr(Me.Width), "")
                End If

                mainLayout.updateLayout()
            ElseIf mouseAction = "move" Then
                ' A move saves the pixel position as the inset, which replaces a keyword inset
                ' such as "center".
                If insetChanged = True Then
                    If s_side = "left" Or s_side = "right" Then
                        general.configXML.setVal("inset", CStr(Me.Top), "")
                    End If
                    If s_side = "top" Or s_side = "bottom" Then
                        general.configXML.setVal("inset", CStr(Me.Left), "")
                    End If
                    insetChanged = False
                    mainLayout.setInsetChecked()
                    listLayout.updateListLayout()
                End If
            End If
            ' Runs after any left release, whether the press was a move, a resize or neither.
            general.item_list.Show()
        ElseIf e.Button = Windows.Forms.MouseButtons.Right Then
            ' A right release opens the context menu at the pointer; its items are handled below.
            right_click_menu.Show(Me, New System.Drawing.Point(e.X, e.Y))
        End If

        ' Clearing the action lets MouseMove offer resize cursors again.
        mouseAction = Nothing
    End Sub

    ''' <summary>
    ''' Moving between a vertical and a horizontal side swaps the dimensions and rotates the list.
    ''' Rotation is skipped only when the skin's "rotate" value is "no" in any letter case. Both
    ''' steps run while the old side is still in the config.
    ''' </summary>
    Private Sub m_side_left_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles m_side_left.Click
        Dim s_side As String = general.configXML.val("side")
        If s_side = "top" Or s_side = "bottom" Then
            mainLayout.switchDimensions()
            If general.skin.getVal("rotate").ToLower <> "no" Then
                listLayout.rotateItemList()
            End If
        End If
        general.configXML.setVal("side", "left", "")
        mainLayout.updateLayout()
    End Sub

    Private Sub m_side_right_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles m_side_right.Click
        Dim s_side As String = general.configXML.val("side")
        If s_side = "top" Or s_side = "bottom" Then
            mainLayout.switchDimensions()
            If general.skin.getVal("rotate").ToLower <> "no" Then _
                listLayout.rotateItemList()
        End If
        general.configXML.setVal("side", "right", "")
        mainLayout.updateLayout()
    End Sub
    Private Sub m_side_top_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles m_side_top.Click
        Dim s_side As String = general.configXML.val("side")
        If s_side = "left" Or s_side = "right" Then
            mainLayout.switchDimensions()
            If general.skin.getVal("rotate").ToLower <> "no" Then _
                listLayout.rotateItemList()
        End If
        general.configXML.setVal("side", "top", "")
        mainLayout.updateLayout()
    End Sub
    Private Sub m_side_bottom_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles m_side_bottom.Click
        Dim s_side As String = general.configXML.val("side")
        If s_side = "left" Or s_side = "right" Then
            ' Here the list is rotated before the dimensions are switched.
            If general.skin.getVal("rotate").ToLower <> "no" Then _
                listLayout.rotateItemList()
            mainLayout.switchDimensions()
        End If
        general.configXML.setVal("side", "bottom", "")
        mainLayout.updateLayout()
    End Sub

    Private Sub m_inset_left_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles m_inset_left.Click
        ' A keyword inset makes IsNumeric false, so later end resizes leave the inset unchanged
        ' until a drag stores a number again.
        general.configXML.setVal("inset", "left", "")
        mainLayout.updateLayout()
    End Sub

    Private Sub m_inset_right_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles m_inset_right.Click
        general.configXML.setVal("inset", "right", "")
        mainLayout.updateLayout()
    End Sub

    Private Sub m_inset_center_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles m_inset_center.Click
        general.configXML.setVal("inset", "center", "")
        mainLayout.updateLayout()
    End Sub

    Private Sub m_exit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles m_exit.Click
        Application.Exit()
    End Sub
#End Region

End Class
