' Fills a panel with 21 stacked item controls on load, then lets the user resize the list by
' dragging the edge picked by the configured "side". MouseDown arms a "size" action when the press
' lands within 3 pixels of that edge. While it is armed, MouseMove either sets pixel sizes
' directly, clamped between one item and all items, or, when the skin turns on block sizing, steps
' one item at a time through the increase and decrease helpers. MouseUp saves the width or height
' to the config and disarms the action. The helpers move mouse_down_y to the new edge, so each
' further half-item of drag gives one more step.
Partial Public Class ItemList

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    ''' <summary>
    ''' mouse_action is "size" only from a press on the sizing edge until the next MouseUp;
    ''' mouse_down_y is the screen Y that block-sizing drag distance is measured from.
    ''' </summary>
    Dim mouse_action As String
    Dim mouse_down_y As Integer
#Region "Item Creation"
    Friend items As New ArrayList
    Private Sub ItemList_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim i As Integer = 0
        Dim new_item As Item
        ' Runs 0 To 20, so 21 items sit edge to edge, e.g. item 3 at Top 3 * 36 = 108.
        For i = 0 To 20
            new_item = New Item
            new_item.Width = Me.Width
            new_item.Height = 36
            new_item.Left = 0
            new_item.Top = i * new_item.Height
            new_item.Anchor = item_panel.Anchor
            items.Add(new_item)
        Next
        For Each new_item In items
            item_panel.Controls.Add(new_item)
            new_item.Show()
        Next

        listLayout.updateListLayout()
        ' All sizing math uses this skin value, not the 36 pixels used to place the items above.
        item_height = general.skin.getVal("item-height")
        last_height = general.configXML.val("list-height")
    End Sub
