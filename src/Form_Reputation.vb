' Shows a faction picker and, below it, one reputation row for each other listed faction, seen
' from the picked one. FillFactionsCombo builds a name-sorted list that FillFactions reuses.
' Loading the form preselects RelationFactionId, which fires the selection handler; that handler
' stores the new id and rebuilds the rows.
Option Strict On

Public Class Form_Reputation
    ''' <summary>
    ''' The rows are shown from this faction's point of view, and this faction is left out of them.
    ''' </summary>
    Public RelationFactionId As String = "player"
    Private CanChangeValue As Boolean = True
    ''' <summary>
    ''' Keyed by display name, so the combo and the rows both come out in alphabetical order. It
    ''' stays Nothing when the galaxy has no factions.
    ''' </summary>
    Private factionsSortedList As SortedList(Of String, xr_universe_faction) = Nothing
    '------------------------------------------------------------------------------------------------ 
    Private Sub SetFormLocalization()

        If Me.HasChildren = True Then
            For Each ctl As Control In Me.Controls
                user_interface.SetLocalization(ctl)
            Next
        End If

    End Sub
    '-----------------------------------------------------------------------------------------------
    Private Sub Form_Reputation_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Me.Font = SystemFonts.DialogFont

        Me.Text = Localize.Text("[3,54]")
        Me.Label_Faction.Text = Get_Lang("{1001,43}:")

        FillFactionsCombo()

        Dim universeGalaxy As xr_universe_galaxy = Form_Main.SelectedUniverse.Galaxy

        If Me.factionsSortedList IsNot Nothing Then
            Dim faction = universeGalaxy.Factions.Item(Me.RelationFactionId)
            ' IndexOf gives -1 when the faction is not listed, for example "ownerless", and then
            ' nothing is selected. A real index raises SelectedIndexChanged, which builds the
            ' rows.
            Me.Combo_Factions.SelectedIndex = Me.Combo_Factions.Items.IndexOf(faction)
        End If

    End Sub
    '-----------------------------------------------------------------------------------------------
    Private Sub FillFactionsCombo()
        Me.Combo_Factions.Items.Clear()
        Me.factionsSortedList = Nothing

        Dim universeGalaxy As xr_universe_galaxy = Form_Main.SelectedUniverse.Galaxy

        If universeGalaxy.Factions IsNot Nothing Then
            ' Cleared while items are added, so the selection handler does not rebuild rows during
            ' the fill.
            Me.CanChangeValue = False

            Me.factionsSortedList = New SortedList(Of String, xr_universe_faction)

            For Each faction As xr_universe_faction In universeGalaxy.Factions
                If faction.NameUI IsNot Nothing Then
                    If faction.Id <> "ownerless" Then
                        ' SortedList.Add throws on a key it already holds, so two factions with
                        ' the same display name stop the fill.
                        Me.factionsSortedList.Add(faction.NameUI, faction)
                    End If
                End If
            Next

            For Each pair As KeyValuePair(Of String, xr_universe_faction) In Me.factionsSortedList
                Dim faction = pair.Value

                Me.Combo_Factions.DisplayMember = "NameUI"
                Me.Combo_Factions.Items.Add(faction)
            Next

            Me.CanChangeValue = True
        End If

    End Sub
    '-----------------------------------------------------------------------------------------------
    Private Sub FillFactions()
        ' The panel stays hidden while rows are swapped, so it does not redraw after each change.
        Me.Panel_Reputation.Hide()
        ' Disposing a control removes it from the collection, so counting down keeps the remaining
        ' indices valid.
        For i As Integer = Me.Panel_Reputation.Controls.Count - 1 To 0 Step -1
            Me.Panel_Reputation.Controls(i).Dispose()
        Next
        Me.Panel_Reputation.Controls.Clear()

        If Me.factionsSortedList IsNot Nothing Then
            For Each pair As KeyValuePair(Of String, xr_universe_faction) In Me.factionsSortedList
                Dim faction = pair.Value
                If faction.Id <> Me.RelationFactionId Then
                    Dim reputation As New XRB.Reputation With {.Dock = DockStyle.Top}
                    Me.Panel_Reputation.Controls.Add(reputation)
                    reputation.SetValues(faction, Me.RelationFactionId)
                    ' Top-docked controls are laid out from the back of the z-order, so each row
                    ' brought to front lands below the earlier ones. Factions A, B, C therefore
                    ' read A, B, C from the top.
                    reputation.BringToFront()
                End If

            Next
        End If

        Me.Panel_Reputation.Show()

    End Sub
    '-----------------------------------------------------------------------------------------------
    Private Sub Combo_Factions_SelectedIndexChanged(sender As Object, e As EventArgs) Handles Combo_Factions.SelectedIndexChanged
        If Me.CanChangeValue Then
            Dim faction = DirectCast(Me.Combo_Factions.SelectedItem, xr_universe_faction)
            Me.RelationFactionId = faction.Id

            FillFactions()
        End If
    End Sub
End Class
