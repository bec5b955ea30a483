''' <summary>
''' Shows a read-only summary of one NPC station, built from the Station field when the form loads.
''' Loading builds, in order, a configuration label from the last used stage of each sequence,
''' disabled checkboxes for the active productivity factors, a time-basis drop-down, a ware balance
''' group and a storage group per cargo type. BalanceGroup scales each ware's rate to the chosen
''' time basis and adds the resulting cargo volume into a StoragesBalance, which the storage methods
''' then read per cargo type. Changing the drop-down re-runs the _Change variants, which look up the
''' already built controls by name and rewrite only their text. UsedProductionTime holds the
''' selected index across calls, and CanChangeValue mutes the change handler while the selection is
''' set in code.
''' </summary>
Public Class Form_NPC_Station
    ''' <summary>
    ''' Must be set before the form is shown; Load closes the form while it is Nothing, and the
    ''' other methods use it without checking.
    ''' </summary>
    Public Station As user_station = Nothing
    ''' <summary>
    ''' Pairs one cargo type token with the summed capacity of the storages that accept it;
    ''' StBalanceGroup222 uses it to merge storages by type.
    ''' </summary>
    Private Structure cargo_item
        Dim Id As String
        Dim Volume As Long
    End Structure
    ''' <summary>
    ''' Builds a caption plus drop-down row docked at the top of Container and returns it. Item 0 is
    ''' the station cycle, item 1 is one hour and item 2 is the other cycle, and the selected index
    ''' is what BalanceGroup matches against UsingProductionTime.
    ''' </summary>
    Private Function ControlAdd_ProductionTimePanel_New(ByVal Name As String, ByVal CycleText As String, ByVal CycleTime As Integer, ByVal OtherCycleText As String, ByVal OtherCycleTime As Integer, ByVal Container As Panel) As Panel
        ' With no name or no container, no controls are created and Nothing is returned.
        If Name = "" Or IsNothing(Container) Then Return Nothing
        Dim Panel_ProductionTime As New Panel With {.Name = "paneltime_" & Name}
        Dim Caption_Time As New Label With {.Name = "captiontime"}
        Dim ProductionTime As New ComboBox With {.Name = "productiontime"}

        With Panel_ProductionTime
            .Controls.Add(Caption_Time)
            .Controls.Add(ProductionTime)
            Container.Controls.Add(Panel_ProductionTime)

            Dim Text As String = New String("a", 30)
            Text = "Расчётное время: "
            Dim Size As SizeF
            ' The caption width is measured from its text in the panel font, and SubWidth fixes
            ' the caption label's width because the label has AutoSize turned off.
            Using G As Graphics = .CreateGraphics
                Size = G.MeasureString(Text, .Font)
            End Using
            Dim SubWidth As Integer = Size.Width

            Dim SubHeight As Integer = Size.Height + 2

            With Panel_ProductionTime
                .Dock = DockStyle.Top
                .Height = SubHeight + 10
                .Padding = New Padding(10, 10, 10, 0)
                .BringToFront()
            End With

            With Caption_Time
                .AutoSize = False
                .Dock = DockStyle.Left
                .Font = New System.Drawing.Font(Container.Font, FontStyle.Bold)
                .Text = "Расчетное время: "
                .TextAlign = ContentAlignment.MiddleLeft
                ' The extra 30 pixels leave room for the bold font, since the measurement used the
                ' panel's regular font.
                .Width = SubWidth + 30
                .BringToFront()
            End With

            With ProductionTime
                .AutoSize = False
                .DropDownStyle = ComboBoxStyle.DropDownList
                .Dock = DockStyle.Fill
                .FlatStyle = FlatStyle.Popup
                .BringToFront()

                'ComboBox Text
                Dim CBT As String
                CBT = " (" & FormatTime(CycleTime) & ")"
                .Items.Add(CycleText & CBT)
                .Items.Add("1 час работы станции")
                ' The third choice is added only when both an alternative cycle text and a
                ' positive time are supplied, so with the arguments used in Station_Info the list
                ' has two items.
                If Len(OtherCycleText) And OtherCycleTime > 0 Then
                    CBT = " (" & FormatTime(OtherCycleTime) & ")"
                    .Items.Add(OtherCycleText & CBT)
                End If

                ' The handler is attached before SelectedIndex is set, so CanChangeValue is
                ' lowered around the assignment to keep that first selection from triggering a
                ' rebuild of controls that do not exist yet.
                AddHandler ProductionTime.SelectedIndexChanged, AddressOf Enent_UsedProductionTime_Change

                CanChangeValue = False
                ' A remembered index outside the list falls back to the hourly item. For example,
                ' index 2 with only two items selects item 1 and stores the Hour value.
                If UsedProductionTime <= .Items.Count - 1 Then
                    .SelectedIndex = UsedProductionTime
                Else
                    .SelectedIndex = 1
                    UsedProductionTime = UsingProductionTime.Hour
                End If
                CanChangeValue = True
            End With

            ' This final height replaces the one based on the text measurement, so the row fits
            ' the combo box's own height plus the 10-pixel top padding.
            .Height = ProductionTime.Height + 10

            Return Panel_ProductionTime
        End With
    End Function
    ''' <summary>
    ''' Runs when the user picks a time basis and refreshes the numbers in place without creating
    ''' controls.
    ''' </summary>
    Private Sub Enent_UsedProductionTime_Change(ByVal sender As ComboBox, ByVal e As EventArgs)
        If Not CanChangeValue Then Exit Sub
        UsedProductionTime = sender.SelectedIndex
        Dim Container As Panel = Panel_Production
        ' Cycle comes from the station and Hour is 3600 seconds. Other is left unset here.
        Dim Times As New ProductionTimes
        With Times
            .Cycle = Station.ProductionTime
            .Hour = 3600
        End With

        ' A fresh StoragesBalance is used because BalanceGroup_Change only adds to it, so reusing
        ' the earlier one would count every volume twice.
        Dim StBalance As New StoragesBalance

        ' The balance update must run first, because it fills StBalance with the volumes that the
        ' storage update then shows.
        BalanceGroup_Change(Station.Balance, StBalance, Times, Container)
        StBalanceGroup_Change(Station.Storages, StBalance, Container)
    End Sub
    ''' <summary>
    ''' Creates the balance group panel, adds one row per balance item, and accumulates each item's
    ''' cargo volume into StBalance by transport type.
    ''' </summary>
    Private Sub BalanceGroup(ByVal Balance As Collection, ByRef StBalance As StoragesBalance, ByVal Times As ProductionTimes, ByVal Container As Panel)
        Dim I_Time As Single = 0.0
        Dim I_Debit, I_Credit As Long
        Dim I_Volume As Long = 0.0
        Dim I_Total As Single = 0.0
        I_Debit = 0 : I_Credit = 0 : I_Total = 0.0

        Dim Panel_Group As Panel = ControlAdd_Balance_Group(Container)

        For Each BalanceItem As user_balance_item In Balance
            Select Case UsedProductionTime
                Case UsingProductionTime.Cycle
                    ' I_Time is the number of item cycles in the chosen period. For example, an
                    ' item with Time 600 on the hourly basis gives 3600 / 600 = 6.
                    I_Time = Times.Cycle / BalanceItem.Time
                Case UsingProductionTime.Hour
                    I_Time = Times.Hour / BalanceItem.Time
                Case UsingProductionTime.OtherCycle
                    I_Time = Times.Other / BalanceItem.Time
            End Select

            ' Fix truncates toward zero. For example, Debit 3 plus Credit 0 at I_Time 1.5 gives
            ' 4.5, which becomes 4 units.
            I_Volume = Fix((BalanceItem.Debit + BalanceItem.Credit) * I_Time)

            ' Units times the ware's per-unit volume gives the cargo space for the period. For
            ' example, 4 units of volume 10 add 40 to the matching field.
            Dim SetCargoVolume As Integer = I_Volume * xr.Wares(BalanceItem.Ware.Id).Volume
            Dim SetCargoType As String = xr.Wares(BalanceItem.Ware.Id).Transport
            If Not IsNothing(StBalance) Then
                ' "energy fuel" and "fuel" are counted as energy. Any other transport string is
                ' added to no field, but its row is still shown.
                Select Case SetCargoType
                    Case "container"
                        StBalance.Container += SetCargoVolume
                    Case "bulk"
                        StBalance.Bulk += SetCargoVolume
                    Case "liquid"
                        StBalance.Liquid += SetCargoVolume
                    Case "energy", "energy fuel", "fuel"
                        StBalance.Energy += SetCargoVolume
                End Select
            End If

            ' The scale factor is passed on so the row can show period amounts that match those
            ' added here.
            ControlAdd_Balance_Item(BalanceItem, I_Time, Panel_Group)
        Next

    End Sub
    ''' <summary>
    ''' Repeats BalanceGroup's arithmetic on existing rows, finding them by the names
    ''' "panel_balance" and "panel_balance_item_" plus the ware id, and writing into their "debit",
    ''' "credit" and "total" children.
    ''' </summary>
    Private Sub BalanceGroup_Change(ByVal Balance As Collection, ByRef StBalance As StoragesBalance, ByVal Times As ProductionTimes, ByVal Container As Panel)
        Dim I_Time As Single = 0.0
        Dim I_Debit, I_Credit As Long
        Dim Label_InDate As Label = Nothing
        Dim In_Total As Long = 0.0
        I_Debit = 0 : I_Credit = 0

        Dim Panel_Group As Panel = Container.Controls.Item("panel_balance")
        Dim Panel_GroupItem As Panel
        For Each BalanceItem As user_balance_item In Balance
            Select Case UsedProductionTime
                Case UsingProductionTime.Cycle
                    I_Time = Times.Cycle / BalanceItem.Time
                Case UsingProductionTime.Hour
                    I_Time = Times.Hour / BalanceItem.Time
                Case UsingProductionTime.OtherCycle
                    I_Time = Times.Other / BalanceItem.Time
            End Select

            ' Debit and credit are truncated separately, so the total, which truncates their sum,
            ' can exceed debit plus credit by one. For example, 1.5 and 1.5 give 1 and 1 but a
            ' total of 3.
            I_Debit = Fix(BalanceItem.Debit * I_Time)
            I_Credit = Fix(BalanceItem.Credit * I_Time)
            In_Total = Fix((BalanceItem.Debit + BalanceItem.Credit) * I_Time)

            Dim SetCargoVolume As Integer = In_Total * xr.Wares(BalanceItem.Ware.Id).Volume
            Dim SetCargoType As String = xr.Wares(BalanceItem.Ware.Id).Transport
            If Not IsNothing(StBalance) Then
                Select Case SetCargoType
                    Case "container"
                        StBalance.Container += SetCargoVolume
                    Case "bulk"
                        StBalance.Bulk += SetCargoVolume
                    Case "liquid"
                        StBalance.Liquid += SetCargoVolume
                    Case "energy", "energy fuel", "fuel"
                        StBalance.Energy += SetCargoVolume
                End Select
            End If

            Panel_GroupItem = CType(Panel_Group.Controls.Item("panel_balance_item_" & BalanceItem.Ware.Id), Panel)

            ' A zero amount is shown as an empty cell instead of "0".
            If I_Debit = 0 Then
                Panel_GroupItem.Controls.Item("debit").Text = ""
            Else
                Panel_GroupItem.Controls.Item("debit").Text = I_Debit
            End If
            If I_Credit = 0 Then
                Panel_GroupItem.Controls.Item("credit").Text = ""
            Else
                Panel_GroupItem.Controls.Item("credit").Text = I_Credit
            End If
            If In_Total = 0 Then
                Panel_GroupItem.Controls.Item("total").Text = ""
            Else
                Panel_GroupItem.Controls.Item("total").Text = In_Total
            End If

        Next
    End Sub
    ''' <summary>
    ''' The balance text of each storage row is filled from StBalance by
    ''' StBalanceGroup_Change once the rows are built.
    ''' </summary>
    Private Sub StBalanceGroup(ByVal Storages As Collection, ByVal StBalance As StoragesBalance, ByVal Container As Panel)
        ' Each storage becomes a row whose id is "storages_" plus its Type, which is the key
        ' StBalanceGroup_Change later uses to find the row.
        Dim Panel_Group As Panel = ControlAdd_Storages_Group("cargo", "Хранилища (по типу груза)", True, Container)
        For Each xStorage As xr_part_cargobay In Storages
            Dim IId As String = "storages_" & xStorage.Type
            Dim ITextName As String = xStorage.GetTypeName
            Dim IMaxValue As Integer = -1

            ControlAdd_Storage_Item(IId, ITextName, xStorage.Type, CInt(xStorage.Cargo), IMaxValue, True, Panel_Group)
        Next
        If Not IsNothing(StBalance) Then StBalanceGroup_Change(Storages, StBalance, Container)
    End Sub
    ''' <summary>
    ''' Builds the storage group by cargo type token instead of by storage, then adds extra rows for
    ''' cargo volumes that no listed storage type took up.
    ''' </summary>
    Private Sub StBalanceGroup222(ByVal Storages As Collection, ByVal StBalance As StoragesBalance, ByVal Container As Panel)
        Dim Panel_Group As Panel = ControlAdd_Storages_Group("cargo", "Хранилища (по типу груза)", True, Container)
        If Not IsNothing(StBalance) Then
            Dim Array As New Collection
            Dim AField As New cargo_item
            For Each xStorage As xr_part_cargobay In Storages
                Dim Cargo As String = xStorage.Type
                Dim Value As Integer = 0
                Dim ACargo As String = ""
                ' Splits the space-separated type list. For example, "energy fuel" yields "energy"
                ' and then "fuel".
                Do Until Len(Cargo) = 0
                    Value = InStr(Cargo, " ")
                    If Value > 0 Then
                        ACargo = Mid(Cargo, 1, Value - 1)
                        Cargo = Mid(Cargo, Value + 1)
                    Else
                        ACargo = Cargo
                        Cargo = ""
                    End If
                    ' "fuel" is folded into "energy" so both tokens share one entry, matching how
                    ' the balance groups fuel with energy.
                    If ACargo = "fuel" Then ACargo = "energy"

                    Dim Found As Boolean = False
                    For Each AField In Array
                        If AField.Id = ACargo Then
                            Found = True : Exit For
                        End If
                    Next
                    If Not Found Then
                        Array.Add(New cargo_item() With {.Id = ACargo, .Volume = xStorage.Cargo})
                    Else
                        AField.Volume += xStorage.Cargo
                    End If
                Loop
            Next
            ' Each merged type takes its StBalance field, which is then zeroed, so only unconsumed
            ' volumes remain for the rows added below.
            For Each AField In Array
                Dim ItemId As String = "storages_" & AField.Id
                Dim ItemName As String = ""
                Dim ItemValue As Integer = 0
                Select Case AField.Id
                    Case "container"
                        ItemValue = StBalance.Container
                        StBalance.Container = 0
                        ItemName = "Контейнер"
                    Case "bulk"
                        ItemValue = StBalance.Bulk
                        StBalance.Bulk = 0
                        ItemName = "Сыпучие"
                    Case "liquid"
                        ItemValue = StBalance.Liquid
                        StBalance.Liquid = 0
                        ItemName = "Жидкие"
                    Case "energy"
                        ItemValue = StBalance.Energy
                        StBalance.Energy = 0
                        ItemName = "Энергия"
                End Select
                ControlAdd_Storage_Item(ItemId, ItemName, AField.Id, AField.Volume, ItemValue, True, Panel_Group)
            Next
        End If

        ' A nonzero field means cargo needs space of a type that had no storage row, so a separate
        ' row is added for it under the type's looked-up display name.
        If StBalance.Container Then
            Dim Id As String = "container"
            ControlAdd_Storage_NonExist("nonexist_storages_" & Id, xr.Get_Lang(xr.AddInfo(Id).Name), Id, StBalance.Container, Panel_Group)
        End If
        If StBalance.Bulk Then
            Dim Id As String = "bulk"
            ControlAdd_Storage_NonExist("nonexist_storages_" & Id, xr.Get_Lang(xr.AddInfo(Id).Name), Id, StBalance.Bulk, Panel_Group)
        End If
        If StBalance.Liquid Then
            Dim Id As String = "liquid"
            ControlAdd_Storage_NonExist("nonexist_storages_" & Id, xr.Get_Lang(xr.AddInfo(Id).Name), Id, StBalance.Liquid, Panel_Group)
        End If
        If StBalance.Energy Then
            Dim Id As String = "energy"
            ControlAdd_Storage_NonExist("nonexist_storages_" & Id, xr.Get_Lang(xr.AddInfo(Id).Name), Id, StBalance.Energy, Panel_Group)
        End If
    End Sub
    ''' <summary>
    ''' Writes each storage row's "balance" text from StBalance, matching storage types the same way
    ''' BalanceGroup maps transport strings.
    ''' </summary>
    Private Sub StBalanceGroup_Change(ByVal Storages As Collection, ByVal StBalance As StoragesBalance, ByVal Container As Panel)
        ' The lookup relies on the name "panel_storage_group_cargo", which follows from the
        ' "cargo" id given when the group was built.
        Dim Panel_Group As Panel = Container.Controls.Item("panel_storage_group_cargo")
        If Not IsNothing(Storages) Then
            Dim Panel_Item As Panel
            For Each xStorage As xr_part_cargobay In Storages
                Dim IId As String = "storages_" & xStorage.Type
                Dim IName As String = xStorage.GetTypeName
                Dim In_Value As Integer = 0
                ' Each field is zeroed after being read, so if two storages share a type, the
                ' first row shows the whole volume and later rows show 0.
                Select Case xStorage.Type
                    Case "container"
                        In_Value = StBalance.Container
                        StBalance.Container = 0
                    Case "bulk"
                        In_Value = StBalance.Bulk
                        StBalance.Bulk = 0
                    Case "liquid"
                        In_Value = StBalance.Liquid
                        StBalance.Liquid = 0
                    Case "energy", "energy fuel", "fuel"
                        In_Value = StBalance.Energy
                        StBalance.Energy = 0
                End Select

                Panel_Item = CType(Panel_Group.Controls.Item("panel_storage_" & IId), Panel)
                If Not IsNothing(Panel_Item) Then
                    ' Zero is written out explicitly because a pattern made only of "#" digits
                    ' prints no digits for zero.
                    If In_Value = 0 Then
                        Panel_Item.Controls.Item("balance").Text = "0 м³"
                    Else
                        ' The pattern groups digits in threes separated by spaces, and the unit
                        ' cubic metres is appended.
                        Panel_Item.Controls.Item("balance").Text = Format(In_Value, "### ### ### ###") & " м³"
                    End If
                End If
            Next
        End If
    End Sub

    Private Sub Form_NPC_Station_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Without a station there is nothing to show, so the form closes itself before any control
        ' is built.
        If IsNothing(Station) Then
            Me.Close()
            Exit Sub
        End If
        Me.Text = "Станция NPC: " & Station.Name

        ' Clearing first prevents duplicate controls if Load runs again on the same form instance.
        Group_Parameters.Controls.Clear()
        Panel_Production.Controls.Clear()

        ' Station_Specialists positions its rows from the "label_config" label created here, so
        ' this call must come first.
        Station_Configuration()
        Station_Specialists()
        Station_Info()
    End Sub
    ''' <summary>
    ''' Sequence_Text joins each sequence letter with the number of its highest used stage and skips
    ''' sequences with no used stage.
    ''' </summary>
    Private Sub Station_Configuration()
        Dim Sequence_Text As String = ""

        If Not IsNothing(Station.Sequences) Then
            For N As Integer = 1 To Station.Sequences.Count
                ' Choose maps positions 1 to 20 onto the letters A to T, which are the keys passed
                ' to Station.Sequence.
                Dim NS As String = Choose(N, _
                        "A", "B", "C", "D", "E", _
                        "F", "G", "H", "I", "J", _
                        "K", "L", "M", "N", "O", _
                        "P", "Q", "R", "S", "T")
                Dim N_s As user_sequence = Station.Sequence(NS)

                Dim Sequence_Stage As Integer = 0
                If Not IsNothing(N_s.Stages) Then
                    For N2 As Integer = 1 To N_s.Stages.Count
                        Dim N_t As user_stage = N_s.Stage(N2)
                        ' The loop runs to the end, so the last used stage wins. For example, with
                        ' stages 1 and 3 used the result is 3.
                        If N_t.Used Then Sequence_Stage = N2
                    Next
                End If
                ' For example, sequence A at stage 2 and sequence B at stage 1 produce the text
                ' "A2B1".
                If Sequence_Stage > 0 Then Sequence_Text &= NS & Sequence_Stage
            Next
        End If
        Dim Label_Config As New Label With {.Name = "label_config"}
        Group_Parameters.Controls.Add(Label_Config)
        With Label_Config
            .Text = "Конфигурация: " & Sequence_Text
            .AutoSize = True
            .Dock = DockStyle.Top
            .BringToFront()
        End With
    End Sub
    ''' <summary>
    ''' Lists each used specialist as a disabled checkbox under one header that is created on first
    ''' use, then fits the group box height to the last row.
    ''' </summary>
    Private Sub Station_Specialists()
        Dim Specialist_Top As Integer = Group_Parameters.Controls.Item("label_config").Location.Y + Group_Parameters.Controls.Item("label_config").Height
        Dim Specialist_LabelIsCreated As Boolean = False
        If Station.Specialists.Count > 0 Then
            For Each Specialist As user_specialist In Station.Specialists
                ' The "sunlight" entry is marked used on the object itself, so it always appears
                ' and shows its effects.
                If Specialist.Id = "sunlight" Then Specialist.Used = True
                If Specialist.Used Then
                    If Not Specialist_LabelIsCreated Then
                        Dim Label_Specialist As New Label With {.Name = "label_specialist"}
                        Group_Parameters.Controls.Add(Label_Specialist)
                        With Label_Specialist
                            .Text = "Факторы производительности:"
                            .Padding = New Padding(0, 5, 0, 5)
                            .AutoSize = True
                            .Dock = DockStyle.Top
                            .BringToFront()
                        End With
                        Specialist_LabelIsCreated = True
                    End If

                    Dim SubText As String = Specialist.Name
                    ' Anything from the first opening parenthesis on is dropped. For example,
                    ' "Name (x)" becomes "Name ".
                    If InStr(SubText, "(") Then SubText = Mid(SubText, 1, InStr(SubText, "(") - 1)

                    Dim CheckBox_Text As String = SubText
                    If Specialist.Used Then CheckBox_Text &= " " & Specialist_GetEffects(Specialist)

                    Dim CheckBox_Specialist As New CheckBox With {.Name = Specialist.Id}
                    Group_Parameters.Controls.Add(CheckBox_Specialist)
                    With CheckBox_Specialist
                        .Text = CheckBox_Text
                        .Checked = Specialist.Used
                        .Padding = New Padding(10, 0, 0, 0)
                        .AutoSize = True
                        .Dock = DockStyle.Top
                        .BringToFront()
                        .Enabled = False
                        ' Each docked row sits below the previous one, so the last row's bottom
                        ' edge sets the height given to the group box.
                        Specialist_Top = .Location.Y + .Height
                    End With
                End If
            Next
        End If
        With Group_Parameters
            ' The height is the bottom of the last row, or of the configuration label when no
            ' specialist is shown, plus the group's bottom padding.
            .ClientSize = New Size(.ClientSize.Width, Specialist_Top + .Padding.Bottom)
        End With
    End Sub
    ''' <summary>
    ''' Builds the production area: the time-basis selector and balance group when the station has
    ''' balance items, then the storage group when it has storages.
    ''' </summary>
    Private Sub Station_Info()
        Dim ContainerPanel As Panel = Panel_Production

        'Баланс станции
        Dim Sbalance As Collection = Station.Balance
        Dim StBalance As New StoragesBalance
        ' Initialize runs after Station.Balance has been read into Sbalance, and that reference
        ' decides whether the balance section is built.
        Station.Initialize()

        If Not IsNothing(Sbalance) Then
            If Sbalance.Count > 0 Then
                Dim Times As New ProductionTimes
                With Times
                    .Cycle = Station.ProductionTime
                    .Hour = 3600
                End With

                ' The selector must exist before BalanceGroup runs, because it may reset
                ' UsedProductionTime to the hourly choice.
                ControlAdd_ProductionTimePanel_New("time", "цикл станции", Station.ProductionTime, "", 0, ContainerPanel)
                BalanceGroup(Station.Balance, StBalance, Times, ContainerPanel)
            End If
        End If
        'Хранилища станции (по типу груза)
        Dim Storages As Collection = Station.Storages
        If Not IsNothing(Storages) Then
            ' With no balance items, StBalance keeps its initial values, so storage rows are still
            ' built from it.
            If Storages.Count > 0 Then StBalanceGroup(Station.Storages, StBalance, ContainerPanel)
        End If
    End Sub
End Class
