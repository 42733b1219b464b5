' Places the item list beside the main form on the side named in the config, and changes its size
' in one-pixel steps or by swapping its dimensions when the bar turns.
Option Strict On
Module listLayout
    Public Sub updateListLayout()
        Dim side As String = configXML.val("side")
        Dim inset As Integer = CInt(skin.getVal("inset"))

        If side = "left" Or side = "right" Then
            Dim item_panel As Control = item_list.item_panel

            ' The list spans the form's height less the inset at each end: form height 500 with
            ' inset 10 gives 480, starting 10 below the form's top.
            item_list.Height = mainLayout.f_mainForm.Height - (inset * 2)
            item_list.Top = mainLayout.f_mainForm.Top + inset
            item_panel.Height = item_list.Height - 2
            item_panel.Width = item_list.Width - 4
            item_panel.Top = 1

            If side = "left" Then
                ' A left bar puts the list at the form's right and a right bar at its left; the
                ' panel's 1 or 3 offset leaves the wider gap on the side away from the form.
                item_list.Left = mainLayout.f_mainForm.Left + mainLayout.f_mainForm.Width
                item_panel.Left = 1
            ElseIf side = "right" Then
                item_list.Left = mainLayout.f_mainForm.Left - item_list.Width
                item_panel.Left = 3
            End If
        ElseIf side = "top" Or side = "bottom" Then
            Dim item_panel As Control = item_list.item_panel

            item_list.Width = mainLayout.f_mainForm.Width - (inset * 2)
            item_list.Left = mainLayout.f_mainForm.Left + inset
            item_list.Height = CInt(configXML.val("list-height"))
            item_panel.Height = item_list.Height - 4
            item_panel.Width = item_list.Width - 2
            item_panel.Left = 1

            If side = "top" Then
                item_list.Top = mainLayout.f_mainForm.Top + mainLayout.f_mainForm.Height
                item_panel.Top = 1
            ElseIf side = "bottom" Then
                item_list.Top = mainLayout.f_mainForm.Top - item_list.Height
                item_panel.Top = 3
            End If
        End If
    End Sub

    Public Sub collapseItemList()
        ' Shrinks one pixel at a time down to last_height and does nothing when already at or
        ' below it; the final assignment then leaves last_height equal to the height.
        While item_list.Height > item_list.last_height
            item_list.Height -= 1
        End While

        item_list.last_height = item_list.Height
    End Sub

    Public Sub expandItemList()
        While item_list.Height < item_list.last_height
            item_list.Height += 1
        End While

        item_list.last_height = item_list.Height
    End Sub

    ''' <summary>
    ''' Turns the list with the bar, as switchDimensions turns the bar: its width and height swap,
    ''' stored and shown, so it keeps its depth away from the bar. updateListLayout then fits the
    ''' panel and the length along the bar.
    ''' </summary>
    Public Sub rotateItemList()
        Dim list_width As String = configXML.val("list-width")
        configXML.setVal("list-width", configXML.val("list-height"))
        configXML.setVal("list-height", list_width)
        item_list.Size = New Size(item_list.Height, item_list.Width)
    End Sub
End Module
