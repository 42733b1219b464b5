''' <summary>
''' Holds shared state, a Config read from config.xml in the startup folder plus the skin and item
''' list, and helpers that turn skin or config text into positions, colors and font styles.
''' </summary>
Module general
    Public configXML As New Config(Application.StartupPath & "\config.xml")
    Public skin As SkinningEngine
    Public item_list As ItemList

    Friend Function getRelPos(ByVal relPos As String, ByVal side As String, ByVal obj As Object, ByVal parentObj As Object)
        ' this function takes relPos, side and {object, parent object}
        ' it will return values for absolute object positioning

        Dim posForSide As Object 'or Integer
        If side = "top" Or side = "bottom" Then
            Select Case relPos
                Case "center"
                    ' Horizontal offset along a top or bottom bar: parent width 200 and object
                    ' width 50 give center 75, right 150.
                    posForSide = (parentObj.width - obj.Width) / 2
                Case "left"
                    posForSide = 0
                Case "right"
                    posForSide = parentObj.Width - obj.Width
                Case Else 'plain text
                    posForSide = relPos
            End Select
        ElseIf side = "right" Or side = "left" Then
            ' Along a vertical bar left and right map to top and bottom before the same sums on
            ' heights.
            If relPos = "right" Then
                relPos = "bottom"
            ElseIf relPos = "left" Then
                relPos = "top"
            End If
            Select Case relPos
                Case "center"
                    posForSide = (parentObj.height - obj.Height) / 2
                Case "top"
                    posForSide = 0
                Case "bottom"
                    posForSide = parentObj.height - obj.Height
                Case Else 'plain text
                    ' Other text returns unchanged as a string; a side outside the four names
                    ' returns Nothing.
                    posForSide = relPos
            End Select
        End If

        Return posForSide
    End Function

    Friend Function rgbToColor(ByVal rgb As String) As Color
        ' takes '255, 4, 10'
        ' returns Color.FromArgb(id)


        Dim parts() As String = rgb.Split(","c)
        ' Fewer than three comma-separated parts makes the indexing throw.
        Return Color.FromArgb(CInt(parts(0)), CInt(parts(1)), CInt(parts(2)))
    End Function

    Friend Function getFontStyle(ByVal style As String) As FontStyle
        Select Case style
            Case "bold"
                Return FontStyle.Bold
            Case "italic"
                Return FontStyle.Italic
            Case "regular"
                Return FontStyle.Regular
            Case "strikeout"
                Return FontStyle.Strikeout
            Case "underline"
                Return FontStyle.Underline
            ' Empty and unknown styles both return the default, FontStyle.Regular; unknown ones
            ' also show a message.
            Case ""
            Case Else
                MsgBox("Invalid font style")
        End Select
    End Function
End Module
