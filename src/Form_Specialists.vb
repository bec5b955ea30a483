' Builds a text report for the specialist chosen in Form_Main's specialist combo: one line per NPC
' station in the selected universe's galaxy that has that specialist, shaped as "cluster > sector
' > zone > faction station: specialist (skill%)". Option Strict Off allows the late-bound Id read
' on the combo's selected item.
Option Strict Off
Public Class Form_Specialists

    Private Sub Form_Specialists_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Me.Font = SystemFonts.DialogFont

        SetInfo()
    End Sub

    Public Sub SetInfo()
        Dim npc_id As String = Form_Main.Combo_Specialists.SelectedItem.Id
        Dim list As Collection = Form_Main.SelectedUniverse.Galaxy.NPCStationWithSpecialists(npc_id)

        ' If the galaxy returns no collection, the output shows a not-found message and the form
        ' caption is left as it was.
        If list Is Nothing = False Then
            Dim spec_entity As xr_universe_found_specialist = xr.WaresSpecialists(npc_id)
            Me.Text = spec_entity.Name
            ' Lines are appended with &=, so the box is emptied first and each SetInfo call
            ' rebuilds the report.
            Text_Out.Text = ""
            For Each st As xr_universe_npc_station In list
                Dim z As String = Get_Lang(st.Station.Zone_For_NPC_Station.Name)
                Dim sec As String = Get_Lang(st.Station.Zone_For_NPC_Station.Sector.ShortName)
                Dim c As String = Get_Lang(st.Station.Zone_For_NPC_Station.Sector.Cluster.ShortName)

                Dim f As String = ""
                Dim x_f As xr_universe_faction = Form_Main.SelectedUniverse.Galaxy.Factions(st.Owner)
                ' An owner with no faction leaves f empty, so the line shows a lone space before
                ' the station name.
                If x_f Is Nothing = False Then f = Get_Lang(x_f.ShortName)

                Dim name As String = st.Name
                Dim spec As String = st.Station.Specialist(npc_id).NPC_Name
                ' The "%" format multiplies by 100, so 0.85 gives "85%", while 0 gives just "%"
                ' because "#" prints no zero digits.
                Dim perc As String = Format(st.Station.Specialist(npc_id).SkillsFactor, "###%")

                Dim Info As String = String.Concat(c, " > ", sec, " > ", z, " > ", f, " ", name, ": ", spec, " (", perc, ")")
                Text_Out.Text &= Info & vbCrLf

            Next
        Else
            Text_Out.Text = "(не найдено)"
        End If
    End Sub

End Class
