''' <summary>
''' A collapsible panel that shows one StorageReserveGroup per storage in an assigned collection,
''' plus a StoragesReserveItem that sums all volumes and holds the lowest reserve factor. Assigning
''' Storages rebuilds the child controls in Panel_Content, totals their heights into the expanded
''' height, and marks the storage with the lowest reserve factor as default. GroupScroll sets the
''' control's height from either the collapsed or the expanded height, and it hides the column
''' labels while collapsed. Clicking PictureState toggles between the two heights. When a child
''' group changes height, the expanded height is recomputed from the current heights of all
''' children.
''' </summary>
Public Class ReserveGroup

    Public Event WareSelected(ByVal ware As xr_ware)

    Private mIsCollapsed As Boolean = False
    ''' <summary>
    ''' Collapsed height plus the summed heights of all Panel_Content children; it is rebuilt in
    ''' FillWareReserveGroup and StorageGroupSrollChanged.
    ''' </summary>
    Private mExpandedHeight As Integer = 0
    ''' <summary>
    ''' Caption height, top padding and separator height; it is fixed once the constructor has run.
    ''' </summary>
    Private mCollapsedHeight As Integer = 0

    Private mReserve As Collection = Nothing
    Private mTextHeight As Integer = 0

    Public Sub New()

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
        Font = SystemFonts.DialogFont
        Dim bold_font As Font = New Font(Font, FontStyle.Bold)

        ' für korrekte AutoSize der LabelReserve
        Dim gfx As Graphics = CreateGraphics()
        ' Eighteen "0" characters in the dialog font give a reference width, so the reserve and
        ' amount labels can hold numbers of that many digits.
        Dim test As String = New String("0"c, 18)
        Dim s As SizeF = gfx.MeasureString(test, Font)
        gfx.Dispose()

        ' PictureState korrektes Maß
        PictureState.Width = My.Resources.panel_collapsed.Width

        'PanelCaption korrektes Maß
        PanelCaption.Height = CInt(s.Height + 5)
        mTextHeight = PanelCaption.Height

        ' Einrückung für Padding von PanelCaption
        HSeparator1.LeftPadding = PanelCaption.Padding.Left

        ' LabelReserve korrektes Maß
        LabelReserve.Width = CInt(s.Width)
        LabelAmount.Width = CInt(s.Width)

        ' Bold für LabelCaption
        LabelCaption.Font = bold_font

        ' ##################################

        mCollapsedHeight = PanelCaption.Height + Me.Padding.Top + HSeparator1.Height
        ' With no content yet, both heights are equal, so toggling before Storages is set leaves
        ' the height unchanged.
        mExpandedHeight = mCollapsedHeight
        IsCollapsed = True

        ' ##################################
        s = Nothing
    End Sub

    Public Property IsCollapsed() As Boolean
        Get
            Return mIsCollapsed
        End Get
        Set(ByVal value As Boolean)
            mIsCollapsed = value
            ' Reuses the MouseLeave handler to show the non-hover image for the new state before
            ' the height is applied.
            PictureState_MouseLeave(PictureState, New System.EventArgs)
            GroupScroll()
        End Set
    End Property

    Public Property Storages() As Collection
        Get
            Return mReserve
        End Get
        Set(ByVal value As Collection)
            mReserve = value
            ' Assigning Nothing keeps the old children, because FillWareReserveGroup does nothing
            ' on Nothing.
            FillWareReserveGroup()
        End Set
    End Property

    Private Sub FillWareReserveGroup()
        If mReserve Is Nothing = False Then
            Dim is_collapsed As Boolean = IsCollapsed
            ' Collapses during the rebuild; the caller's state is restored at the end, and that
            ' restore applies the new expanded height.
            IsCollapsed = True

            DeleteItemControls()
            mExpandedHeight = mCollapsedHeight


            Dim item_pos As Integer = 0

            Dim vol_sum As Long = 0
            Dim reserve_min As Double = 0
            Dim rg_min As StorageReserveGroup = Nothing

            For Each storage As user_station_storage In mReserve
                Dim rg As New StorageReserveGroup
                With rg
                    .Dock = DockStyle.Top
                    .IsDefault = False
                End With
                Panel_Content.Controls.Add(rg)
                rg.Storage = storage
                ' Docked controls further back in the z-order are placed higher, so bringing each
                ' new one to the front keeps the storages in collection order, with the summary
                ' item last.
                rg.BringToFront()

                item_pos += rg.Height

                AddHandler rg.GroupScrollChanged, AddressOf StorageGroupSrollChanged

                vol_sum += storage.Volume

                ' The first storage seeds the minimum, and strict less-than keeps the earlier
                ' storage on ties: factors 0.5, 0.3, 0.3 make the second group the default.
                If rg_min Is Nothing Then
                    reserve_min = storage.ReserveFactor
                    rg_min = rg
                End If

                If storage.ReserveFactor < reserve_min Then
                    reserve_min = storage.ReserveFactor
                    rg_min = rg
                End If
            Next storage

            ' item with all wares
            Dim item As New StoragesReserveItem
            With item
                .Dock = DockStyle.Top
            End With
            Panel_Content.Controls.Add(item)
            ' An empty collection passes 0 and 0 here and marks no default.
            item.SetValues(vol_sum, reserve_min)
            item.BringToFront()

            item_pos += item.Height

            If rg_min Is Nothing = False Then
                rg_min.IsDefault = True
            End If

            Panel_Content.Height = item_pos
            mExpandedHeight += item_pos
            Panel_Content.Show()

            ' ursprüngliches status widerherstellen
            IsCollapsed = is_collapsed
        End If
    End Sub

    Private Sub DeleteItemControls()
        mExpandedHeight = mCollapsedHeight

        If Panel_Content.Controls.Count = 0 Then
            Exit Sub
        End If

        ' The count is read once, and each pass removes index 0 because removal shifts the
        ' remaining controls down.
        For e As Integer = 1 To Panel_Content.Controls.Count
            Dim c As Control = Panel_Content.Controls.Item(0)
            Panel_Content.Controls.Remove(c)
            c.Dispose()
        Next e
    End Sub

    Private Sub GroupScroll()
        Select Case mIsCollapsed
            Case True
                ' Padding.Top is added again, on top of the padding already counted in both stored
                ' heights.
                Height = mCollapsedHeight + Padding.Top
            Case False
                Height = mExpandedHeight + Padding.Top
        End Select

        LabelAmount.Visible = Not mIsCollapsed
        VSeparator1.Visible = Not mIsCollapsed
        LabelReserve.Visible = Not mIsCollapsed
        VSeparator2.Visible = Not mIsCollapsed
    End Sub

    Private Sub PictureState_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PictureState.Click
        ' Changes the field directly and shows the hover image, since the cursor is over the
        ' picture when it is clicked.
        mIsCollapsed = Not mIsCollapsed
        PictureState_MouseEnter(PictureState, New System.EventArgs)
        GroupScroll()
    End Sub

    Private Sub PictureState_MouseEnter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PictureState.MouseEnter
        Select Case mIsCollapsed
            Case True
                PictureState.Image = My.Resources.panel_collapsed_over
            Case False
                PictureState.Image = My.Resources.panel_expanded_over
        End Select
    End Sub

    Private Sub PictureState_MouseLeave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PictureState.MouseLeave
        Select Case mIsCollapsed
            Case True
                PictureState.Image = My.Resources.panel_collapsed
            Case False
                PictureState.Image = My.Resources.panel_expanded
        End Select
    End Sub

    ''' <summary>
    ''' Any outside resize is overridden by the height for the current state.
    ''' </summary>
    Private Sub Me_Resize(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Resize
        GroupScroll()
    End Sub

    Private Sub StorageGroupSrollChanged()
        ' Sums every child of Panel_Content, including the summary item, so a storage group that
        ' expands or collapses changes this group's expanded height.
        Dim cy As Integer = 0
        mExpandedHeight = mCollapsedHeight

        If Panel_Content.Controls Is Nothing = False Then
            For Each c As Control In Panel_Content.Controls
                cy += c.Height
            Next c
        End If

        Panel_Content.Height = cy
        mExpandedHeight += cy

        GroupScroll()
    End Sub
End Class
