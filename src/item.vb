' A skinned list entry that swaps its background between the skin's list-active and list-inactive
' images as the mouse enters and leaves, starting inactive; the global skin must be loaded before
' any Item is built.
Option Strict On
Public Class Item
    Inherits System.Windows.Forms.Control

    Protected Overrides Sub OnPaint(ByVal pe As System.Windows.Forms.PaintEventArgs)
        ' The base call raises Paint, so the red outline is drawn first and the pink square then
        ' covers its top-left corner.
        MyBase.OnPaint(pe)

        pe.Graphics.FillRectangle(Brushes.HotPink, New Rectangle(0, 0, 20, 20))
    End Sub

    Private Sub Item_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        e.Graphics.DrawRectangle(Pens.Red, New Rectangle(3, 3, 32, 32))
    End Sub

    Public Sub New()
        MyBase.New()

        InitializeComponent()
        setInactiveBG()
    End Sub

    Private Sub Item_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.MouseEnter
        setActiveBG()
    End Sub

    Private Sub Item_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.MouseLeave
        setInactiveBG()
    End Sub

    Private Sub setActiveBG()
        Dim pic As String = skin.skinDir & skin.getNode("/skin/settings/list-active").Attributes("file").Value
        If System.IO.File.Exists(pic) Then
            Try
                ' On the first call there is no image yet, so Dispose fails and the error is
                ' ignored.
                Me.BackgroundImage.Dispose()
            Catch ex As Exception

            End Try
            Me.BackgroundImage = New Bitmap(pic)
        End If
    End Sub
    Private Sub setInactiveBG()
        Dim pic As String = skin.skinDir & skin.getNode("/skin/settings/list-inactive").Attributes("file").Value
        If System.IO.File.Exists(pic) Then
            Try
                Me.BackgroundImage.Dispose()
            Catch ex As Exception

            End Try
            Me.BackgroundImage = New Bitmap(pic)
        End If
    End Sub
End Class
