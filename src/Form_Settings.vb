''' <summary>
''' Lets the user pick an interface language and a game language from the lists in xr.Loc_Soft and
''' xr.Loc_Game, stored by Id under the "Localization" section of the application's saved settings.
''' On load the form takes the dialog font, localizes its caption and each direct child control,
''' then fills both combos and preselects the saved entries. Apply writes the chosen Ids back and
''' closes the form, while Cancel closes it without saving.
''' </summary>
Public Class Form_Settings

    Private Sub SetFormLocalization()
        Text = xr.Localize.Text(Text)
        If HasChildren Then
            For Each ctrl As Control In Controls
                SetLocalization(ctrl)
            Next
        End If
    End Sub


    Private Sub Form_Settings_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Font = SystemFonts.DialogFont

        SetFormLocalization()


        FillCombos()

    End Sub


    Private Sub FillCombos()
        ' GetSetting returns a string that is converted to Integer here, so with no stored value
        ' the entry with Id 0 is preselected if one exists.
        Dim cur_interface_id As Integer = GetSetting(Application.ProductName, "Localization", "Interface", "0")
        Dim cur_game_id As Integer = GetSetting(Application.ProductName, "Localization", "Game", "0")

        With Combo_Soft
            .Items.Clear()
            .DisplayMember = "Name"

            If xr.Loc_Soft IsNot Nothing Then
                For Each loc_file As localization_file In xr.Loc_Soft
                    .Items.Add(loc_file)
                    ' IndexOf finds the item just added, the last index; if no Id matches,
                    ' SelectedIndex stays -1 after the Clear and nothing is selected.
                    If loc_file.Id = cur_interface_id Then .SelectedIndex = .Items.IndexOf(loc_file)

                Next
            End If
        End With

        With Combo_Game
            .Items.Clear()
            .DisplayMember = "Name"

            If xr.Loc_Game IsNot Nothing Then
                For Each loc_file As localization_file In xr.Loc_Game
                    .Items.Add(loc_file)
                    If loc_file.Id = cur_game_id Then .SelectedIndex = .Items.IndexOf(loc_file)

                Next
            End If
        End With

    End Sub

    Private Sub Button_Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Cancel.Click
        Me.Close()
    End Sub

    Private Sub Button_Apply_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Apply.Click
        ' When a combo has no selection its stored value is left unchanged rather than cleared.
        If Combo_Soft.SelectedItem IsNot Nothing Then SaveSetting(Application.ProductName, "Localization", "Interface", Combo_Soft.SelectedItem.Id)
        If Combo_Game.SelectedItem IsNot Nothing Then SaveSetting(Application.ProductName, "Localization", "Game", Combo_Game.SelectedItem.Id)

        Me.Close()
    End Sub
End Class
