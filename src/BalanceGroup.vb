''' <summary>
''' A user control that shows a collapsible group of balance entries, one BalanceItem child per
''' entry, stacked in Panel_Content and named "balance_item_" plus the ware id. Setting Balance
''' refreshes the existing children in place when the ware ids match in the same order; otherwise it
''' rebuilds the group. Factor and ShowZeroValue are pushed to the existing children. GroupScroll is
''' the single place where height, child controls and header visibility follow the collapsed state,
''' whether that state comes from the IsCollapsed property or from clicking PictureState. Clicking
''' PictureSort switches between sorting by balance and by name, then rebuilds the children.
''' </summary>
Public Class BalanceGroup

    Private mFactor As Integer = 0

    Private mIsCollapsed As Boolean
    Private mExpandedHeight As Integer = 0
    Private mCollapsedHeight As Integer = 0
    Private mBalance As Collection = Nothing
    Private mSortMethod As user_interface.SortingBalanceMethod = user_interface.SortingBalanceMethod.ByBalance
    Private mShowZeroValue As Boolean = False

    Public Sub New()
        MyBase.New()

        'Cet appel est requis par le concepteur.
        InitializeComponent()

        Me.Font = SystemFonts.DialogFont
        Dim bFont As New Font(Me.Font, FontStyle.Bold)

        ' Eighteen zeros are measured in the dialog font on a throwaway 1x1 bitmap, so the label
        ' widths scale with the system font rather than using fixed pixels.
        Dim g As Graphics = Graphics.FromImage(New Bitmap(1, 1))
        Dim s As String = New String("0", 18)
        Dim textSize As SizeF = g.MeasureString(s, Me.Font)
        g.Dispose()

        PictureState.Width = My.Resources.Panel_collapsed.Width
        PictureSort.Width = My.Resources.sortByName_disabled.Width
        PictureSort.Image = My.Resources.sortByName_disabled
        PanelCaption.Height = textSize.Height + 5
        HSeparator1.LeftPadding = PanelCaption.Padding.Left
        LabelBalance.Width = textSize.Width
        LabelCaption.Font = bFont
        ' The credit and debit columns are narrower than the balance column: a measured width of
        ' 140 gives 140 / 1.4 = 100 pixels.
        LabelCredit.Width = textSize.Width / 1.4
        LabelDebit.Width = textSize.Width / 1.4

        ' The collapsed height is just the caption strip, the top padding and the separator; the
        ' expanded height starts equal and grows only in FillBalanceGroup.
        mCollapsedHeight = PanelCaption.Height + Me.Padding.Top + HSeparator1.Height
        mExpandedHeight = mcollapsedHeight

        ' Balance is still Nothing here, so GroupScroll adds no items and sets the height to the
        ' collapsed height.
        IsCollapsed = False
        textSize = Nothing
    End Sub

    Public Property IsCollapsed() As Boolean
        Get
            Return mIsCollapsed
        End Get
        Set(value As Boolean)
            mIsCollapsed = value
            ' The non-hover icon is applied because the state is changed from code, not by a click
            ' under the cursor.
            Me.PictureState_MouseLeave(Me.PictureState, New System.EventArgs())
            Me.GroupScroll()
        End Set
    End Property

    Public Property Factor() As Integer
        Get
            Return mFactor
        End Get
        Set(value As Integer)
            Dim hasChanged As Boolean = False
            If Not mFactor = value Then hasChanged = True
            mFactor = value
            ' Children are refreshed only when the value really changed and a balance exists.
            If Not IsNothing(mBalance) And hasChanged Then UpdateItemControls()
        End Set
    End Property

    Public Property Balance() As Collection
        Get
            Return mbalance
        End Get
        Set(value As Collection)
            ' Equal ware ids in the same order mean the existing child controls can be reused, so
            ' only their data is updated. Different ids, or a Nothing on either side, trigger a
            ' full rebuild.
            If IsEqualsCollections(mBalance, value) = True Then
                mBalance = value
                UpdateItemControls()
            Else
                mBalance = value
                If Not IsNothing(mBalance) Then GroupScroll()
            End If
        End Set
    End Property

    Public Property ShowZeroValue() As Boolean
        Get
            Return mShowZeroValue
        End Get
        Set(value As Boolean)
            mShowZeroValue = value
            UpdateItemControls()
        End Set
    End Property

    ''' <summary>
    ''' Compares only the ware ids position by position. Returns False if either collection is
    ''' Nothing or the counts differ, so two empty collections compare as equal.
    ''' </summary>
    Private Function IsEqualsCollections(ColA As Collection, ColB As Collection) As Boolean
        Dim isequals As Boolean = True

        If IsNothing(ColA) Or isnothing(ColB) Then
            Return False
        Else
            If ColA.Count = ColB.Count Then
                For i As Integer = 1 To ColA.Count
                    Dim ba As user_balance_item = CType(colA(i), user_balance_item)
                    Dim bb As user_balance_item = CType(colB(i), user_balance_item)
                    If Not ba.ware.id = bb.ware.id Then
                        isequals = False
                    End If
                Next
            Else
                isequals = False
            End If
            Return isequals
        End If
    End Function

    ''' <summary>
    ''' Children are found by their "balance_item_" + ware id name. Entries with no matching control
    ''' are skipped, so this never adds or removes items.
    ''' </summary>
    Private Sub UpdateItemControls()
        If Not IsNothing(mbalance) Then

            For Each bitem As user_balance_item In mBalance
                Dim itemControl As BalanceItem = CType(Panel_Content.Controls("balance_item_" & bitem.ware.id), BalanceItem)
                If Not IsNothing(itemControl) Then
                    itemControl.ShowZeroValue = mShowZeroValue
                    itemControl.Factor = mFactor
                    itemControl.BN = bitem
                End If
            Next

        End If
    End Sub

    Private Sub FillBalanceGroup()
        If Not IsNothing(mbalance) Then

            ' The panel is hidden during the rebuild and shown again at the end, so it is not
            ' redrawn for each added item.
            Panel_Content.Hide()

            DeleteItemControls()

            mExpandedHeight = mcollapsedHeight

            Dim totalHeight As Integer = 0
            ' The sort runs before the loop, because the order of enumeration decides the order of
            ' the rows.
            user_interface.SortBalance(mBalance, mSortMethod)


            Select Case mSortMethod
                Case user_interface.SortingBalanceMethod.ByName
                    Form_Main.ToolTip1.SetToolTip(PictureSort, xr.Localize.Text("[3,38]"))
                Case user_interface.SortingBalanceMethod.ByBalance
                    Form_Main.ToolTip1.SetToolTip(PictureSort, xr.Localize.Text("[3,39]"))
            End Select

            For Each bitem As user_balance_item In mBalance
                Dim itemControl As New BalanceItem With {.Name = "balance_item_" & bitem.ware.id, _
                                                     .ShowZeroValue = mShowZeroValue, _
                                                     .Factor = mFactor, _
                                                     .BN = bitem, _
                                                     .Dock = DockStyle.Top}
                Panel_Content.Controls.Add(itemControl)
                With itemControl
                    ' With DockStyle.Top, the control at the front of the z-order docks last.
                    ' Bringing each new item to the front places it below the earlier ones, so the
                    ' rows follow the collection order.
                    .BringToFront()
                    totalHeight += .Height
                End With
            Next

            Panel_Content.Height = totalHeight
            ' Example: a collapsed height of 30 and three items of 20 pixels each give an expanded
            ' height of 90.
            mexpandedHeight += totalHeight

            Panel_Content.Show()
        End If


    End Sub

    Private Sub DeleteItemControls()
        mExpandedHeight = mCollapsedHeight
        ' The count is read once and index 0 is taken on each pass. This relies on disposing the
        ' first child to drop it from Panel_Content.Controls.
        For i As Integer = 1 To Panel_Content.Controls.Count
            Dim ctrl As Control = Panel_Content.Controls(0)
            DeleteItemSubControls(ctrl)
            Me.Controls.Remove(ctrl)
            ctrl.Dispose()

        Next
    End Sub

    ''' <summary>
    ''' Recursively disposes every descendant of ctrl, depth first, before the caller disposes ctrl
    ''' itself.
    ''' </summary>
    Private Sub DeleteItemSubControls(ctrl As Control)
        If ctrl.Controls.Count > 0 Then
            For Each subctr As Control In ctrl.Controls
                DeleteItemSubControls(subctr)
                Me.Controls.Remove(subctr)
                subctr.Dispose()
            Next
        End If
    End Sub


    Private Sub GroupScroll()
        ' When collapsing, the height is set before the items are removed. When expanding, the
        ' items are built first, because FillBalanceGroup computes mExpandedHeight.
        If mIsCollapsed Then
            Me.Height = mcollapsedHeight
            DeleteItemControls()
        Else
            FillBalanceGroup()
            Me.Height = mexpandedHeight
        End If

        ' The sort icon and the column headers are shown only while the group is expanded.
        PictureSort.Visible   = Not mIsCollapsed
        VSeparator3.Visible = Not mIsCollapsed
        LabelDebit.Visible = Not mIsCollapsed
        VSeparator2.Visible = Not mIsCollapsed
        LabelCredit.Visible = Not mIsCollapsed
        VSeparator1.Visible = Not mIsCollapsed
        LabelBalance.Visible = Not mIsCollapsed
    End Sub


    Private Sub PictureState_Click(sender As Object, e As System.EventArgs) Handles PictureState.Click
        ' The field is toggled directly instead of through IsCollapsed, so that the hover icon can
        ' be applied, since the cursor is still over the picture.
        mIsCollapsed = Not mIsCollapsed
        PictureState_MouseEnter(PictureState, New System.EventArgs())
        GroupScroll()
    End Sub

    Private Sub PictureState_MouseEnter(sender As Object, e As System.EventArgs) Handles PictureState.MouseEnter

        If mIsCollapsed Then
            PictureState.Image = My.Resources.panel_collapsed_over
        Else
            PictureState.Image = My.Resources.panel_expanded_over
        End If
    End Sub

    Private Sub PictureState_MouseLeave(sender As Object, e As System.EventArgs) Handles PictureState.MouseLeave
        If mIsCollapsed Then
            PictureState.Image = My.Resources.panel_collapsed
        Else
            PictureState.Image = My.Resources.panel_expanded
        End If
    End Sub

    Private Sub PictureSort_MouseClick(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles PictureSort.MouseClick

        ' Only two sort methods are toggled here. Any other value is left unchanged.
        Select Case mSortMethod
            Case user_interface.SortingBalanceMethod.ByBalance
                mSortMethod = user_interface.SortingBalanceMethod.ByName
            Case user_interface.SortingBalanceMethod.ByName
                mSortMethod = user_interface.SortingBalanceMethod.ByBalance
        End Select

        PictureSort_MouseEnter(PictureSort, New System.EventArgs())
        ' FillBalanceGroup returns without doing anything when Balance is Nothing, so clicking
        ' before any data arrives only changes the icon.
        FillBalanceGroup()
    End Sub

    Private Sub PictureSort_MouseEnter(sender As Object, e As System.EventArgs) Handles PictureSort.MouseEnter
        ' On hover, the icon shows the sort that a click would switch to: by name while sorted by
        ' balance, and by value while sorted by name.
        Select Case mSortMethod
            Case user_interface.SortingBalanceMethod.ByBalance
                PictureSort.Image = My.Resources.sortByName
            Case user_interface.SortingBalanceMethod.ByName
                PictureSort.Image = My.Resources.sortByValue
        End Select
    End Sub

    Private Sub PictureSort_MouseLeave(sender As Object, e As System.EventArgs) Handles PictureSort.MouseLeave
        Select Case mSortMethod
            Case user_interface.SortingBalanceMethod.ByBalance
                PictureSort.Image = My.Resources.sortByName_disabled
            Case user_interface.SortingBalanceMethod.ByName
                PictureSort.Image = My.Resources.sortByValue_disable
        End Select
    End Sub
End Class
