' Collapsible panel showing minimum, average and maximum prices in three child rows below a
' caption bar. The constructor measures sample text to size the caption bar and price label,
' stores the collapsed and expanded heights, then expands through IsCollapsed. The collapse state
' lives in mIsCollapsed; the IsCollapsed setter, clicks on the state icon and every resize all end
' in GroupScroll, which sets the height and shows or hides the price label and separator.
' SetPrices fills the rows and adds each extreme's percentage distance from the average.
Imports xr

Public Class PriceGroup

    Private mIsCollapsed As Boolean
    ''' <summary>
    ''' Both heights stay 0 until the constructor computes them from child control sizes;
    ''' GroupScroll only switches between them.
    ''' </summary>
    Private mExpandedHeight As Integer = 0
    Private mCollapsedHeight As Integer = 0
    Private mCreditName As String = "Cr"

    Public Property CreditName() As String
        Get
            Return mCreditName
        End Get
        Set(value As String)
            mCreditName = value
        End Set
    End Property

    Public Property IsCollapsed() As Boolean
        Get
            Return mIsCollapsed
        End Get
        Set(value As Boolean)
            mIsCollapsed = value
            ' The non-hover icon is chosen for the new state, since a change made from code need
            ' not happen under the pointer.
            PictureState_MouseLeave(PictureState, New EventArgs)
            GroupScroll()
        End Set
    End Property

    Private Sub GroupScroll()

        Select Case mIsCollapsed
            Case True
                Height = mCollapsedHeight
            Case False
                Height = mExpandedHeight
        End Select

        ' These are hidden alongside the height change so they stay out of view while collapsed.
        LabelPrice.Visible = Not mIsCollapsed
        VSeparator1.Visible = Not mIsCollapsed

    End Sub

    Public Sub SetPrices(Min As Long, Average As Long, Max As Long)


        LabelPrice.Text = Localize.Text("[99,19]")

        PriceMin.Price = Min
        PriceMin.CreditName = Localize.Text("[99,10]")
        PriceMin.LabelCaption.Text = Localize.Text("[99,20] ")
        ' Shows how far below the average the minimum lies, e.g. Min 80, Average 100 gives
        ' (100-80)*100/100 = 20, so "(-20%)"; the Average > 0 test drops the suffix instead of
        ' dividing by zero or a negative.
        If Average > 0 Then PriceMin.LabelCaption.Text &= "(-" & Math.Round(((Average - Min) * 100) / Average) & "%)"
        PriceMin.Refresh()

        PriceAverage.CreditName = Localize.Text("[99,10]")
        PriceAverage.LabelCaption.Text = Localize.Text("[99,22] ")
        PriceAverage.Price = Average
        PriceAverage.Refresh()

        PriceMax.CreditName = Localize.Text("[99,10]")
        PriceMax.Price = Max
        PriceMax.LabelCaption.Text = Localize.Text("[99,23] ")
        ' Same for the maximum: Max 150, Average 100 gives "(+50%)"; Math.Round on a Double rounds
        ' halves to even, so 12.5 shows as 12.
        If Average > 0 Then PriceMax.LabelCaption.Text &= "(+" & Math.Round(((Max - Average) * 100) / Average) & "%)"
        PriceMax.Refresh()

    End Sub

    Sub New()
        ' InitializeComponent() requis par le concepteur
        InitializeComponent()

        Font = System.Drawing.SystemFonts.DialogFont

        Dim mCaptionFont As New Drawing.Font(Font, FontStyle.Bold)
        Dim mImg As Drawing.Graphics = CreateGraphics()
        ' Eighteen zeros give a reference text size: its height plus 5 sets the caption bar height
        ' and its width sets the price label width.
        Dim StandardStr As String = New String("0", 18)
        Dim StndzSize As Drawing.SizeF = mImg.MeasureString(StandardStr, Font)
        mImg.Dispose()

        PictureState.Width = My.Resources.panel_collapsed.Width
        PanelCaption.Height = StndzSize.Height + 5
        HSeparator1.LeftPadding = PanelCaption.Padding.Left
        LabelPrice.Width = StndzSize.Width
        LabelCaption.Font = mCaptionFont

        PriceMin.LabelCaption.Text = "Minimum price"
        PriceMin.LabelCaption.ForeColor = SystemColors.WindowText
        PriceAverage.LabelCaption.Text = "Average price"
        PriceAverage.LabelCaption.ForeColor = SystemColors.WindowText
        PriceMax.LabelCaption.Text = "Maximum price"
        PriceMax.LabelCaption.ForeColor = SystemColors.WindowText

        ' Collapsed is the caption bar plus top padding plus separator; expanded adds the current
        ' heights of the three price rows.
        mCollapsedHeight = PanelCaption.Height + Padding.Top + HSeparator1.Height
        mExpandedHeight = mCollapsedHeight + PriceMin.Height + PriceAverage.Height + PriceMax.Height

        ' Going through the property setter sets the expanded icon and applies the expanded
        ' height.
        IsCollapsed = False

        StndzSize = Nothing
    End Sub

    Private Sub PictureState_Click(sender As Object, e As EventArgs) Handles PictureState.Click
        mIsCollapsed = Not mIsCollapsed
        ' The hover icon is used because a click leaves the pointer over the icon; MouseLeave
        ' later restores the plain one.
        PictureState_MouseEnter(PictureState, New EventArgs)
        GroupScroll()
    End Sub

    Private Sub PictureState_MouseEnter(sender As Object, e As EventArgs) Handles PictureState.MouseEnter
        Select Case mIsCollapsed
            Case True
                PictureState.Image = My.Resources.panel_collapsed_over
            Case False
                PictureState.Image = My.Resources.panel_expanded_over
        End Select
    End Sub

    Private Sub PictureState_MouseLeave(sender As Object, e As EventArgs) Handles PictureState.MouseLeave
        Select Case mIsCollapsed
            Case True
                PictureState.Image = My.Resources.panel_collapsed
            Case False
                PictureState.Image = My.Resources.panel_expanded
        End Select
    End Sub

    ''' <summary>
    ''' The stored height is reapplied on every resize, so the control keeps its collapsed or
    ''' expanded height whatever size its container sets.
    ''' </summary>
    Private Sub StoragesGroup_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        GroupScroll()
    End Sub

End Class