#End Region
#Region " Movement"
    Dim item_height As Integer
    Friend last_height As Integer
    Private Sub ItemList_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint

    End Sub

    Private Sub ItemList_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseMove
        Dim side As String
        side = general.configXML.val("side")
        If mouse_action = "size" Then
            If side = "left" Or side = "right" Then
                Dim new_width As Integer
                If side = "left" Then
                    ' For "left" the list's Left stays put and its right edge follows the cursor.
                    new_width = Cursor.Position.X - Me.Left
                ElseIf side = "right" Then
                    ' For "right" the width is the gap between the cursor and the main form's left
                    ' edge.
                    new_width = mainLayout.f_mainForm.Left - Cursor.Position.X
                End If
                ' A width under the skin minimum snaps to one pixel above it.
                If new_width < general.skin.getVal("minWidth") Then
                    new_width = general.skin.getVal("minWidth") + 1
                End If
                If side = "right" Then
                    ' Left is moved so the right edge stays against the main form as the width
                    ' changes.
                    Me.Left = mainLayout.f_mainForm.Left - new_width
                End If
                Me.Width = new_width
            ElseIf side = "top" Then
                Dim block_sizing As String
                block_sizing = general.skin.getVal("list-block-sizing")
                If block_sizing = "yes" Then
                    Dim diff As Integer
                    diff = Cursor.Position.Y - mouse_down_y

                    ' With item_height 36 the list grows one item once the drag reaches 18 pixels
                    ' and shrinks once it reaches -19, so drags in between do nothing.
                    If diff >= item_height / 2 Then
                        increaseItemsVisible()
                    ElseIf diff <= (0 - item_height) / 2 - 1 Then
                        decreaseItemsVisible()
                    End If
                Else
                    Dim new_height As Integer
                    new_height = Cursor.Position.Y - Me.Top
                    Dim min_height As Integer
                    min_height = item_height + 4
                    Dim max_height As Integer
                    ' Limits include 4 extra pixels of frame, e.g. 21 * 36 + 4 = 760 at most and
                    ' 40 at least; item_panel is kept 4 pixels shorter.
                    max_height = items.Count * item_height + 4
                    If new_height < min_height Then
                        new_height = min_height
                    ElseIf new_height > max_height Then
                        new_height = max_height
                    End If
                    Me.Height = new_height
                    item_panel.Height = Me.Height - 4
                End If
            ElseIf side = "bottom" Then
                Dim block_sizing As String
                block_sizing = general.skin.getVal("list-block-sizing")
                If block_sizing = "yes" Then
                    Dim diff As Integer
                    ' The sign is reversed here because dragging upward grows a list on the
                    ' "bottom" side.
                    diff = mouse_down_y - Cursor.Position.Y
                    Debug.WriteLine(diff)
                    If diff >= item_height / 2 Then
                        increaseItemsVisible()
                    ElseIf diff <= (0 - item_height) / 2 - 1 Then
                        decreaseItemsVisible()
                    End If
                Else
                    Dim new_height As Integer
                    new_height = mainLayout.f_mainForm.Top - Cursor.Position.Y
                    Dim min_height As Integer
                    min_height = item_height + 4
                    Dim max_height As Integer
                    max_height = items.Count * item_height + 4
                    If new_height < min_height Then
                        new_height = min_height
                    ElseIf new_height > max_height Then
                        new_height = max_height
                    End If
                    Me.Height = new_height
                    item_panel.Height = Me.Height - 4
                    ' Top is recomputed so the list's bottom edge stays against the main form's
                    ' top.
                    Me.Top = mainLayout.f_mainForm.Top - Me.Height
                End If
            End If
        Else
            ' When no resize is armed, only the cursor shape changes over the same 3-pixel edge
            ' bands that MouseDown tests; And binds tighter than Or, so each test pairs with its
            ' side.
            If e.Y > Me.Height - 3 And side = "top" Or e.Y < 3 And side = "bottom" Then
                Me.Cursor = Cursors.SizeNS
            ElseIf e.X > Me.Width - 3 And side = "left" Or e.X < 3 And side = "right" Then
                Me.Cursor = Cursors.SizeWE
            Else
                Me.Cursor = Cursors.Default
            End If
        End If
    End Sub

    Private Sub ItemList_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseUp
        If mouse_action = "size" Then
            Dim side As String
            side = general.configXML.val("side")
            If side = "left" Or side = "right" Then
                ' Free sizing is saved only here, on release; block sizing also saves after each
                ' step.
                general.configXML.setVal("list-width", Me.Width, "")
            ElseIf side = "top" Or side = "bottom" Then
                general.configXML.setVal("list-height", Me.Height, "")
            End If
        End If
        mouse_action = ""
    End Sub
    Private Sub increaseItemsVisible()
        ' Growth stops once every item is visible.
        If Me.Height < items.Count * item_height + 4 Then
            Dim side As String
            side = general.configXML.val("side")
            Me.Height += item_height
            item_panel.Height += item_height
            general.configXML.setVal("list-height", Me.Height, "")
            If side = "top" Then
                ' Moving the anchor to the new edge makes the next step need a fresh half-item of
                ' drag.
                Me.mouse_down_y = Me.Top + Me.Height
            ElseIf side = "bottom" Then
                ' On the "bottom" side the list grows upward, so Top moves up by one item.
                Me.Top -= item_height
                Me.mouse_down_y = Me.Top
            End If
        End If
    End Sub
    Private Sub decreaseItemsVisible()
        ' Shrinking stops at one visible item.
        If Me.Height > item_height + 4 Then
            Dim side As String
            side = general.configXML.val("side")
            Me.Height -= item_height
            item_panel.Height -= item_height
            general.configXML.setVal("list-height", Me.Height, "")
            If side = "top" Then
                Me.mouse_down_y = Me.Top + Me.Height
            ElseIf side = "bottom" Then
                Me.Top += item_height
                Me.mouse_down_y = Me.Top
            End If
        End If
    End Sub
    Private Sub ItemList_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseDown
        Dim side As String
        side = general.configXML.val("side")
        If side = "top" And e.Y > Me.Height - 3 Or side = "bottom" And e.Y < 3 Then
            ' Only vertical sizing records a start Y; width sizing uses the cursor's absolute X.
            mouse_down_y = Cursor.Position.Y
            mouse_action = "size"
        ElseIf side = "left" And e.X > Me.Width - 3 Or side = "right" And e.X < 3 Then
            mouse_action = "size"
        Else
            mouse_action = ""
        End If
    End Sub
#End Region
End Class
