''' <summary>
''' Shows the details of one station component: its name, description and hull, plus panels that
''' depend on its class, such as storage fill, efficiency, drone capacity, radar range or production
''' prices. The Component setter fills the labels and shows or hides each panel by ComponentClass.
''' It does nothing but reorder the controls unless Station was set first. For production and build
''' modules, SetStationTimes feeds the time selector and Refresh loads products and primary and
''' secondary resources into three resource groups, whose summed prices fill the price labels and a
''' total. Changes to the time selector or to a group's price recompute those labels, and a ware
''' picked in any group is raised again as WareSelected.
''' </summary>
Public Class ComponentProductionPage


    ''' <summary>
    ''' Held as Object, so members such as Name, Hull, ComponentClass and Connection are bound late
    ''' at run time, and a component lacking one fails only when that line runs.
    ''' </summary>
    Private mComponent As Object = Nothing

    ''' <summary>
    ''' Caption prefixes for the time selector. SetLocalization fills them, and SetStationTimes
    ''' stays with empty prefixes until then.
    ''' </summary>
    Private mComplexText As String = ""
    ''' <summary>
    ''' Last complex production time that SetStationTimes passed to the selector.
    ''' </summary>
    Private mComplexTime As Integer = 0
    Private mHourText As String = ""

    ''' <summary>
    ''' Prefix for the single-product time entry, combined with mOtherTime in SetStationTimes.
    ''' </summary>
    Private mOtherText As String = ""

    ''' <summary>
    ''' Must be assigned before Component, because the Component setter skips all content work while
    ''' this is Nothing.
    ''' </summary>
    Private mStation As user_station = Nothing

    Public Sub New()
        InitializeComponent()
        ' Assigned after InitializeComponent so it replaces whatever font the designer set.
        Me.Font = System.Drawing.SystemFonts.DialogFont
    End Sub

