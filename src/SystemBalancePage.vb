''' <summary>
''' Displays, for one complex and a chosen universe region, a ware balance split into economies,
''' weapons, drones and ships. It also offers a time selector whose cycle is taken from the
''' complex's production time. Both Complex and UniverseItem must be set before Refresh shows
''' anything; each setter, the selector's change event and the complex's Changed event trigger
''' Refresh. Refresh fetches the region's balances as debits, then merges the complex's own balances
''' in as credits keyed by ware Id, and hands each group to its section control. SetLocalization
''' should run before Complex is assigned, because SetComplexTimes reads the caption texts it fills.
''' </summary>
Public Class SystemBalancePage

#Region "Members"

    ''' <summary>
    ''' Declared WithEvents so mComplex_Changed fires for whichever complex is currently assigned;
    ''' swapping the field unhooks the old one automatically.
    ''' </summary>
    Private WithEvents mComplex As user_complex = Nothing

    ''' <summary>
    ''' Filled only by SetLocalization; until then the cycle entry of the time selector starts with
    ''' an empty caption.
    ''' </summary>
    Private mCycleText As String = ""
    Private mHourText As String = ""

    ''' <summary>
    ''' Declared without a type, so it is Object and every member access on it is late-bound;
    ''' Refresh relies on it holding a galaxy, cluster, sector or zone.
    ''' </summary>
    Private mUniverseItem = Nothing
    ''' <summary>
    ''' Passed straight through to the balance calculations of both the region and the complex in
    ''' Refresh.
    ''' </summary>
    Private mOnlyProducingFabrics As Boolean = True
    Private mCheckReputation As Boolean = False

#End Region

#Region "Constructor"

    Public Sub New()

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
        Me.Font = SystemFonts.DialogFont
    End Sub

#End Region

#Region "Properties"

#Region "  Complex"

    ''' <summary>
    ''' Setting a non-null complex rebuilds the time selector entries first, so the Refresh that
    ''' follows reads a cycle that matches this complex. Assigning Nothing does neither, and the
    ''' sections keep their previous content.
    ''' </summary>
    Public Property Complex() As user_complex
        Get
            Return Me.mComplex
        End Get
        Set(ByVal value As user_complex)
            Me.mComplex = value
            If IsNothing(Me.mComplex) = False Then
                Me.SetComplexTimes()
                Me.Refresh()
            End If
        End Set
    End Property

#End Region

#Region "  OnlyProducingFabrics"

    ''' <summary>
    ''' Recomputes immediately only while the page is visible; a hidden page picks the new filter up
    ''' on its next Refresh.
    ''' </summary>
    Public Property OnlyProducingFabrics() As Boolean
        Get
            Return Me.mOnlyProducingFabrics
        End Get
        Set(ByVal value As Boolean)
            Me.mOnlyProducingFabrics = value
            If Me.Visible Then Me.Refresh()
        End Set
    End Property

#End Region

#Region "  CheckReputation"

    ''' <summary>
    ''' Changing this does not refresh; the flag is only read when Refresh next runs.
    ''' </summary>
    Public Property CheckReputation() As Boolean
        Get
            Return Me.mCheckReputation
        End Get
        Set(ByVal value As Boolean)
            Me.mCheckReputation = value
        End Set
    End Property

#End Region

#Region "UniverseItem"

    ''' <summary>
    ''' Only the four region types are kept; any other object clears the item to Nothing. Passing an
    ''' item that Equals the current one leaves it untouched, yet Refresh still runs at the end in
    ''' every case, including when Nothing is assigned.
    ''' </summary>
    Public Property UniverseItem()
        Get
            Return Me.mUniverseItem
        End Get
        Set(ByVal value)
            If IsNothing(value) = False Then
                If IsNothing(Me.mUniverseItem) = False Then
                    If Me.mUniverseItem.Equals(value) = False Then
                        If TypeOf value Is xr_universe_galaxy Then
                            Me.mUniverseItem = value
                        ElseIf TypeOf value Is xr_universe_cluster Then
                            Me.mUniverseItem = value
                        ElseIf TypeOf value Is xr_universe_sector Then
                            Me.mUniverseItem = value
                        ElseIf TypeOf value Is xr_universe_zone Then
                            Me.mUniverseItem = value
                        Else
                            Me.mUniverseItem = Nothing
                        End If
                    End If
                Else
                    If TypeOf value Is xr_universe_galaxy Then
                        Me.mUniverseItem = value
                    ElseIf TypeOf value Is xr_universe_cluster Then
                        Me.mUniverseItem = value
                    ElseIf TypeOf value Is xr_universe_sector Then
                        Me.mUniverseItem = value
                    ElseIf TypeOf value Is xr_universe_zone Then
                        Me.mUniverseItem = value
                    Else
                        Me.mUniverseItem = Nothing
                    End If
                End If
            Else
                Me.mUniverseItem = Nothing
            End If

            Me.Refresh()
        End Set
    End Property

