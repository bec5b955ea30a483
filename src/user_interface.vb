' Holds shared UI state and helpers: a cargo palette looked up by transport or storage type
' string, time and filter selections, and a routine that reorders a balance Collection in place.
' It also turns space-separated storage type lists into names and localizes a control tree's text
' and tooltips. GetWareCargoColor and GetStorageColor both read CargoColors, so editing the
' palette changes both. SortBalance replaces the caller's Collection with a new one keyed by ware
' id.
Imports System.Drawing

Module user_interface

    Public CanChangeValue As Boolean = True 'màíîæåñòâî ìåòîäîâ ïðîãðàììû

    'ïðîÿâëåíèå ãðàôè÷åñêîãî èíòåðôåéñà ïðîãðàììû

    'öâåòîâîå îôîðìëåíèå
    Public Structure CargoColorsStyles
        Dim Container As Color
        Dim Bulk As Color
        Dim Liquid As Color
        Dim EnergyFuel As Color
        Dim Ship As Color
        Dim Other As Color
    End Structure
    ''' <summary>
    ''' Default palette. Both color lookups below read these fields at call time.
    ''' </summary>
    Public CargoColors As CargoColorsStyles = New CargoColorsStyles With {.Container = Color.DarkBlue, .Bulk = Color.Sienna, .Liquid = Color.SteelBlue, .EnergyFuel = Color.DarkOrange, .Ship = Color.DarkCyan, .Other = Color.DarkGreen}

    Function GetWareCargoColor(WareId As String) As Color
        GetWareCargoColor = Color.Black
        ' Case Else catches every other transport, so the Black initial value is never returned
        ' here. "energy", "energy fuel" and "fuel" share one color.
        Select Case xr.Wares(WareId).Transport
            Case "container"
                GetWareCargoColor = CargoColors.Container
            Case "bulk"
                GetWareCargoColor = CargoColors.Bulk
            Case "liquid"
                GetWareCargoColor = CargoColors.Liquid
            Case "energy", "energy fuel", "fuel"
                GetWareCargoColor = CargoColors.EnergyFuel
            Case "ship"
                GetWareCargoColor = CargoColors.Ship
            Case Else
                GetWareCargoColor = CargoColors.Other
        End Select
    End Function

    ''' <summary>
    ''' Gives the same mapping as GetWareCargoColor, but takes the storage type string directly;
    ''' keep the two Select blocks matching.
    ''' </summary>
    Public Function GetStorageColor(StorageType As String) As Color

        GetStorageColor = Color.Black

        Select Case StorageType
            Case "container"
                GetStorageColor = CargoColors.Container
            Case "bulk"
                GetStorageColor = CargoColors.Bulk
            Case "liquid"
                GetStorageColor = CargoColors.Liquid
            Case "energy", "energy fuel", "fuel"
                GetStorageColor = CargoColors.EnergyFuel
            Case "ship"
                GetStorageColor = CargoColors.Ship
            Case Else
                GetStorageColor = CargoColors.Other
        End Select

    End Function

    Public SelectedTime As SelectedTimes = SelectedTimes.Hour 'âûáðàííîå âðåìÿ
    ''' <summary>
    ''' Read from saved settings when the module is first used. The default is 36000 seconds, which
    ''' is 10 hours times 3600.
    ''' </summary>
    Public UserTime As Integer = GetSetting(Application.ProductName, "Settings", "UserTime", 36000) 'îïðåäåëåííîå ïîëüçîâàòåëåì âðåìÿ (íàïðèìåð, 10 ÷àñîâ * 3600 ñåêóíä)

    Public Enum SelectedTimes As Integer
        Cycle
        Hour
        Other
    End Enum

    Public Enum SortingBalanceMethod As Integer
        ByBalance
        ByName
    End Enum

    ''' <summary>
    ''' Because balance is ByRef, the caller's variable ends up pointing at the new Collection. Ware
    ''' ids must be unique, since they become the new Collection's keys.
    ''' </summary>
    Public Sub SortBalance(ByRef balance As Collection, method As SortingBalanceMethod)

        If IsNothing(balance) Then Return

        Select Case method
            Case SortingBalanceMethod.ByBalance
                Dim BalancePlus As New SortedList(Of Double, user_balance_item)
                Dim BalanceMinus As New SortedList(Of Double, user_balance_item)
                Dim BalanceNull As New SortedList(Of Double, user_balance_item)

                For Each Balance_Item As user_balance_item In balance
                    ' And binds tighter than Or, so this matches Debit >= 0 and Credit >= 0 with
                    ' at least one positive. Mixed signs go to the second group, and everything
                    ' else goes to the third.
                    If Balance_Item.Debit > 0 And Balance_Item.Credit = 0 Or Balance_Item.Debit = 0 And Balance_Item.Credit > 0 Or Balance_Item.Debit > 0 And Balance_Item.Credit > 0 Then
                        ' SortedList sorts ascending, so negating the key puts larger debits
                        ' first.
                        Dim Key = -Balance_Item.Debit
                        If BalancePlus.ContainsKey(Key) Then
                            ' For a key clash, the code tries 1.0 lower, then 1.001, then 1.002,
                            ' and so on. For example, a second debit of 50 gets key -51 and sorts
                            ' ahead of the first, and also ahead of a debit of 50.5.
                            Dim minus = 1.0#
                            Do
                                Key = -Balance_Item.Debit - (minus)
                                minus += 0.001
                            Loop Until Not BalancePlus.ContainsKey(Key)
                        End If
                        BalancePlus.Add(key:=Key, value:=Balance_Item)
                    ElseIf Balance_Item.Debit > 0 And Balance_Item.Credit < 0 Or Balance_Item.Debit < 0 And Balance_Item.Credit > 0 Then
                        ' Mixed-sign items are ordered by their net sum, largest first.
                        Dim Key = -(Balance_Item.Debit + Balance_Item.Credit)
                        If BalanceMinus.ContainsKey(Key) Then
                            Dim minus = 1.0#
                            Do
                                Key = -(Balance_Item.Debit + Balance_Item.Credit) - (minus)
                                minus += 0.001
                            Loop Until Not BalanceMinus.ContainsKey(Key)
                        End If
                        BalanceMinus.Add(key:=Key, value:=Balance_Item)
                    ElseIf Balance_Item.Debit <= 0 And Balance_Item.Credit <= 0 Then
                        ' The remaining items are ordered by Balance, largest first.
                        Dim Key = -(Balance_Item.Balance)
                        If BalanceNull.ContainsKey(Key) Then
                            Dim minus = 1.0#
                            Do
                                Key = -(Balance_Item.Balance) - (minus)
                                minus += 0.001
                            Loop Until Not BalanceNull.ContainsKey(Key)
                        End If
                        BalanceNull.Add(key:=Key, value:=Balance_Item)
                    End If
                Next

                ' The groups are added in a fixed order: all-positive, then mixed, then
                ' non-positive.
                balance = New Collection

                For Each kvp In BalancePlus
                    balance.Add(kvp.Value, kvp.Value.Ware.Id)
                Next

                For Each kvp In BalanceMinus
                    balance.Add(kvp.Value, kvp.Value.Ware.Id)
                Next

                For Each kvp In BalanceNull
                    balance.Add(kvp.Value, kvp.Value.Ware.Id)
                Next

            Case SortingBalanceMethod.ByName
                Dim BalanceByName As New SortedList(Of String, user_balance_item)
                For Each Balance_Item As user_balance_item In balance
                    ' Sorts by localized ware name. Duplicates get "_1", "_2" and so on, because
                    ' Minus restarts at 1 for each item. Three items named "Ore" become "Ore",
                    ' "Ore_1" and "Ore_2".
                    Dim Key = xr.Get_Lang(xr.Wares(Balance_Item.Ware.Id).Name)
                    If BalanceByName.ContainsKey(Key) Then
                        Dim Minus = 1
                        Do
                            Key = xr.Get_Lang(xr.Wares(Balance_Item.Ware.Id).Name) + "_" + CStr(Minus)
                            Minus += 1
                        Loop Until Not BalanceByName.ContainsKey(Key)
                    End If
                    BalanceByName.Add(key:=Key, value:=Balance_Item)
                Next
                balance = New Collection

                For Each kvT In BalanceByName
                    balance.Add(kvT.Value, kvT.Value.Ware.Id)
                Next
        End Select
    End Sub

    ''' <summary>
    ''' These three filters and SelectedTime have separate _Ware counterparts below with the same
    ''' defaults; set each set on its own.
    ''' </summary>
    Public WithUserStations As Boolean = True

    Public WithNPCStations As Boolean = True

    Public BalanceByOffers As Boolean = False

    Public SelectedWareTime As SelectedTimes = SelectedTimes.Hour 'âûáðàííîå âðåìÿ

    Public WithUserStations_Ware As Boolean = True

    Public WithNPCStations_Ware As Boolean = True

    Public BalanceByOffers_Ware As Boolean = False

    Function GetStorageTypeName(mType As String) As String 'ôóíêöèÿ ïåðåâîäèò òèï õðàíèëèùà íà ðåçóëüòèðóþùåì ÿçûêå

        Dim str = mType
        Dim str0 = ""
        Dim pos = 0
        Dim res = ""

        ' "container bulk" becomes the name for container, then "/", then the name for bulk. A
        ' type without a space is looked up once, directly.
        If InStr(str, " ") <> 0 Then 'ìíîãî ïîäòèïîâ
            Do While Len(str) <> 0
                pos = InStr(str, " ")
                If pos > 0 Then
                    str0 = Mid(str, 1, pos - 1)
                    str = Mid(str, pos + 1)
                Else
                    str0 = str
                    str = ""
                End If
                ' A separator is added only between names, never before the first.
                If Len(res) > 0 Then res += "/"
                res += xr.Get_Lang(xr.AddInfo(str0).Name)
            Loop
        Else

            res = xr.Get_Lang(xr.AddInfo(mType).Name) 'îäèí òèï
        End If

        GetStorageTypeName = res
    End Function

    ''' <summary>
    ''' Recurses depth-first through every child. The current Text is used as the lookup key, so
    ''' running this twice on the same control looks up already translated text.
    ''' </summary>
    Sub SetLocalization(Control As Control) 'ïåðåâåñòè ýëåìåíò íà ÿçûê

        ' Only these control types get their Text translated; an empty Text is skipped.
        If TypeOf Control Is Label Or TypeOf Control Is Button Or TypeOf Control Is CheckBox Or TypeOf Control Is TextBox Or TypeOf Control Is TabPage Or TypeOf Control Is GroupBox Or TypeOf Control Is RadioButton Then
            If Len(Control.Text) <> 0 Then Control.Text = xr.Localize.Text(Control.Text)
        End If

        ' A non-empty Tag is treated as a key, and its translation is set as the control's tooltip
        ' on Form_Main.ToolTip1.
        If Len(Control.Tag) <> 0 Then
            Form_Main.ToolTip1.SetToolTip(Control, xr.Localize.Text(CStr(Control.Tag)))
        End If

        If Control.HasChildren Then
            For Each tControl As Control In Control.Controls
                SetLocalization(tControl)
            Next
        End If

    End Sub

End Module
