''' <summary>
''' Collapsible group that lists one station's trades: a caption row with column headers, and a
''' content panel that is filled only while expanded.
''' </summary>
Public Class TradesGroup
    Private mStation As user_station
    Private mIsCollapsed As Boolean = False
    ''' <summary>
    ''' Caption height plus the content height from the last fill; DeleteItemControls resets it to
    ''' mCollapsedHeight before each refill.
    ''' </summary>
    Private mExpandedHeight As Integer = 0
    Private mCollapsedHeight As Integer = 0
    Private mTrades As Collection = Nothing

    'Get and retrieve the station
    Public Property Station() As user_station
        Get
            Return mStation
        End Get
        Set(ByVal value As user_station)
            mStation = value
        End Set
    End Property

    'Set if collapsed
    Public Property IsCollapsed() As Boolean
        Get
            Return mIsCollapsed
        End Get
        Set(ByVal value As Boolean)
            'Set the value
            mIsCollapsed = value

            'Trigger state event handlers
            Me.PictureState_MouseLeave(PictureState, New System.EventArgs)
            ' The MouseLeave handler shows the plain, non-hover icon for the new state, then
            ' GroupScroll applies the height and rebuilds or clears the items.
            Me.GroupScroll()
        End Set
    End Property

    'Get and set the trades
    Public Property Trades() As Collection
        Get
            Return mTrades
        End Get
        Set(ByVal value As Collection)
            'Set the value
            mTrades = value

            'Scroll the items
            Me.GroupScroll()
        End Set
    End Property

    'Fill the group with all trades
    Private Sub FillGroup()
        ' With no trades set, nothing is rebuilt and neither the content nor the expanded height
        ' changes.
        If Not mTrades Is Nothing Then
            'Hide the content
            Panel_Content.Hide()

            'Delete any item controls
            Me.DeleteItemControls()

            'Initialize the information variable
            Dim LabelText As String
            Dim Price As user_station_price = Nothing
            Dim ContentHeight As Integer = 0
            Dim TradeWare As xr_ware

            'Loop through all trades
            For Each TradeData As xr_tradestation_ware In mTrades
                'Initialize the trade item
                Dim TradeItem As TradesItem = New TradesItem

                'Initialize the item
                TradeItem.Name = "trades_item_" & TradeData.WareId
                TradeItem.Dock = DockStyle.Top

                'Convert to the ware object
                TradeWare = xr.Wares(TradeData.WareId)

                'Try to get the station price
                If Not mStation Is Nothing Then
                    ' Lookup needs both a station and its price table; when either is missing,
                    ' prices show as "(auto)".
                    If Not mStation.Prices Is Nothing Then
                        Price = mStation.Prices(TradeWare.Id)
                    End If
                End If

                'Handle all values...

                'The name
                With TradeItem
                    'Set the name
                    .LabelCaption.Text = xr.Get_Lang(TradeWare.Name)

                    'Set the color
                    .LabelCaption.ForeColor = user_interface.GetWareCargoColor(TradeWare.Id)

                    'Set the amount
                    If TradeData.Limit = -1 Then
                        ' A limit of -1 is shown as an unknown amount in grey.
                        .LabelAmount.Text = "(?)"
                        .LabelAmount.ForeColor = SystemColors.GrayText
                    Else
                        .LabelAmount.Text = CStr(TradeData.Limit)
                        .LabelAmount.ForeColor = SystemColors.WindowText
                    End If

                    'The buy values
                    If TradeData.AllowBuy = True Then
                        If Not Price Is Nothing Then
                            ' Percentage off the ware's average, e.g. buy 110 against average 100
                            ' gives (110 - 100) * 100 / 100 = 10, shown as "(10%)". Math.Round
                            ' rounds halves to even.
                            LabelText = "(" & CStr(Math.Round((((Price.Buy - TradeWare.Price.Average) * 100) / TradeWare.Price.Average))) & "%)"
                            ' The format groups digits by spaces, e.g. 1234567 becomes "1 234
                            ' 567"; Trim drops the leading spaces left by unused digit groups.
                            .LabelBuy.Text = LabelText & " " & Trim(Format(Price.Buy, "### ### ### ##0") & " " & xr.Localize.Text("[99,10]"))
                            .LabelBuy.ForeColor = SystemColors.WindowText
                        Else
                            ' No station price means the price is set automatically, so only
                            ' "(auto)" is shown in grey.
                            .LabelBuy.Text = "(auto)"
                            .LabelBuy.ForeColor = SystemColors.GrayText
                        End If
                    Else
                        .LabelBuy.Text = "---"
                    End If

                    'The sell values
                    If TradeData.AllowSell = True Then
                        If Not Price Is Nothing Then
                            LabelText = "(" & CStr(Math.Round((((Price.Sell - TradeWare.Price.Average) * 100) / TradeWare.Price.Average))) & "%)"
                            .LabelSell.Text = LabelText & " " & Trim(Format(Price.Sell, "### ### ### ##0") & " " & xr.Localize.Text("[99,10]"))
                            .LabelSell.ForeColor = SystemColors.WindowText
                        Else
                            .LabelSell.Text = "(auto)"
                            .LabelSell.ForeColor = SystemColors.GrayText
                        End If
                    Else
                        .LabelSell.Text = "---"
                    End If

                    'Add the control
                    Panel_Content.Controls.Add(TradeItem)
                    ' Top-docked controls stack in reverse z-order, so bringing each new item to
                    ' the front keeps the items in collection order from top to bottom.
                    .BringToFront()

                    'Add the height
                    ContentHeight = ContentHeight + .Height
                End With
            Next

            'Set the content height
            Panel_Content.Height = ContentHeight

            'Add to the expanded height
            mExpandedHeight += ContentHeight

            'Show the content
            Panel_Content.Show()
        End If
    End Sub

    'Delete all controls from within the item panel
    Private Sub DeleteItemControls()
        'Reset the expanded height
        mExpandedHeight = mCollapsedHeight

        'Dispose all controls
        For i As Integer = 1 To Panel_Content.Controls.Count
            'Delete the control
            Dim TradesItem As Control = Panel_Content.Controls.Item(0)
            ' Always index 0: disposing a control takes it out of its parent's collection, so the
            ' next item moves to the front, and the count was read once before the loop.
            Me.DeleteItemSubControl(TradesItem)
            Me.Controls.Remove(TradesItem)
            TradesItem.Dispose()
        Next
    End Sub

    'Delete all controls from within another item
    Private Sub DeleteItemSubControl(ByVal Target As Control)
        'Loop through controls
        If Target.Controls.Count > 0 Then
            For Each Control As Control In Target.Controls
                'Delete the control
                Me.DeleteItemSubControl(Control)
                Me.Controls.Remove(Control)
                Control.Dispose()
            Next
        End If
    End Sub

    'The panel scroll handler
    Private Sub GroupScroll()
        'Configuration
        Dim IsVisible As Boolean = True

        'Set the state
        Select Case mIsCollapsed
            Case True
                If mIsCollapsed = IsVisible Then
                    ' Only the caption stays visible, and the items are dropped so they are
                    ' rebuilt on the next expand.
                    Me.Height = mCollapsedHeight
                    Me.DeleteItemControls()
                End If

            Case False
                'Fill the controls and change to expanded state
                Me.FillGroup()
                ' Read after FillGroup, because FillGroup adds the new content height on top of
                ' the collapsed height.
                Me.Height = mExpandedHeight
        End Select

        'Handle visibility
        VSeparator3.Visible = Not mIsCollapsed
        ' While collapsed, only the icon and caption stay visible in the header row.
        LabelAmount.Visible = Not mIsCollapsed
        VSeparator2.Visible = Not mIsCollapsed
        LabelBuy.Visible = Not mIsCollapsed
        VSeparator1.Visible = Not mIsCollapsed
        LabelSell.Visible = Not mIsCollapsed
    End Sub

    'The state picture handlers
    Private Sub PictureState_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureState.Click
        'Toggle the expanded state
        Me.mIsCollapsed = Not Me.mIsCollapsed

        'Set picture state
        Me.PictureState_MouseEnter(Me.PictureState, New System.EventArgs)

        'Scroll the item
        Me.GroupScroll()
    End Sub

    ''' <summary>
    ''' Hover variant of the icon for the current state.
    ''' </summary>
    Private Sub PictureState_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureState.MouseEnter
        'Configuration
        Dim IsCollapsed As Boolean = True

        'Set the state
        Select Case mIsCollapsed
            Case True
                'The collapsed state
                If mIsCollapsed = IsCollapsed Then
                    PictureState.Image = My.Resources.panel_collapsed_over
                End If

            Case False
                'The expanded state
                PictureState.Image = My.Resources.panel_expanded_over
        End Select
    End Sub

    ''' <summary>
    ''' Plain icon for the current state; the IsCollapsed setter also calls this to refresh the
    ''' icon.
    ''' </summary>
    Private Sub PictureState_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureState.MouseLeave
        'Configuration
        Dim IsCollapsed As Boolean = True

        'Set the state
        Select Case mIsCollapsed
            Case True
                'The collapsed state
                If mIsCollapsed = IsCollapsed Then
                    PictureState.Image = My.Resources.panel_collapsed
                End If

            Case False
                'The expanded state
                PictureState.Image = My.Resources.panel_expanded
        End Select
    End Sub

    'Constructor
    Public Sub New()
        'Initialize the component
        Me.InitializeComponent()

        'Create a new graphic instance
        Me.Font = SystemFonts.DialogFont
        Dim CaptionFont As Font = New Font(Me.Font, FontStyle.Bold)
        ' Graphics object is used only to measure text, then disposed at once.
        Dim Graphic As Graphics = Me.CreateGraphics
        ' Eighteen zeros in the dialog font set the reference width for the price columns.
        Dim TestString As String = New String("0"c, 18)
        Dim TextSize As SizeF = Graphic.MeasureString(TestString, Me.Font)
        Graphic.Dispose()

        'Extract the picture width
        PictureState.Width = My.Resources.panel_collapsed.Width

        'Configure the caption panel
        PanelCaption.Height = CInt(TextSize.Height + 5)

        'Configure the h separator
        HSeparator1.LeftPadding = PanelCaption.Padding.Left

        'Configure the labels
        LabelSell.Width = CInt(TextSize.Width)
        LabelBuy.Width = CInt(TextSize.Width)
        ' The amount column is that reference width divided by 2.2.
        LabelAmount.Width = CInt(TextSize.Width / 2.2)

        'Configure the caption font
        LabelCaption.Font = CaptionFont

        'Handle the heights
        'The collapsed height...
        mCollapsedHeight = PanelCaption.Height + Padding.Top + HSeparator1.Height

        'The expanded height
        mExpandedHeight = mCollapsedHeight

        'Clear the variables
        TextSize = Nothing

        'Dispose the resources
    End Sub

    'Control resize event
    Private Sub Me_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        'Scroll the groups
        GroupScroll()
    End Sub
End Class
