''' <summary>
''' StationBalancePage Class
''' </summary>
Public Class StationBalancePage

 ''' <summary>
 ''' Station
 ''' </summary>
 Private WithEvents mStation As user_station = Nothing



 ''' <summary>
 ''' Initializes page
 ''' </summary>
 Public Sub New()

  ' Dieser Aufruf ist für den Designer erforderlich.
  InitializeComponent()

  ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
  Me.Font = SystemFonts.DialogFont

 End Sub

 ''' <summary>
 ''' Station for page
 ''' </summary>
 ''' <value>user_station</value>
 ''' <returns>user_station</returns>
 Public Property Station() As user_station
  Get
   Return mStation
  End Get
  Set(ByVal value As user_station)
   ' Assigning a station marks its page as stale, fills the time selector from that station, then
   ' calls Refresh so RefreshStation rebuilds every panel; assigning Nothing leaves the panels as
   ' they were.
   mStation = value
   If mStation IsNot Nothing Then
    mStation.NeedRefreshPage = True
    SetStationTimes()
    Me.Refresh()
   End If
  End Set
 End Property

 Dim mComplexText As String = ""

 Dim mCycleText As String = ""

 Dim mComplexTime As Integer = 0

 Public Property ComplexTime() As Integer
  Get
   Return mComplexTime
  End Get
  Set(ByVal value As Integer)
   mComplexTime = value

  End Set
 End Property


 ''' <summary>
 ''' The hour caption and the own-time caption are filled by SetLocalization, so SetStationTimes
 ''' gives the selector empty captions if a station is assigned before localization runs.
 ''' </summary>
 Dim mHourText As String = ""

 Dim mOtherText As String = ""

 ''' <summary>
 ''' Sets station times
 ''' </summary>
 Private Sub SetStationTimes()
  If Not IsNothing(mStation) Then
   ' The caption for the station's own production time is the localized label followed by that
   ' time in parentheses, formatted by user.FormatTime.
   Dim mCurrentText As String = mOtherText & " (" & user.FormatTime(mStation.ProductionTime(True)) & ")"
   ' The selector gets the one-hour caption and the station's production time with its caption;
   ' every other value passed here is fixed.
   TimeSelector.SetTimes( _
       -1, _
       "", _
       mHourText, _
       mStation.ProductionTime(True), _
       mCurrentText, _
       -1)
  End If

 End Sub

 ''' <summary>
 ''' The default is True. The value is passed to Balance_New, Productions and Resources, so changing
 ''' it changes which wares the balance, products and resources panels all cover.
 ''' </summary>
 Dim mOnlyProducingFabrics As Boolean = True

 Public Property OnlyProducingFabrics() As Boolean
  Get
   Return mOnlyProducingFabrics
  End Get
  Set(ByVal value As Boolean)
   mOnlyProducingFabrics = value
   ' While the page is hidden only the field changes, and the new filter shows at the next rebuild
   ' that runs with NeedRefreshPage set.
   If Me.Visible Then
    If Not mStation Is Nothing Then
     mStation.NeedRefreshPage = True
    End If
    Me.Refresh()
   End If
  End Set
 End Property


 ''' <summary>
 ''' Refreshes page
 ''' </summary>
 Public Overrides Sub Refresh()
  ' Panels are rebuilt only when the station has flagged its page as stale, and RefreshStation
  ' clears that flag, so repeated Refresh calls only repaint the base control.
  If Not mStation Is Nothing Then
   If mStation.NeedRefreshPage Then
    RefreshStation()
   End If
  End If
  MyBase.Refresh()
 End Sub


 ''' <summary>
 ''' This requires mStation to be non-null. TimeSelector.CurrentTime is read once below, so the
 ''' balance, products and resources all scale by the same time factor.
 ''' </summary>
 Private Sub RefreshStation()
  StationName.ItemText = mStation.Name

  With Me.StationLocation
   ' A station with no Buildcon has no location, so the fixed localized caption is shown and the
   ' delete link is hidden.
   If IsNothing(Station.Buildcon) Then
    .LabelLocation.Text = Localize.Text("[5,23]")
    .LabelDelete.Visible = False
   Else
    .LabelLocation.Text = _
     Get_Lang(mStation.Cluster.Name) & " > " & _
     Get_Lang(mStation.Sector.Name) & " > " & _
     Get_Lang(mStation.Zone.Name)
    ' The delete link appears only for a placed station whose Exists is False.
    If Not mStation.Exists Then
     .LabelDelete.Visible = True
    Else
     .LabelDelete.Visible = False
    End If
   End If
  End With

  ' TradesControl
  Dim TradeCollection As Collection = mStation.TradeWares
  ' A null trade collection hides the trades panel instead of clearing it.
  If Not TradeCollection Is Nothing Then
   With Me.TradesControl
   .Station = Me.mStation
   .Trades = TradeCollection
   .Visible = True
   .BringToFront()
   End With
  Else
   TradesControl.Visible = False
  End If


  ' TimeSelector
  Dim mTime As Integer = TimeSelector.CurrentTime

  ' Balance
  Dim enBalance As Collection = _
   mStation.Balance_New( _
    mTime, _
    False, _
    mOnlyProducingFabrics)
  Dim BalanceVisible As Boolean
  ' A count is never negative, so these two cases cover every value. An empty balance hides the
  ' time selector, the balance panel and, further down, the total price.
  Select Case enBalance.Count
   Case Is > 0
    BalanceVisible = True
   Case 0
    BalanceVisible = False
  End Select
  TimeSelector.Visible = BalanceVisible
  With Balance
   .Factor = mTime
   .Balance = enBalance
   .Visible = BalanceVisible
  End With

  ' CargoVolumes
  Dim Volumes = New user_CargoVolumes

  ' Products
  Dim Products_SummaryPrice As Int64 = 0
  Dim Products_Collection As Collection = mStation.Productions(mOnlyProducingFabrics)
  If Not Products_Collection Is Nothing Then
   With Me.Products
    .Station = mStation
    .ProductPrice = user.UsedProductPrice
    .Factor = mTime
    .Resources = Products_Collection
    ' SummaryPrice is read only after the price mode, factor and resources are assigned, and the
    ' same value feeds the ProductsPrice panel and the total.
    Products_SummaryPrice = .SummaryPrice
    .Refresh()
    ' Products and Resources both receive the same user_CargoVolumes instance created above.
    .SetCargoVolumes(Volumes)
    .Visible = True
   End With
   With ProductsPrice
    .Price = Products_SummaryPrice
    .Refresh()
    .Visible = True
   End With
  Else
   Products.Visible = False
   ProductsPrice.Visible = False
  End If

  ' Resources
  Dim Resources_SummaryPrice As Int64 = 0
  Dim Resources_Collection As Collection = mStation.Resources(mOnlyProducingFabrics)
  If Not Resources_Collection Is Nothing Then
   With Me.Resources
    .Station = mStation
    .ProductPrice = user.UsedPrimaryResourcesPrice
    .Factor = mTime
    .Resources = Resources_Collection
    Resources_SummaryPrice = .SummaryPrice
    .Refresh()
    .SetCargoVolumes(Volumes)
    .Visible = True
   End With
   With ResourcesPrice
    .Price = Resources_SummaryPrice
    .Refresh()
    .Visible = True
   End With
  Else
   Resources.Visible = False
   ResourcesPrice.Visible = False
  End If

  ' TotalPrice
  With TotalPrice
   ' A missing group adds 0, so products summing to 5,000 with no resources give a total of 5,000.
   ' The total's visibility follows the balance, not the two price panels.
   .Price = Products_SummaryPrice + Resources_SummaryPrice
   .Refresh()
   .Visible = BalanceVisible
  End With

  ' Storage
  With Me.StoragesGroup
   If Not mStation.StoragesReserve Is Nothing Then
    .Storages = mStation.StoragesReserve
    .Refresh()
    .Visible = True
   Else
    .Visible = False
   End If
  End With


  ' Dereference
  enBalance = Nothing
  Products_Collection = Nothing
  Resources_Collection = Nothing

  ' The flag is cleared only after every panel is filled, so if a step throws, the page stays
  ' marked stale and the next Refresh tries again.
  mStation.NeedRefreshPage = False

 End Sub

 ''' <summary>
 ''' A new selected time changes every time-scaled figure, so the page is flagged stale and fully
 ''' rebuilt.
 ''' </summary>
 Private Sub StationTime_SelectedTimeChanged() Handles TimeSelector.SelectedTimeChanged
  If Not mStation Is Nothing Then
   mStation.NeedRefreshPage = True
  End If
  Me.Refresh()
 End Sub

 ''' <summary>
 ''' The chosen price mode is stored in user settings, so later rebuilds reuse it. Only the price
 ''' panels are recomputed, not the whole page.
 ''' </summary>
 Private Sub Products_PriceChanged() Handles Products.PriceChanged
  user.UsedProductPrice = _
   Products.ProductPrice
  PriceChanged()
 End Sub

 Private Sub Resources_PriceChanged() Handles Resources.PriceChanged
  user.UsedPrimaryResourcesPrice = _
   Resources.ProductPrice
  PriceChanged()
 End Sub

 ''' <summary>
 ''' Both group summaries are read back instead of recomputed, so product and resource summaries of
 ''' 1,200 and 800 give a total of 2,000.
 ''' </summary>
 Private Sub PriceChanged()

  Dim ProductPrice As Int64 = Products.SummaryPrice
  Dim ResourcePrice As Int64 = Resources.SummaryPrice
  With Me.ProductsPrice
   .Price = ProductPrice
   .Refresh()
  End With
  With Me.ResourcesPrice
   .Price = ResourcePrice
   .Refresh()
  End With
  With Me.TotalPrice
   .Price = ProductPrice + ResourcePrice
   .Refresh()
  End With

 End Sub

 ''' <summary>
 ''' Sets page's localization.
 ''' </summary>
 Public Sub SetLocalization()

  mComplexText = Localize.Text("[6,15]")
  mCycleText = Localize.Text("[6,16]")
  ' The hour caption is one hour, 3600 seconds, formatted by user.FormatTime.
  mHourText = user.FormatTime(3600)
  mOtherText = Localize.Text("[6,17]")

  StationName.LabelCaption.Text = _
   Localize.Text("[7,22]:")

  With Me.StationLocation
   .LabelCaption.Text = Localize.Text("[2,15]:")
   ' The tooltip is registered on the main form's ToolTip component, not on one owned by this
   ' page.
   My.Forms.Form_Main.ToolTip1.SetToolTip(.LabelDelete, Localize.Text("[3,37]"))
  End With

  With Me.TradesControl
   .LabelCaption.Text = xr.Get_Lang("{1002,1005}")
   .LabelAmount.Text = xr.Get_Lang("{1001,1202}")
   .LabelBuy.Text = xr.Get_Lang("{1001,2954}")
   .LabelSell.Text = xr.Get_Lang("{1001,2955}")
  End With

  With Me.TimeSelector
   .LabelCaption.Text = _
    Localize.Text("[2,30]:")
  End With

  With Balance
   .LabelCaption.Text = Localize.Text("[7,11]")
   .LabelDebit.Text = Localize.Text("[7,15]")
   .LabelCredit.Text = Localize.Text("[7,16]")
   .LabelBalance.Text = Localize.Text("[7,17]")
   ' Each time localization is applied, the balance panel is expanded and the product and resource
   ' groups are collapsed.
   .IsCollapsed = False
  End With

  With Me.Products
   .LabelCaption.Text = Localize.Text("[7,18]")
   .CreditName = Localize.Text("[99,10]")
   .LabelAmount.Text = Localize.Text("[7,20]")
   .LabelVolume.Text = Localize.Text("[7,21]")
   .PricesText = New ResourceGroup.PricesCaptionText With { _
    .User = Localize.Text("[99,11]"), _
    .Min = Localize.Text("[99,12]"), _
    .Average = Localize.Text("[99,13]"), _
    .Max = Localize.Text("[99,14]"), _
    .OnShipYard = Localize.Text("[99,15]")}
   .ResourceType = ResourceGroup.WaresType.Products
   ' Each group's price mode is restored from the user settings that the PriceChanged handlers
   ' write.
   .ProductPrice = user.UsedProductPrice
   .IsCollapsed = True
  End With
  With Me.ProductsPrice
   .LabelCaption.Text = Localize.Text("[99,16]")
   .CreditName = Localize.Text("[99,10]")
  End With

  With Me.Resources
   .LabelCaption.Text = Localize.Text("[7,19]")
   .CreditName = Localize.Text("[99,10]")
   .LabelAmount.Text = Localize.Text("[7,20]")
   .LabelVolume.Text = Localize.Text("[7,21]")
   .PricesText = New ResourceGroup.PricesCaptionText With { _
    .User = Localize.Text("[99,11]"), _
    .Min = Localize.Text("[99,12]"), _
    .Average = Localize.Text("[99,13]"), _
    .Max = Localize.Text("[99,14]"), _
    .OnShipYard = Localize.Text("[99,15]")}
   .ResourceType = ResourceGroup.WaresType.AllResources
   .ProductPrice = user.UsedPrimaryResourcesPrice
   .IsCollapsed = True
  End With
  With Me.ResourcesPrice
   .LabelCaption.Text = Localize.Text("[99,16]")
   .CreditName = Localize.Text("[99,10]")
  End With

  With Me.TotalPrice
   .LabelCaption.Text = Localize.Text("[99,17]")
   .CreditName = Localize.Text("[99,10]")
  End With

  With StoragesGroup
   .LabelCaption.Text = Localize.Text("[7,40]")
   .LabelAmount.Text = Localize.Text("[7,41]")
   .LabelReserve.Text = Localize.Text("[7,42]")
  End With

 End Sub

 ''' <summary>
 ''' Sets new name to station
 ''' </summary>
 Private Sub StationName_NameChanged() Handles StationName.NameChanged
  Dim Name As String = StationName.ItemText
  If Not IsNothing(mStation) Then
   ' The station is renamed, its tree row is flagged for refresh and the station is marked
   ' changed; this page is not rebuilt.
   mStation.Name = Name
   ' The name control already shows the new text; the tree row reads the name again.
   mStation.NeedRefreshTree = True
   mStation.HasChanged = True
  End If
 End Sub

 ''' <summary>
 ''' Sets no location for station
 ''' </summary>
 Private Sub StationLocation_DeleteLocation_Click() Handles StationLocation.DeleteLocation_Click
  If Not IsNothing(mStation) Then
   ' Clearing Buildcon removes the location. Refresh rebuilds the location panel only if the
   ' station's NeedRefreshPage is already set.
   mStation.Buildcon = Nothing
   Refresh()
  End If
 End Sub

 ''' <summary>
 ''' Ware selections from either group are forwarded as one event, so the host handles a single
 ''' source.
 ''' </summary>
 Public Event WareSelected(ByVal ware As xr_ware)
 Private Sub Products_WareSelected(ByVal ware As xr_ware) Handles Products.WareSelected
  RaiseEvent WareSelected(ware)
 End Sub

 Private Sub Resources_WareSelected(ByVal ware As xr_ware) Handles Resources.WareSelected
  RaiseEvent WareSelected(ware)
 End Sub

 Private Sub mStation_Changed(ByVal Station As XRB.user_station) Handles mStation.Changed
  ' Station changes redraw the page only while it is visible, and the panels are rebuilt only if
  ' the station has flagged its page as stale.
  If Me.Visible Then
   Refresh()
  End If
 End Sub

End Class
