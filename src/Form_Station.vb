' Edits a private copy of a station and writes it back only when Accept is pressed. The station
' may be an NPC station from the selected universe or a user station. Load clones the station into
' mStation, builds the window title from the faction and zone path, and hands the copy to Tree.
' Selecting a node in Tree routes to StationPage, LevelPage, ComponentPage or LabelNoProduction;
' these share one docked area, and each handler hides the others. Changed events raised by the
' copy update the Accept button and redraw the current view.
Imports Microsoft.VisualBasic

Public Class Form_Station
    ''' <summary>
    ''' Resolved in Load from the copy's zone key and used only to build the title path.
    ''' </summary>
    Private Zone As xr_universe_zone = Nothing
    ''' <summary>
    ''' Set by the caller before the form loads; left untyped so it can hold either station kind,
    ''' and every handler decides NPC versus user behaviour from its runtime type.
    ''' </summary>
    Public Station = Nothing
    ''' <summary>
    ''' Working clone that all editing goes through; WithEvents lets its Changed event drive
    ''' mStation_Changed, while Station stays untouched until Accept.
    ''' </summary>
    Private WithEvents mStation As user_station = Nothing
    ''' <summary>
    ''' When True, edits to an NPC station can never be accepted.
    ''' </summary>
    Private mIsStandartGalaxy As Boolean = False
    Private mCanChangeValue As Boolean = True
    ''' <summary>
    ''' Holds the latest panel snapshot and is replaced on each Ctrl+C.
    ''' </summary>
    Private memoryImage As Bitmap

    Private Sub Form_Station_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        ' The comparison binds tighter than And, so this reads as Control And (KeyCode = C).
        If e.Control And e.KeyCode = Keys.C Then
            Dim Control As Control = Nothing
            Dim PointInControl As Point = Nothing
            Dim SelectedControl As Control = Nothing

            ' Cleared before the hit test, so Ctrl+C with the mouse over neither panel leaves the
            ' clipboard empty.
            Clipboard.Clear()
            Control = Panel_Config
            PointInControl = Control.PointToClient(MousePosition)
            If Control.ClientRectangle.Contains(PointInControl) = True Then
                SelectedControl = Control
            End If

            ' Tested second, so Panel_Production wins if both panels contain the mouse point.
            Control = Panel_Production
            PointInControl = Control.PointToClient(MousePosition)
            If Control.ClientRectangle.Contains(PointInControl) = True Then
                SelectedControl = Control
            End If

            If IsNothing(SelectedControl) = False Then
                Dim g As Graphics
                Dim sz As Size
                Dim formGraphics As Graphics = SelectedControl.CreateGraphics()

                sz = SelectedControl.ClientSize
                memoryImage = New Bitmap(sz.Width, sz.Height, formGraphics)

                g = Graphics.FromImage(memoryImage)
                Dim rectangle As Rectangle = SelectedControl.ClientRectangle
                Dim pt1 As Rectangle = SelectedControl.RectangleToScreen(rectangle)

                ' Copies real screen pixels at the panel's screen position, so any window
                ' overlapping the panel also appears in the image.
                g.CopyFromScreen(pt1.X, pt1.Y, 0, 0, sz)

                Clipboard.SetImage(memoryImage)

                g.Dispose()
                formGraphics.Dispose()

                e.Handled = True
            End If
        End If

        ' Ctrl+Alt+S publishes the working copy, including unaccepted edits, to the main form.
        If (e.Control And e.Alt And e.KeyCode = Keys.S) = True Then
            Form_Main.StationClipboard = mStation
        End If
    End Sub

    Private Sub SetFormLocalization()
        If Me.HasChildren = True Then
            ' Only top-level controls are passed; nested controls are localized only if
            ' SetLocalization walks their children.
            For Each Control As Control In Me.Controls
                Call user_interface.SetLocalization(Control)
            Next
        End If
    End Sub

    Private Sub Form_Station_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Call SetFormLocalization()

        Dim Id_Zone As String = Nothing
        Dim xStation As xr_station = Nothing

        If TypeOf (Station) Is xr_universe_npc_station Then
            Dim Station_Universe As xr_universe_npc_station = Station

            Dim StationName As String = xr.Get_Lang(Station_Universe.Name)

            ' The owner key selects the faction, whose short name prefixes the station name when
            ' both exist.
            Dim npc_faction As xr_universe_faction = Form_Main.SelectedUniverse.Galaxy.Factions(Station_Universe.Owner)

            If IsNothing(npc_faction) = False Then
                If IsNothing(npc_faction.ShortName) = False Then
                    StationName = xr.Get_Lang(npc_faction.ShortName) & " " & StationName
                End If
            End If

            Me.Text = xr.Localize.Text("[2,32]: ") & StationName

            ' Cloned so that cancelling or closing discards every edit.
            mStation = Station_Universe.Station.Clone()

            mCanChangeValue = False
            mCanChangeValue = True
        ElseIf TypeOf (Station) Is user_station Then
            Me.Text = xr.Localize.Text("[2,12]: ") & xr.Get_Lang(Station.name)

            mStation = Station.Clone()

            mCanChangeValue = False
            mCanChangeValue = True
        Else
            ' Any other type, including Nothing, closes the form before mStation is used below.
            Me.Close()
            Exit Sub
        End If

        Id_Zone = mStation.Zone.Key
        Zone = Form_Main.SelectedUniverse.Galaxy.GetZoneByConnection(Id_Zone)

        mIsStandartGalaxy = Form_Main.SelectedUniverse.Galaxy.IsStandartGalaxy

        Me.Font = SystemFonts.DialogFont
        ' Appends the path as Galaxy > Cluster > Sector > Zone after the title set above.
        Me.Text = Me.Text & ": " & _
                    xr.Get_Lang(Zone.Sector.Cluster.Galaxy.Name) & " > " & _
                    xr.Get_Lang(Zone.Sector.Cluster.Name) & " > " & _
                    xr.Get_Lang(Zone.Sector.Name) & " > " & _
                    xr.Get_Lang(Zone.Name)

        ' Starts disabled; only mStation_Changed can enable it.
        Button_Accept.Enabled = False

        ' The description comes from the station definition looked up by Id, not from the edited
        ' copy.
        xStation = user.Station_GetById(mStation.Id)
        LabelDescription.Text = xr.Get_Lang(xStation.Description)

        ' All views are docked to fill the same space and hidden; the tree selection decides which
        ' one shows.
        With Tree
            .Dock = DockStyle.Fill
            .Hide()
        End With

        With StationPage
            .SetLocalization()
            .Dock = DockStyle.Fill
            .Hide()
        End With

        With LevelPage
            .SetLocalization()
            .Dock = DockStyle.Fill
            .Hide()
        End With

        With ComponentPage
            .SetLocalization()
            .Dock = DockStyle.Fill
            .Hide()
        End With

        With LabelNoProduction
            .Dock = DockStyle.Fill
            .Hide()
        End With

        ' Runs last, after the pages are configured, because filling the tree can raise selection
        ' events that show a page.
        Call StationTree_Set(mStation)
        Me.Refresh()
    End Sub

    Private Sub Station_Production(ByVal xStation As user_station)
        If IsNothing(xStation) = True Then
            Exit Sub
        End If

        LevelPage.Hide()
        ComponentPage.Hide()
        LabelNoProduction.Hide()

        With StationPage
            .Hide()
            .Station = xStation
            .Show()
        End With
    End Sub

    Private Sub Sequence_Production(ByVal Sequence As user_Sequence)
        StationPage.Hide()
        ComponentPage.Hide()

        ' With no products, the label explains why, choosing its message by whether the sequence
        ' has a fabric.
        If Not IsNothing(Sequence.Products(True)) Then
            LabelNoProduction.Hide()

            With LevelPage
                .Hide()
                .Level = Sequence
                .Show()
            End With
        Else
            LevelPage.Hide()

            With LabelNoProduction
                If Sequence.HasFabric = True Then
                    .Text = xr.Localize.Text("[1001,104]")
                Else
                    .Text = xr.Localize.Text("[1001,109]")
                End If
                .Show()
                .SendToBack()
            End With
        End If
    End Sub

    Private Sub Stage_Production(ByVal Stage As user_stage)
        StationPage.Hide()
        ComponentPage.Hide()

        ' Shows the level only for a used stage with fabrics and none stopped; for example, a used
        ' stage with one stopped fabric gets message 105.
        If Stage.Used = True And Stage.HasFabric = True And Stage.HasStoppedFabrics = False Then
            LabelNoProduction.Hide()

            With LevelPage
                .Hide()
                .Level = Stage
                .Refresh()
                .Show()
            End With
        Else
            LevelPage.Hide()

            With LabelNoProduction
                If Stage.HasFabric = True Then
                    .Text = xr.Localize.Text("[1001,105]")
                Else
                    .Text = xr.Localize.Text("[1001,106]")
                End If
                .Show()
            End With
        End If
    End Sub

    Private Sub Component_Production(ByVal Component)
        StationPage.Hide()
        LevelPage.Hide()
        LabelNoProduction.Hide()

        ' Station and SelectedProduct are assigned before Component.
        With ComponentPage
            .Hide()
            .Station = mStation
            .SelectedProduct = Tree.SelectedProduct
            .Component = Component
            .Show()
        End With
    End Sub

    ''' <summary>
    ''' sender is the selected tree item, not the event source; an unrecognized type leaves the
    ''' current view as it is.
    ''' </summary>
    Private Sub Tree_SelectedChanged(ByVal sender) Handles Tree.SelectedChanged
        If IsNothing(sender) = True Then
            Exit Sub
        End If

        If TypeOf (sender) Is user_station Then
            Station_Production(sender)
        ElseIf TypeOf (sender) Is user_Sequence Then
            Sequence_Production(sender)
        ElseIf TypeOf (sender) Is user_stage Then
            Stage_Production(sender)
        ElseIf TypeOf (sender) Is xr_component Then
            Component_Production(sender)
        End If
    End Sub

    Private Sub Tree_SelectedProductChanged(ByVal component As xr_component, ByVal product As user_product) _
        Handles Tree.SelectedProductChanged

        ' Redraws the component view only when the product change belongs to the component
        ' currently selected.
        If TypeOf (Tree.SelectedItem) Is xr_component Then
            Dim selected_component As xr_component = Tree.SelectedItem

            If selected_component.Id = component.Id Then
                Call Component_Production(selected_component)
            End If
        End If
    End Sub

    Private Sub StationTree_Set(ByVal xStation As user_station)
        With Tree
            .Hide()

            ' IsNPCStation is set before Station, and NeedRefreshTree forces the tree to rebuild
            ' for this station.
            If TypeOf (Station) Is xr_universe_npc_station Then
                .IsNPCStation = True
            Else
                .IsNPCStation = False
            End If

            xStation.NeedRefreshTree = True
            .Station = xStation
            .Show()
        End With
    End Sub

    Private Sub mStation_Changed(ByVal xStation As user_station) Handles mStation.Changed
        If TypeOf (Station) Is xr_universe_npc_station Then
            ' NPC stations in a standard galaxy keep Accept disabled whatever changes.
            If mIsStandartGalaxy = True Then
                Button_Accept.Enabled = False
            Else
                Button_Accept.Enabled = mStation.HasChanged
            End If
        ElseIf TypeOf (Station) Is user_station Then
            Button_Accept.Enabled = mStation.HasChanged
        End If

        ' Re-dispatches the current selection so the visible view reflects the changed copy.
        Call Tree_SelectedChanged(Tree.SelectedItem)
    End Sub

    Private Sub Button_Close_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Close.Click
        Me.Close()
    End Sub

    Private Sub Button_Accept_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Accept.Click
        ' For NPC stations the edited copy replaces the universe entry and the universe is flagged
        ' changed; user stations are merged through Station_ApplyChange.
        If TypeOf (Station) Is xr_universe_npc_station Then
            Station.Station = mStation
            Form_Main.SelectedUniverse.HasChanged = True
        ElseIf TypeOf (Station) Is user_station Then
            Call user.Station_ApplyChange(Station, mStation)
        End If

        Me.Close()
    End Sub

    Private Sub Form_Station_Paint(sender As Object, e As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint
        Dim g1 As Graphics = Me.CreateGraphics
        Dim WidthLabel As Integer

        ' Wraps the text at the label width minus padding and a 20-pixel margin; for example,
        ' width 400 with padding 5 and 5 wraps at 370.
        WidthLabel = LabelDescription.Width - _
                        LabelDescription.Padding.Left - _
                        LabelDescription.Padding.Right - 20

        Dim s = g1.MeasureString(LabelDescription.Text, LabelDescription.Font, WidthLabel)

        ' Height grows to the measured text height plus 2 and the vertical padding.
        LabelDescription.Height = s.Height + 2 + _
                                  LabelDescription.Padding.Top + _
                                  LabelDescription.Padding.Bottom

        g1.Dispose()

        s = Nothing
    End Sub

    Private Sub Check_AllFabrics_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Check_AllFabrics.CheckedChanged
        ' Checked means show all fabrics, so the filter flag is the inverse; Tree.UpdateStatus
        ' then refreshes the tree.
        StationPage.OnlyProducingFabrics = Not Check_AllFabrics.Checked
        LevelPage.OnlyProducingFabrics = Not Check_AllFabrics.Checked

        Tree.UpdateStatus()
    End Sub
End Class
