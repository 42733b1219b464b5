''' <summary>
''' Accumulates typed characters into one string, skipping any character already in it, so a
''' repeated key adds nothing; callers can drop the last character, clear it, or read it back.
''' </summary>
Public Class SearchString
    Private typedString As String = ""

    Public Sub updateString(ByVal c As Char)
        ' only remember a letter once
        If typedString.IndexOf(c) = -1 Then
            Me.typedString += c
        End If
    End Sub
    Public Sub removeLastChar()
        If typedString.Length > 0 Then
            typedString = typedString.Substring(0, typedString.Length - 1)
        End If
    End Sub
    Public Sub clearString()
        typedString = ""
    End Sub
    Public Function getString() As String
        Return typedString
    End Function

End Class