#End Region

#End Region

#Region "Methods"

    ''' <summary>
    ''' Offers two time choices: the formatted hour text and an entry for the complex's production
    ''' cycle, captioned with the localized cycle text plus the cycle length in brackets, such as
    ''' "Cycle (1h 30m)" for a 5400-second cycle if FormatTime renders it that way. The remaining -1
    ''' and empty-string arguments are passed through as given.
    ''' </summary>
    Private Sub SetComplexTimes()
        If IsNothing(Me.mComplex) = False Then
            Dim textCycle As String = Me.mCycleText & " (" & user.FormatTime(Me.mComplex.ProductionTime(True)) & ")"
            Me.TimeSelector.SetTimes(-1, "", Me.mHourText, Me.mComplex.ProductionTime(True), textCycle, -1)
        End If
    End Sub

    ''' <summary>
    ''' Does nothing unless both a complex and a universe item are set. The selected time is used
    ''' both as the calculation period and as each section's Factor.
    ''' </summary>
    Public Overrides Sub Refresh()

        If Not (IsNothing(Me.mComplex) Or IsNothing(Me.mUniverseItem)) Then
            Dim selectedCycle As Integer = Me.TimeSelector.CurrentTime

            Dim balanceEconomies, balanceDrones, balanceShips, balanceWeapons As Collection

            balanceEconomies = Nothing
            balanceWeapons = Nothing
            balanceShips = Nothing
            balanceDrones = Nothing

            Dim balancesEconomies, balancesDrones, balancesShips, balancesWeapons As Collection
            balancesEconomies = Nothing
            balancesWeapons = Nothing
            balancesShips = Nothing
            balancesDrones = Nothing

            ' The region helpers fill the four collections ByRef; note their argument order is
            ' economies, weapons, drones, ships, unlike the declaration order above. A region type
            ' outside the four leaves all of them Nothing.
            If TypeOf Me.mUniverseItem Is xr_universe_galaxy Then
                user.Galaxy_Balances(CType(mUniverseItem, xr_universe_galaxy), selectedCycle, True, True, mCheckReputation, balancesEconomies, balancesWeapons, balancesDrones, balancesShips, False, Me.mOnlyProducingFabrics, "")
            ElseIf TypeOf Me.mUniverseItem Is xr_universe_cluster Then
                user.Cluster_Balances(CType(mUniverseItem, xr_universe_cluster), selectedCycle, True, True, mCheckReputation, balancesEconomies, balancesWeapons, balancesDrones, balancesShips, False, Me.mOnlyProducingFabrics, "")
            ElseIf TypeOf Me.mUniverseItem Is xr_universe_sector Then
                user.Sector_Balances(CType(mUniverseItem, xr_universe_sector), selectedCycle, True, True, mCheckReputation, balancesEconomies, balancesWeapons, balancesDrones, balancesShips, False, Me.mOnlyProducingFabrics, "")
            ElseIf TypeOf Me.mUniverseItem Is xr_universe_zone Then
                user.Zone_Balances(CType(mUniverseItem, xr_universe_zone), selectedCycle, True, True, mCheckReputation, balancesEconomies, balancesWeapons, balancesDrones, balancesShips, False, Me.mOnlyProducingFabrics, "")
            End If

            ' Each region entry is copied into a fresh item whose Debit holds the region's
            ' balance, keyed by ware Id so the complex's values can be matched below. A collection
            ' is created only when at least one entry exists, so an empty group stays Nothing and
            ' its section is hidden later. A ware Id that repeats within one source makes
            ' Collection.Add throw.
            If IsNothing(balancesEconomies) = False Then
                For Each balanceItem As user_balance_item In balancesEconomies
                    If balanceEconomies Is Nothing Then balanceEconomies = New Collection
                    balanceEconomies.Add(New user_balance_item() With {.Ware = balanceItem.Ware, .Time = selectedCycle, .Debit = balanceItem.Balance}, balanceItem.Ware.Id)
                Next
            End If

            If IsNothing(balancesWeapons) = False Then
                For Each balanceItem As user_balance_item In balancesWeapons
                    If balanceWeapons Is Nothing Then balanceWeapons = New Collection
                    balanceWeapons.Add(New user_balance_item() With {.Ware = balanceItem.Ware, .Time = selectedCycle, .Debit = balanceItem.Balance}, balanceItem.Ware.Id)
                Next
            End If

            If IsNothing(balancesDrones) = False Then
                For Each balanceItem As user_balance_item In balancesDrones
                    If balanceDrones Is Nothing Then balanceDrones = New Collection
                    balanceDrones.Add(New user_balance_item() With {.Ware = balanceItem.Ware, .Time = selectedCycle, .Debit = balanceItem.Balance}, balanceItem.Ware.Id)
                Next
            End If
            If IsNothing(balancesShips) = False Then
                For Each balanceItem As user_balance_item In balancesShips
                    If balanceShips Is Nothing Then balanceShips = New Collection
                    balanceShips.Add(New user_balance_item() With {.Ware = balanceItem.Ware, .Time = selectedCycle, .Debit = balanceItem.Balance}, balanceItem.Ware.Id)
                Next
            End If

            balancesEconomies = Nothing
            balancesWeapons = Nothing
            balancesDrones = Nothing
            balancesShips = Nothing

            Dim balancesNewEconomies As Collection = Nothing
            Dim balancesNewWeapons As Collection = Nothing
            Dim balancesNewDrones As Collection = Nothing
            Dim balancesNewShips As Collection = Nothing

            ' Balances for the assigned complex are returned in the same four groups, using the
            ' same cycle and fabric filter as the region call.
            user.Complex_Balances_ForNew(Me.mUniverseItem, selectedCycle, balancesNewEconomies, balancesNewWeapons, balancesNewDrones, balancesNewShips, Me.mOnlyProducingFabrics)

            ' Lookup by ware Id either finds the region entry and sets its Credit, or throws. It
            ' throws when the key is absent or when the group collection is still Nothing. The
            ' Catch then adds a credit-only entry, creating the collection if needed. Example:
            ' region balance -5 for a ware yields Debit -5; a complex balance of 3 for the same
            ' ware sets Credit 3 on that item; a ware seen only in the complex gets Credit 3 and a
            ' default Debit.
            If IsNothing(balancesNewEconomies) = False Then
                For Each balanceItem As user_balance_item In balancesNewEconomies
                    Try
                        CType(balanceEconomies.Item(balanceItem.Ware.Id), user_balance_item).Credit = balanceItem.Balance
                    Catch ex As Exception
                        If balanceEconomies Is Nothing Then balanceEconomies = New Collection
                        balanceEconomies.Add(New user_balance_item() With {.Ware = balanceItem.Ware, .Time = selectedCycle, .Credit = balanceItem.Balance}, balanceItem.Ware.Id)
                    End Try
                Next
            End If

            ' Same debit/credit merge as for economies, applied to weapons.
            If IsNothing(balancesNewWeapons) = False Then
                For Each balanceItem As user_balance_item In balancesNewWeapons
                    Try
                        CType(balanceWeapons.Item(balanceItem.Ware.Id), user_balance_item).Credit = balanceItem.Balance
                    Catch ex As Exception
                        If balanceWeapons Is Nothing Then balanceWeapons = New Collection
                        balanceWeapons.Add(New user_balance_item() With {.Ware = balanceItem.Ware, .Time = selectedCycle, .Credit = balanceItem.Balance}, balanceItem.Ware.Id)
                    End Try
                Next
            End If

            ' Same merge for drones.
            If IsNothing(balancesNewDrones) = False Then
                For Each balanceItem As user_balance_item In balancesNewDrones
                    Try
                        CType(balanceDrones.Item(balanceItem.Ware.Id), user_balance_item).Credit = balanceItem.Balance
                    Catch ex As Exception
                        If balanceDrones Is Nothing Then balanceDrones = New Collection
                        balanceDrones.Add(New user_balance_item() With {.Ware = balanceItem.Ware, .Time = selectedCycle, .Credit = balanceItem.Balance}, balanceItem.Ware.Id)
                    End Try
                Next
            End If

            ' Same merge for ships.
            If IsNothing(balancesNewShips) = False Then
                For Each balanceItem As user_balance_item In balancesNewShips
                    Try
                        CType(balanceShips.Item(balanceItem.Ware.Id), user_balance_item).Credit = balanceItem.Balance
                    Catch ex As Exception
                        If balanceShips Is Nothing Then balanceShips = New Collection
                        balanceShips.Add(New user_balance_item() With {.Ware = balanceItem.Ware, .Time = selectedCycle, .Credit = balanceItem.Balance}, balanceItem.Ware.Id)
                    End Try
                Next
            End If

            balancesNewEconomies = Nothing
            balancesNewWeapons = Nothing
            balancesNewDrones = Nothing
            balancesNewShips = Nothing

            ' The selector's visibility follows only the economies group; it stays visible even
            ' when weapons, drones or ships alone are empty.
            Me.TimeSelector.Visible = IsNothing(balanceEconomies) = False

            ' A group that received no entries from either source hides its section instead of
            ' showing an empty list.
            If IsNothing(balanceEconomies) = False Then
                With Me.Economies
                    .Factor = selectedCycle
                    .Balance = balanceEconomies
                    .Visible = True
                End With
            Else
                Me.Economies.Visible = False
            End If

            If IsNothing(balanceWeapons) = False Then
                With Me.Weapons
                    .Factor = selectedCycle
                    .Balance = balanceWeapons
                    .Visible = True
                End With
            Else
                Me.Weapons.Visible = False
            End If

            If IsNothing(balanceDrones) = False Then
                With Me.Drones
                    .Factor = selectedCycle
                    .Balance = balanceDrones
                    .Visible = True
                End With
            Else
                Me.Drones.Visible = False
            End If

            If IsNothing(balanceShips) = False Then
                With Me.Ships
                    .Factor = selectedCycle
                    .Balance = balanceShips
                    .Visible = True
                End With
            Else
                Me.Ships.Visible = False
            End If

            balanceEconomies = Nothing
            balanceWeapons = Nothing
            balanceDrones = Nothing
            balanceShips = Nothing

        End If

    End Sub

    ''' <summary>
    ''' A new time choice changes both the calculation period and the Factor, so every group is
    ''' recomputed.
    ''' </summary>
    Private Sub ComplexTime_SelectedTimeChanged() Handles TimeSelector.SelectedTimeChanged
        Me.Refresh()
    End Sub

    ''' <summary>
    ''' Captions and section layout only; it does not refresh the time selector. If the complex was
    ''' assigned earlier, its cycle entry keeps the old caption until Complex is set again.
    ''' </summary>
    Public Sub SetLocalization()
        Me.mCycleText = xr.Localize.Text("[6,15]")
        ' 3600 seconds formatted with the same routine used for the production-time caption, so
        ' both entries share one time format.
        Me.mHourText = user.FormatTime(3600)

        Me.TimeSelector.LabelCaption.Text = xr.Localize.Text("[2,30]:")

        ' All four sections share the same debit, credit and balance captions and show zero
        ' values. Only economies starts expanded; the other three start collapsed.
        With Me.Economies
            .LabelCaption.Text = xr.Localize.Text("[7,11]")
            .LabelDebit.Text = xr.Localize.Text("[2,11]")
            .LabelCredit.Text = xr.Localize.Text("[2,10]")
            .LabelBalance.Text = xr.Localize.Text("[2,14]")
            .ShowZeroValue = True
            .IsCollapsed = False
        End With

        With Me.Weapons
            .LabelCaption.Text = xr.Localize.Text("[7,12]")
            .LabelDebit.Text = xr.Localize.Text("[2,11]")
            .LabelCredit.Text = xr.Localize.Text("[2,10]")
            .LabelBalance.Text = xr.Localize.Text("[2,14]")
            .ShowZeroValue = True
            .IsCollapsed = True
        End With

        With Me.Drones
            .LabelCaption.Text = xr.Localize.Text("[7,13]")
            .LabelDebit.Text = xr.Localize.Text("[2,11]")
            .LabelCredit.Text = xr.Localize.Text("[2,10]")
            .LabelBalance.Text = xr.Localize.Text("[2,14]")
            .ShowZeroValue = True
            .IsCollapsed = True
        End With

        With Me.Ships
            .LabelCaption.Text = xr.Localize.Text("[7,14]")
            .LabelDebit.Text = xr.Localize.Text("[2,11]")
            .LabelCredit.Text = xr.Localize.Text("[2,10]")
            .LabelBalance.Text = xr.Localize.Text("[2,14]")
            .ShowZeroValue = True
            .IsCollapsed = True
        End With

    End Sub

    ''' <summary>
    ''' Any change reported by the complex recomputes the balances but leaves the time selector
    ''' entries unchanged, so a changed production time is not reflected in the cycle choice.
    ''' </summary>
    Private Sub mComplex_Changed(ByVal Complex As user_complex) Handles mComplex.Changed
        Me.Refresh()
    End Sub

#End Region

End Class
