''' <summary>
''' Narrow control that draws one light grey vertical line two pixels in from the left, and holds
''' its width at three pixels.
''' </summary>
Public Class VSeparator

    Private mWidth As Integer = 3

    Public Sub New()
        InitializeComponent()

        Me.Width = mWidth
    End Sub

    Private Sub VSeparator_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        Dim p As New Pen(Brushes.LightGray)
        Dim p1 As New PointF(2, 1)
        Dim p2 As New PointF(2, sender.Height - 1)
        e.Graphics.DrawLine(p, p1, p2)

        p1 = Nothing : p2 = Nothing
        p.Dispose()
    End Sub

    ''' <summary>
    ''' Setting the width again on every resize keeps it at three pixels whatever size layout
    ''' assigns.
    ''' </summary>
    Private Sub VSeparator_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        Me.Width = mWidth
    End Sub
End Class
