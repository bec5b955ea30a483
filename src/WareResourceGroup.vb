''' <summary>
''' Shows a collapsible caption with a list of ware keys, each drawn as a link-coloured label that
''' is underlined on hover. Clicking a label raises WareSelected with the ware looked up in xr.Wares
''' by the key stored in the label's Tag. The collapsed height covers the caption panel, top padding
''' and separator, and FillGroup adds each item's label and separator height to get the expanded
''' height. IsCollapsed, the PictureState click and Resize all end in GroupScroll, which sets Height
''' to the height for the current state.
''' </summary>
Public Class WareResourceGroup

    ''' <summary>
    ''' Read by GroupScroll and the icon handlers; the click handler flips it directly.
    ''' </summary>
    Private mIsCollapsed As Boolean
    ''' <summary>
    ''' Equals mCollapsedHeight until FillGroup adds item heights.
    ''' </summary>
    Private mExpandedHeight As Integer = 0
    Private mCollapsedHeight As Integer = 0
    Private mWaresList As Collection = Nothing

    Public Event WareSelected(ByVal ware As xr_ware)

    Public Sub New()

        ' Этот вызов является обязательным для конструктора форм Windows.Forms.
        InitializeComponent()
		' Добавляет все инициализирующие данные после вызова InitializeComponent().
		Font = SystemFonts.DialogFont
        ' The caption height is the measured height of eighteen zeros plus 5 pixels, and the
        ' caption uses a bold version of the dialog font.
        Dim h_font As New Font(Me.Font, FontStyle.Bold)
        Dim g As Graphics = Me.CreateGraphics
        Dim str_eighteen As String = New String("0", 18)
        Dim size_eighteen As SizeF = g.MeasureString(str_eighteen, Me.Font)
        g.Dispose()

        Me.PictureState.Width = My.Resources.panel_collapsed.Width
        Me.PanelCaption.Height = size_eighteen.Height + 5

        Me.LabelCaption.Font = h_font

        ' Fixed after construction; both heights start equal because there are no items yet.
        Me.mCollapsedHeight = Me.PanelCaption.Height + Me.Padding.Top + Me.HSeparator1.Height
        Me.mExpandedHeight = Me.mCollapsedHeight

        Me.IsCollapsed = True

        size_eighteen = Nothing

    End Sub

    Public Property IsCollapsed() As Boolean

        Get
            Return Me.mIsCollapsed
        End Get

        Set(ByVal value As Boolean)
            Me.mIsCollapsed = value
            ' Calls the MouseLeave handler to show the non-hover icon that matches the new state.
            Me.PictureState_MouseLeave(Me.PictureState, New EventArgs)
            Me.GroupScroll()
        End Set

    End Property

    Public Property ProductsList As Collection

        Get
            Return Me.mWaresList
        End Get

        Set(ByVal value As Collection)

            ' Assigning Nothing stores it, but FillGroup then exits and leaves the existing item
            ' labels in place.
            Me.mWaresList = value
            Me.FillGroup()

        End Set

    End Property

    Private Sub FillGroup()
        If IsNothing(Me.mWaresList) Then Exit Sub

        ' Collapses the group during the rebuild, then restores the saved state at the end so that
        ' GroupScroll applies the new expanded height.
        Dim collapsed As Boolean = Me.IsCollapsed
        Me.IsCollapsed = True

        Me.DeleteItemControls()
        Me.mExpandedHeight = Me.mCollapsedHeight

        ' Each entry must be a string key in xr.Wares. With 20-pixel labels and 2-pixel
        ' separators, three items give an expanded height of the collapsed height plus 66.
        For Each item As String In Me.mWaresList
            Dim name As String = xr.Get_Lang(xr.Wares.Item(item).Name)
            Dim wareControl As New Label With {.Name = "ware_product_" & item, .Padding = New Padding(10, 0, 0, 0), .Dock = DockStyle.Top, .ForeColor = SystemColors.HotTrack, .Text = name, .TextAlign = ContentAlignment.MiddleLeft, .Tag = item, .Height = Me.LabelCaption.Height}
            With wareControl
                Me.Controls.Add(wareControl)
                .BringToFront()
                AddHandler .MouseClick, AddressOf wareControl_MouseClick
                AddHandler .MouseEnter, AddressOf wareControl_MouseEnter
                AddHandler .MouseLeave, AddressOf wareControl_MouseLeave

                Me.mExpandedHeight += .Height

            End With
            Dim Separator As New HSeparator With {.Name = "ware_product_separator_" & item, .Padding = New Padding(10, 0, 0, 0), .Dock = DockStyle.Top}
            With Separator
                Me.Controls.Add(Separator)
                .BringToFront()
                Me.mExpandedHeight += .Height
            End With
        Next

        Me.IsCollapsed = collapsed

    End Sub

    Private Sub DeleteItemControls()
        Me.mExpandedHeight = Me.mCollapsedHeight

        For i = 1 To Me.Controls.Count
            Dim c As Control = Me.Controls.Item(0)
            ' Controls with the designer names of the caption panel, state picture or top
            ' separator are kept, and everything else is removed and disposed.
            If c.Name = Me.PictureState.Name OrElse _
                    c.Name = Me.PanelCaption.Name OrElse _
                    c.Name = Me.HSeparator1.Name Then
            Else
                Me.Controls.Remove(c)
                c.Dispose()
            End If
        Next
    End Sub

    ''' <summary>
    ''' Also runs on Resize, so any outside change to the height snaps back to the height for the
    ''' current state.
    ''' </summary>
    Private Sub GroupScroll()
        Select Case Me.mIsCollapsed
            Case True
                Me.Height = Me.mCollapsedHeight
            Case False
                Me.Height = Me.mExpandedHeight
        End Select
    End Sub

    Private Sub PictureState_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PictureState.Click
        ' Shows the hover icon for the new state because the pointer is still over the picture.
        Me.mIsCollapsed = Not Me.mIsCollapsed
        PictureState_MouseEnter(Me.PictureState, New EventArgs)
        GroupScroll()
    End Sub

    Private Sub PictureState_MouseEnter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PictureState.MouseEnter
        Select Case Me.mIsCollapsed
            Case True
                Me.PictureState.Image = My.Resources.panel_collapsed_over
            Case False
                Me.PictureState.Image = My.Resources.panel_expanded_over
        End Select
    End Sub

    Private Sub PictureState_MouseLeave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PictureState.MouseLeave
        Select Case Me.mIsCollapsed
            Case True
                Me.PictureState.Image = My.Resources.panel_collapsed
            Case False
                Me.PictureState.Image = My.Resources.panel_expanded
        End Select
    End Sub

    Private Sub Me_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Resize
        GroupScroll()
    End Sub

    Private Sub wareControl_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        ' The label's Tag holds the ware key set in FillGroup.
        Dim ware As xr_ware = CType(xr.Wares(sender.tag), xr_ware)
        RaiseEvent WareSelected(ware)
    End Sub

    Private Sub wareControl_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs)

        ' A new underlined font based on the caption font is built on each hover, and the label
        ' takes focus.
        Dim h_font As New Font(Me.LabelCaption.Font, FontStyle.Underline)
        sender.Font = h_font
        sender.Focus()

    End Sub

    Private Sub wareControl_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim h_font As New Font(Me.LabelCaption.Font, FontStyle.Regular)
        sender.Font = h_font
    End Sub
End Class
