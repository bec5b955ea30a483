''' <summary>
''' Shows the production balance (economy, weapons, drones, ships) for a zone, sector, cluster or
''' galaxy passed in through UniverseItem. Load localizes the captions, seeds the option controls
''' from the shared user_interface settings while the mCanChangeValue guard is down, and then calls
''' SetBalance. SetBalance reads the selected time and options, calls the user.*_Balances routine
''' that matches the item's runtime type, and puts each returned collection into its panel. Every
''' option change calls SetBalance again. Ctrl+C copies the balance panel to the clipboard as a
''' picture.
''' </summary>
Public Class Form_Balance
  ''' <summary>
  ''' Guard flag: while False, the guarded change handlers neither write to user_interface nor call
  ''' SetBalance, so setting controls from code during Load does not trigger repeated recalculation.
  ''' </summary>
  Private mCanChangeValue As Boolean = True
  ''' <summary>
  ''' Stays 0 unless Form_Main has a selected complex when the form loads.
  ''' </summary>
  Private complexTime As Integer = 0

  ''' <summary>
  ''' Must be set before the form is shown. It is late-bound, and only the zone, sector, cluster and
  ''' galaxy types get a caption or balances.
  ''' </summary>
  Public UniverseItem As Object = Nothing
  ''' <summary>
  ''' Holds the latest clipboard snapshot and is replaced on every Ctrl+C.
  ''' </summary>
  Private memoryImage As Bitmap

  Private Sub Form_Balance_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
    ' = binds tighter than And, so this reads as Control held And (key is C).
    If e.Control And e.KeyCode = Keys.C Then
      Dim control As Control = Me.Panel_Balance

      Clipboard.Clear()

      If Not IsNothing(control) Then
        ' This Graphics is used only so that the bitmap takes on the screen's resolution.
        Dim g As Graphics = control.CreateGraphics()
        Dim s As Size = control.ClientSize

        memoryImage = New Bitmap(s.Width, s.Height, g)
        Dim mg As Graphics = Graphics.FromImage(memoryImage)

        Dim r As Rectangle = control.ClientRectangle
        Dim fr As Rectangle = control.RectangleToScreen(r)

        ' Copies the pixels now on screen inside the panel's screen rectangle. Any window
        ' overlapping the panel at that moment ends up in the image.
        mg.CopyFromScreen(fr.X, fr.Y, 0, 0, s)

        Clipboard.SetImage(memoryImage)

        mg.Dispose()

        ' Marks the key as consumed so that Ctrl+C gets no further handling.
        e.Handled = True
      End If
    End If
  End Sub

  Private Sub Form_Balance_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
    Me.Font = SystemFonts.DialogFont

    Me.Cursor = Cursors.WaitCursor
    Form_Main.Cursor = Cursors.WaitCursor

    ' Close only asks the form to close; the rest of Load still runs after this line.
    If IsNothing(Me.UniverseItem) Then Me.Close()

    If Not Form_Main.SelectedComplex Is Nothing Then Me.complexTime = Form_Main.SelectedComplex.ProductionTime(True)

    '-------------------------------------------------------------------------
    Me.GroupBox_Parameters.Text = Localize.Text("[2,27]:")

    With Me.Economies
      .LabelCaption.Text = Localize.Text("[7,11]")
      .LabelDebit.Text = Localize.Text("[7,15]")
      .LabelCredit.Text = Localize.Text("[7,16]")
      .LabelBalance.Text = Localize.Text("[7,17]")
      ' Economy starts expanded and the three other categories start collapsed.
      .IsCollapsed = False
    End With
    With Me.Weapons
      .LabelCaption.Text = Localize.Text("[7,12]")
      .LabelDebit.Text = Localize.Text("[7,15]")
      .LabelCredit.Text = Localize.Text("[7,16]")
      .LabelBalance.Text = Localize.Text("[7,17]")
      .IsCollapsed = True
    End With
    With Me.Drones
      .LabelCaption.Text = Localize.Text("[7,13]")
      .LabelDebit.Text = Localize.Text("[7,15]")
      .LabelCredit.Text = Localize.Text("[7,16]")
      .LabelBalance.Text = Localize.Text("[7,17]")
      .IsCollapsed = True
    End With
    With Me.Ships
      .LabelCaption.Text = Localize.Text("[7,14]")
      .LabelDebit.Text = Localize.Text("[7,15]")
      .LabelCredit.Text = Localize.Text("[7,16]")
      .LabelBalance.Text = Localize.Text("[7,17]")
      .IsCollapsed = True
    End With

    Me.SystemTime.LabelCaption.Text = Localize.Text("[2,30]:")
    Me.SystemTime.LabelCaption.Font = Me.Font

    With Me.Check_AllFabrics
      .Text = Localize.Text("[7,80]")
    End With

    With Me.Check_Offers
      .Text = Localize.Text("[7,79]")
    End With

    With Me.Check_Reputation
      .Text = Localize.Text("[7,89]")
    End With

    ' The combo's Tag holds the localization key for its tooltip.
    Me.ToolTip1.SetToolTip(Me.Combo_OfferFilter, Localize.Text(Me.Combo_OfferFilter.Tag))

    ' Guard lowered so that choosing the first filter entry does not call SetBalance before setup
    ' is finished.
    Me.mCanChangeValue = False
    Me.Combo_OfferFilter.SelectedIndex = 0
    Me.mCanChangeValue = True

    With Me.UniverseItem
      Me.mCanChangeValue = False
      ' Members of UniverseItem are resolved at run time, because it is typed as Object.
      Me.Check_WithNPCStations.Text = Localize.Text("[2,28]: ") & .NPCStationsCount
      Me.Check_WithNPCStations.Checked = user_interface.WithNPCStations
      Me.Check_WithUserStations.Text = Localize.Text("[2,29]: ") & .ExistsStationsCount
      Me.Check_WithUserStations.Enabled = .HasExistsStations
      ' When the item has no stations of its own, the box is forced off and disabled. The stored
      ' user_interface.WithUserStations value stays as it was, and SetBalance reads that stored
      ' value, not this box.
      If .HasExistsStations Then Me.Check_WithUserStations.Checked = user_interface.WithUserStations Else Me.Check_WithUserStations.Checked = False
      Me.mCanChangeValue = True
    End With
    '-------------------------------------------------------------------------

    If TypeOf (Me.UniverseItem) Is xr_universe_zone Then
      ' All four branches set the caption the same way; an item of any other type keeps the
      ' designer caption.
      Me.Text = xr.Get_Lang(Me.UniverseItem.Name)
    ElseIf TypeOf (Me.UniverseItem) Is xr_universe_sector Then
      Me.Text = xr.Get_Lang(Me.UniverseItem.Name)
    ElseIf TypeOf (Me.UniverseItem) Is xr_universe_cluster Then
      Me.Text = xr.Get_Lang(Me.UniverseItem.Name)
    ElseIf TypeOf (Me.UniverseItem) Is xr_universe_galaxy Then
      Me.Text = xr.Get_Lang(Me.UniverseItem.Name)
    End If

    ' Standard galaxies cannot use offers, so offer mode and its filter are switched off.
    If Form_Main.SelectedUniverse.Galaxy.IsStandartGalaxy Then
      Me.Check_Offers.Checked = False
      Me.Check_Offers.Enabled = False
      Me.Combo_OfferFilter.Enabled = False
    Else
      Me.Check_Offers.Enabled = True
    End If

    Me.SetBalance()
  End Sub

  Private Sub SetBalance()
    Me.Cursor = Cursors.WaitCursor
    Form_Main.Cursor = Cursors.WaitCursor

    With Me.SystemTime
      ' Resets the time selector, passing the text user.FormatTime makes from 3600, and then reads
      ' back its CurrentTime. That value drives the calculation and becomes each panel's Factor.
      .SetTimes(-1, "", user.FormatTime(3600), 0, "", -1)
      Dim time As Integer = .CurrentTime

      ' The balance routines fill these by reference. Any that stays Nothing, including all four
      ' when the item type matches no branch, hides its panel below.
      Dim economy As Collection = Nothing
      Dim weapons As Collection = Nothing
      Dim drones As Collection = Nothing
      Dim ships As Collection = Nothing

      Dim offer As Boolean = Me.Check_Offers.Checked
      ' Unless all factories are requested, durationless is True.
      Dim durationless As Boolean = Not Me.Check_AllFabrics.Checked
      Dim filter As String = Me.Combo_OfferFilter.SelectedItem

      If TypeOf (Me.UniverseItem) Is xr_universe_zone Then
        user.Zone_Balances(CType(Me.UniverseItem, xr_universe_zone), time, user_interface.WithUserStations, user_interface.WithNPCStations, Me.Check_Reputation.Checked, economy, weapons, drones, ships, offer, durationless, filter)
      ElseIf TypeOf (Me.UniverseItem) Is xr_universe_sector Then
        user.Sector_Balances(CType(Me.UniverseItem, xr_universe_sector), time, user_interface.WithUserStations, user_interface.WithNPCStations, Me.Check_Reputation.Checked, economy, weapons, drones, ships, offer, durationless, filter)
      ElseIf TypeOf (Me.UniverseItem) Is xr_universe_cluster Then
        user.Cluster_Balances(CType(Me.UniverseItem, xr_universe_cluster), time, user_interface.WithUserStations, user_interface.WithNPCStations, Me.Check_Reputation.Checked, economy, weapons, drones, ships, offer, durationless, filter)
      ElseIf TypeOf (Me.UniverseItem) Is xr_universe_galaxy Then
        user.Galaxy_Balances(CType(Me.UniverseItem, xr_universe_galaxy), time, user_interface.WithUserStations, user_interface.WithNPCStations, Me.Check_Reputation.Checked, economy, weapons, drones, ships, offer, durationless, filter)
      End If

      ' The time selector is shown only when there is an economy balance.
      If Not IsNothing(economy) Then
        Me.SystemTime.Visible = True
        With Me.Economies
          ' Each panel is hidden while its Factor and Balance are replaced, and shown again
          ' afterwards.
          .Visible = False
          .Factor = time
          .Balance = economy
          .Visible = True
        End With
      Else
        Me.SystemTime.Visible = False
        Me.Economies.Visible = False
      End If

      If Not IsNothing(weapons) Then
        With Me.Weapons
          .Visible = False
          .Factor = time
          .Balance = weapons
          .Visible = True
        End With
      Else
        Me.Weapons.Visible = False
      End If

      If Not IsNothing(drones) Then
        With Me.Drones
          .Visible = False
          .Factor = time
          .Balance = drones
          .Visible = True
        End With
      Else
        Me.Drones.Visible = False
      End If

      If Not IsNothing(ships) Then
        With Me.Ships
          .Visible = False
          .Factor = time
          .Balance = ships
          .Visible = True
        End With
      Else
        Me.Ships.Visible = False
      End If
    End With

    Me.Cursor = Cursors.Default
    Form_Main.Cursor = Cursors.Default
  End Sub

  ''' <summary>
  ''' Changing the time rebuilds every balance.
  ''' </summary>
  Private Sub SystemTime_SelectedTimeChanged() Handles SystemTime.SelectedTimeChanged
    Me.SetBalance()
  End Sub

  ''' <summary>
  ''' The choice is stored in the shared settings first, because SetBalance reads user_interface
  ''' rather than the check box.
  ''' </summary>
  Private Sub Check_WithUserStations_CheckedChanged(sender As Object, e As EventArgs) Handles Check_WithUserStations.CheckedChanged
    If Me.mCanChangeValue Then
      user_interface.WithUserStations = Me.Check_WithUserStations.Checked
      Me.SetBalance()
    End If
  End Sub

  Private Sub Check_WithNPCStations_CheckedChanged(sender As Object, e As EventArgs) Handles Check_WithNPCStations.CheckedChanged
    If Me.mCanChangeValue Then
      user_interface.WithNPCStations = Me.Check_WithNPCStations.Checked
      Me.SetBalance()
    End If
  End Sub

  Private Sub Check_Offers_CheckedChanged(sender As Object, e As EventArgs) Handles Check_Offers.CheckedChanged
    ' Offer mode disables the time selector and the all-factories option and enables the filter.
    ' This handler ignores the guard flag, so it also runs when the box is changed from code.
    Me.SystemTime.Enabled = Not Me.Check_Offers.Checked
    Me.Check_AllFabrics.Enabled = Not Me.Check_Offers.Checked

    Me.Combo_OfferFilter.Enabled = Me.Check_Offers.Checked

    Me.SetBalance()
  End Sub

  Private Sub Combo_OfferFilter_SelectedIndexChanged(sender As Object, e As EventArgs) Handles Combo_OfferFilter.SelectedIndexChanged
    ' The guard keeps the initial selection made in Load from recalculating early.
    If Me.mCanChangeValue Then Me.SetBalance()
  End Sub

  Private Sub Check_AllFabrics_CheckedChanged(sender As Object, e As EventArgs) Handles Check_AllFabrics.CheckedChanged
    If Me.mCanChangeValue Then Me.SetBalance()
  End Sub

  Private Sub CheckReputation_CheckedChanged(sender As Object, e As EventArgs) Handles Check_Reputation.CheckedChanged
    If Me.mCanChangeValue Then Me.SetBalance()
  End Sub
End Class
