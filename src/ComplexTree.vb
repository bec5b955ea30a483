''' <summary>
''' A WinForms user control that shows one user_complex as a caption row, a balance panel and one
''' StationGroup control per station, stacked by Top docking. Setting Complex rebuilds the station
''' controls, and Refresh updates the caption and status text and re-sorts. Clicks on the caption, a
''' station or the balance go through Element_Deselect and then mark one item, store it in
''' mSelectedItem and raise SelectedChanged. Sorting is driven by two fields: mSortMethod is the
''' order the user picked and mCurrentSortMethod is the order last applied, so sorting only reorders
''' controls when they differ.
''' </summary>
Public Class ComplexTree
    Private WithEvents mComplex As user_complex
    Private mSelectedItem As Object
    Public Event SelectedChanged(ByVal sender As Object)
    Private Enum StationSortMethod
        SortByName
        SortByLocation
        SortNeedRefresh
    End Enum
    Private mSortMethod As StationSortMethod
    Private mCurrentSortMethod As StationSortMethod

    Public Sub New()
        Me.mComplex = Nothing
        Me.mSelectedItem = Nothing
        ' Name order is the starting choice; SortNeedRefresh as the applied order guarantees the
        ' first SortStations call really reorders.
        Me.mSortMethod = StationSortMethod.SortByName
        Me.mCurrentSortMethod = StationSortMethod.SortNeedRefresh
        Me.InitializeComponent()

        ' The status label is sized to fit this 20-character sample in the dialog font, and the
        ' caption panel is that text height plus 5 pixels.
        Const LabelStatusText As String = "00000000000000000000"

        Me.Font = SystemFonts.DialogFont
        Dim LabelFont As New Font(Me.Font, FontStyle.Bold)
        ' A 1x1 bitmap supplies a Graphics object purely for measuring text before any window
        ' handle exists.
        Dim G As Graphics = Graphics.FromImage(New Bitmap(1, 1))
        Dim MeasureLabelStatus As SizeF = G.MeasureString(LabelStatusText, Me.Font)
        G.Dispose()

        Me.PictureSort.Width = My.Resources.sortByLocation_disable.Width
        Me.PictureSort.Image = My.Resources.sortByLocation_disable
        Me.PanelCaption.Height = CInt(MeasureLabelStatus.Height + 5)
        Me.LabelStatus.Width = CInt(MeasureLabelStatus.Width)

        Me.LabelCaption.Font = LabelFont
        Me.LabelStatus.Font = LabelFont

        MeasureLabelStatus = Nothing
    End Sub

    Public Property Complex() As user_complex
        Get
            Return Me.mComplex
        End Get
        Set(ByVal value As user_complex)
            Me.mComplex = value
            ' The balance panel is hidden here and shown again by FillComplexTree once stations
            ' are loaded; if value is Nothing, the station controls are still cleared below.
            If Information.IsNothing(Me.mComplex) = False Then
                Me.UBalance.Visible = False
                Me.UBalance.Galaxy = Me.mComplex.Galaxy
            End If

            Me.FillComplexTree()
            Me.Refresh()
        End Set
    End Property

    Private Sub FillComplexTree()
        Me.DeleteItemControls()
        If Information.IsNothing(Me.mComplex) = False Then
            Me.UBalance.Visible = True
            ' Each AddStation call marks the order stale and re-sorts, so the list is sorted after
            ' every insertion, not just at the end.
            For Each Station As user_station In Me.Complex.Stations
                Me.AddStation(Station)
            Next
            ' After loading, the complex itself becomes the selection and SelectedChanged is
            ' raised with it.
            Me.LabelCaption_Click(Me.LabelCaption, New System.EventArgs)
        End If
    End Sub

    Public Property SelectedItem() As Object
        Get
            Return Me.mSelectedItem
        End Get
        Set(ByVal value As Object)
            If Information.IsNothing(value) = False Then
                ' Stations are matched by Key rather than by reference, using a late-bound Key
                ' lookup on the Object value; if no control matches, the selection is left
                ' unchanged.
                If TypeOf (value) Is user_station Then
                    For Each Item As Control In Me.Controls
                        If TypeOf (Item) Is StationGroup Then
                            Dim StationGroup As StationGroup = CType(Item, StationGroup)
                            If StationGroup.Station.Key = value.Key Then
                                Me.Element_Click(StationGroup)
                                ScrollControlIntoView(StationGroup)
                                Exit Property
                            End If
                        End If
                    Next
                Else
                    ' Any value that is not a station, including a system, selects the complex
                    ' caption instead.
                    Me.LabelCaption_Click(Me.LabelCaption, New System.EventArgs)
                    ScrollControlIntoView(Me.PanelCaption)
                End If
            Else
                Me.LabelCaption_Click(Me.LabelCaption, New System.EventArgs)
                ScrollControlIntoView(Me.PanelCaption)
            End If
        End Set
    End Property

    Public Sub UpdateStationsStatus()
        For Each Item As Control In Me.Controls
            If TypeOf (Item) Is StationGroup Then
                CType(Item, StationGroup).SetStatus()
            End If
        Next
    End Sub

    Public Sub AddStation(ByVal Station As user_station)
        ' The control name embeds the station Key, and Top docking makes z-order decide the
        ' vertical stacking that the sort routines rearrange.
        Dim NewStation As New StationGroup With {.Name = "station_" & Station.Key, .Station = Station, .Dock = DockStyle.Top}
        Me.Controls.Add(NewStation)
        With NewStation
            .BringToFront()
            ' Element_Click takes only the sender, so the Click handler is attached with a relaxed
            ' delegate.
            AddHandler .Click, AddressOf Element_Click
        End With
        ' Forcing SortNeedRefresh makes SortStations re-sort even when the chosen order has not
        ' changed, because a new control has arrived in an arbitrary position.
        Me.mCurrentSortMethod = StationSortMethod.SortNeedRefresh
        Me.SortStations()
    End Sub

    Public Sub RemoveStation(ByVal Station As user_station)
        For Each Item As Control In Me.Controls
            If TypeOf (Item) Is StationGroup Then
                Dim StationGroup As StationGroup = CType(Item, StationGroup)
                ' Only the first station with a matching Key is removed; leaving at once avoids
                ' continuing a For Each over a collection that was just modified.
                If StationGroup.Station.Key = Station.Key Then
                    Me.Controls.Remove(StationGroup)
                    StationGroup.Dispose()
                    Me.LabelCaption_Click(Me.LabelCaption, New System.EventArgs)
                    ScrollControlIntoView(Me.LabelCaption)
                    Exit Sub
                End If
            End If
        Next
    End Sub

    Public Overrides Sub Refresh()
        If Me.mComplex IsNot Nothing Then
            Me.UBalance.LabelCaption.Text = Localize.Text("[5,10]:")
            Me.LabelCaption.Text = Me.mComplex.Name
            ' An empty FilePath is tested first, so a complex that has never been saved gets the
            ' [5,11] text even when IsChanged is true.
            If Me.mComplex.FilePath = "" Then
                Me.LabelStatus.Text = Localize.Text("[5,11]")
                Me.LabelStatus.ForeColor = Color.Green
            ElseIf Me.mComplex.IsChanged Then
                Me.LabelStatus.Text = Localize.Text("[5,12]")
                Me.LabelStatus.ForeColor = Color.DarkRed
            Else
                Me.LabelStatus.Text = Localize.Text("[5,13]")
                Me.LabelStatus.ForeColor = Color.Green
            End If
            ' The sort is cheap when nothing changed, because the sort routines skip work when the
            ' applied order already matches.
            Me.SortStations()
        End If
        MyBase.Refresh()
    End Sub

    Private Sub DeleteItemControls()
        For Index As Integer = 1 To Me.Controls.Count
            Dim Control As Control = Me.Controls.Item(0)
            If Control.Name <> "PanelCaption" AndAlso Control.Name <> "UBalance" Then
                Me.Controls.Remove(Control)
                Control.Dispose()
            End If
        Next
    End Sub

    Private Sub Element_Click(ByVal sender As Object)
        ' Deselecting first clears mSelectedItem and all highlights; a sender that is neither a
        ' StationGroup nor a SystemBalance therefore leaves nothing selected and raises no event.
        Me.Element_Deselect()
        If Information.IsNothing(sender) = False Then
            If TypeOf (sender) Is StationGroup Then
                Dim Station As StationGroup = CType(sender, StationGroup)
                Station.Selected = True
                Me.mSelectedItem = Station.Station
                RaiseEvent SelectedChanged(Me.mSelectedItem)
            ElseIf TypeOf (sender) Is SystemBalance Then
                Dim Balance As SystemBalance = CType(sender, SystemBalance)
                Balance.Selected = True
                ' For the balance, the reported selection is the system chosen inside it, not the
                ' balance control itself.
                Me.mSelectedItem = Balance.SelectedSystem
                RaiseEvent SelectedChanged(Me.mSelectedItem)
            End If
        End If
    End Sub

    Private Sub LabelCaption_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LabelCaption.Click
        Me.Element_Deselect()
        Me.LabelCaption.ForeColor = SystemColors.HighlightText
        Me.LabelCaption.BackColor = SystemColors.Highlight

        ' Selecting the caption reports the whole complex, which may be Nothing if no complex is
        ' set.
        Me.mSelectedItem = Me.mComplex
        RaiseEvent SelectedChanged(Me.mComplex)
    End Sub

    Private Sub LabelCaption_MouseEnter(ByVal sender As System.Windows.Forms.Label, ByVal e As System.EventArgs) Handles LabelCaption.MouseEnter
        ' A new Font is built on every hover so the bold caption also gets an underline; leaving
        ' restores plain bold.
        Dim font As New Font(sender.Font, FontStyle.Bold Or FontStyle.Underline)
        sender.Font = font
    End Sub

    Private Sub LabelCaption_MouseLeave(ByVal sender As System.Windows.Forms.Label, ByVal e As System.EventArgs) Handles LabelCaption.MouseLeave
        Dim font As New Font(sender.Font, FontStyle.Bold)
        sender.Font = font
    End Sub

    Private Sub Element_Deselect()
        Me.mSelectedItem = Nothing
        Me.LabelCaption.ForeColor = Color.Black
        Me.LabelCaption.BackColor = SystemColors.Window

        For Each Item As Control In Me.Controls
            If TypeOf (Item) Is StationGroup Then
                CType(Item, StationGroup).Selected = False
            ElseIf TypeOf (Item) Is SystemBalance Then
                CType(Item, SystemBalance).Selected = False
            End If
        Next
    End Sub

    Private Sub mComplex_Changed(ByVal Complex As user_complex) Handles mComplex.Changed
        Me.Refresh()
    End Sub

    ''' <summary>
    ''' Any system change inside the balance panel selects the balance, so listeners receive its
    ''' newly selected system.
    ''' </summary>
    Private Sub UBalance_SystemChanged(ByVal universeItem As Object) Handles UBalance.SystemChanged
        Me.Element_Click(Me.UBalance)
    End Sub

    Private Sub SortStations()
        If Me.mComplex Is Nothing Then Exit Sub
        ' SortNeedRefresh is never a chosen order, so it has no branch here.
        Select Case Me.mSortMethod
            Case StationSortMethod.SortByName
                Form_Main.ToolTip1.SetToolTip(Me.PictureSort, Localize.Text("[3,53]"))
                Me.SortStationsByName()

            Case StationSortMethod.SortByLocation
                Form_Main.ToolTip1.SetToolTip(Me.PictureSort, Localize.Text("[3,39]"))
                Me.SortStationsByLocation()

        End Select
    End Sub

    Private Sub SortStationsByName()
        If Me.mCurrentSortMethod <> StationSortMethod.SortByName Then
            Dim Stations As New SortedList(Of String, StationGroup)
            Dim EndLocation As String = ""

            For Each Item As Control In Me.Controls
                If TypeOf (Item) Is StationGroup Then
                    Dim StationGroup As StationGroup = CType(Item, StationGroup)

                    ' Stations without a Buildcon use the localized [5,18] text as their location
                    ' instead of the cluster>sector>zone path.
                    If StationGroup.Station.Buildcon Is Nothing Then
                        EndLocation = Localize.Text("[5,18]")
                    Else
                        EndLocation = StationGroup.Station.Cluster.ShortName & ">" & StationGroup.Station.Sector.ShortName & ">" & Get_Lang(StationGroup.Station.Zone.Name)
                    End If

                    ' The key is name, then location, then Key, so equal names fall back to
                    ' location; appending Key keeps keys distinct, since SortedList.Add throws on
                    ' a duplicate key. For example, two stations named "A" in different sectors
                    ' sort by their location strings.
                    Stations.Add(StationGroup.Station.Name & "_" & EndLocation & StationGroup.Station.Key, CType(Item, StationGroup))
                End If
            Next

            If Stations.Count > 0 Then
                For Each SortedStation As KeyValuePair(Of String, StationGroup) In Stations
                    ' Bringing each group to the front in ascending key order rebuilds the
                    ' z-order, which Top docking turns into the on-screen order.
                    SortedStation.Value.BringToFront()
                Next
            End If
            Stations = Nothing

            Me.mCurrentSortMethod = StationSortMethod.SortByName
        End If
    End Sub

    Private Sub SortStationsByLocation()
        If Me.mCurrentSortMethod <> StationSortMethod.SortByLocation Then
            Dim Stations As New SortedList(Of String, StationGroup)
            Dim EndLocation As String = ""

            For Each Item As Control In Me.Controls
                If TypeOf (Item) Is StationGroup Then
                    Dim StationGroup As StationGroup = CType(Item, StationGroup)

                    If StationGroup.Station.Buildcon Is Nothing Then
                        EndLocation = Localize.Text("[5,18]")
                    Else
                        EndLocation = StationGroup.Station.Cluster.ShortName & ">" & StationGroup.Station.Sector.ShortName & ">" & Get_Lang(StationGroup.Station.Zone.Name)
                    End If

                    ' The location key puts the location first, so stations group by cluster, then
                    ' sector, then zone, with name and Key breaking ties.
                    Stations.Add(EndLocation & "_" & StationGroup.Station.Name & "_" & StationGroup.Station.Key, CType(Item, StationGroup))
                End If
            Next

            If Stations.Count > 0 Then
                For Each SortedStation As KeyValuePair(Of String, StationGroup) In Stations
                    SortedStation.Value.BringToFront()
                Next
            End If
            Stations = Nothing

            Me.mCurrentSortMethod = StationSortMethod.SortByLocation
        End If
    End Sub

    Private Sub PictureSort_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureSort.MouseClick
        Select Case Me.mSortMethod
            Case StationSortMethod.SortByName
                ' Clicking toggles between the two orders; for example, a view sorted by name
                ' switches to location here and is re-sorted below.
                Me.mSortMethod = StationSortMethod.SortByLocation

            Case StationSortMethod.SortByLocation
                Me.mSortMethod = StationSortMethod.SortByName
        End Select

        ' The pointer is still over the picture after a click, so the hover image is reapplied to
        ' match the new order.
        Me.PictureSort_MouseEnter(Me.PictureSort, New System.EventArgs)
        Me.SortStations()
    End Sub

    Private Sub PictureSort_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureSort.MouseEnter
        Select Case Me.mSortMethod
            Case StationSortMethod.SortByName
                ' The icon always shows the order a click would switch to: the sort-by-location
                ' image while sorted by name, and the reverse.
                Me.PictureSort.Image = My.Resources.sortByLocation

            Case StationSortMethod.SortByLocation
                Me.PictureSort.Image = My.Resources.sortByName
        End Select
    End Sub

    Private Sub PictureSort_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureSort.MouseLeave
        Select Case Me.mSortMethod
            Case StationSortMethod.SortByName
                ' Outside hover, the disabled variant of the same switch-to icon is shown.
                Me.PictureSort.Image = My.Resources.sortByLocation_disable

            Case StationSortMethod.SortByLocation
                Me.PictureSort.Image = My.Resources.sortByName_disabled
        End Select
    End Sub
End Class