#Region "Public properties"

    ''' <summary>
    ''' Setting a component rebuilds the whole view for it; the getter returns the raw object
    ''' unchanged.
    ''' </summary>
    Public Property Component() As Object
        Get
            Return mComponent
        End Get
        Set(ByVal value As Object)
            mComponent = value

            ' When either reference is Nothing, the labels keep their previous contents and only
            ' the z-order calls below run.
            If mComponent IsNot Nothing And mStation IsNot Nothing Then
                LabelName.LabelCaption.Text = xr.Get_Lang(mComponent.Name)
                'Long desc
                If mComponent.Description IsNot Nothing Then
                    ' The colon is appended only when a description follows it.
                    LabelName.LabelCaption.Text &= ":"
                    LabelDescription.Text = xr.Get_Lang(mComponent.Description)
                Else
                    LabelDescription.Text = ""
                End If

                If mComponent.Hull > 0 Then
                    ' The custom format groups digits in threes with spaces, for example 1500000
                    ' gives "1 500 000". Trim removes the spaces that are left in front when the
                    ' number has fewer digits than the pattern.
                    LabelHull.LabelDescription.Text = Trim(Format(mComponent.Hull, "### ### ### ###"))
                    LabelHull.Show()
                Else
                    LabelHull.Hide()
                End If

                ' Only Refresh can show this label again, and only for production and build
                ' modules.
                LabelSecondaryEffect.Hide()

                ' Each branch sets the visibility of every panel it owns, so any class not listed
                ' falls to Case Else and shows only name, description and hull.
                Select Case mComponent.ComponentClass
                    Case "storage"
                        'Time selector
                        Me.TimeSelector.Hide()
                        Products.Hide()
                        ProductsPrice.Hide()
                        Primary.Hide()
                        PrimaryPrice.Hide()
                        Secondary.Hide()
                        SecondaryPrice.Hide()
                        TotalPrice.Hide()

                        Dim Storage As user_storage = Nothing
                        If mStation IsNot Nothing Then
                            ' Storage is looked up on the station by the component's connection.
                            Storage = mStation.Storage(mComponent.connection)
                        End If
                        ' Leaving here also skips Me.Refresh and the BringToFront calls below. The
                        ' price panels are already hidden, but LabelOther, LabelEffeciency and
                        ' StorageWares keep whatever they showed before.
                        If IsNothing(Storage) Then Exit Property

                        LabelOther.LabelCaption.Text = xr.Localize.Text("[7,26]:")
                        LabelOther.LabelDescription.Text = Storage.CargoName

                        LabelOther.Show()

                        Storage.FilledVolume()

                        Dim Result As String = ""
                        ' The FullVolume > 0 test guards the divisions below against a zero
                        ' volume.
                        Dim FullVolume As Long = Storage.Volume
                        Result = Trim(Format(Storage.Volume(), "### ### ### ###")) & " m³"
                        If FullVolume > 0 Then
                            ' The "###%" pattern multiplies by 100: 500 m³ filled of 2000 gives
                            ' 0.25, shown as "25%". A zero ratio would format to a bare "%", which
                            ' is why the Else branch writes "0%" explicitly.
                            If CType(Storage.FilledVolume() / Storage.Volume(), Single) > 0 Then
                                Result &= " " & Replace(xr.Localize.Text("[7,27]"), "%%1", Format(CType(Storage.FilledVolume() / Storage.Volume(), Double), "###%"))
                            Else
                                Result &= " " & Replace(xr.Localize.Text("[7,27]"), "%%1", "0%")
                            End If
                        Else
                            ' A zero-volume storage drops the volume text and the fill text and
                            ' shows "0 m³" alone.
                            Result = "0 m³"
                        End If
                        LabelEffeciency.LabelCaption.Text = xr.Localize.Text("[7,28]:")
                        LabelEffeciency.LabelDescription.Text = Result
                        LabelEffeciency.Show()

                        'Storage Wares
                        If Not IsNothing(Storage.Wares) Then
                            ' The storage wares group receives the storage object itself and shows
                            ' its contents, with captions set here on each pass.
                            With StorageWares
                                .LabelCaption.Text = xr.Localize.Text("[7,11]")
                                .LabelAmount.Text = xr.Localize.Text("[7,20]")
                                .LabelVolume.Text = xr.Localize.Text("[7,21]")
                                .LabelPercentVolume.Text = xr.Localize.Text("[7,29]")
                                .Storage = Storage
                                .Show()
                            End With
                        Else
                            StorageWares.Hide()
                        End If

                    Case "destructible"
                        LabelOther.Hide()

                        ' This one component id never shows an efficiency line, whatever its
                        ' Efficiency value is.
                        If mComponent.Id = "struct_econ_science_weaponplatform_macro" Then
                            LabelEffeciency.Hide()
                        Else
                            ' A zero efficiency hides the line. Any other value is shown as a
                            ' signed percentage, for example 0.15 gives "+15%".
                            Select Case mComponent.Efficiency
                                Case 0
                                    LabelEffeciency.Hide()
                                Case Else
                                    With LabelEffeciency
                                        .LabelCaption.Text = xr.Localize.Text("[7,30]")
                                        .LabelDescription.Text = "+" & Format(mComponent.Efficiency, "###%")
                                        .Show()
                                    End With
                            End Select

                        End If

                        Me.TimeSelector.Hide()
                        Products.Hide()
                        ProductsPrice.Hide()
                        Primary.Hide()
                        PrimaryPrice.Hide()
                        Secondary.Hide()
                        SecondaryPrice.Hide()
                        TotalPrice.Hide()
                        StorageWares.Hide()

                    Case "dronelaunchpad"
                        With LabelOther
                            .LabelCaption.Text = xr.Localize.Text("[7,31]:")
                            ' The capacity value is joined to a localized unit text.
                            .LabelDescription.Text = mComponent.Capacity & " " & xr.Localize.Text("[7,32]")
                            .Show()
                        End With


                        LabelEffeciency.Hide()

                        Me.TimeSelector.Hide()
                        Products.Hide()
                        ProductsPrice.Hide()
                        Primary.Hide()
                        PrimaryPrice.Hide()
                        Secondary.Hide()
                        SecondaryPrice.Hide()
                        TotalPrice.Hide()
                        StorageWares.Hide()

                    Case "production", "buildmodule"

                        ' No Nothing check on mStation is needed here because the outer If already
                        ' required it.
                        Dim Component As user_fabric = mStation.Fabric(mComponent.Connection)

                        If Component IsNot Nothing Then
                            ' Both sides of And are evaluated, so Component.Component is read in
                            ' every branch. When both hulls are zero, a localized text replaces
                            ' the number.
                            If Component.Hull = 0 And Component.Component.Hull = 0 Then
                                LabelHull.LabelDescription.Text = xr.Localize.Text("[7,33]")
                            ElseIf Component.Hull = 0 Then
                                ' A current hull of zero alongside a non-zero base hull is shown
                                ' as the full base hull at 100%.
                                LabelHull.LabelDescription.Text = Trim(Format(Component.Component.Hull, "### ### ### ###")) & " (" & "100%" & ")"
                            Else
                                ' The percentage is truncated by Fix: a hull of 750 out of a base
                                ' of 1000 gives "750 (75%)".
                                LabelHull.LabelDescription.Text = Trim(Format(Component.Hull, "### ### ### ###")) & " (" & CInt(Fix(Component.Hull / Component.Component.Hull * 100)) & "%" & ")"
                            End If

                            LabelHull.Show()
                        Else
                            LabelHull.Hide()
                        End If


                        ' Secrecy is shown only when it is above zero.
                        If mComponent.Secrecy > 0 Then
                            With LabelOther
                                .LabelCaption.Text = xr.Localize.Text("[7,34]:")
                                .LabelDescription.Text = mComponent.Secrecy
                                .Show()
                            End With
                        Else
                            LabelOther.Hide()
                        End If

                        ' Only the caption is set here. Refresh writes the description from the
                        ' first product's Effect.
                        With LabelEffeciency
                            .LabelCaption.Text = xr.Localize.Text("[7,35]:")
                            .Show()
                        End With

                        Me.TimeSelector.Show()
                        Products.Show()
                        ProductsPrice.Show()
                        Primary.Show()
                        PrimaryPrice.Show()
                        Secondary.Show()
                        SecondaryPrice.Show()
                        TotalPrice.Show()
                        StorageWares.Hide()

                        ' The times are set before Me.Refresh at the end of the setter, so the
                        ' price groups read the updated CurrentTime as their factor.
                        SetStationTimes()

                    Case "radar"
                        With LabelOther
                            .LabelCaption.Text = xr.Localize.Text("[7,36]:")
                            ' The range is grouped with "### ###", for example 40000 gives "40 000
                            ' m".
                            .LabelDescription.Text = Trim(Format(mComponent.RadarRange, "### ###")) & " " & "m"
                            .Show()
                        End With

                        LabelEffeciency.Hide()

                        Me.TimeSelector.Hide()
                        Products.Hide()
                        ProductsPrice.Hide()
                        Primary.Hide()
                        PrimaryPrice.Hide()
                        Secondary.Hide()
                        SecondaryPrice.Hide()
                        TotalPrice.Hide()
                        StorageWares.Hide()

                    Case Else
                        LabelOther.Hide()
                        LabelEffeciency.Hide()

                        Me.TimeSelector.Hide()
                        Products.Hide()
                        ProductsPrice.Hide()
                        Primary.Hide()
                        PrimaryPrice.Hide()
                        Secondary.Hide()
                        SecondaryPrice.Hide()
                        TotalPrice.Hide()
                        StorageWares.Hide()

                End Select
                ' Runs the overridden Refresh, which only fills price tables for production and
                ' build modules and otherwise just repaints.
                Me.Refresh()
            End If

            'Bring to front
            LabelName.BringToFront()
            LabelDescription.BringToFront()
            LabelHull.BringToFront()
            LabelOther.BringToFront()
            LabelEffeciency.BringToFront()
            LabelSecondaryEffect.BringToFront()

            Me.TimeSelector.BringToFront()

            Products.BringToFront()
            ProductsPrice.BringToFront()
            Primary.BringToFront()
            PrimaryPrice.BringToFront()
            Secondary.BringToFront()
            SecondaryPrice.BringToFront()

            TotalPrice.BringToFront()

            StorageWares.BringToFront()
        End Set
    End Property

    ''' <summary>
    ''' Raised again whenever any of the three resource groups reports a selected ware.
    ''' </summary>
    Public Event WareSelected(ByVal ware As xr_ware)
    Private mSelectedProduct As user_product = Nothing
    ''' <summary>
    ''' Nothing means all products of the component. Assigning this redraws the prices through
    ''' Refresh but does not call SetStationTimes, so the selector times change only when Component
    ''' is set again.
    ''' </summary>
    Public Property SelectedProduct() As user_product
        Get
            Return mSelectedProduct
        End Get
        Set(value As user_product)
            mSelectedProduct = value
            Me.Refresh()
        End Set
    End Property

    ''' <summary>
    ''' Only stores the station and triggers no redraw, so Component has to be set again afterwards
    ''' for the view to change.
    ''' </summary>
    Public Property Station() As user_station
        Get
            Return mStation
        End Get
        Set(ByVal value As user_station)
            mStation = value
        End Set
    End Property
