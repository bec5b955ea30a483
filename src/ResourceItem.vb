''' <summary>
''' A single row control that shows one ware's scaled amount, cargo volume and price. The caller
''' assigns bp (a late-bound object exposing Ware, Amount and Time), ResourceType, ProductPrice,
''' Factor and Station, then calls Refresh. Refresh computes the amount, picks a unit price and
''' stores mPrice and mVolume, then fills the labels. Whether the row is used comes from the
''' station's secondary flags or from the user's build and upgrade flags. Toggling the checkbox
''' writes back to those flags, and clicking the price opens a dialog that can change station
''' prices. Price and Volume read zero for unused rows, so totals built from them skip such rows.
''' </summary>
Public Class ResourceItem
  Public Event ResourceClicked(ByVal ware As xr_ware)
  Public Event ResourceUsedChanged()
  Public Event PriceChanged()

  Public Sub New()

    ' Dieser Aufruf ist für den Designer erforderlich.
    InitializeComponent()

    ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
    ' Init Font:
    Me.Font = SystemFonts.DialogFont
    ' Only the amount label gets the bold variant of the dialog font.
    Dim BoldFont As New Font(Me.Font, FontStyle.Bold)
    ' Calc Width:
    Dim GFX As Graphics = CreateGraphics()
    ' The width of eighteen zeros in the dialog font sets the price label width, and the other two
    ' labels get 1/1.4 of it: 126 px gives price 126, volume and amount 90.
    Dim TmpString As String = New String("0"c, 18)
    Dim TmpSize As SizeF = GFX.MeasureString(TmpString, Me.Font)
    ' Graphics from CreateGraphics must be disposed by the caller, so it is released right after
    ' measuring.
    GFX.Dispose()
    LabelPrice.Width = CInt(TmpSize.Width)
    LabelVolume.Width = CInt(TmpSize.Width / 1.4)
    LabelAmount.Width = CInt(TmpSize.Width / 1.4)
    LabelAmount.Font = BoldFont
    ' Set Height:
    PanelCaption.Height = CInt(TmpSize.Height + 4)
    ' Aligns the separator line with the caption panel's left padding.
    HSeparator1.LeftPadding = PanelCaption.Padding.Left
    ' Row height is fixed to caption plus separator, and the Resize handler reapplies this.
    Me.Height = PanelCaption.Height + HSeparator1.Height
    TmpSize = Nothing
    BoldFont = Nothing
    ' Labels initialisieren:
    LabelCaption.Text = "Ware"
    ' Placeholder texts, shown until bp and Refresh supply real values.
    LabelAmount.Text = "10"
    LabelAmount.ForeColor = Color.Green
    LabelVolume.Text = "20"
    ' At this point mCargoColor is still the Sienna default, because bp has not been assigned yet.
    LabelVolume.ForeColor = mCargoColor
    LabelPrice.Text = "10 000 " & mCreditName
  End Sub

  Public Enum WaresGroup
    NotDefined = 0
    Products
    PrimaryResources
    SecondaryResources
    BuildResources
    Upgrades
    AllResources
  End Enum

  Public Enum ProductPrices
    User = 0 ' Verkauf / Kauf zu den eigenen Preisen im Shop, falls es die Ware im eigenen Shop gibt.
    Min
    Average
    Max
    OnShipYard ' Kaufpreis geteilt durch 2
  End Enum

  ''' <summary>
  ''' Members are reached late-bound (Ware.Id, Amount, Time), so a missing member only fails at run
  ''' time.
  ''' </summary>
  Private mResourceItem As Object = Nothing ' Ein Produkt, oder 'ne Ware
  ''' <summary>
  ''' Numerator of the time scaling in Refresh: the amount per Time is multiplied by Factor/Time.
  ''' </summary>
  Private mFactor As Integer = 0
  Private mProductPrice As ProductPrices = ProductPrices.Average
  Private mResourceType As WaresGroup = WaresGroup.AllResources
  Private mPrice As Long = 0
  Private mVolume As Long = 0
  Private mCargoType As String = ""
  ''' <summary>
  ''' Only Refresh changes this, reading the flags; the checkbox handler writes to the flags, so the
  ''' new state shows on the next Refresh.
  ''' </summary>
  Private mUsed As Boolean = True
  Private mCargoColor As Color = Color.Sienna
  Private mCreditName As String = "Cr"
  Private mStation As user_station = Nothing

  '#################
  '### Properties ###
  Public Property Station() As user_station
    Get
      Return mStation
    End Get
    Set(ByVal value As user_station)
      mStation = value
    End Set
  End Property

  Public Property CreditName() As String
    Get
      Return mCreditName
    End Get
    Set(ByVal value As String)
      mCreditName = value
    End Set
  End Property

  ''' <summary>
  ''' Returns zero for unused rows so sums over rows ignore them.
  ''' </summary>
  Public ReadOnly Property Price() As Long
    Get
      If mUsed = True Then
        Return mPrice
      Else
        Return 0
      End If
    End Get
  End Property

  Public ReadOnly Property CargoType() As String
    Get
      Return mCargoType
    End Get
  End Property

  Public ReadOnly Property Volume() As Long
    Get
      If mUsed = True Then
        Return mVolume
      Else
        Return 0
      End If
    End Get
  End Property

  Public Property bp() As Object 'user_product, user_module, oder user_ShipType
    Get
      Return mResourceItem
    End Get
    Set(ByVal Value As Object)
      ' Sets cargo class, cargo colour and localized caption from the ware; amounts and prices
      ' stay stale until Refresh.
      mResourceItem = Value
      If IsNothing(mResourceItem) = False Then
        mCargoType = xr.Wares(mResourceItem.Ware.Id).Transport
        mCargoColor = GetWareCargoColor(mResourceItem.Ware.Id)
        LabelCaption.Text = xr.Get_Lang(mResourceItem.Ware.Name)
      End If
    End Set
  End Property

  Public Property Factor() As Integer
    Get
      Return mFactor
    End Get
    Set(ByVal value As Integer)
      mFactor = value
    End Set
  End Property

  Public Property ProductPrice() As ProductPrices
    Get
      Return mProductPrice
    End Get
    Set(ByVal Value As ProductPrices)
      mProductPrice = Value
    End Set
  End Property

  Public Property ResourceType() As WaresGroup
    Get
      Return mResourceType
    End Get
    Set(ByVal value As WaresGroup)
      mResourceType = value
      ' The checkbox is shown only for groups whose usage can be toggled; NotDefined matches no
      ' case and leaves visibility as it was.
      Select Case mResourceType
        Case WaresGroup.Products, WaresGroup.PrimaryResources, WaresGroup.AllResources
          CheckUsed.Hide()
        Case WaresGroup.SecondaryResources, WaresGroup.BuildResources, WaresGroup.Upgrades
          CheckUsed.Show()
      End Select
    End Set
  End Property

  '################
  '### Functions ###
  Public Overrides Sub Refresh()
    ' Init:
    If IsNothing(mResourceItem) Or IsNothing(mProductPrice) Or IsNothing(mResourceType) Then
      ' Without an item nothing can be computed, and the labels keep their previous text.
      Exit Sub
    End If
    Dim TmpFactor As Single = 0
    Dim TmpTime As Single = 0
    ' Markiert? 
    Select Case ResourceType
      Case WaresGroup.Products, WaresGroup.SecondaryResources, WaresGroup.PrimaryResources, WaresGroup.AllResources
        ' Number of production cycles in the Factor span: Factor 3600 and Time 600 give 6.
        TmpTime = mFactor / mResourceItem.Time
        Select Case mResourceItem.Amount
          Case Is > 0
            ' Amount 5 over 6 cycles gives +30.0, rounded to one decimal.
            TmpFactor = Math.Round(mResourceItem.Amount * TmpTime, 1)
          Case Is < 0
            ' For consumed wares, ware group 0 uses the whole number from CLng, others one
            ' decimal: Amount -3 at 2.5 cycles gives -7.5, CLng gives -8 (round half to even).
            Dim TmpLong As Long = CLng(mResourceItem.Amount * TmpTime)
            TmpFactor = Math.Round(mResourceItem.Amount * TmpTime, 1)
            If CType(xr.Wares(mResourceItem.Ware.Id), xr_ware).Group = 0 Then
              TmpFactor = TmpLong
            End If
          Case 0
            TmpFactor = 0.0
        End Select
        ' Check Secondary:
        If ResourceType = WaresGroup.SecondaryResources Then
          ' The last flag whose Id matches wins; with no match mUsed keeps its earlier value.
          If Not IsNothing(Station.SecondaryResourcesFlags) Then
            For Each [Flag] As user_secondaryresource_flag In Station.SecondaryResourcesFlags
              If [Flag].Id = mResourceItem.ware.Id Then
                mUsed = [Flag].Used
              End If
            Next
          End If
        End If
      Case WaresGroup.BuildResources
        ' Build resources and upgrades use the raw Amount with no time scaling; their used state
        ' comes from the user's flags by ware Id.
        mUsed = user.BuildResourcesFlags(mResourceItem.Ware.Id).UsedOnCalc
        TmpFactor = CSng(mResourceItem.Amount)
      Case WaresGroup.Upgrades
        mUsed = user.UpgradesFlags(mResourceItem.Ware.Id).UsedOnCalc
        TmpFactor = CSng(mResourceItem.Amount)
    End Select
    ' Check:
    CanChangeValue = False
    CheckUsed.Checked = mUsed
    CanChangeValue = True

    ' Calc PriceFactor:
    Dim TmpPrice As Single = 0
    ' User prices use the station's sell price for Products and its buy price otherwise; a zero
    ' price or no station falls back to the ware's average.
    Select Case mProductPrice
      Case ProductPrices.User
        If mStation IsNot Nothing Then
          If ResourceType = WaresGroup.Products Then
            TmpPrice = mStation.Price_Sell(mResourceItem.Ware.Id)
          Else
            TmpPrice = mStation.Price_Buy(mResourceItem.Ware.Id)
          End If
          If TmpPrice = 0 Then
            TmpPrice = xr.Wares(mResourceItem.Ware.Id).Price.Average
          End If
        Else
          ' Hier darf mStation eig. nicht Nothing sein, aber Borv hat anscheinend eine Forschung falsch eingestellt, sodas mal Products drin sein können, oder auch nicht...
          TmpPrice = xr.Wares(mResourceItem.Ware.Id).Price.Average
        End If
      Case ProductPrices.Min
        TmpPrice = xr.Wares(mResourceItem.Ware.Id).Price.Min
      Case ProductPrices.Average
        TmpPrice = xr.Wares(mResourceItem.Ware.Id).Price.Average
      Case ProductPrices.Max
        TmpPrice = xr.Wares(mResourceItem.Ware.Id).Price.Max
      Case ProductPrices.OnShipYard
        ' Half the average price: an average of 1000 gives 500.
        TmpPrice = CSng(xr.Wares(mResourceItem.Ware.Id).Price.Average / 2)
    End Select

    ' Calc PriceData:
    mPrice = CLng(TmpFactor * TmpPrice)
    ' The Single product of amount and unit volume is converted implicitly to Long.
    mVolume = TmpFactor * xr.Wares(mResourceItem.Ware.Id).Volume
    ' Set Values:
    If mUsed = True Then
      Dim TmpText As String = ""
      '' Amount:
      Select Case TmpFactor
        Case Is > 0
          ' The format groups digits with spaces and allows one optional decimal; the sign is
          ' added by hand, and negatives format -TmpFactor so the minus is not doubled.
          TmpText = "+" & Trim(Format(TmpFactor, "### ### ### ##0.#"))
          LabelAmount.ForeColor = Color.Green
        Case Is < 0
          TmpText = "-" & Trim(Format(-TmpFactor, "### ### ### ##0.#"))
          LabelAmount.ForeColor = Color.DarkRed
        Case 0
          TmpText = "0"
          LabelAmount.ForeColor = SystemColors.GrayText
      End Select
      LabelAmount.Text = TmpText

      '' Price:
      LabelPrice.ForeColor = SystemColors.WindowText
      '' Volume:
      LabelVolume.ForeColor = mCargoColor
      '' Set Values:
      LabelPrice.Text = Trim(Format(mPrice, "### ### ### ##0") & " " & xr.Localize.Text("[99,10]"))
      If mResourceType = WaresGroup.Products Then
        ' The tooltip shows the unit price TmpPrice, with a different localized prefix for
        ' products than for other groups.
        Form_Main.ToolTip1.SetToolTip(LabelPrice, xr.Localize.Text("[99,25]: ") & TmpPrice & " " & xr.Localize.Text("[99,10]"))
      Else
        Form_Main.ToolTip1.SetToolTip(LabelPrice, xr.Localize.Text("[99,24]: ") & TmpPrice & " " & xr.Localize.Text("[99,10]"))
      End If
      LabelVolume.Text = Format(mVolume, "### ### ### ##0") & " m³"
    Else
      ' Unused rows show grey dashes instead of values.
      LabelAmount.ForeColor = SystemColors.GrayText
      LabelPrice.ForeColor = SystemColors.GrayText
      LabelVolume.ForeColor = SystemColors.GrayText
      LabelAmount.Text = "---"
      LabelPrice.Text = "---"
      LabelVolume.Text = "---"
    End If
  End Sub

  '###################
  '### Eventhandler ###
  Private Sub CheckUsed_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckUsed.CheckedChanged
    ' Acts only on user clicks, not during Refresh. Secondary flags go to the station without
    ' raising an event, while build and upgrade changes raise ResourceUsedChanged so the owner can
    ' recalculate.
    If IsNothing(ResourceType) = False And CanChangeValue = True Then
      Select Case ResourceType
        Case WaresGroup.SecondaryResources
          If mStation IsNot Nothing Then
            mStation.SecondaryUsed(mResourceItem.Ware.Id) = CheckUsed.Checked
          End If
        Case WaresGroup.BuildResources
          user.BuildResourcesFlags(mResourceItem.Ware.Id).UsedOnCalc = CheckUsed.Checked
          RaiseEvent ResourceUsedChanged()
        Case WaresGroup.Upgrades
          user.UpgradesFlags(mResourceItem.Ware.Id).UsedOnCalc = CheckUsed.Checked
          RaiseEvent ResourceUsedChanged()
      End Select
    End If
  End Sub

  Private Sub ResourceGroup_Item_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
    ' Keeps the row height fixed whatever size the parent layout asks for.
    Me.Height = PanelCaption.Height + HSeparator1.Height
  End Sub

  Private Sub LabelCaption_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LabelCaption.Click
    If IsNothing(mResourceItem) Then
      Exit Sub
    End If
    ' Passes the ware entry looked up in xr.Wares by the item's ware id.
    RaiseEvent ResourceClicked(xr.Wares(mResourceItem.Ware.id))
  End Sub

  Private Sub LabelCaption_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles LabelCaption.MouseEnter
    ' Underlining on hover marks the caption as clickable.
    Dim TmpFont As New Font(Me.Font, FontStyle.Underline)
    LabelCaption.Font = TmpFont
    Me.Focus()
  End Sub

  Private Sub LabelCaption_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles LabelCaption.MouseLeave
    Dim TmpFont As New Font(Me.Font, FontStyle.Regular)
    LabelCaption.Font = TmpFont
  End Sub

  Private Sub LabelPrice_MouseEnter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LabelPrice.MouseEnter
    ' The price acts as a link only when a station exists, matching the guard in the click
    ' handler.
    If mStation Is Nothing Then Exit Sub
    Dim TmpFont As New Font(Me.Font, FontStyle.Underline)
    LabelPrice.Font = TmpFont
    Me.Focus()
  End Sub

  Private Sub LabelPrice_MouseLeave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LabelPrice.MouseLeave
    If mStation Is Nothing Then Exit Sub
    Dim TmpFont As New Font(Me.Font, FontStyle.Regular)
    LabelPrice.Font = TmpFont
  End Sub

  Private Sub LabelPrice_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LabelPrice.Click
    If mStation Is Nothing Or mResourceItem Is Nothing Then Exit Sub
    With Form_WarePrice
      .Station = mStation
      .Ware = xr.Wares(mResourceItem.Ware.id)
      If mResourceType = WaresGroup.Products Then
        .PriceGroup = Form_WarePrice.PriceType.Sell
      Else
        .PriceGroup = Form_WarePrice.PriceType.Buy
      End If
      .CreditName = mCreditName
      ' After OK, Refresh reads the new station prices, the station is marked changed, and
      ' PriceChanged tells the owner.
      If .ShowDialog() = Windows.Forms.DialogResult.OK Then
        Me.Refresh()
        mStation.HasChanged = True
        RaiseEvent PriceChanged()
      End If
    End With
  End Sub

End Class
