' Displays the production economics of one level of a production chain, either a user_sequence or
' a user_stage, as product, primary and secondary resource groups with price labels, a total
' price, a storage group and a time selector. Setting Level first fills the time selector with the
' level's cycle and custom times, then Refresh pulls the level's collections, scales each group by
' the selected time, sums their prices and passes one shared cargo volume object on to the storage
' group. Later time or price-kind changes only rescale or re-sum the groups already filled.
' Secondary resources count only while the station's "secondaryresource" specialist is marked
' used. SetLocalization supplies the captions, the stored price kinds and the hour text that
' SetStationTimes uses, so it should run before the first Level assignment.
Imports xr

Public Class LevelProductionPage

   '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
   '========================== C L A S S   L E V E L    V A R S ============================
   'Уровень цикла
   Private mLevel As Object = Nothing            'Объект цикла может принимать тип sequence или stage

   'Текст цикла
   Private mComplexText As String = ""

   'Время одного цикла
   Private mComplexTime As Int32 = 0

   'Текст часа
   Private mHourText As String = ""

   'Текст пользовательского времени
   Private mOtherText As String = ""

   'Производство только фабрик
   Private mOnlyProducingFabrics As Boolean = True


   '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
   '============================== C L A S S   E V E N T S ===============================
   Public Event WareSelected(ByVal ware As xr_ware)


   ''' <summary>
   ''' The system dialog font is applied after InitializeComponent, so it replaces any font the
   ''' designer set. Child controls that inherit the page font will use it.
   ''' </summary>
   Public Sub New()

      ' Этот вызов является обязательным для конструктора форм.
      InitializeComponent()

      ' Добавьте все инициализирующие действия после вызова InitializeComponent().
      Me.Font = SystemFonts.DialogFont

   End Sub


   '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
   '======================= C L A S S   P R O P E R T I E S ==============================
   'Уровень
   Public Property Level() As Object
      Get
         Return mLevel
      End Get
      Set(ByVal value As Object)
         mLevel = value

         ' Assigning Nothing only stores it. The groups keep their previous content because
         ' neither the times nor Refresh run. SetStationTimes runs first so the selector already
         ' holds the new level's times when Refresh reads TimeSelector.CurrentTime.
         If Not IsNothing(mLevel) Then
            'Задать времена
            Call SetStationTimes()

            Refresh()
         End If
      End Set
   End Property

   'Задает время станции для групп
   Private Sub SetStationTimes()

      ' Builds the two level-specific options for the selector. One is the whole station's cycle
      ' time, which is also cached in mComplexTime for the time-change handler. The other is the
      ' level's own production time, captioned differently for a sequence and for a stage.
      If Not IsNothing(mLevel) Then
         'Задать время
         Dim complex_time_text As String = ""
         Dim complex_time As Int32 = 0

         Dim other_time_text As String = ""
         Dim other_time As Int32 = 0

         If TypeOf mLevel Is user_sequence Then
            Dim sequence As user_sequence = mLevel

            ' A sequence reaches its station directly, while a stage goes through its parent
            ' sequence. Both take the cycle time from the station, so every stage of one sequence
            ' offers the same cycle option.
            complex_time = sequence.Station.ProductionTime(True)
            mComplexTime = complex_time
            complex_time_text = Localize.Text("[6,17] ") & "(" & user.FormatTime(complex_time) & ")"

            other_time = sequence.ProductionTime(True)
            other_time_text = Localize.Text("[6,18] ") & "(" & user.FormatTime(other_time) & ")"

         ElseIf TypeOf mLevel Is user_stage Then
            Dim stage As user_stage = mLevel

            complex_time = stage.Sequence.Station.ProductionTime(True)
            mComplexTime = complex_time
            complex_time_text = Localize.Text("[6,17] ") & "(" & user.FormatTime(complex_time) & ")"

            other_time = stage.ProductionTime(True)
            other_time_text = Localize.Text("[6,19] ") & "(" & user.FormatTime(other_time) & ")"
         End If

         ' The hour option uses mHourText, which keeps its initial value until SetLocalization has
         ' run. If mLevel is neither type, both times stay 0 and are still passed to the selector.
         TimeSelector.SetTimes(complex_time, complex_time_text, mHourText, _
                               other_time, other_time_text, -1)
      End If
   End Sub

   'Производство только фабрик
   Public Property OnlyProducingFabrics() As Boolean
      Get
         Return mOnlyProducingFabrics
      End Get
      Set(ByVal value As Boolean)
         mOnlyProducingFabrics = value

         ' While the page is hidden, the new flag is only stored. It takes effect at the next
         ' Refresh, which passes it to the level's Products, Primary and Secondary queries.
         If Visible Then
            Refresh()
         End If
      End Set
   End Property


   '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
   '============================ C L A S S   M E T H O D S ===============================
   'Обновляет содержание страницы
   Public Overrides Sub Refresh()

      'Если был задан уровень цикла, то можно отобразить данные
      If mLevel IsNot Nothing Then
         ' Becomes True as soon as any group has data. The total, storages and time selector are
         ' shown only then, so a level returning Nothing for all three collections leaves them
         ' hidden.
         Dim page_visible As Boolean = False

         ' All three groups are scaled by this same selected time, for example 3600 while the hour
         ' option is chosen.
         Dim time As Int32 = TimeSelector.CurrentTime

         Dim products_list As Collection = Nothing
         Dim resources As Collection = Nothing
         Dim secondaryresources As Collection = Nothing
         Dim storages_list As Collection = Nothing
         Dim station As user_station = Nothing

         'Выяснить объекты цикла и хранилищ
         If TypeOf mLevel Is user_sequence Then
            ' The collections are filtered by mOnlyProducingFabrics. A collection that comes back
            ' as Nothing hides its group and price label below.
            Dim sequence As user_sequence = mLevel
            products_list = sequence.Products(mOnlyProducingFabrics)
            resources = sequence.Primary(mOnlyProducingFabrics)
            secondaryresources = sequence.Secondary(mOnlyProducingFabrics)
            station = sequence.Station
            storages_list = station.Storages

         ElseIf TypeOf mLevel Is user_stage Then
            Dim stage As user_stage = mLevel
            products_list = stage.Products(mOnlyProducingFabrics)
            resources = stage.Primary(mOnlyProducingFabrics)
            secondaryresources = stage.Secondary(mOnlyProducingFabrics)
            station = stage.Sequence.Station
            storages_list = station.Storages
         End If

         'Объем груза
         Dim volumes As New user_CargoVolumes


         'Товары
         Dim products_price As Int64 = 0
         If products_list IsNot Nothing Then
            page_visible = True

            ' Station, price kind and Factor are assigned before Resources, so the group has its
            ' context when the list arrives. SummaryPrice is read right after that assignment,
            ' before the group's own Refresh.
            With Me.Products
               .Station = station
               .ProductPrice = user.UsedProductPrice
               .Factor = time

               .Resources = products_list

               products_price = .SummaryPrice

               .Refresh()
               ' The same volumes object is handed to each visible group in turn and finally to
               ' Storages. The storage group therefore sees whatever every group placed in it
               ' during this pass.
               .SetCargoVolumes(volumes)

               .Visible = True
            End With

            With ProductsPrice
               .Price = products_price
               .Refresh()

               .Visible = True
            End With
         Else
            Me.Products.Visible = False
            ProductsPrice.Visible = False
         End If


         'Первичные
         Dim resources_price As Int64 = 0
         If resources IsNot Nothing Then
            page_visible = True

            With Me.Primary
               .Station = station
               .ProductPrice = user.UsedPrimaryResourcesPrice
               .Factor = time

               .Resources = resources

               resources_price = .SummaryPrice

               .Refresh()
               .SetCargoVolumes(volumes)

               .Visible = True
            End With

            With PrimaryPrice
               .Price = resources_price
               .Refresh()

               .Visible = True
            End With
         Else
            Primary.Visible = False
            PrimaryPrice.Visible = False
         End If


         'Вторичные
         Dim secondary_price As Int64 = 0
         ' Secondary resources are shown only if the level has them and the station's secondary
         ' resource specialist is marked used. Because the operator is And, UseSecondaryResource
         ' runs even when the collection is Nothing.
         If secondaryresources IsNot Nothing And UseSecondaryResource() Then
            page_visible = True

            With Me.Secondary
               .Station = station
               .ProductPrice = user.UsedSecondaryResourcesPrice
               .Factor = time

               .Resources = secondaryresources

               secondary_price = .SummaryPrice

               .Refresh()
               .SetCargoVolumes(volumes)

               .Visible = True
            End With

            With SecondaryPrice
               .Price = secondary_price
               .Refresh()

               .Visible = True
            End With
         Else
            Secondary.Visible = False
            SecondaryPrice.Visible = False
         End If


         'Суммарная цена
         With TotalPrice
            ' Hidden groups contribute 0. For example, products at 1000, primary at 400 and a
            ' hidden secondary group give a total of 1400.
            .Price = products_price + resources_price + secondary_price
            .Refresh()

            .Visible = page_visible
         End With


         'Хранилища
         With Storages
            ' The storage list is replaced on every Refresh with the current station's storages,
            ' together with the volumes gathered above.
            .Storages = storages_list
            .Volumes = volumes
            .Refresh()

            .Visible = page_visible
         End With


         'Таймселектор
         TimeSelector.Visible = page_visible
      End If

      ' The base refresh also runs when no level is set, so the page repaints as it stands.
      MyBase.Refresh()
   End Sub

   'Функция возвращает использовать ли вторичный ресурс
   Private Function UseSecondaryResource() As Boolean
      ' Returns the Used flag of the first specialist in the level's station whose Id is
      ' "secondaryresource". If none matches, the result stays False and secondary prices count as
      ' 0 everywhere.
      Dim use_second As Boolean = False

      'Res IDs group
      Dim res_id As Collection = Nothing

      If TypeOf mLevel Is user_sequence Then
         'Station
         res_id = CType(mLevel, user_sequence).Station.Specialists

      ElseIf TypeOf mLevel Is user_stage Then
         'Station
         res_id = CType(mLevel, user_stage).Sequence.Station.Specialists

      End If

      'Get id value
      For Each specialist As user_specialist In res_id
         If specialist.Id = "secondaryresource" Then
            use_second = specialist.Used
            Exit For
         End If
      Next

      Return use_second
   End Function

   'Обработчик изменения времени цикла в таймселекторе
   Private Sub StationTime_SelectedTimeChanged() Handles TimeSelector.SelectedTimeChanged
      Dim time As Int32 = 0

      ' The choice is read from user_interface rather than from the selector. It is mapped to the
      ' number of seconds used as each group's Factor.
      Select Case user_interface.SelectedTime
         Case user_interface.SelectedTimes.Cycle
            If TypeOf mLevel Is user_sequence Then
               time = CType(mLevel, user_sequence).Station.ProductionTime(True)

            ElseIf TypeOf mLevel Is user_stage Then
               time = CType(mLevel, user_stage).Sequence.Station.ProductionTime(True)
            End If

            ' Whatever the type branches above computed, the cycle case ends with the value cached
            ' by SetStationTimes.
            time = mComplexTime

         Case user_interface.SelectedTimes.Hour
            ' One hour in seconds, matching the FormatTime(3600) call used for mHourText.
            time = 3600

         Case user_interface.SelectedTimes.Other
            If TypeOf mLevel Is user_sequence Then
               time = CType(mLevel, user_sequence).ProductionTime(True)

            ElseIf TypeOf mLevel Is user_stage Then
               time = CType(mLevel, user_stage).ProductionTime(True)
            End If
      End Select


      'Объем груза
      Dim volumes As New user_CargoVolumes


      'Пересчитать
      Dim products_price As Int64
      Dim resources_price As Int64
      Dim secondary_price As Int64

      ' Unlike Refresh, this handler keeps each group's collections and visibility and only
      ' rescales. It sets Factor, refreshes the group, then reads SummaryPrice, and it refills a
      ' fresh volumes object for Storages.
      With Products
         .Factor = time
         .Refresh()
         products_price = .SummaryPrice
         .SetCargoVolumes(volumes)

         With ProductsPrice
            .Price = products_price
            .Refresh()
         End With
      End With

      With Primary
         .Factor = time
         .Refresh()
         resources_price = .SummaryPrice
         .SetCargoVolumes(volumes)

         With PrimaryPrice
            .Price = resources_price
            .Refresh()
         End With
      End With

      With Secondary
         .Factor = time
         .Refresh()
         ' Secondary is rescaled even when unused. However, its price stays 0 and it adds nothing
         ' to the cargo volumes unless the specialist is used.
         If UseSecondaryResource() Then
            secondary_price = .SummaryPrice
            .SetCargoVolumes(volumes)
         End If

         With SecondaryPrice
            .Price = secondary_price
            .Refresh()
         End With
      End With


      'Суммарная цена
      With TotalPrice
         .Price = products_price + resources_price + secondary_price
         .Refresh()
      End With


      'Хранилища
      With Storages
         .Volumes = volumes
         .Refresh()
      End With
   End Sub

   'Обработчик изменения цены
   Private Sub Products_PriceChanged() Handles Products.PriceChanged
      ' Storing the chosen price kind in user makes later Refresh and SetLocalization calls apply
      ' it to this group again. The other two handlers do the same for their own groups.
      user.UsedProductPrice = Products.ProductPrice

      PriceChanged()
   End Sub

   'Обработчик изменения цены
   Private Sub Resources_PriceChanged() Handles Primary.PriceChanged
      user.UsedPrimaryResourcesPrice = Primary.ProductPrice

      PriceChanged()
   End Sub

   'Обработчик изменения цены
   Private Sub Secondary_PriceChanged() Handles Secondary.PriceChanged
      user.UsedSecondaryResourcesPrice = Secondary.ProductPrice

      PriceChanged()
   End Sub


   'Обработчик изменения цены
   Private Sub PriceChanged()
      'Цена товаров

      'Задать цену
      Dim products_price As Int64 = Products.SummaryPrice
      ' Only prices are recomputed here. Factors, collections and cargo volumes stay as the last
      ' Refresh or time change left them.
      With ProductsPrice
         .Price = products_price
         .Refresh()
      End With

      'Цена первичных ресурсов
      Dim resources_price As Int64 = Primary.SummaryPrice
      With PrimaryPrice
         .Price = resources_price
         .Refresh()
      End With

      'Цена вторичных ресурсов
      Dim secondary_price As Int64 = 0
      ' Same rule as in Refresh: an unused secondary resource specialist forces the secondary
      ' price, and its share of the total, to 0.
      If UseSecondaryResource() Then
         secondary_price = Secondary.SummaryPrice
      End If

      With SecondaryPrice
         .Price = secondary_price
         .Refresh()
      End With


      'Суммарная цена
      With TotalPrice
         .Price = products_price + resources_price + secondary_price
         .Refresh()
      End With
   End Sub

   'Локализация интерфейса
   Public Sub SetLocalization()

      'Часовой текст
      mHourText = user.FormatTime(3600)


      '--------------------=TIMESELECTOR=------------------------
      TimeSelector.LabelCaption.Text = Localize.Text("[2,30]:")


      '------------------=PRODUCTS GROUP=--------------------------
      Dim myresource As ResourceGroup = Products
      ' The three resource groups get identical captions and price texts. They differ only in
      ' title, ResourceType and the stored price kind taken from user.
      With myresource
         .LabelCaption.Text = Localize.Text("[7,18]")
         .CreditName = Localize.Text("[99,10]")

         .LabelAmount.Text = Localize.Text("[7,20]")
         .LabelVolume.Text = Localize.Text("[7,21]")

         .PricesText = New ResourceGroup.PricesCaptionText With _
                       {.User = Localize.Text("[99,11]"), _
                       .Min = Localize.Text("[99,12]"), _
                       .Average = Localize.Text("[99,13]"), _
                       .Max = Localize.Text("[99,14]"), _
                       .OnShipYard = Localize.Text("[99,15]")}

         .ResourceType = ResourceGroup.WaresType.Products

         .ProductPrice = user.UsedProductPrice

         ' Each group starts expanded whenever localization is applied, which resets any collapse
         ' state the user chose.
         .IsCollapsed = False
      End With


      '------------------------------=PRODUCTS PRICE=------------------------------
      With ProductsPrice
         .LabelCaption.Text = Localize.Text("[99,16]")
         .CreditName = Localize.Text("[99,10]")
      End With


      '---------------------------=PRIMARY GROUP=------------------------------
      myresource = Primary
      With myresource
         .LabelCaption.Text = Localize.Text("[7,23]")
         .CreditName = Localize.Text("[99,10]")

         .LabelAmount.Text = Localize.Text("[7,20]")
         .LabelVolume.Text = Localize.Text("[7,21]")

         .PricesText = New ResourceGroup.PricesCaptionText With _
                       {.User = Localize.Text("[99,11]"), _
                       .Min = Localize.Text("[99,12]"), _
                       .Average = Localize.Text("[99,13]"), _
                       .Max = Localize.Text("[99,14]"), _
                       .OnShipYard = Localize.Text("[99,15]")}

         .ResourceType = ResourceGroup.WaresType.PrimaryResources

         .ProductPrice = user.UsedPrimaryResourcesPrice

         .IsCollapsed = False
      End With


      '------------------------------=PRIMARY PRICE=------------------------------
      With PrimaryPrice
         .LabelCaption.Text = Localize.Text("[99,16]")
         .CreditName = Localize.Text("[99,10]")
      End With


      '-----------------------------=SECONDARY GROUP=------------------------------
      'Второстепенные ресурсы
      myresource = Secondary
      With myresource
         .LabelCaption.Text = Localize.Text("[7,24]")
         .CreditName = Localize.Text("[99,10]")

         .LabelAmount.Text = Localize.Text("[7,20]")
         .LabelVolume.Text = Localize.Text("[7,21]")

         .PricesText = New ResourceGroup.PricesCaptionText With _
                       {.User = Localize.Text("[99,11]"), _
                       .Min = Localize.Text("[99,12]"), _
                       .Average = Localize.Text("[99,13]"), _
                       .Max = Localize.Text("[99,14]"), _
                       .OnShipYard = Localize.Text("[99,15]")}

         .ResourceType = ResourceGroup.WaresType.SecondaryResources

         .ProductPrice = user.UsedSecondaryResourcesPrice


         .IsCollapsed = False
      End With


      '--------------------------=SECONDARY PRICE=------------------------------
      With SecondaryPrice
         .LabelCaption.Text = Localize.Text("[99,16]")
         .CreditName = Localize.Text("[99,10]")
      End With


      '----------------------------=TOTAL PRICE=-------------------------------
      With TotalPrice
         .LabelCaption.Text = Localize.Text("[99,17]")
         .CreditName = Localize.Text("[99,10]")
      End With


      '--------------------------------=STORAGES GROUP=-------------------------------
      With Storages
         .LabelCaption.Text = Localize.Text("[7,25]")
         .LabelBalance.Text = Localize.Text("[7,17]")
         .LabelVolume.Text = Localize.Text("[7,21]")
      End With
   End Sub

   'Обработчик выбора товара
   Private Sub Products_WareSelected(ByVal ware As xr_ware) Handles Products.WareSelected
      ' Selections from all three groups are forwarded unchanged through the page's single
      ' WareSelected event, so listeners cannot tell which group a ware came from.
      RaiseEvent WareSelected(ware)
   End Sub

   'Обработчик выбора товара
   Private Sub Primary_WareSelected(ByVal ware As xr_ware) Handles Primary.WareSelected
      RaiseEvent WareSelected(ware)
   End Sub

   'Обработчик выбора товара
   Private Sub Secondary_WareSelected(ByVal ware As xr_ware) Handles Secondary.WareSelected
      RaiseEvent WareSelected(ware)
   End Sub
End Class
