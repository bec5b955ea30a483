Option Explicit On

Public Class ResourceGroup

#Region "Estructuras y enumeraciones"

    Public Enum WaresType
        Products = 1
        PrimaryResources = 2
        SecondaryResources = 3
        BuildResources = 4
        Upgrades = 5
        AllResources = 6
    End Enum

    Public Enum ProductPrices
        User = 0
        Min = 1
        Average = 2
        Max = 3
        OnShipYard = 4
    End Enum

    Structure PricesCaptionText
        Dim User As String
        Dim Min As String
        Dim Average As String
        Dim Max As String
        Dim OnShipYard As String
    End Structure

#End Region

#Region "Variables generales"

    Private mCreditName As String = "Cr"

    'Indica cuando se está poblando el combo de precios
    Private mCanChangeValue As Boolean = True

    'Indica si el grupo está colapsado
    Private mIsCollapsed As Boolean

    'Altura del contenido expandido
    Private mExpandedHeight As Integer = 0

    'Altura del contenido colapsado, ésta será la base para el recuadro
    Private mCollapsedHeight As Integer = 0

    'Factor de cantidad
    Private mFactor As Integer = 0

#End Region

#Region "Propiedades"

    'Estación que se está mostrando
    Private mStation As user_station = Nothing
    Property Station() As user_station
        Get
            Return mStation
        End Get
        Set(value As user_station)
            mStation = value
        End Set
    End Property

    'Cargamos los recursos que se van a utilizar
    Private mResources As Collection = Nothing
    Property Resources() As Collection
        Get
            Return mResources
        End Get
        Set(ByVal Value As Collection)
            'Si los dos son iguales sólo actualizamos los controles
            If IsEqualsCollections(mResources, Value) Then
                mResources = Value
                UpdateItemControls()
            Else
                mResources = Value

                'A menos que sea nothing lo rellenamos
                If Not IsNothing(mResources) Then FillResourceGroup()
            End If
        End Set
    End Property

    'Define qué tipo de mercancía estamos usando
    Private mResourceType As WaresType = WaresType.AllResources
    Property ResourceType() As WaresType
        Get
            Return mResourceType
        End Get
        Set(ByVal Value As WaresType)
            mResourceType = Value
            ' The combo is rebuilt and reselected from the user's stored price for the new type.
            ' mProductPrice is not changed here.
            FillComboPrice()
            UpdateItemControls()
        End Set
    End Property

    'Grupo de precios que está usándose
    Private mProductPrice As ProductPrices = ProductPrices.Min
    Property ProductPrice() As ProductPrices
        Get
            Return mProductPrice
        End Get
        Set(ByVal value As ProductPrices)
            Dim mCanUpdate As Boolean = False

            If mProductPrice <> value Then mCanUpdate = True
            mProductPrice = value

            'Esto evita entrar en bucle ya que ComboPrice_SelectedIndexChanged
            'llama a esta propiedad y le pasa el valor del SelectedIndex
            'que realmente es un enumerado, por lo tanto ahora se lo pasamos
            'en tipos para que lo asigne sin volver a llamarlo
            mCanChangeValue = False
            ' Values at or past the item count leave the combo selection unchanged.
            If mProductPrice < ComboPrice.Items.Count Then ComboPrice.SelectedIndex = mProductPrice
            mCanChangeValue = True

            'Si es verdadero actualizamos los controles
            If mCanUpdate Then UpdateItemControls()
        End Set
    End Property

    'Textos para ComboPrice
    Private mPricesText As New PricesCaptionText With {.User = "User's",
                                                       .Min = "Min. price",
                                                       .Average = "Average price",
                                                       .Max = "Max. price",
                                                       .OnShipYard = "At Shypyard (-50%)"}
    WriteOnly Property PricesText() As PricesCaptionText
        Set(ByVal value As PricesCaptionText)
            mPricesText = value
            FillComboPrice()
        End Set
    End Property

    'Factor por el que se multiplica la cantidad de objetos
    Property Factor() As Integer
        Get
            Return mFactor
        End Get
        Set(ByVal value As Integer)
            Dim mCanUpdate As Boolean = False
            If mFactor <> value Then mCanUpdate = True

            mFactor = value
            If mCanUpdate Then UpdateItemControls()
        End Set
    End Property

    'Este es el volúmen que contienen todos los recursos
    Private mVolumes As New user_CargoVolumes With {.Container = 0, .Bulk = 0, .Liquid = 0, .EnergyFuel = 0}
    ''' <summary>
    ''' This adds this group's volumes onto the caller's totals rather than replacing them. For
    ''' example, Container 10 plus this group's 5 gives 15, so the caller must zero the totals
    ''' before summing several groups.
    ''' </summary>
    Sub SetCargoVolumes(ByRef CargoVolumes As user_CargoVolumes)
        With CargoVolumes
            .Container += mVolumes.Container
            .Bulk += mVolumes.Bulk
            .Liquid += mVolumes.Liquid
            .EnergyFuel += mVolumes.EnergyFuel
        End With
    End Sub

    'Propiedad pública para saber el precio
    Private mSummaryPrice As Long = 0
    ''' <summary>
    ''' This is recomputed only by FillResourceGroup and UpdateItemControls, and is zero before any
    ''' resources are set.
    ''' </summary>
    ReadOnly Property SummaryPrice As Long
        Get
            Return mSummaryPrice
        End Get
    End Property

    'Indica si está o no colapsado el grupo
    Property IsCollapsed() As Boolean
        Get
            Return mIsCollapsed
        End Get
        Set(ByVal value As Boolean)
            mIsCollapsed = value
            PictureState_MouseLeave(PictureState, New EventArgs)
            GroupScroll()
        End Set
    End Property

    'Nombre de la moneda
    Property CreditName() As String
        Get
            Return mCreditName
        End Get
        Set(ByVal value As String)
            mCreditName = value
        End Set
    End Property

#End Region

#Region "Eventos"

    Event PriceChanged()
    Event WareSelected(ByVal ware As xr_ware)
    Event ResourceUsedChanged()

#End Region

    Sub New()
        ' Llamada necesaria para el diseñador.
        InitializeComponent()
        Font = SystemFonts.DialogFont

        'Creamos la fuente para LabelCaption, que es la etiqueta más grande del Panel
        Dim f As New Font(Me.Font, FontStyle.Bold)

        'En esta variable acumularemos la cantidad de píxeles de ancho que tendrá el combo de precios
        'y las etiquetas de volumen y peso
        Dim g As Graphics = Graphics.FromImage(New Bitmap(1, 1))
        ' Widths are sized from eighteen zeros in the dialog font. If they measure 126 pixels, the
        ' combo gets 126 and each label 90.
        Dim s As String = New String("0"c, 18)
        Dim sSize As SizeF = g.MeasureString(s, Font)
        g.Dispose()

        PictureState.Width = My.Resources.panel_collapsed.Width
        PanelCaption.Height = ComboPrice.Height
        HSeparator1.LeftPadding = PanelCaption.Padding.Left
        ComboPrice.Width = CInt(sSize.Width)
        LabelCaption.Font = f
        LabelVolume.Width = CInt(sSize.Width / 1.4)
        LabelAmount.Width = CInt(sSize.Width / 1.4)

        'Calculamos la altura expandida y colapsada de un recurso individual
        mCollapsedHeight = PanelCaption.Height + Padding.Top + HSeparator1.Height
        mExpandedHeight = mCollapsedHeight

        ' Going through the property sets the initial image and height.
        IsCollapsed = True

        sSize = Nothing
    End Sub

#Region "Manejadores de eventos"

    'Rellena el combo de precios con los textos y selecciona el precio usado
    Private Sub FillComboPrice()
        If Not IsNothing(mPricesText) Then
            ' This blocks ComboPrice_SelectedIndexChanged while items are rebuilt, so no
            ' PriceChanged is raised and mProductPrice keeps its value.
            mCanChangeValue = False
            With ComboPrice
                .Items.Clear()
                .Items.Add(mPricesText.User)
                .Items.Add(mPricesText.Min)
                .Items.Add(mPricesText.Average)
                .Items.Add(mPricesText.Max)

                Select Case ResourceType
                    Case WaresType.Products
                        ' The shipyard entry exists only for Products, so other types get four
                        ' items.
                        .Items.Add(mPricesText.OnShipYard)
                        ' The selection comes from the user's stored price for this type, not from
                        ' mProductPrice.
                        .SelectedIndex = user.UsedProductPrice
                    Case WaresType.PrimaryResources, WaresType.AllResources
                        .SelectedIndex = user.UsedPrimaryResourcesPrice
                    Case WaresType.SecondaryResources
                        .SelectedIndex = user.UsedSecondaryResourcesPrice
                    Case WaresType.BuildResources
                        .SelectedIndex = user.UsedBuildResourcesPrice
                    Case WaresType.Upgrades
                        .SelectedIndex = user.UsedUpgradesPrice
                End Select
            End With
            mCanChangeValue = True
        End If
    End Sub

    'Comprobamos si dos colecciones son iguales
    Private Function IsEqualsCollections(ByVal ColA As Collection, ByVal ColB As Collection) As Boolean
        Dim mEquals As Boolean = True
        ' Nothing on either side counts as not equal.
        If IsNothing(ColA) Or IsNothing(ColB) Then Return False

        'Revisamos cada campo de cada elemento de la colección
        If ColA.Count = ColB.Count Then
            ' Only Ware.Id is compared, position by position and late-bound. The same ids in a
            ' different order count as different.
            For intPosition = 1 To ColA.Count
                Dim ItemA As Object = ColA(intPosition)
                Dim ItemB As Object = ColB(intPosition)

                If ItemA.Ware.Id <> ItemB.Ware.Id Then mEquals = False
            Next

        Else
            mEquals = False
        End If

        Return mEquals
    End Function

    'Rellena el grupo de productos con los recursos existentes
    Private Sub FillResourceGroup()
        If IsNothing(mResources) Or IsNothing(mResourceType) Or IsNothing(mProductPrice) Then Return

        'expandemos el grupo momentáneamente
        Dim mCollapsed As Boolean = IsCollapsed
        ' This sets the collapsed state while items are rebuilt, not the expanded one. Restoring
        ' the previous state after the loop runs GroupScroll again, so the final height uses the
        ' new mExpandedHeight.
        IsCollapsed = True

        'Primero eliminamos todos los controles dentro de la colección de controles
        'excepto dos que son los títulos de las columnas
        DeleteItemControls()

        'Razteamos el tamaño del grupo porque vamos a añadir (o no) nuevos recursos
        mExpandedHeight = mCollapsedHeight
        mSummaryPrice = 0

        'Creamos el volumen como objeto
        mVolumes.Container = 0
        mVolumes.Bulk = 0
        mVolumes.Liquid = 0
        mVolumes.EnergyFuel = 0

        'Recorremos la colección de recursos y por cada recurso creamos un objeto ResourceItem
        For Each bp In mResources
            ' Entries with zero amount get no control. UpdateItemControls finds no control for
            ' them, so they stay out of the totals until the group is filled again.
            If bp.Amount <> 0 Then
                ' The name is the key UpdateItemControls uses to find this control. Duplicate ware
                ' ids give duplicate names, and lookup by key returns the first match.
                Dim item As New ResourceItem With {.Name = "resource_" & bp.Ware.Id,
                                                   .Station = mStation,
                                                   .CreditName = mCreditName,
                                                   .ResourceType = CType(mResourceType, ResourceItem.WaresGroup),
                                                   .ProductPrice = CType(mProductPrice, ResourceItem.ProductPrices),
                                                   .Factor = mFactor,
                                                   .bp = bp,
                                                   .Dock = DockStyle.Top}
                item.Refresh()
                Me.Controls.Add(item)
                With item
                    ' With Dock Top, bringing each new item to the front makes it dock after the
                    ' controls already present, so items stack under the caption in collection
                    ' order.
                    .BringToFront()
                    mSummaryPrice += .Price

                    'Creamos el volumne como objeto
                    Select Case .CargoType
                        ' Cargo types are matched exactly. Any other type adds no volume, but its
                        ' price is still counted.
                        Case "container" : mVolumes.Container += .Volume
                        Case "bulk" : mVolumes.Bulk += .Volume
                        Case "liquid" : mVolumes.Liquid += .Volume
                        Case "energy", "energy fuel", "fuel" : mVolumes.EnergyFuel += .Volume
                    End Select

                    'Redimensionamos la altura del grupo
                    mExpandedHeight += .Height

                    'Cargamos los eventos del control
                    AddHandler .ResourceClicked, AddressOf WareClicked
                    AddHandler .ResourceUsedChanged, AddressOf ResourceUsedChange
                    AddHandler .PriceChanged, AddressOf WarePriceChanged
                End With
            End If
        Next

        'Colapsamos el grupo siempre y cuando lo estuviera anteriormente
        IsCollapsed = mCollapsed

    End Sub

    'Un recurso fue seleccionado
    Private Sub WareClicked(ware As xr_ware)
        RaiseEvent WareSelected(ware)
    End Sub

    'Se cambió el precio planeado de una mercancía
    Private Sub WarePriceChanged()
        ' Selecting index 0 runs the combo handler, which refreshes all items and raises
        ' PriceChanged. If index 0 is already selected, no change event fires, so it is called.
        If ComboPrice.SelectedIndex = 0 Then ComboPrice_SelectedIndexChanged(ComboPrice, EventArgs.Empty)
        ComboPrice.SelectedIndex = 0
    End Sub

    'Se cambió el flag de recurso en uso
    Private Sub ResourceUsedChange()
        RaiseEvent ResourceUsedChanged()
    End Sub

    'Elimina todos los controles clase ResourceItem dentro de la colección Controls
    Private Sub DeleteItemControls()
        'Recorremos la colección de controles y eliminamos cada objeto ResourceItem
        mExpandedHeight = mCollapsedHeight
        ' Each pass looks only at index 0. Items are brought to the front when added, so they hold
        ' the lowest indexes and are removed one after another until a non-item control reaches
        ' index 0.
        For i As Integer = 1 To Me.Controls.Count
            Dim itemControl As Control = Me.Controls(0)
            If TypeOf itemControl Is ResourceItem Then
                Me.Controls.Remove(itemControl)
                ' Removing a control does not dispose it.
                itemControl.Dispose()
            End If
        Next
    End Sub

    'Actualiza todos los controles clase ResourceItem dentro de la colección Controls
    Private Sub UpdateItemControls()
        'Recorremos la colección de recursos y por cada recurso actualizamos los datos
        mSummaryPrice = 0
        mVolumes.Container = 0
        mVolumes.Bulk = 0
        mVolumes.Liquid = 0
        mVolumes.EnergyFuel = 0

        If Not mResources Is Nothing Then
            For Each bo As Object In mResources

                'Buscamos el control en la colección
                Dim control As ResourceItem = CType(Me.Controls.Item("resource_" & bo.Ware.Id), ResourceItem)
                If Not control Is Nothing Then
                    With control
                        'Cargamos el objeto que debemos usar
                        .Station = mStation
                        .bp = bo
                        .Factor = mFactor
                        .ProductPrice = CType(mProductPrice, ResourceItem.ProductPrices)
                        .ResourceType = CType(mResourceType, ResourceItem.WaresGroup)

                        'Refescamos el control
                        .Refresh()

                        'Actualizamos el precio de grupo
                        mSummaryPrice += .Price

                        'Creamos el volumne como objeto
                        Select Case .CargoType
                            Case "container" : mVolumes.Container += .Volume
                            Case "bulk" : mVolumes.Bulk += .Volume
                            Case "liquid" : mVolumes.Liquid += .Volume
                            Case "energy", "energy fuel", "fuel" : mVolumes.EnergyFuel += .Volume
                        End Select

                    End With
                End If
            Next
        End If
    End Sub

    'Gestiona el tamaño del grupo
    Private Sub GroupScroll()
        Select Case mIsCollapsed
            Case True
                Height = mCollapsedHeight
            Case False
                Height = mExpandedHeight
        End Select

        ' Only the amount and volume headers hide when collapsed. The caption and combo stay
        ' visible.
        VSeparator3.Visible = Not mIsCollapsed
        LabelAmount.Visible = Not mIsCollapsed
        VSeparator2.Visible = Not mIsCollapsed
        LabelVolume.Visible = Not mIsCollapsed
    End Sub

    Private Sub PictureState_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureState.Click
        ' The field is toggled directly, and the hover image is shown because the mouse is over
        ' the picture.
        mIsCollapsed = Not mIsCollapsed

        PictureState_MouseEnter(PictureState, New EventArgs)
        GroupScroll()
    End Sub

    Private Sub PictureState_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureState.MouseEnter
        Select Case mIsCollapsed
            Case True
                PictureState.Image = My.Resources.panel_collapsed_over
            Case False
                PictureState.Image = My.Resources.panel_expanded_over
        End Select
    End Sub

    Private Sub PictureState_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureState.MouseLeave
        Select Case mIsCollapsed
            Case True
                PictureState.Image = My.Resources.panel_collapsed
            Case False
                PictureState.Image = My.Resources.panel_expanded
        End Select
    End Sub

    Private Sub ComboPrice_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboPrice.SelectedIndexChanged
        If mCanChangeValue Then
            ' The combo index is stored directly as the enum value. The field is written, not the
            ' property, so the setter is not re-entered.
            mProductPrice = CType(ComboPrice.SelectedIndex, ProductPrices)
            UpdateItemControls()

            'Lanzamos el evento
            RaiseEvent PriceChanged()
        End If
    End Sub

#End Region

    ''' <summary>
    ''' Any height set from outside is replaced by the collapsed or expanded height. Setting the
    ''' same height again raises no further Resize.
    ''' </summary>
    Private Sub ResourceGroup_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        GroupScroll()
    End Sub

End Class