#End Region

    ''' <summary>
    ''' Pushes two time choices to the selector: the whole station's production time, and the time
    ''' of either the selected product or the first product of the component.
    ''' </summary>
    Private Sub SetStationTimes()
        If Not IsNothing(mComponent) And Not IsNothing(mStation) Then
            Dim ComplexTime As Integer = mStation.ProductionTime(True)
            Dim ComplexText As String = ""

            Dim qProds As Collection = user.Component_Products(mStation, mComponent)

            Dim OtherText As String = ""
            If Not IsNothing(mSelectedProduct) Then
                mOtherTime = mSelectedProduct.Time
            Else
                ' A Collection is indexed from 1, so this requires at least one product whenever
                ' none is selected.
                mOtherTime = qProds.Item(1).Time
            End If

            'Complex time
            mComplexTime = ComplexTime
            ' The caption is the localized prefix followed by the formatted time in parentheses.
            ComplexText = mComplexText & " (" & user.FormatTime(ComplexTime) & ")"

            OtherText = mOtherText & " (" & user.FormatTime(mOtherTime) & ")"

            With Me.TimeSelector
                ' Build modules pass one extra argument, 2, to SetTimes; every other class uses
                ' the shorter overload.
                If mComponent.ComponentClass = "buildmodule" Then
                    .SetTimes(ComplexTime, ComplexText, mHourText, mOtherTime, OtherText, 2)
                Else
                    .SetTimes(ComplexTime, ComplexText, mHourText, mOtherTime, OtherText)
                End If
            End With
        End If
    End Sub

    ''' <summary>
    ''' Fills the price tables only for production and build modules when both Component and Station
    ''' are set. MyBase.Refresh at the end runs in every case.
    ''' </summary>
    Public Overrides Sub Refresh()
        If Not IsNothing(mComponent) And Not IsNothing(mStation) Then
            If mComponent.ComponentClass = "production" Or mComponent.ComponentClass = "buildmodule" Then
                Dim Prods As Collection = Nothing
                Dim PrimaryResources As Collection = Nothing
                Dim SecondaryResources As Collection = Nothing

                If Not IsNothing(mSelectedProduct) Then
                    ' A selected product is wrapped in a one-item collection, so the code below
                    ' handles both cases the same way.
                    Prods = New Collection
                    Prods.Add(mSelectedProduct)
                Else
                    Prods = user.Component_Products(mStation, mComponent)
                End If

                If Not IsNothing(Prods) Then
                    PrimaryResources = user.Component_Resources(mStation, mComponent, "primary", mSelectedProduct)
                    ' SelectedProduct returns the same field as mSelectedProduct, so both resource
                    ' calls use the same product filter.
                    SecondaryResources = user.Component_Resources(mStation, mComponent, "secondary", SelectedProduct)

                    ' Empty collections are turned into Nothing, so a single Nothing test below
                    ' hides that group.
                    If PrimaryResources IsNot Nothing Then If PrimaryResources.Count = 0 Then PrimaryResources = Nothing
                    If SecondaryResources IsNot Nothing Then If SecondaryResources.Count = 0 Then SecondaryResources = Nothing

                    ' The selector's current time becomes the factor for every group's amounts and
                    ' prices.
                    Dim Factor As Integer = Me.TimeSelector.CurrentTime

                    'Effectiveness
                    If UseSecondaryResource() = False Or SecondaryResources Is Nothing Or mSelectedProduct Is Nothing Then
                        LabelSecondaryEffect.Visible = False
                    Else
                        Dim Effect As Single = user.Secondary_GetEffect(mComponent, Station, mSelectedProduct.Ware.Id)
                        LabelSecondaryEffect.LabelCaption.Text = xr.Get_Lang("{1001,1615}") & ":"
                        ' The "##0.##%" pattern scales by 100 and keeps up to two decimals, so
                        ' 0.125 shows as "12.5%".
                        LabelSecondaryEffect.LabelDescription.Text = Format(Effect, "##0.##%")
                        LabelSecondaryEffect.Visible = True
                    End If

                    ' Uses the first product even with no selection. The percent sign is appended
                    ' without scaling, unlike the Format calls elsewhere.
                    LabelEffeciency.LabelDescription.Text = Prods(1).Effect & "%"

                    Dim ProductPrice As Long = 0
                    With Products
                        .Station = mStation
                        ' The group is given the price mode last chosen by the user, which the
                        ' PriceChanged handlers save.
                        .ProductPrice = user.UsedProductPrice
                        .Factor = Factor
                        .Resources = Prods

                        ' The summary price is read before the group refreshes.
                        ProductPrice = .SummaryPrice

                        .Refresh()

                        .Visible = True
                    End With
                    With ProductsPrice
                        .Price = ProductPrice
                        .Refresh()

                        .Visible = True
                    End With

                    Dim PrimaryPrice As Long = 0
                    If IsNothing(PrimaryResources) = False Then
                        With Primary
                            .Station = mStation
                            .ProductPrice = user.UsedPrimaryResourcesPrice
                            .Factor = Factor
                            .Resources = PrimaryResources

                            PrimaryPrice = .SummaryPrice

                            .Refresh()

                            .Visible = True
                        End With

                        With Me.PrimaryPrice
                            .Price = PrimaryPrice
                            .Refresh()

                            .Visible = True
                        End With
                    Else
                        Primary.Visible = False
                        Me.PrimaryPrice.Visible = False
                    End If

                    ' Stays 0 when the group is hidden, so the total below counts only visible
                    ' groups.
                    Dim SecondaryPrice As Long = 0
                    ' The secondary group needs both resources and the used specialist, otherwise
                    ' it is hidden.
                    If IsNothing(SecondaryResources) = False And UseSecondaryResource() Then

                        With Secondary
                            .Station = mStation
                            .ProductPrice = user.UsedSecondaryResourcesPrice
                            .Factor = Factor
                            .Resources = SecondaryResources

                            SecondaryPrice = .SummaryPrice

                            .Refresh()

                            .Visible = True
                        End With

                        With Me.SecondaryPrice
                            .Price = SecondaryPrice
                            .Refresh()

                            .Visible = True
                        End With
                    Else
                        Secondary.Visible = False
                        Me.SecondaryPrice.Visible = False
                    End If

                    With TotalPrice
                        ' The total is the sum of the three group sums; hidden groups add 0.
                        .Price = ProductPrice + PrimaryPrice + SecondaryPrice
                        .Refresh()
                    End With
                End If
            End If
        End If
        ' Runs whatever the component class, so the control always repaints.
        MyBase.Refresh()
    End Sub

    ''' <summary>
    ''' Scans the station's specialists for the first one with id "secondaryresource" and returns
    ''' its Used flag. If there is no such specialist, it returns False.
    ''' </summary>
    Private Function UseSecondaryResource() As Boolean
        Dim Result As Boolean = False
        For Each Specialist As user_specialist In mStation.Specialists
            If Specialist.Id = "secondaryresource" Then
                Result = Specialist.Used
                Exit For
            End If
        Next
        Return Result
    End Function

    Private mOtherTime As Integer = 0

    ''' <summary>
    ''' Recomputes every group with the new factor. Here each group refreshes before its
    ''' SummaryPrice is read.
    ''' </summary>
    Private Sub StationTime_SelectedTimeChanged() Handles TimeSelector.SelectedTimeChanged
        Dim Factor As Integer = Me.TimeSelector.CurrentTime

        'Prods
        Dim ProductsPrice As Long = 0
        With Products
            .Factor = Factor

            .Refresh()

            ProductsPrice = .SummaryPrice
        End With
        With Me.ProductsPrice
            .Price = ProductsPrice

            .Refresh()
        End With

        'Primary
        Dim PrimaryPrice As Long = 0
        With Primary
            .Factor = Factor

            .Refresh()

            PrimaryPrice = .SummaryPrice
        End With
        With Me.PrimaryPrice
            .Price = PrimaryPrice

            .Refresh()
        End With

        'Secondary
        Dim SecondaryPrice As Long = 0
        ' The secondary group is recomputed even when hidden. The total below leaves out hidden
        ' groups by checking Visible.
        With Secondary
            .Factor = Factor

            .Refresh()

            SecondaryPrice = .SummaryPrice
        End With
        With Me.SecondaryPrice
            .Price = SecondaryPrice

            .Refresh()
        End With

        'Total
        With TotalPrice
            .Price = ProductsPrice + If(Primary.Visible, PrimaryPrice, 0) + If(Secondary.Visible, SecondaryPrice, 0)

            .Refresh()
        End With
    End Sub

    ''' <summary>
    ''' Each group's price change is saved on user, so later Refresh and SetLocalization calls
    ''' reapply the same price mode, and then all labels are recomputed.
    ''' </summary>
    Private Sub Products_PriceChanged() Handles Products.PriceChanged
        user.UsedProductPrice = Products.ProductPrice
        PriceChanged()
    End Sub

    Private Sub Resources_PriceChanged() Handles Primary.PriceChanged
        user.UsedPrimaryResourcesPrice = Me.Primary.ProductPrice
        PriceChanged()
    End Sub

    Private Sub Secondary_PriceChanged() Handles Secondary.PriceChanged
        user.UsedSecondaryResourcesPrice = Me.Secondary.ProductPrice
        PriceChanged()
    End Sub

    ''' <summary>
    ''' Recomputes all price labels from the groups' current sums without changing the factor.
    ''' </summary>
    Private Sub PriceChanged()
        Dim ProductPrice As Long = Products.SummaryPrice
        With Me.ProductsPrice
            .Price = ProductPrice
            .Refresh()
        End With


        ' A hidden primary group contributes 0.
        Dim PrimaryPrice As Long = If(Primary.Visible, Primary.SummaryPrice, 0)

        With Me.PrimaryPrice
            .Price = PrimaryPrice
            .Refresh()
        End With

        Dim SecondaryPrice As Long = 0
        ' The secondary sum is controlled by the specialist flag, not by whether the group is
        ' visible.
        If UseSecondaryResource() Then SecondaryPrice = Secondary.SummaryPrice

        With Me.SecondaryPrice
            .Price = SecondaryPrice
            .Refresh()
        End With

        With TotalPrice
            .Price = ProductPrice + PrimaryPrice + SecondaryPrice

            .Refresh()
        End With
    End Sub

    ''' <summary>
    ''' Sets every caption, price text and remembered price mode on the child controls.
    ''' SetStationTimes uses the three text fields assigned first.
    ''' </summary>
    Public Sub SetLocalization()
        Me.mComplexText = xr.Localize.Text("[6,17]")
        ' The hour caption is the formatted text of 3600 seconds.
        Me.mHourText = user.FormatTime(3600)
        Me.mOtherText = xr.Localize.Text("[6,20]")

        'Hull
        LabelHull.LabelCaption.Text = xr.Localize.Text("[7,43]:")

        'TimeSelector
        Me.TimeSelector.LabelCaption.Text = xr.Localize.Text("[2,30]:")

        'Products
        With Products
            .LabelCaption.Text = xr.Localize.Text("[7,18]")
            .CreditName = xr.Localize.Text("[99,10]")
            .LabelAmount.Text = xr.Localize.Text("[7,20]")
            .LabelVolume.Text = xr.Localize.Text("[7,21]")
            ' All three resource groups get identical price caption texts; only the group caption,
            ' ResourceType and saved price differ.
            .PricesText = New ResourceGroup.PricesCaptionText() With {.User = xr.Localize.Text("[99,11]"), .Min = xr.Localize.Text("[99,12]"), .Average = xr.Localize.Text("[99,13]"), .Max = xr.Localize.Text("[99,14]"), .OnShipYard = xr.Localize.Text("[99,15]")}
            .ResourceType = ResourceGroup.WaresType.Products
            .ProductPrice = user.UsedProductPrice
            .IsCollapsed = False
        End With
        With ProductsPrice
            .LabelCaption.Text = xr.Localize.Text("[99,16]")
            .CreditName = xr.Localize.Text("[99,10]")
        End With
        'Primary resources
        With Primary
            .LabelCaption.Text = xr.Localize.Text("[7,23]")
            .CreditName = xr.Localize.Text("[99,10]")
            .LabelAmount.Text = xr.Localize.Text("[7,20]")
            .LabelVolume.Text = xr.Localize.Text("[7,21]")
            .PricesText = New ResourceGroup.PricesCaptionText() With {.User = xr.Localize.Text("[99,11]"), .Min = xr.Localize.Text("[99,12]"), .Average = xr.Localize.Text("[99,13]"), .Max = xr.Localize.Text("[99,14]"), .OnShipYard = xr.Localize.Text("[99,15]")}
            .ResourceType = ResourceGroup.WaresType.PrimaryResources
            .ProductPrice = user.UsedPrimaryResourcesPrice
            .IsCollapsed = False
        End With
        With PrimaryPrice
            .LabelCaption.Text = xr.Localize.Text("[99,16]")
            .CreditName = xr.Localize.Text("[99,10]")
        End With
        'Secondary resources
        With Secondary
            .LabelCaption.Text = xr.Localize.Text("[7,24]")
            .CreditName = xr.Localize.Text("[99,10]")
            .LabelAmount.Text = xr.Localize.Text("[7,20]")
            .LabelVolume.Text = xr.Localize.Text("[7,21]")
            .PricesText = New ResourceGroup.PricesCaptionText() With {.User = xr.Localize.Text("[99,11]"), .Min = xr.Localize.Text("[99,12]"), .Average = xr.Localize.Text("[99,13]"), .Max = xr.Localize.Text("[99,14]"), .OnShipYard = xr.Localize.Text("[99,15]")}
            .ResourceType = ResourceGroup.WaresType.SecondaryResources
            .ProductPrice = user.UsedSecondaryResourcesPrice
            .IsCollapsed = False
        End With
        With SecondaryPrice
            .LabelCaption.Text = xr.Localize.Text("[99,16]")
            .CreditName = xr.Localize.Text("[99,10]")
        End With

        'Total
        With TotalPrice
            .LabelCaption.Text = xr.Localize.Text("[99,17]")
            .CreditName = xr.Localize.Text("[99,10]")
        End With
    End Sub

    ''' <summary>
    ''' All three groups forward a selected ware through the single WareSelected event.
    ''' </summary>
    Private Sub Products_WareSelected(ByVal ware As xr_ware) Handles Products.WareSelected
        RaiseEvent WareSelected(ware)
    End Sub

    Private Sub Primary_WareSelected(ByVal ware As xr_ware) Handles Primary.WareSelected
        RaiseEvent WareSelected(ware)
    End Sub

    Private Sub Secondary_WareSelected(ByVal ware As xr_ware) Handles Secondary.WareSelected
        RaiseEvent WareSelected(ware)
    End Sub

    ''' <summary>
    ''' Resizes the description label vertically so its wrapped text fits the width.
    ''' </summary>
    Private Sub LabelDescription_Resize(ByVal sender As System.Windows.Forms.Label, ByVal e As System.EventArgs) Handles LabelDescription.Resize
        Dim g As Graphics = Graphics.FromImage(New Bitmap(1, 1))
        ' The text is measured on a 1x1 bitmap's graphics at the label width minus the horizontal
        ' padding and a further 20 pixels.
        Dim SizeOfString As SizeF = g.MeasureString(sender.Text, sender.Font, sender.Width - sender.Padding.Left - sender.Padding.Right - 20)
        ' For example, a measured height of 30.4 with top and bottom padding of 2 gives CInt(30.4
        ' + 2 + 4) = 36. Setting Height raises Resize again, but the width is unchanged, so the
        ' second pass computes the same height and stops.
        sender.Height = CInt(SizeOfString.Height + 2 + sender.Padding.Top + sender.Padding.Bottom)
        g.Dispose()
        SizeOfString = Nothing
    End Sub
End Class
