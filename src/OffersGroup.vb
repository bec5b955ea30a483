' Shows a collapsible group of offers. Its header is sized from the dialog font, and its body
' lists the offers in a content panel. Setting Offers or IsCollapsed, or clicking the state
' picture, runs GroupScroll. When expanded, GroupScroll rebuilds the rows through FillGroup; when
' collapsed, it disposes them. FillGroup adds up the height of each row into mExpandedHeight,
' which GroupScroll then applies to the control. Set OffersType before assigning Offers or calling
' SetLocalization, because both read it.
Option Explicit On
Option Strict On

Public Class OffersGroup
    Public Enum BuySell
        Buy = 0
        Sell = 1
    End Enum
    ''' <summary>
    ''' The same state chooses the hover and non-hover images and which column headers are shown.
    ''' </summary>
    Dim mIsCollapsed As Boolean = False
    ''' <summary>
    ''' Starts equal to mCollapsedHeight and grows by each row's height in FillGroup.
    ''' DeleteItemControls resets it to mCollapsedHeight.
    ''' </summary>
    Dim mExpandedHeight As Integer = 0
    Dim mCollapsedHeight As Integer = 0
    ''' <summary>
    ''' An empty collection is never stored here, so Nothing means "no offers".
    ''' </summary>
    Dim mOffers As Collection = Nothing
    ''' <summary>
    ''' Kept at 0 or 1. It is handed to each row and selects the caption texts.
    ''' </summary>
    Dim mOffersType As Integer = 0

    'Controls - Group States
    Public Sub New()
        ' This call is required by the Windows Form Designer.
        Me.InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        Me.Font = SystemFonts.DialogFont
        ' Eighteen zeros measured in the dialog font on a throwaway 1x1 bitmap give a reference
        ' size for the header columns.
        Dim group_caption_font As New Font(Me.Font, FontStyle.Bold)
        Dim g As Graphics = Graphics.FromImage(New Bitmap(1, 1))
        Dim text_to_measure As String = New String("0"c, 18)
        Dim dim0 As SizeF = g.MeasureString(text_to_measure, Me.Font)
        g.Dispose()
        PictureState.Width = My.Resources.panel_collapsed.Width
        ' For example, a measured height of 13.0 gives a caption 18 pixels high.
        PanelCaption.Height = CInt(dim0.Height + 5.0F)
        HSeparator1.LeftPadding = PanelCaption.Padding.Left
        LabelPrice.Width = CInt(dim0.Width)
        LabelCaption.Font = group_caption_font
        ' The adjustment and amount columns are narrower: a measured width of 126 gives 126 / 1.4
        ' = 90 pixels.
        LabelAdjustment.Width = CInt(dim0.Width / 1.4)
        LabelAmount.Width = CInt(dim0.Width / 1.4)
        ' The collapsed height is the header alone: caption, top padding and separator.
        mCollapsedHeight = PanelCaption.Height + Me.Padding.Top + HSeparator1.Height
        mExpandedHeight = mCollapsedHeight
        dim0 = Nothing
    End Sub
    Public Property IsCollapsed() As Boolean
        Get
            Return mIsCollapsed
        End Get
        Set(ByVal value As Boolean)
            mIsCollapsed = value
            ' This shows the non-hover image for the new state without waiting for a mouse event.
            Call PictureState_MouseLeave(Me.PictureState, New EventArgs)
            Call GroupScroll()
        End Set
    End Property
    Public Property Offers() As Collection
        Get
            Return mOffers
        End Get
        Set(ByVal value As Collection)
            mOffers = value
            If mOffers IsNot Nothing Then
                If mOffers.Count = 0 Then
                    ' An empty collection is stored as Nothing, so FillGroup shows the no-offers
                    ' label instead of an empty list.
                    mOffers = Nothing
                End If
            End If
            Call GroupScroll()
        End Set
    End Property
    Public Property OffersType() As Integer
        Get
            Return mOffersType
        End Get
        Set(ByVal value As Integer)
            mOffersType = value
            ' Any value outside 0 to 1 falls back to 0; for example, 5 becomes 0.
            If mOffersType < 0 Or mOffersType > 1 Then
                mOffersType = 0
            End If
        End Set
    End Property
    
    Private Sub FillGroup()
        Call DeleteItemControls()
        mExpandedHeight = mCollapsedHeight
        If mOffers Is Nothing Then
            Dim nol As New Label
            nol.Name = "noOffersLabel"
            nol.Text = xr.Localize.Text("[7,78]")
            nol.Dock = System.Windows.Forms.DockStyle.Top
            Call Panel_Content.Controls.Add(nol)
            With nol
                ' With top docking, BringToFront places each new control below those already
                ' added, so the rows appear in collection order.
                .BringToFront()
                .Refresh()
                mExpandedHeight += .Height
            End With
        Else
            For Each i As user_offers_item In mOffers
                Dim offerControl As New OfferItem
                offerControl.OffersType = Me.mOffersType
                offerControl.Offer = i
                offerControl.Dock = System.Windows.Forms.DockStyle.Top
                Call Panel_Content.Controls.Add(offerControl)
                With offerControl
                    .BringToFront()
                    .Refresh()
                    mExpandedHeight += .Height
                End With
            Next
        End If
        ' UpdateContent is False here because GroupScroll would otherwise call FillGroup again.
        Call GroupScroll(UpdateContent:=False)
    End Sub
    Private Sub DeleteItemControls()
        mExpandedHeight = mCollapsedHeight
        Dim m As Integer = Panel_Content.Controls.Count
        ' Disposing a control removes it from its parent, so index 0 always holds the next
        ' remaining row.
        For i As Integer = 1 To m
            Dim ctrl As System.Windows.Forms.Control = Panel_Content.Controls.Item(0)
            Call DeleteItemSubControl(ctrl)
            Me.Controls.Remove(ctrl)
            ctrl.Dispose()
        Next
    End Sub
    Private Sub DeleteItemSubControl(ByVal c As Control)
        ' Descendants are handled depth-first before the control itself is disposed.
        If c.Controls.Count > 0 Then
            For Each i In c.Controls
                Call DeleteItemSubControl(DirectCast(i, Control))
                Me.Controls.Remove(DirectCast(i, Control))
                DirectCast(i, Control).Dispose()
            Next
        End If
    End Sub
    Private Sub GroupScroll(Optional ByVal UpdateContent As Boolean = True)
        Const collapsed As Boolean = True
        Select Case mIsCollapsed
            Case collapsed
                ' Collapsing disposes the rows, which also resets mExpandedHeight, so the content
                ' panel shrinks to the header height as well.
                Me.Height = mCollapsedHeight
                Call DeleteItemControls()
            Case Else
                ' A resize or a refill passes False, which lays the group out again without
                ' rebuilding its rows.
                If UpdateContent = True Then
                    Call FillGroup()
                End If
                Me.Height = mExpandedHeight
        End Select
        Panel_Content.Height = mExpandedHeight
        VSeparator3.Visible = Not (mIsCollapsed)
        LabelAmount.Visible = Not (mIsCollapsed)
        VSeparator2.Visible = Not (mIsCollapsed)
        LabelAdjustment.Visible = Not (mIsCollapsed)
        VSeparator1.Visible = Not (mIsCollapsed)
        LabelPrice.Visible = Not (mIsCollapsed)
    End Sub
    Private Sub PictureState_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PictureState.Click
        mIsCollapsed = Not (mIsCollapsed)
        ' The pointer is over the picture when it is clicked, so the hover image for the new state
        ' is shown.
        Call PictureState_MouseEnter(Me.PictureState, New EventArgs)
        Call GroupScroll()
    End Sub
    Private Sub PictureState_MouseEnter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PictureState.MouseEnter
        Const collapsed As Boolean = True
        Const expanded As Boolean = False
        Dim Pic As System.Windows.Forms.PictureBox = PictureState
        Select Case mIsCollapsed
            Case collapsed
                With Pic
                    .Image = My.Resources.panel_collapsed_over
                End With
            Case expanded
                With Pic
                    .Image = My.Resources.panel_expanded_over
                End With
        End Select
    End Sub
    Private Sub PictureState_MouseLeave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PictureState.MouseLeave
        Const collapsed As Boolean = True
        Const expanded As Boolean = False
        Dim Pic As System.Windows.Forms.PictureBox = PictureState
        Select Case mIsCollapsed
            Case collapsed
                With Pic
                    .Image = My.Resources.panel_collapsed
                End With
            Case expanded
                With Pic
                    .Image = My.Resources.panel_expanded
                End With
        End Select
    End Sub
    Private Sub Me_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        ' This only reapplies heights and visibility; rows are rebuilt only from the property
        ' setters or a click.
        Call GroupScroll(UpdateContent:=False)
    End Sub

    Public Sub SetLocalization()
        ' The caption and price header depend on OffersType, so assign it before calling this.
        Select Case mOffersType
            Case 0
                LabelCaption.Text = xr.Localize.Text("[7,75]")
                LabelPrice.Text = xr.Localize.Text("[99,24]")
            Case 1
                LabelCaption.Text = xr.Localize.Text("[7,76]")
                LabelPrice.Text = xr.Localize.Text("[99,25]")
        End Select
        LabelAmount.Text = xr.Localize.Text("[7,20]")
        LabelAdjustment.Text = xr.Localize.Text("[7,77]")
    End Sub
End Class
