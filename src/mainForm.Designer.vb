Partial Class mainForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents right_click_menu As System.Windows.Forms.ContextMenu
    Friend WithEvents m_side As System.Windows.Forms.MenuItem
    Friend WithEvents m_side_top As System.Windows.Forms.MenuItem
    Friend WithEvents m_side_bottom As System.Windows.Forms.MenuItem
    Friend WithEvents m_side_left As System.Windows.Forms.MenuItem
    Friend WithEvents m_side_right As System.Windows.Forms.MenuItem
    Friend WithEvents m_separator As System.Windows.Forms.MenuItem
    Friend WithEvents m_exit As System.Windows.Forms.MenuItem
    Friend WithEvents m_inset As System.Windows.Forms.MenuItem
    Friend WithEvents m_inset_left As System.Windows.Forms.MenuItem
    Friend WithEvents m_inset_right As System.Windows.Forms.MenuItem
    Friend WithEvents m_inset_center As System.Windows.Forms.MenuItem
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.right_click_menu = New System.Windows.Forms.ContextMenu
        Me.m_side = New System.Windows.Forms.MenuItem
        Me.m_side_top = New System.Windows.Forms.MenuItem
        Me.m_side_left = New System.Windows.Forms.MenuItem
        Me.m_side_right = New System.Windows.Forms.MenuItem
        Me.m_side_bottom = New System.Windows.Forms.MenuItem
        Me.m_inset = New System.Windows.Forms.MenuItem
        Me.m_inset_left = New System.Windows.Forms.MenuItem
        Me.m_inset_center = New System.Windows.Forms.MenuItem
        Me.m_inset_right = New System.Windows.Forms.MenuItem
        Me.m_separator = New System.Windows.Forms.MenuItem
        Me.m_exit = New System.Windows.Forms.MenuItem
        '
        'right_click_menu
        '
        Me.right_click_menu.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.m_side, Me.m_inset, Me.m_separator, Me.m_exit})
        '
        'm_side
        '
        Me.m_side.Index = 0
        Me.m_side.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.m_side_top, Me.m_side_left, Me.m_side_right, Me.m_side_bottom})
        Me.m_side.Text = "Side"
        '
        'm_side_top
        '
        Me.m_side_top.Index = 0
        Me.m_side_top.Text = "Top"
        '
        'm_side_left
        '
        Me.m_side_left.Index = 1
        Me.m_side_left.Text = "Left"
        '
        'm_side_right
        '
        Me.m_side_right.Index = 2
        Me.m_side_right.Text = "Right"
        '
        'm_side_bottom
        '
        Me.m_side_bottom.Index = 3
        Me.m_side_bottom.Text = "Bottom"
        '
        'm_inset
        '
        Me.m_inset.Index = 1
        Me.m_inset.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.m_inset_left, Me.m_inset_center, Me.m_inset_right})
        Me.m_inset.Text = "Inset"
        '
        'm_inset_left
        '
        Me.m_inset_left.Index = 0
        Me.m_inset_left.Text = "Left/Top"
        '
        'm_inset_center
        '
        Me.m_inset_center.Index = 1
        Me.m_inset_center.Text = "Center"
        '
        'm_inset_right
        '
        Me.m_inset_right.Index = 2
        Me.m_inset_right.Text = "Right/Bottom"
        '
        'm_separator
        '
        Me.m_separator.Index = 2
        Me.m_separator.Text = "-"
        '
        'm_exit
        '
        Me.m_exit.Index = 3
        Me.m_exit.Text = "Exit"
        '
        'mainForm
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.Color.Magenta
        Me.ClientSize = New System.Drawing.Size(88, 0)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "mainForm"
        Me.Text = "Launcher 2.1"
        Me.TopMost = True

    End Sub

End Class
