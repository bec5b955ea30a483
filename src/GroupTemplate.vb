''' <summary>
''' A collapsible group control with a caption bar (a state picture plus price, factor and amount
''' column labels) above a content panel. The constructor sizes the caption and columns from the
''' dialog font, and the collapsed height is derived from those sizes. Setting IsCollapsed or
''' Offers, clicking the state picture and every resize all go through GroupScroll, which sets
''' Height and hides or shows the column labels. Collapsing disposes the content controls. Expanding
''' calls FillGroup, which only clears content and resets mExpandedHeight to mCollapsedHeight.
''' </summary>
Public Class GroupTemplate
    Public Sub New()
        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        ' The font is set first so that the measurement and bold caption font below follow it.
        Font = System.Drawing.SystemFonts.DialogFont

        Dim mCaptionFont As New System.Drawing.Font(Font, System.Drawing.FontStyle.Bold)
        Dim mGraphics As System.Drawing.Graphics
        Dim mWaggon As String
        Dim mMinSize As SizeF

        mGraphics = CreateGraphics()
        ' Eighteen zero characters give a reference text size for the column widths. For example,
        ' a measured width of 100 gives the price label 100 and the factor and amount labels 100 /
        ' 1.4, about 71, rounded to an integer.
        mWaggon = New String("0"c, 18)
        mMinSize = mGraphics.MeasureString(mWaggon, Font)
        mGraphics.Dispose()

        ' The state picture is as wide as the collapsed image, so switching images never shifts
        ' the caption layout.
        PictureState.Width = My.Resources.panel_collapsed.Width

        PanelCaption.Height = mMinSize.Height + 5

        HSeparator1.LeftPadding = PanelCaption.Padding.Left

        LabelPrice.Width = mMinSize.Width
        LabelCaption.Font = mCaptionFont
        LabelFactor.Width = mMinSize.Width / 1.4
        LabelAmount.Width = mMinSize.Width / 1.4

        ' The collapsed height is the caption bar plus the top padding and the separator.
        mCollapsedHeight = PanelCaption.Height + Padding.Top + HSeparator1.Height
        mExpandedHeight = mCollapsedHeight

        mMinSize = Nothing
    End Sub

#Region "Properties"
    ' The group is collapsed
    Private mIsCollapsed As Boolean = False
    Public Property IsCollapsed() As Boolean
        Get
            IsCollapsed = mIsCollapsed
        End Get
        Set(ByVal value As Boolean)
            mIsCollapsed = value
            ' This resets the picture to the non-hover image for the new state before the height
            ' changes.
            PictureState_MouseLeave(PictureState, New System.EventArgs())
            GroupScroll()
        End Set
    End Property

    ' Height of the content
    Private mExpandedHeight As Integer = 0

    ' Height of the titlebar
    Private mCollapsedHeight As Integer = 0

    Private mOffers As Collection = Nothing
    Public Property Offers() As Collection
        Get
            Offers = mOffers
        End Get
        Set(ByVal value As Collection)
            mOffers = value
            GroupScroll()
        End Set
    End Property
#End Region

#Region "Folding"
    ' Filling the group
    Private Sub FillGroup()
        DeleteItemControls()
    End Sub
    ' Deleting the item controls
    Private Sub DeleteItemControls()
        mExpandedHeight = mCollapsedHeight

        ' The count is fixed when the loop starts, and item 0 is taken on each pass. Disposing a
        ' control removes it from its parent, so the next block moves to index 0.
        For i As Integer = 1 To Panel_Content.Controls.Count
            Dim block As Control = Panel_Content.Controls.Item(0)
            DeleteItemSubControl(block)
            Me.Controls.Remove(block)
            block.Dispose()
        Next
    End Sub

    ''' <summary>
    ''' Depth-first: each child's own children are disposed before the child itself.
    ''' </summary>
    Private Sub DeleteItemSubControl(ByVal ctrl As Control)
        If ctrl.Controls.Count > 0 Then
            For Each block As Control In ctrl.Controls
                DeleteItemSubControl(block)
                Me.Controls.Remove(block)
                block.Dispose()
            Next
        End If
    End Sub

    ' Collapsing or extending the group
    Private Sub GroupScroll()
        Select Case mIsCollapsed
            Case True
                ' Endsize
                Me.Height = mCollapsedHeight
                DeleteItemControls()
            Case Else
                ' Fill a group
                FillGroup()
                ' Endsize
                Me.Height = mExpandedHeight
        End Select


        ' Labels and separators
        VSeparator3.Visible = Not mIsCollapsed
        LabelAmount.Visible = Not mIsCollapsed
        VSeparator2.Visible = Not mIsCollapsed
        LabelFactor.Visible = Not mIsCollapsed
        VSeparator1.Visible = Not mIsCollapsed
        LabelPrice.Visible = Not mIsCollapsed
    End Sub
    Private Sub PictureState_Click(ByVal sender As Object, ByVal e As EventArgs) Handles PictureState.Click
        ' The pointer is still over the picture after a click, so the hover image for the new
        ' state is shown.
        mIsCollapsed = Not mIsCollapsed

        Call PictureState_MouseEnter(PictureState, New System.EventArgs())
        Call GroupScroll()
    End Sub
    Private Sub PictureState_MouseEnter(ByVal sender As Object, ByVal e As EventArgs) Handles PictureState.MouseEnter
        Select Case mIsCollapsed
            Case True : PictureState.Image = My.Resources.panel_collapsed_over
            Case Else : PictureState.Image = My.Resources.panel_expanded_over
        End Select
    End Sub
    Private Sub PictureState_MouseLeave(ByVal sender As Object, ByVal e As EventArgs) Handles PictureState.MouseLeave
        Select Case mIsCollapsed
            Case True : PictureState.Image = My.Resources.panel_collapsed
            Case Else : PictureState.Image = My.Resources.panel_expanded
        End Select
    End Sub

    ''' <summary>
    ''' Any resize snaps Height back to the collapsed or expanded height.
    ''' </summary>
    Private Sub Me_Resize(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Resize
        GroupScroll()
    End Sub
#End Region

  End Class
