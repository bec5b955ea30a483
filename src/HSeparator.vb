''' <summary>
''' Draws one light-gray horizontal line, inset by LeftPadding and RightPadding, and pins the
''' control's height to mHeight both on construction and on every resize.
''' </summary>
Public Class HSeparator

    Private mHeight As Integer = 3
    Private mLeftPadding As Integer = 0
    Private mRightPadding As Integer = 0

    Public Sub New()

        Me.InitializeComponent()

        Me.Height = mHeight

    End Sub

    Public Property LeftPadding()
        Get
            Return mLeftPadding
        End Get
        Set(ByVal value)
            mLeftPadding = value
        End Set
    End Property

    Public Property RightPadding()
        Get
            Return mRightPadding
        End Get
        Set(ByVal value)
            mRightPadding = value
        End Set
    End Property

    Private Sub HSeparator_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        Dim pen As Pen = New Pen(Brushes.LightGray)
        ' With the default height of 3 the line runs at y = 1; sender is this control, so a width
        ' of 200 and a RightPadding of 10 put the right end at x = 190.
        Dim p1 As PointF = New PointF(mLeftPadding, mHeight - 2)
        Dim p2 As PointF = New PointF(sender.width - mRightPadding, mHeight - 2)

        e.Graphics.DrawLine(pen, p1, p2)

        p1 = Nothing
        p2 = Nothing
        pen.Dispose()
        e.Dispose()
    End Sub

    Private Sub HSeparator_Resize(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Resize
        Me.Height = mHeight
    End Sub

End Class
