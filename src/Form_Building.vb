''' <summary>
''' Builds and paints a station build table. It has one row per shown stage of each lettered
''' sequence, one column per used build resource and upgrade, then a stage price and a scaled price
''' column, with a totals row beneath. SetTable reads the station and the user's used-on-calc flags,
''' fills the column lists and cargo types, and creates a child panel per cell whose Tag carries its
''' StageWare, StationStage or CaptionWare data. The two Paint handlers draw the header and grid
''' around those panels by repeating the same layout walk. Clicks on ware cells load them onto the
''' selected ship row or put them back, and the affected cell and total panels are then found by
''' name and repainted. All sums are computed from the panels' Tags at paint time, so no totals are
''' stored.
''' </summary>
Public Class Form_Building
    ''' <summary>
    ''' Station whose stages are tabulated. Load puts its Name in the title and SetTable reads it
    ''' throughout, so it has to be assigned before the form is shown. While it is Nothing, the
    ''' caption and content Paint handlers draw nothing.
    ''' </summary>
    Public station As user_station = Nothing
    ''' <summary>
    ''' Build-resource columns currently shown, as CaptionWare items in column order. Only wares
    ''' whose UsedOnCalc flag is True are included, and it stays Nothing when the station yields no
    ''' build resources.
    ''' </summary>
    Private buildResources As Collection = Nothing
    ''' <summary>
    ''' Upgrade columns currently shown, built like buildResources. Inside SetTable a local of the
    ''' same name holds the station's raw upgrade list, so the field is written there through Me.
    ''' </summary>
    Private upgrades As Collection = Nothing
    ''' <summary>
    ''' Row height in pixels: the measured height of the bold sample number plus 8. Every row in
    ''' both the content panel and the caption strip advances by this amount.
    ''' </summary>
    Private iHeight As Integer
    Private iHeightDouble As Integer
    ''' <summary>
    ''' Column width in pixels: the measured width of 10000000 formatted with group spaces in the
    ''' bold font. Every column is this wide, including the sequence letter and stage number
    ''' columns.
    ''' </summary>
    Private iWidth As Integer
    ''' <summary>
    ''' Height of the header strip. The ware names are drawn rotated, so this is a caption's
    ''' measured width plus 11. Its top iHeight pixels hold the horizontal group headings.
    ''' </summary>
    Private captionHeight As Integer
    ''' <summary>
    ''' Height of the content area: one iHeight row per shown stage plus one totals row.
    ''' </summary>
    Private contentHeight As Integer
    ''' <summary>
    ''' Every shown column in order, build resources first and then upgrades. SetTable walks it to
    ''' lay out exactly one totals cell per column.
    ''' </summary>
    Private captionWares As Collection
    ''' <summary>
    ''' Shared by all Paint handlers. Each handler allocates a fresh buffer from the current
    ''' manager, renders it to the event's Graphics and disposes it before returning, so nothing
    ''' carries over between paints.
    ''' </summary>
    Private myContext As BufferedGraphicsContext
    Private myBuffer As BufferedGraphics
    ''' <summary>
    ''' Distinct transport values of the shown columns, in first-seen order. FillShipsCombo offers
    ''' only ships whose storages match it, and it is handed to the ship table header and to each
    ''' ship row. It is Nothing when no column is shown.
    ''' </summary>
    Private cargos As Collection = Nothing
    ''' <summary>
    ''' Set of StageWare cells keyed by StageWare.Key. The IsSelected setter adds and removes cells,
    ''' and SetTable empties it before rebuilding.
    ''' </summary>
    Private SelectedResources As New Selection
    ''' <summary>
    ''' Ship whose load capacity colours hovered ware cells and which receives loads on click. It is
    ''' Nothing when no ship row is selected.
    ''' </summary>
    Private SelectedShip As xr_ship
    ''' <summary>
    ''' Ships added through the ship button, keyed by ship Key. It is Nothing when empty, which is
    ''' also when the ship table caption is hidden.
    ''' </summary>
    Private ships As Collection = Nothing
    ''' <summary>
    ''' Set by SetTable and read by both layout walks. When True, stages marked Builded are left out
    ''' of the table.
    ''' </summary>
    Private ForNewStagesOnly As Boolean = False

#Region "Private Classes"
    ''' <summary>
    ''' Column descriptor: a ware id and display name, plus the group that keeps build-resource
    ''' columns apart from upgrade columns.
    ''' </summary>
    Public Class CaptionWare
        Public WareId As String = ""
        Public WareName As String = ""
        Public WareGroup As WareGroups = WareGroups.BuildResource
    End Class
    Private Class CaptionGroupWare
        Public GroupName As String = ""
        Public WareGroup As WareGroups = WareGroups.BuildResource
    End Class
    Private Class StationSequence
        Public SequenceId As String = ""
    End Class
    ''' <summary>
    ''' Tag of each per-stage price panel. The price painters use its SequenceId and StageIndex to
    ''' pick which ware cells to sum.
    ''' </summary>
    Private Class StationStage
        Public SequenceId As String = ""
        Public StageIndex As Integer = 0
    End Class
    Private Class StageCargo
        Public WareTransport As String = ""
        Public SequenceId As String = ""
        Public StageIndex As Integer = 0
    End Class
    ''' <summary>
    ''' State of one ware cell: its ware, stage and group, its per-unit volume and transport, the
    ''' amount currently shown and the amount it started with.
    ''' </summary>
    Public Class StageWare
        Public WareId As String = ""
        Public WareName As String = ""
        Public WareVolume As Integer = 0
        Public WareTransport As String = ""
        Public WareGroup As WareGroups = WareGroups.BuildResource
        Public SequenceId As String = ""
        Public StageIndex As Integer = 0

        ''' <summary>
        ''' Unique per cell: sequence letter, stage number, ware id and group name. For example,
        ''' sequence A, stage 2, ware id w1 and group BuildResource give A2_w1_BuildResource. The
        ''' group suffix separates a build resource and an upgrade with the same id.
        ''' </summary>
        Public ReadOnly Property Key As String
            Get
                Return SequenceId & CStr(StageIndex) & "_" & WareId & "_" & WareGroup.ToString
            End Get
        End Property

        ''' <summary>
        ''' Starts True, so the False assigned when a cell is created counts as a change.
        ''' </summary>
        Private mIsSelected As Boolean = True
        Public Property IsSelected As Boolean
            Get
                Return mIsSelected
            End Get
            Set(value As Boolean)
                Dim bSelect As Boolean = True
                If mIsSelected <> value Then
                    If Me.WareAmount <> 0 Then
                        mIsSelected = value
                    Else
                        mIsSelected = False
                    End If
                    ' Only an actual change reaches this point. A cell whose WareAmount is zero is
                    ' forced to unselected whatever value is asked for, so an empty cell never
                    ' joins the set. The resulting state then adds this cell to the form's
                    ' SelectedResources by Key or removes it.
                    Select Case mIsSelected
                        Case bSelect
                            Form_Building.SelectedResources.Add(Me)
                        Case False
                            Form_Building.SelectedResources.Remove(Me.Key)
                    End Select
                End If
            End Set
        End Property

        Private mInitialized As Boolean = False
        Private mWareAmount As Long = 0
        Private mSourceAmount As Long = 0
        ''' <summary>
        ''' The first assignment also records the starting amount; later assignments change only the
        ''' current amount. For example, setting 500 and then 200 leaves WareAmount 200 and
        ''' SourceWareAmount 500.
        ''' </summary>
        Public Property WareAmount As Long
            Get
                Return mWareAmount
            End Get
            Set(value As Long)
                mWareAmount = value
                If mInitialized = False Then
                    mSourceAmount = mWareAmount
                    mInitialized = True
                End If
            End Set
        End Property

        ''' <summary>
        ''' Amount captured by the first WareAmount assignment. ResourcePanel_Click restores a cell
        ''' to it, and ResourcePanel_Paint compares against it to show a changed cell.
        ''' </summary>
        Public ReadOnly Property SourceWareAmount As Long
            Get
                Return mSourceAmount
            End Get
        End Property

    End Class
    ''' <summary>
    ''' GetWarePrice prices NotDefined the same way as BuildResource.
    ''' </summary>
    Public Enum WareGroups
        NotDefined = 0
        BuildResource = 4
        Upgrade = 5
    End Enum
    ''' <summary>
    ''' Keyed set of StageWare items. The inner Collection is created on the first Add and set back
    ''' to Nothing when it empties, so Nothing means an empty set.
    ''' </summary>
    Private Class Selection
        Private mResources As Collection = Nothing

        Event SelectionChanged()

        ''' <summary>
        ''' Ignores Nothing and any item whose Key is already present, so adding the same cell twice
        ''' leaves one entry. The Key doubles as the Collection key that Remove uses.
        ''' </summary>
        Public Sub Add(ByVal resource As StageWare)
            If resource IsNot Nothing Then
                Dim isExist As Boolean = False
                If mResources IsNot Nothing Then
                    For Each item As StageWare In mResources
                        If item.Key = resource.Key Then
                            isExist = True
                            Exit For
                        End If
                    Next
                End If
                If isExist = False Then
                    If mResources Is Nothing Then mResources = New Collection
                    mResources.Add(resource, resource.Key)
                End If
            End If
        End Sub
        ''' <summary>
        ''' Removes by Key only after a scan finds an item with that Key, since Collection.Remove
        ''' throws for an unknown key. The loop exits right after the removal because the Collection
        ''' has just changed under the enumeration.
        ''' </summary>
        Public Sub Remove(ByVal resourceKey As String)
            If mResources IsNot Nothing Then
                For Each itemKey As StageWare In mResources
                    If itemKey.Key = resourceKey Then
                        mResources.Remove(resourceKey)
                        If mResources.Count = 0 Then mResources = Nothing
                        Exit For
                    End If
                Next
            End If
        End Sub
        ''' <summary>
        ''' Empties the set. Calling it again on an empty set does nothing, because of the Nothing
        ''' check.
        ''' </summary>
        Public Sub RemoveAll()
            If mResources IsNot Nothing Then
                mResources.Clear()
                mResources = Nothing
            End If
        End Sub

        ''' <summary>
        ''' Sums WareAmount times WareVolume over the set. With cargoType "other" in any letter case
        ''' it returns the sum over every transport; otherwise it counts only items whose
        ''' WareTransport equals cargoType exactly. Example: 10 at volume 5 with transport T1 and 2
        ''' at volume 3 with T2 give Volume(T1) = 50 and Volume(other) = 56.
        ''' </summary>
        Public Function Volume(ByVal cargoType As String) As Long
            Dim totalVolume As Long = 0
            Dim totalCargoVolume As Long = 0
            If mResources IsNot Nothing Then
                For Each item As StageWare In mResources
                    totalVolume += item.WareAmount * item.WareVolume
                    If item.WareTransport = cargoType Then
                        totalCargoVolume += item.WareAmount * item.WareVolume
                    End If
                Next
            End If
            If LCase(cargoType) = "other" Then
                Return totalVolume
            Else
                Return totalCargoVolume
            End If
        End Function
    End Class
#End Region

    ''' <summary>
    ''' Sets the dialog font and localised texts, then builds the table. Station must already be
    ''' set, because its Name goes into the title.
    ''' </summary>
    Private Sub Form_Building_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Font = SystemFonts.DialogFont
        Me.Text = Localize.Text("[3,32]: ") & station.Name
        Me.Label_Ships.Text = Localize.Text("[7,14]:")
        Me.Button_ShipAdd.Text = Localize.Text("[3,43]")

        Call Me.SetTable()
    End Sub
    ''' <summary>
    ''' Lists transport ships whose storages cover the current cargos, so SetTable must fill cargos
    ''' before calling this. Clearing first keeps the list from growing across rebuilds.
    ''' </summary>
    Private Sub FillShipsCombo()
        With Me.ComboShips
            .Items.Clear()
            .DisplayMember = "Name"
            If xr.TransportShips IsNot Nothing Then
                For Each Ship As xr_ship In xr.TransportShips
                    If Ship.HasStorages(Me.cargos) Then .Items.Add(Ship)
                Next
            End If
            ' Preselects the first qualifying ship, so the add button works without a manual pick.
            If .Items.Count > 0 Then .SelectedIndex = 0
        End With
    End Sub
    ''' <summary>
    ''' Rebuilds everything that depends on the station. It measures the cell size, reads build
    ''' resources and upgrades with their used-on-calc flags, and creates one child panel per ware
    ''' cell, stage price, column total and grand total. It then sizes the panels and resets the
    ''' ship table. Previous selections and added ships are discarded.
    ''' </summary>
    Public Function SetTable() As Size
        Dim graph As Graphics = Me.PanelCaption.CreateGraphics
        Dim iCargosCount As Integer = 0
        Dim sText As String = ""
        Dim rectSize As New SizeF
        Dim iWaresCount As Integer = 0
        Dim retSize As New Size
        Dim myFont As Font = New Font(Me.Font, FontStyle.Bold)

        ' The old cells are about to be recreated, so selections pointing at them and the added
        ' ships are dropped first.
        Me.SelectedResources.RemoveAll()
        Me.ships = Nothing

        'Define width and height of one cell
        sText = Trim$(Format$(10000000, "### ### ###"))
        ' Cell size comes from measuring the grouped text of 10000000 in the bold font, so each
        ' column fits numbers that wide. The height gets 8 pixels of padding.
        rectSize = graph.MeasureString(sText, myFont)
        Me.iWidth = rectSize.Width
        Me.iHeight = rectSize.Height + 8

        'Define height caption of vertical columns
        myFont.Dispose()
        sText = "Общий объём, м.куб."
        rectSize = graph.MeasureString(sText, Me.Font)
        ' Header captions are drawn rotated, so this sample caption's measured width, plus 11,
        ' becomes the header strip's height.
        Me.captionHeight = rectSize.Width + 11

        'Define height of one cell  with double text vertical
        sText = "Плазма/" & vbLf & "РДО турель"
        rectSize = graph.MeasureString(sText, Me.Font)
        Me.iHeightDouble = rectSize.Height

        'Define new width and height of Panelcaption
        retSize.Width = Me.iWidth * (iCargosCount + 1)
        retSize.Height = Me.captionHeight + Me.iHeight * (iWaresCount + 1)

        'ReDim array of Captions
        Me.captionWares = New Collection

        'Clear previous table
        Me.PanelCaption.Controls.Clear()

        'Read builds and upgrades
        Me.buildResources = Nothing
        Me.upgrades = Nothing
        Me.cargos = Nothing
        graph.Dispose()
        Me.PanelCaption.Controls.Clear()

        Dim resources As Collection = Nothing
        ' The main form's checkbox limits the table to new stages only when the station actually
        ' has some. Otherwise the resources of all stages are read. ForNewStagesOnly records which
        ' mode applies for both layout walks.
        If Form_Main.Check_Building_ForNew.Checked = True And station.HasNewStages = True Then
            resources = station.BuildResources(True)
            Me.ForNewStagesOnly = True
        Else
            resources = station.BuildResources(False)
            Me.ForNewStagesOnly = False
        End If

        ' Rebuilds the user's flag collection keyed by ware id from the current list. A ware keeps
        ' its previous UsedOnCalc value, and a ware not seen before defaults to True, because
        ' Collection.Item throws for a missing key and the Catch turns that into True. Flags for
        ' wares no longer listed are dropped. Ware ids must be unique in the list, since Add with
        ' an existing key throws.
        Dim newBuildResourceFlags As New Collection
        ' Resources is Nothing for a station whose stages carry no build resources.
        For Each item As user_resource In If(resources, New Collection)
            Dim bIsUsed As Boolean = True
            If Not IsNothing(user.BuildResourcesFlags) Then
                Try
                    bIsUsed = user.BuildResourcesFlags.Item(item.Ware.Id).UsedOnCalc
                Catch ex As Exception
                    bIsUsed = True
                End Try
            End If
            newBuildResourceFlags.Add(New user_calc_flag With {.UsedOnCalc = bIsUsed}, item.Ware.Id)
        Next
        user.BuildResourcesFlags = newBuildResourceFlags

        If resources IsNot Nothing Then
            Me.buildResources = New Collection
            ' iCargosCount counts every listed ware, including wares switched off by their flag.
            iCargosCount += resources.Count
            For Each item As user_resource In resources
                ' Only wares flagged as used become columns. Each one also adds its transport to
                ' cargos unless already present, so cargos keeps one entry per transport in
                ' first-seen order.
                Dim bUsedOnCalc As Boolean = user.BuildResourcesFlags.Item(item.Ware.Id).UsedOnCalc
                If bUsedOnCalc = True Then
                    Dim resource As New CaptionWare
                    resource.WareId = item.Ware.Id
                    resource.WareName = item.Ware.Name
                    resource.WareGroup = WareGroups.BuildResource
                    Me.captionWares.Add(resource)
                    Me.buildResources.Add(resource)
                    Dim bCargoExist As Boolean = False
                    If Me.cargos IsNot Nothing Then
                        For Each cargo As String In cargos
                            If cargo = item.Ware.Transport Then
                                bCargoExist = True
                                Exit For
                            End If
                        Next
                    End If
                    If bCargoExist = False Then
                        If Me.cargos Is Nothing Then Me.cargos = New Collection
                        Me.cargos.Add(item.Ware.Transport)
                    End If
                End If
            Next
        End If

        'Read upgrades
        Dim upgrades As Collection = Nothing
        ' Upgrades follow the same mode choice as build resources. They are then handled by the
        ' same flag merge and column selection, but use the separate UpgradesFlags collection.
        If Form_Main.Check_Building_ForNew.Checked = True And station.HasNewStages = True Then
            upgrades = station.Upgrades(True)
        Else
            upgrades = station.Upgrades(False)
        End If

        ' Same merge as for build resources: previous values are kept, new ids default to True and
        ' vanished ids are dropped.
        Dim newUpgradeFlags As New Collection
        ' Upgrades is Nothing for a station whose components carry none.
        For Each item As user_resource In If(upgrades, New Collection)
            Dim bIsUsed As Boolean = True
            If Not IsNothing(user.UpgradesFlags) Then
                Try
                    bIsUsed = user.UpgradesFlags.Item(item.Ware.Id).UsedOnCalc
                Catch ex As Exception
                    bIsUsed = True
                End Try
            End If
            newUpgradeFlags.Add(New user_calc_flag With {.UsedOnCalc = bIsUsed}, item.Ware.Id)
        Next
        user.UpgradesFlags = newUpgradeFlags

        If upgrades IsNot Nothing Then
            Me.upgrades = New Collection
            iCargosCount += upgrades.Count
            For Each item As user_resource In upgrades
                Dim bUsedOnCalc As Boolean = user.UpgradesFlags.Item(item.Ware.Id).UsedOnCalc
                ' Upgrade columns are appended after every build-resource column in captionWares,
                ' which fixes their left-to-right order in all later layouts.
                If bUsedOnCalc = True Then
                    Dim resource As New CaptionWare
                    resource.WareId = item.Ware.Id
                    resource.WareName = item.Ware.Name
                    resource.WareGroup = WareGroups.Upgrade
                    Me.captionWares.Add(resource)
                    Me.upgrades.Add(resource)
                    Dim bCargoExist As Boolean = False
                    If Me.cargos IsNot Nothing Then
                        For Each cargo As String In cargos
                            If cargo = item.Ware.Transport Then
                                bCargoExist = True
                                Exit For
                            End If
                        Next
                    End If
                    If bCargoExist = False Then
                        If Me.cargos Is Nothing Then Me.cargos = New Collection
                        Me.cargos.Add(item.Ware.Transport)
                    End If
                End If
            Next
        End If

        'Create table
        Me.PanelContent.Controls.Clear()
        ' Rows start at y = -1, and PanelContent_Paint starts from the same value, so its grid
        ' lines coincide with these panels.
        Dim iHeightSequence As Integer = -1
        Dim iWidthStage As Integer = 0
        For iSequenceIndex As Integer = 0 To Me.station.Sequences.Count - 1
            ' Sequence index 0 to 19 maps to the letters A to T. The letter is the station lookup
            ' key and the prefix of cell names and Keys.
            Dim sSequenceId As String = Choose(iSequenceIndex + 1, _
                                               "A", _
                                               "B", _
                                               "C", _
                                               "D", _
                                               "E", _
                                               "F", _
                                               "G", _
                                               "H", _
                                               "I", _
                                               "J", _
                                               "K", _
                                               "L", _
                                               "M", _
                                               "N", _
                                               "O", _
                                               "P", _
                                               "Q", _
                                               "R", _
                                               "S", _
                                               "T")
            Dim item As user_sequence = Me.station(sSequenceId)
            Dim iStagesCount As Integer = 0
            Dim iHeightStage As Integer = 0
            ' A sequence without stages, or without any used stage, adds no rows.
            If item.Stages IsNot Nothing AndAlso item.HasUsedStages Then
                For iStageIndex As Integer = 0 To item.Stages.Count - 1
                    Dim iStage As Integer = iStageIndex + 1
                    Dim stage As user_stage = item.Stage(iStage)
                    ' A stage is shown when it is Used and, if ForNewStagesOnly is set, not
                    ' Builded. Each shown stage adds one row. Skipped stages leave no gap, but
                    ' iStage keeps the original 1-based stage number.
                    If stage.Used = True AndAlso (Me.ForNewStagesOnly And stage.Builded = True) = False Then
                        iWaresCount += 1
                        iStagesCount += 1

                        'Draw stage number
                        Dim stageRect As Rectangle = New Rectangle(0 + Me.iWidth, iHeightSequence + iHeightStage, Me.iWidth, Me.iHeight)
                        ' Columns run left to right: sequence letter at 0, stage number at iWidth,
                        ' one cell per build resource, one per upgrade, then stage price and
                        ' scaled price. With iWidth 80, two build resources and one upgrade, ware
                        ' cells start at 160, 240 and 320, the price at 400 and the scaled price
                        ' at 480.
                        iWidthStage = stageRect.Left + stageRect.Width

                        'Draw build stageware
                        If Me.buildResources IsNot Nothing Then
                            ' Every column advances x even when the stage lacks that ware, so
                            ' cells stay aligned with the headers. Only wares present in the stage
                            ' get a panel.
                            For Each buildResource As CaptionWare In Me.buildResources
                                Dim grwRect As New Rectangle(iWidthStage, iHeightSequence + iHeightStage, Me.iWidth, Me.iHeight)
                                iWidthStage += Me.iWidth

                                Dim isResourceExist As Boolean = False
                                Dim stageResource As user_resource = Nothing
                                ' When the loop exits early, stageResource holds the match. If
                                ' nothing matches, isResourceExist stays False and stageResource
                                ' is not used.
                                If stage.BuildResources(True) IsNot Nothing Then
                                    For Each res As user_resource In stage.BuildResources(True)
                                        stageResource = res
                                        If stageResource.Ware.Id = buildResource.WareId Then isResourceExist = True : Exit For
                                    Next
                                End If
                                If isResourceExist = True Then
                                    Dim newStageWare As New StageWare
                                    newStageWare.SequenceId = sSequenceId
                                    newStageWare.StageIndex = iStage
                                    newStageWare.WareId = buildResource.WareId
                                    ' WareAmount is assigned before anything else touches it, so
                                    ' the stage's amount also becomes SourceWareAmount.
                                    newStageWare.WareAmount = stageResource.Amount
                                    newStageWare.WareName = buildResource.WareName
                                    newStageWare.WareGroup = buildResource.WareGroup
                                    ' Volume and transport come from the global ware table rather
                                    ' than from the station's resource entry.
                                    newStageWare.WareVolume = xr.Wares(buildResource.WareId).Volume
                                    newStageWare.WareTransport = xr.Wares(buildResource.WareId).Transport
                                    ' The amount is already set here, so a non-zero cell takes the
                                    ' normal deselect path and a zero cell is forced unselected.
                                    newStageWare.IsSelected = False

                                    'Add control
                                    Dim ctrlName As String = sSequenceId & CStr(iStage) & "_" & buildResource.WareId
                                    ' The panel is named from the sequence letter, stage number
                                    ' and ware id. Its Tag is what every paint and click handler
                                    ' reads.
                                    Dim resourcePanel As New Panel With {.Name = ctrlName, .BackColor = Color.White, .Tag = newStageWare}
                                    Me.PanelContent.Controls.Add(resourcePanel)
                                    ' The panel is inset by one pixel on each side, so the border
                                    ' lines that PanelContent_Paint draws around the cell stay
                                    ' visible.
                                    resourcePanel.Left = grwRect.Left + 1
                                    resourcePanel.Top = grwRect.Top + 1
                                    resourcePanel.Width = grwRect.Width - 1
                                    resourcePanel.Height = grwRect.Height - 1
                                    ' Handlers go onto each new panel. The previous panels were
                                    ' removed when PanelContent was cleared at the start of this
                                    ' layout.
                                    AddHandler resourcePanel.Paint, AddressOf ResourcePanel_Paint
                                    AddHandler resourcePanel.MouseEnter, AddressOf ResourcePanel_MouseEnter
                                    AddHandler resourcePanel.MouseLeave, AddressOf ResourcePanel_MouseLeave
                                    AddHandler resourcePanel.MouseDown, AddressOf ResourcePanel_MouseDown
                                    AddHandler resourcePanel.MouseUp, AddressOf ResourcePanel_MouseUp
                                    AddHandler resourcePanel.Click, AddressOf ResourcePanel_Click
                                End If
                            Next
                        End If

                        'Draw upgrade stageware
                        If Me.upgrades IsNot Nothing Then
                            ' Upgrade cells repeat the build-resource logic against the stage's
                            ' upgrade list, continuing from the same x position.
                            For Each upgrade As CaptionWare In Me.upgrades
                                Dim grwRect As New Rectangle(iWidthStage, iHeightSequence + iHeightStage, Me.iWidth, Me.iHeight)
                                iWidthStage += Me.iWidth

                                Dim isResourceExist As Boolean = False
                                Dim stageResource As user_resource = Nothing
                                If stage.Upgrades(True) IsNot Nothing Then
                                    For Each res As user_resource In stage.Upgrades(True)
                                        stageResource = res
                                        If stageResource.Ware.Id = upgrade.WareId Then isResourceExist = True : Exit For
                                    Next
                                End If
                                If isResourceExist = True Then
                                    Dim newStageWare As New StageWare
                                    newStageWare.SequenceId = sSequenceId
                                    newStageWare.StageIndex = iStage
                                    newStageWare.WareId = upgrade.WareId
                                    newStageWare.WareAmount = stageResource.Amount
                                    newStageWare.WareName = upgrade.WareName
                                    newStageWare.WareGroup = upgrade.WareGroup
                                    newStageWare.WareVolume = xr.Wares(upgrade.WareId).Volume
                                    newStageWare.WareTransport = xr.Wares(upgrade.WareId).Transport
                                    newStageWare.IsSelected = False

                                    'Add control
                                    Dim ctrlName As String = sSequenceId & CStr(iStage) & "_" & upgrade.WareId
                                    Dim resourcePanel As New Panel With {.Name = ctrlName, .BackColor = Color.White, .Tag = newStageWare}
                                    Me.PanelContent.Controls.Add(resourcePanel)
                                    resourcePanel.Left = grwRect.Left + 1
                                    resourcePanel.Top = grwRect.Top + 1
                                    resourcePanel.Width = grwRect.Width - 1
                                    resourcePanel.Height = grwRect.Height - 1
                                    AddHandler resourcePanel.Paint, AddressOf ResourcePanel_Paint
                                    AddHandler resourcePanel.MouseEnter, AddressOf ResourcePanel_MouseEnter
                                    AddHandler resourcePanel.MouseLeave, AddressOf ResourcePanel_MouseLeave
                                    AddHandler resourcePanel.MouseDown, AddressOf ResourcePanel_MouseDown
                                    AddHandler resourcePanel.MouseUp, AddressOf ResourcePanel_MouseUp
                                    AddHandler resourcePanel.Click, AddressOf ResourcePanel_Click
                                End If
                            Next
                        End If

                        'Draw stage total price
                        Dim totalRect As New Rectangle(iWidthStage, iHeightSequence + iHeightStage, Me.iWidth, Me.iHeight)
                        iWidthStage += Me.iWidth

                        'Add control
                        Dim totalPriceCtrlName As String = "price_" & sSequenceId & CStr(iStage)
                        ' The panel is named price_ plus the sequence letter and stage number, for
                        ' example price_A2, so the click and unload handlers can find and repaint
                        ' it. The Tag tells the painter which stage's cells to sum.
                        Dim totalPricePanel As New Panel With {.Name = totalPriceCtrlName, .Tag = New StationStage With {.SequenceId = sSequenceId, .StageIndex = iStage}}
                        Me.PanelContent.Controls.Add(totalPricePanel)
                        totalPricePanel.Left = totalRect.Left + 1
                        totalPricePanel.Top = totalRect.Top + 1
                        totalPricePanel.Width = totalRect.Width - 1
                        totalPricePanel.Height = totalRect.Height - 1
                        AddHandler totalPricePanel.Paint, AddressOf PricePanel_Paint

                        'Draw stage total arch price
                        Dim totalArchRect As New Rectangle(iWidthStage, iHeightSequence + iHeightStage, Me.iWidth, Me.iHeight)
                        iWidthStage += Me.iWidth

                        'Add control
                        Dim totalArchPriceCtrlName As String = "priceArch_" & sSequenceId & CStr(iStage)
                        ' Same as the price cell but with the priceArch_ prefix, and painted by
                        ' PriceArchPanel_Paint.
                        Dim totalArchPricePanel As New Panel With {.Name = totalArchPriceCtrlName, .Tag = New StationStage With {.SequenceId = sSequenceId, .StageIndex = iStage}}
                        Me.PanelContent.Controls.Add(totalArchPricePanel)
                        totalArchPricePanel.Left = totalArchRect.Left + 1
                        totalArchPricePanel.Top = totalArchRect.Top + 1
                        totalArchPricePanel.Width = totalArchRect.Width - 1
                        totalArchPricePanel.Height = totalArchRect.Height - 1
                        AddHandler totalArchPricePanel.Paint, AddressOf PriceArchPanel_Paint

                        ' Moves down one row within this sequence.
                        iHeightStage += Me.iHeight
                    End If
                Next
                ' After the sequence, the origin moves past all its shown rows, so the totals row
                ' sits directly under the last shown stage.
                iHeightSequence += Me.iHeight * iStagesCount
            End If
        Next

        ' In the totals row, x is advanced before each cell, so the first totals cell lands at 2
        ' times iWidth, under the first ware column. Each captionWares entry gets exactly one
        ' cell.
        iWidthStage = 0 + Me.iWidth
        Dim rct As New Rectangle
        If Me.captionWares IsNot Nothing Then
            For Each cargo As CaptionWare In Me.captionWares
                'Draw stage total ware volume
                iWidthStage = iWidthStage + Me.iWidth
                rct = New Rectangle(iWidthStage, iHeightSequence, Me.iWidth, Me.iHeight)

                'Add control
                Dim totalAmountCtrlName As String = "totalAmount_" & cargo.WareId
                ' The panel is named totalAmount_ plus the ware id and tagged with its
                ' CaptionWare. Its painter matches ware cells by both id and group.
                Dim totalAmountPanel As New Panel With {.Name = totalAmountCtrlName, .BackColor = Color.White, .Tag = cargo}
                Me.PanelContent.Controls.Add(totalAmountPanel)
                totalAmountPanel.Left = rct.Left + 1
                totalAmountPanel.Top = rct.Top + 1
                totalAmountPanel.Width = rct.Width - 1
                totalAmountPanel.Height = rct.Height - 1
                AddHandler totalAmountPanel.Paint, AddressOf TotalAmountPanel_Paint
            Next

            'Draw stage total price
            iWidthStage = iWidthStage + Me.iWidth
            Dim totalPriceRect As New Rectangle(iWidthStage, iHeightSequence, Me.iWidth, Me.iHeight)
            ' Grand total over every ware cell, found elsewhere by the fixed name totalPrice.
            Dim totalPricePanel As New Panel With {.Name = "totalPrice"}
            Me.PanelContent.Controls.Add(totalPricePanel)
            totalPricePanel.Left = totalPriceRect.Left + 1
            totalPricePanel.Top = totalPriceRect.Top + 1
            totalPricePanel.Width = totalPriceRect.Width - 1
            totalPricePanel.Height = totalPriceRect.Height - 1
            AddHandler totalPricePanel.Paint, AddressOf TotalPricePanel_Paint

            'Draw stage total arch price
            iWidthStage = iWidthStage + Me.iWidth
            Dim totalPriceArchRect As New Rectangle(iWidthStage, iHeightSequence, Me.iWidth, Me.iHeight)
            ' Scaled grand total, found elsewhere by the fixed name totalPriceArch.
            Dim totalPriceArchPanel As New Panel With {.Name = "totalPriceArch"}
            Me.PanelContent.Controls.Add(totalPriceArchPanel)
            totalPriceArchPanel.Left = totalPriceArchRect.Left + 1
            totalPriceArchPanel.Top = totalPriceArchRect.Top + 1
            totalPriceArchPanel.Width = totalPriceArchRect.Width - 1
            totalPriceArchPanel.Height = totalPriceArchRect.Height - 1
            AddHandler totalPriceArchPanel.Paint, AddressOf TotalPriceArchPanel_Paint
        End If


        'Смещение по вертикали
        Me.contentHeight = iHeight * (iWaresCount + 1)

        'Change Panel width and height
        Me.PanelCaption.Height = Me.captionHeight + 1
        ' Content height is one row per shown stage plus the totals row. The outer station panel
        ' holds both strips plus 26 pixels.
        Me.PanelContent.Height = Me.contentHeight
        Me.Panel_Station.Height = Me.captionHeight + Me.contentHeight + 26

        'Clear Ships table
        Me.PanelShips.Controls.Clear()
        ' Existing ship rows were built for the old columns, so they are cleared and the
        ' selectable ships are filtered again against the new cargos.
        Me.SelectedShip = Nothing
        Me.ShipsTableCaption.Visible = False
        Call FillShipsCombo()
        ' The ship table header receives the same column lists and cargos that ButtonShipAdd_Click
        ' gives each new ship row.
        With Me.ShipsTableCaption
            .buildResources = Me.buildResources
            .upgrades = Me.upgrades
            .cargos = Me.cargos
        End With

        Return retSize
    End Function

    'Caption Box Events
    Private Sub PanelCaption_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles PanelCaption.Paint
        ' Draws the header in an off-screen buffer. Ware names are drawn vertically under a
        ' rotated transform, then the group headings are drawn horizontally after rotating back.
        If Me.station IsNot Nothing Then
            Me.myContext = BufferedGraphicsManager.Current
            Me.myBuffer = myContext.Allocate(e.Graphics, sender.DisplayRectangle)

            Dim graph As Graphics = Me.myBuffer.Graphics
            Dim ctrlFont As Font = Me.Font
            Dim myFont As New Font(Me.Font, FontStyle.Bold)
            Dim myForeBrush As New SolidBrush(Me.PanelCaption.ForeColor)
            Dim myBackBrush As New SolidBrush(Me.PanelCaption.BackColor)
            Dim gripPen As New Pen(Color.DarkGray)
            Dim left As Integer = 0
            Dim top As Integer = 0
            Dim format As New StringFormat
            Dim captionWidth As Integer = Me.captionHeight
            ' Under a 270 degree rotation, a drawing point (x, y) lands on the panel at (y, -x).
            ' So x from -captionHeight to 0 covers the full header height, and y becomes the
            ' horizontal position, with text reading bottom to top.
            Dim zeroPoint As Integer = 0 - captionWidth
            Dim captionHeight As Integer = captionWidth
            Dim rct As Rectangle

            format.Alignment = StringAlignment.Near
            format.LineAlignment = StringAlignment.Center

            'Clear
            graph.Clear(Me.PanelCaption.BackColor)

            'Draw Left "building resources"
            rct = New Rectangle(left, top, Me.iWidth * 2, captionWidth)
            graph.FillRectangle(myBackBrush, rct)

            graph.RotateTransform(270)
            ' The first two headings sit over the sequence letter and stage number columns and use
            ' the full header height. Their text rectangles are shifted 5 pixels, which leaves a
            ' margin at the bottom.
            rct = New Rectangle(zeroPoint - top, left, captionHeight, Me.iWidth)
            graph.DrawRectangle(gripPen, rct)
            rct = New Rectangle(zeroPoint - top + 5, left, captionHeight, Me.iWidth)
            graph.DrawString(Localize.Text("[7,51]"), ctrlFont, myForeBrush, rct, format)

            rct = New Rectangle(zeroPoint - top, left + Me.iWidth, captionHeight, Me.iWidth)
            graph.DrawRectangle(gripPen, rct)
            rct = New Rectangle(zeroPoint - top + 5, left + Me.iWidth, captionHeight, Me.iWidth)
            graph.DrawString(Localize.Text("[7,52]"), ctrlFont, myForeBrush, rct, format)

            Dim sCargo As String = ""
            ' Starts at 1 and is incremented before each column, so the first ware heading sits at
            ' 2 times iWidth, like the first ware cell.
            Dim iCargoIndex As Integer = 1
            Dim backBrush As New SolidBrush(Color.Black)
            Dim foreBrush As New SolidBrush(Color.White)
            Dim buildCargoWidth As Integer = 0
            If Me.buildResources IsNot Nothing Then
                For Each cargo As CaptionWare In Me.buildResources
                    iCargoIndex += 1
                    buildCargoWidth += Me.iWidth
                    sCargo = Get_Lang(cargo.WareName)
                    ' Ware headings stop iHeight short of the top, because the drawing x ends at
                    ' -iHeight. That leaves the top strip for the group headings. Names are drawn
                    ' in the ware's cargo colour on white.
                    rct = New Rectangle(zeroPoint - top, left + (Me.iWidth * iCargoIndex), Me.captionHeight - Me.iHeight, Me.iWidth)
                    backBrush = New SolidBrush(user_interface.GetWareCargoColor(cargo.WareId))
                    graph.FillRectangle(foreBrush, rct)
                    graph.DrawRectangle(gripPen, rct)
                    graph.DrawString(sCargo, ctrlFont, backBrush, rct, format)
                Next
            End If

            'Draw Right "upgrades"
            Dim upgradesWidth As Integer = 0
            If Me.upgrades IsNot Nothing Then
                For Each cargo As CaptionWare In Me.upgrades
                    iCargoIndex += 1
                    upgradesWidth += Me.iWidth
                    sCargo = Get_Lang(cargo.WareName)
                    rct = New Rectangle(zeroPoint - top, left + (Me.iWidth * iCargoIndex), Me.captionHeight - Me.iHeight, Me.iWidth)
                    backBrush = New SolidBrush(user_interface.GetWareCargoColor(cargo.WareId))
                    graph.FillRectangle(foreBrush, rct)
                    graph.DrawRectangle(gripPen, rct)
                    graph.DrawString(sCargo, ctrlFont, backBrush, rct, format)
                Next
            End If

            ' Two more headings follow, for the stage price and scaled price columns.
            iCargoIndex += 1
            sCargo = Localize.Text("[99,27]")
            rct = New Rectangle(zeroPoint - top, left + (Me.iWidth * iCargoIndex), Me.captionHeight - Me.iHeight, Me.iWidth)
            backBrush = New SolidBrush(Me.PanelCaption.ForeColor)
            graph.DrawRectangle(gripPen, rct)
            graph.DrawString(sCargo, ctrlFont, backBrush, rct, format)

            iCargoIndex += 1
            sCargo = Localize.Text("[99,18]")
            rct = New Rectangle(zeroPoint - top, left + (Me.iWidth * iCargoIndex), Me.captionHeight - Me.iHeight, Me.iWidth)
            backBrush = New SolidBrush(Me.PanelCaption.ForeColor)
            graph.DrawRectangle(gripPen, rct)
            graph.DrawString(sCargo, ctrlFont, backBrush, rct, format)

            'Draw Caption
            graph.RotateTransform(90)
            ' Adding 90 degrees to the earlier 270 returns the transform to no rotation, so the
            ' group headings are drawn horizontally in the top strip.
            backBrush = New SolidBrush(Color.Black)
            format.Alignment = StringAlignment.Center
            foreBrush = New SolidBrush(Color.White)
            Dim captionLeft As Integer = left + Me.iWidth * 2
            ' The build-resource group heading spans exactly its own columns. When no
            ' build-resource column is shown it is skipped, and the upgrade heading starts at 2
            ' times iWidth instead.
            If buildCargoWidth > 0 Then
                rct = New Rectangle(captionLeft, top, buildCargoWidth, Me.iHeight)
                graph.DrawRectangle(gripPen, rct)
                graph.DrawString(Localize.Text("[7,37]"), ctrlFont, backBrush, rct, format)
                captionLeft = left + Me.iWidth * 2 + buildCargoWidth
            End If
            If upgradesWidth > 0 Then
                rct = New Rectangle(captionLeft, top, upgradesWidth, Me.iHeight)
                graph.DrawRectangle(gripPen, rct)
                graph.DrawString(Localize.Text("[7,38]"), ctrlFont, backBrush, rct, format)
                captionLeft = left + Me.iWidth * 2 + buildCargoWidth + upgradesWidth
            End If

            ' The last heading spans both price columns. iCargoIndex now points at the scaled
            ' price column, so iCargoIndex minus 1 is the price column.
            rct = New Rectangle(left + Me.iWidth * (iCargoIndex - 1), top, Me.iWidth * 2, Me.iHeight)
            graph.DrawRectangle(gripPen, rct)
            graph.DrawString(Localize.Text("[99,26]"), ctrlFont, backBrush, rct, format)

            'Render caption
            myBuffer.Render(e.Graphics)
            myBuffer.Dispose()
            myContext.Dispose()
            backBrush.Dispose()
            foreBrush.Dispose()
            gripPen.Dispose()
            format.Dispose()
            myFont.Dispose()
        End If
    End Sub

    'Content Box Events
    Private Sub PanelContent_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles PanelContent.Paint
        ' Draws the grid behind the cell panels by repeating SetTable's walk over sequences and
        ' stages, with the same filter and widths. A change to one walk has to be mirrored in the
        ' other, or lines and panels drift apart.
        If Me.station IsNot Nothing Then
            Me.myContext = BufferedGraphicsManager.Current
            Me.myBuffer = myContext.Allocate(e.Graphics, sender.DisplayRectangle)

            Dim graph As Graphics = Me.myBuffer.Graphics
            Dim ctrlFont As Font = Me.Font
            Dim myFont As New Font(Me.Font, FontStyle.Bold)
            Dim myFore2Brush As New SolidBrush(Me.PanelContent.BackColor)
            Dim myBack2Brush As New SolidBrush(Me.PanelContent.BackColor)
            Dim myForeBrush As New SolidBrush(Me.PanelContent.ForeColor)
            Dim format As New StringFormat
            Dim gripPen As New Pen(Color.DarkGray)
            Dim rct As Rectangle

            format.Alignment = StringAlignment.Center
            format.LineAlignment = StringAlignment.Center

            'Clear
            graph.Clear(Me.PanelContent.BackColor)

            Dim iHeightSequence As Integer = -1
            Dim iWidthStage As Integer = 0
            For iSequenceIndex As Integer = 0 To Me.station.Sequences.Count - 1
                Dim sSequenceId As String = Choose(iSequenceIndex + 1, _
                                                   "A", _
                                                   "B", _
                                                   "C", _
                                                   "D", _
                                                   "E", _
                                                   "F", _
                                                   "G", _
                                                   "H", _
                                                   "I", _
                                                   "J", _
                                                   "K", _
                                                   "L", _
                                                   "M", _
                                                   "N", _
                                                   "O", _
                                                   "P", _
                                                   "Q", _
                                                   "R", _
                                                   "S", _
                                                   "T")
                Dim item As user_sequence = Me.station(sSequenceId)
                Dim iStagesCount As Integer = 0
                Dim iHeightStage As Integer = 0
                If item.Stages IsNot Nothing AndAlso item.HasUsedStages Then
                    For iStageIndex As Integer = 0 To item.Stages.Count - 1
                        Dim iStage As Integer = iStageIndex + 1
                        Dim stage As user_stage = item.Stage(iStage)
                        ' The filter is identical to SetTable's, so the same stages get rows here
                        ' and in the panel layout.
                        If stage.Used = True AndAlso (Me.ForNewStagesOnly And stage.Builded = True) = False Then
                            iStagesCount += 1
                            Dim stageRect As Rectangle = New Rectangle(0 + Me.iWidth, iHeightSequence + iHeightStage, Me.iWidth, Me.iHeight)

                            'Draw stage number
                            graph.DrawRectangle(gripPen, stageRect)
                            ' The label is the original stage number, so if stage 2 is skipped the
                            ' rows read 1 and 3.
                            graph.DrawString(CStr(iStageIndex + 1), myFont, myForeBrush, stageRect, format)

                            iWidthStage = stageRect.Left + stageRect.Width

                            'Draw build resources data
                            If Me.buildResources IsNot Nothing Then
                                For Each buildResource As CaptionWare In Me.buildResources
                                    Dim grwRect As New Rectangle(iWidthStage, iHeightSequence + iHeightStage, Me.iWidth, Me.iHeight)

                                    'Draw stageware
                                    graph.DrawRectangle(gripPen, grwRect)
                                    iWidthStage += Me.iWidth

                                    Dim isResourceExist As Boolean = False
                                    If stage.BuildResources(True) IsNot Nothing Then
                                        For Each resource As user_resource In stage.BuildResources(True)
                                            If resource.Ware.Id = buildResource.WareId Then isResourceExist = True : Exit For
                                        Next
                                    End If
                                    ' Where the stage lacks the column's ware, the inside of the
                                    ' border is filled with the panel's own back colour and the
                                    ' cell stays blank. Cells that do have the ware are covered by
                                    ' their panel.
                                    If isResourceExist = False Then
                                        graph.FillRectangle(myFore2Brush, grwRect.X + 1, grwRect.Y + 1, grwRect.Width - 1, grwRect.Height - 1)
                                    End If
                                Next
                            End If

                            'Draw upgrades data
                            If Me.upgrades IsNot Nothing Then
                                For Each upgrade As CaptionWare In Me.upgrades
                                    Dim grwRect As New Rectangle(iWidthStage, iHeightSequence + iHeightStage, Me.iWidth, Me.iHeight)

                                    'Draw stageware
                                    graph.DrawRectangle(gripPen, grwRect)
                                    iWidthStage += Me.iWidth

                                    Dim isResourceExist As Boolean = False
                                    If stage.Upgrades(True) IsNot Nothing Then
                                        For Each resource As user_resource In stage.Upgrades(True)
                                            If resource.Ware.Id = upgrade.WareId Then isResourceExist = True : Exit For
                                        Next
                                    End If
                                    If isResourceExist = False Then
                                        graph.FillRectangle(myFore2Brush, grwRect.X + 1, grwRect.Y + 1, grwRect.Width - 1, grwRect.Height - 1)
                                    End If
                                Next
                            End If

                            'Draw stage total price
                            Dim totalRect As New Rectangle(iWidthStage, iHeightSequence + iHeightStage, Me.iWidth, Me.iHeight)
                            graph.DrawRectangle(gripPen, totalRect)
                            iWidthStage += Me.iWidth

                            'Draw stage total arch price
                            Dim totalArchRect As New Rectangle(iWidthStage, iHeightSequence + iHeightStage, Me.iWidth, Me.iHeight)
                            graph.DrawRectangle(gripPen, totalArchRect)
                            iWidthStage += Me.iWidth

                            iHeightStage += Me.iHeight
                        End If
                    Next

                    'Draw sequence name
                    rct = New Rectangle(0, iHeightSequence, Me.iWidth, Me.iHeight * iStagesCount)
                    ' The sequence letter cell spans all shown stage rows of the sequence.
                    ' iHeightSequence then advances by that same height, matching SetTable.
                    graph.DrawRectangle(gripPen, rct)
                    graph.DrawString(sSequenceId, myFont, myForeBrush, rct, format)
                    iHeightSequence += rct.Height
                End If
            Next

            'Draw total horizontal line caption
            rct = New Rectangle(0, iHeightSequence, Me.iWidth * 2, Me.iHeight)
            ' The totals row label spans the letter and stage number columns.
            graph.FillRectangle(myBack2Brush, rct)
            graph.DrawRectangle(gripPen, rct)
            graph.DrawString(Localize.Text("[99,16]"), myFont, myForeBrush, rct, format)

            'digits
            Dim buildCargosWidth As Integer = 0 + Me.iWidth
            ' Next come one bordered box per build resource, one per upgrade and two for the grand
            ' totals, placed exactly like SetTable's totals panels.
            rct = New Rectangle(buildCargosWidth, iHeightSequence, Me.iWidth, Me.iHeight)
            iWidthStage = 0 + Me.iWidth
            If Me.buildResources IsNot Nothing Then
                For i As Integer = 1 To Me.buildResources.Count
                    iWidthStage += Me.iWidth
                    rct = New Rectangle(iWidthStage, iHeightSequence, Me.iWidth, Me.iHeight)
                    graph.DrawRectangle(gripPen, rct)
                Next
            End If
            If Me.upgrades IsNot Nothing Then
                For i As Integer = 1 To Me.upgrades.Count
                    iWidthStage += Me.iWidth
                    rct = New Rectangle(iWidthStage, iHeightSequence, Me.iWidth, Me.iHeight)
                    graph.DrawRectangle(gripPen, rct)
                Next
            End If
            iWidthStage += Me.iWidth
            rct = New Rectangle(iWidthStage, iHeightSequence, Me.iWidth, Me.iHeight)
            graph.DrawRectangle(gripPen, rct)

            iWidthStage += Me.iWidth
            rct = New Rectangle(iWidthStage, iHeightSequence, Me.iWidth, Me.iHeight)
            graph.DrawRectangle(gripPen, rct)

            'Render content
            myBuffer.Render(e.Graphics)
            myBuffer.Dispose()
            myContext.Dispose()

            gripPen.Dispose()
            myFore2Brush.Dispose()
            myBack2Brush.Dispose()
            myForeBrush.Dispose()
            format.Dispose()
            myFont.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' Adds the Clone of the ship chosen in the combo as a new row and makes that row the selected
    ''' one. Nothing happens when the combo has no selection.
    ''' </summary>
    Private Sub ButtonShipAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_ShipAdd.Click
        If Me.ComboShips.SelectedItem Is Nothing Then Exit Sub
        Dim ship As xr_ship = CType(Me.ComboShips.SelectedItem, xr_ship).Clone
        If Me.ships IsNot Nothing Then
            Dim index As Integer = Me.ships.Count + 1
        End If
        If Me.ships Is Nothing Then Me.ships = New Collection

        ' Collection.Add throws if a ship with the same Key is already in ships.
        Me.ships.Add(ship, ship.Key)
        If Me.ShipsTableCaption.Visible = False Then Me.ShipsTableCaption.Visible = True

        ' The row control gets the same column lists and cargos as the table, and its Selected and
        ' Deleted events come back to this form.
        Dim shipControl As New ShipsLoading_Ship With {.Dock = DockStyle.Top, .buildResources = Me.buildResources, .upgrades = Me.upgrades, .cargos = Me.cargos, .Ship = ship}
        Me.PanelShips.Controls.Add(shipControl)
        shipControl.BringToFront()
        AddHandler shipControl.Selected, AddressOf Ship_Selected
        AddHandler shipControl.Deleted, AddressOf Ship_Deleted
        ' Marking the new row selected and calling Ship_Selected deselects every other row and
        ' repaints the ware cells for this ship.
        shipControl.IsSelected = True
        Call Me.Ship_Selected(shipControl.Ship)
        Me.PanelShips.ScrollControlIntoView(shipControl)
    End Sub
    ''' <summary>
    ''' Deselects every ship row whose Key differs from this ship's, and scrolls the matching row
    ''' into view. The ware panels are then repainted, because their hover colours and zero-amount
    ''' text depend on SelectedShip.
    ''' </summary>
    Private Sub Ship_Selected(ByVal ship As xr_ship)
        If Me.PanelShips.Controls IsNot Nothing And ship IsNot Nothing Then
            For Each ctrlShipPanel As Control In Me.PanelShips.Controls
                If TypeOf ctrlShipPanel Is ShipsLoading_Ship Then
                    Dim ctrlPanel As ShipsLoading_Ship = CType(ctrlShipPanel, ShipsLoading_Ship)
                    If ctrlPanel.Ship.Key <> ship.Key Then
                        ctrlPanel.IsSelected = False
                    Else
                        Me.PanelShips.ScrollControlIntoView(ctrlShipPanel)
                    End If
                End If
            Next
        End If
        Me.SelectedShip = ship
        If Me.PanelContent.Controls IsNot Nothing Then
            For Each ctrl As Control In Me.PanelContent.Controls
                If TypeOf ctrl Is Panel AndAlso TypeOf ctrl.Tag Is StageWare Then
                    ctrl.Refresh()
                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' Removes the row for this ship and clears SelectedShip if it was this ship, then removes the
    ''' ship from ships. An empty ships collection becomes Nothing, which hides the ship table
    ''' caption.
    ''' </summary>
    Private Sub Ship_Deleted(ByVal ship As xr_ship)
        If Me.PanelShips.Controls IsNot Nothing And ship IsNot Nothing Then
            For Each ctrlShipPanel As Control In Me.PanelShips.Controls
                If TypeOf ctrlShipPanel Is ShipsLoading_Ship Then
                    Dim ctrlPanel As ShipsLoading_Ship = CType(ctrlShipPanel, ShipsLoading_Ship)
                    If ctrlPanel.Ship.Key = ship.Key Then
                        Me.PanelShips.Controls.Remove(ctrlPanel)
                    End If
                End If
            Next
        End If
        If Me.SelectedShip IsNot Nothing AndAlso Me.SelectedShip.Key = ship.Key Then Me.SelectedShip = Nothing
        Me.ships.Remove(ship.Key)
        If Me.ships.Count = 0 Then Me.ships = Nothing
        If Me.ships Is Nothing Then Me.ShipsTableCaption.Visible = False
    End Sub
    ''' <summary>
    ''' Puts an unloaded amount back into the table. The cell whose group, ware id, sequence and
    ''' stage all match gets the amount added; for example, a cell at 200 receiving 300 shows 500.
    ''' That cell, its column total, its stage prices and both grand totals are then repainted by
    ''' name.
    ''' </summary>
    Public Sub SelectedShip_WareUnloaded(ByVal cargoWare As xr_ship_storage.xr_ship_storage_ware)
        If cargoWare IsNot Nothing Then
            For Each ctrl As Control In Me.PanelContent.Controls
                If TypeOf ctrl Is Panel AndAlso TypeOf ctrl.Tag Is StageWare Then
                    Dim itemWare As StageWare = CType(ctrl.Tag, StageWare)
                    If (itemWare.WareGroup = cargoWare.WareGroup) And _
                       (itemWare.WareId = cargoWare.WareId) And _
                       (itemWare.SequenceId = cargoWare.SequenceId) And _
                       (itemWare.StageIndex = cargoWare.StageIndex) Then
                        With itemWare
                            ' Only WareAmount changes; SourceWareAmount was fixed when the cell
                            ' was created.
                            .WareAmount += cargoWare.WareAmount
                        End With
                        ctrl.Refresh()
                        Dim stageKey As String = itemWare.SequenceId & CStr(itemWare.StageIndex)
                        Me.PanelContent.Controls.Item("totalAmount_" & itemWare.WareId).Refresh()
                        Me.PanelContent.Controls.Item("price_" & stageKey).Refresh()
                        Me.PanelContent.Controls.Item("priceArch_" & stageKey).Refresh()
                        Me.PanelContent.Controls.Item("totalPrice").Refresh()
                        Me.PanelContent.Controls.Item("totalPriceArch").Refresh()
                    End If
                End If
            Next
        End If
    End Sub
    Private Sub ComboShips_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboShips.SelectedIndexChanged
        Dim selShip As xr_ship = CType(Me.ComboShips.SelectedItem, xr_ship)
    End Sub

    'Resources panels
    Private Sub ResourcePanel_Paint(ByVal sender As Panel, ByVal e As System.Windows.Forms.PaintEventArgs)
        ' Colours a ware cell from its amount, the pointer state and the selected ship. The mouse
        ' handlers set BackColor, so any colour other than White means the pointer is over or
        ' pressing the cell.
        Me.myContext = BufferedGraphicsManager.Current
        Me.myBuffer = myContext.Allocate(e.Graphics, sender.DisplayRectangle)

        Dim graph As Graphics = myBuffer.Graphics
        ' The default text colour is the ware's cargo colour; the branches below may replace it.
        Dim totalFrontBrush As New SolidBrush(user_interface.GetWareCargoColor(CStr(sender.Tag.WareId)))
        Dim textFormat As New StringFormat
        Dim myFont As New Font(Me.Font, FontStyle.Bold)
        Dim totalBrush As New System.Drawing.Drawing2D.LinearGradientBrush(New Point(0, 0), _
                                                                           New Point(0, sender.Height), _
                                                                           Color.White, _
                                                                           sender.BackColor)
        ' The mask groups digits with spaces, so 1234567 becomes 1 234 567. Its final 0 makes a
        ' zero amount print as 0. Trim$ strips any spaces left at either end.
        Dim sText As String = Trim$(Format$(sender.Tag.WareAmount, "### ### ##0"))
        textFormat.Alignment = StringAlignment.Center
        textFormat.LineAlignment = StringAlignment.Center

        'draw selected stageware
        If CBool(sender.Tag.WareAmount) = True Then
            ' A non-zero cell under the pointer previews a load. With a ship selected, the value
            ' from WareCanLoad picks the colour: red when nothing can be loaded, green for the
            ' full amount, and orange for part of it, showing the loadable amount. With no ship
            ' selected, the cell stays white.
            If sender.BackColor <> Color.White Then
                If SelectedShip IsNot Nothing Then
                    'check ship for this load
                    Dim newAmount As Long = Me.SelectedShip.WareCanLoad(sender.Tag.WareId, sender.Tag.WareAmount)
                    Select Case newAmount
                        Case 0
                            totalBrush = New System.Drawing.Drawing2D.LinearGradientBrush(New Point(0, 0), _
                                                                                          New Point(0, sender.Height), _
                                                                                          Color.Red, _
                                                                                          Color.DarkRed)
                            totalFrontBrush = New SolidBrush(Color.White)
                        ' A Case may compare against a runtime value, so this branch matches when
                        ' the ship can take the whole current amount.
                        Case sender.Tag.WareAmount
                            totalBrush = New System.Drawing.Drawing2D.LinearGradientBrush(New Point(0, 0), _
                                                                                          New Point(0, sender.Height), _
                                                                                          Color.LightGreen, _
                                                                                          Color.DarkGreen)
                            totalFrontBrush = New SolidBrush(Color.White)
                        Case Else
                            totalBrush = New System.Drawing.Drawing2D.LinearGradientBrush(New Point(0, 0), _
                                                                                          New Point(0, sender.Height), _
                                                                                          Color.Moccasin, _
                                                                                          Color.DarkOrange)
                            totalFrontBrush = New SolidBrush(Color.White)
                            sText = Trim$(Format$(newAmount, "### ### ##0"))
                    End Select
                Else
                    totalBrush = New System.Drawing.Drawing2D.LinearGradientBrush(New Point(0, 0), _
                                                                                  New Point(0, sender.Height), _
                                                                                  Color.White, _
                                                                                  Color.White)
                End If
                graph.FillRectangle(totalBrush, sender.ClientRectangle)
            Else
                ' Without the pointer, a non-zero cell is white. If its amount differs from the
                ' starting amount, the text colour's alpha drops by 125 (for example 255 to 130),
                ' so a changed cell looks faded.
                graph.Clear(Color.White)
                If sender.Tag.WareAmount <> sender.Tag.SourceWareAmount Then
                    Dim cr As Color = Color.FromArgb(totalFrontBrush.Color.A - 125, _
                                                     totalFrontBrush.Color.R, _
                                                     totalFrontBrush.Color.G, _
                                                     totalFrontBrush.Color.B)
                    totalFrontBrush = New SolidBrush(cr)
                End If

            End If
        Else
            ' A zero-amount cell under the pointer turns grey and shows its starting amount in
            ' white, which is the value a click restores.
            If sender.BackColor <> Color.White Then
                totalBrush = New System.Drawing.Drawing2D.LinearGradientBrush(New Point(0, 0), New Point(0, sender.Height), Color.LightGray, Color.DarkGray)
                graph.FillRectangle(totalBrush, sender.ClientRectangle)
                totalFrontBrush = New SolidBrush(Color.White)
                sText = Trim$(Format$(sender.Tag.SourceWareAmount, "### ### ##0"))
            Else
                ' A zero-amount cell without the pointer shows in light grey the StageWareAmount
                ' the selected ship reports for this exact cell, or 0 when no ship is selected.
                graph.Clear(Color.White)
                totalFrontBrush = New SolidBrush(Color.LightGray)
                If Me.SelectedShip IsNot Nothing Then
                    sText = Trim$(Format$(Me.SelectedShip.StageWareAmount(sender.Tag.WareId, sender.Tag.WareGroup, sender.Tag.SequenceId, sender.Tag.StageIndex), "### ### ##0"))
                Else
                    sText = "0"
                End If
            End If
        End If
        graph.DrawString(sText, myFont, totalFrontBrush, sender.ClientRectangle, textFormat)

        myBuffer.Render(e.Graphics)
        myBuffer.Dispose()
        myContext.Dispose()
        totalBrush.Dispose()
        totalFrontBrush.Dispose()
        textFormat.Dispose()
        myFont.Dispose()
    End Sub
    ''' <summary>
    ''' BackColor doubles as the pointer state for ResourcePanel_Paint: Moccasin while hovering,
    ''' DarkOrange while pressed, White otherwise. Setting it also makes the panel repaint.
    ''' </summary>
    Private Sub ResourcePanel_MouseEnter(ByVal sender As Panel, ByVal e As System.EventArgs)
        'hover
        sender.BackColor = Color.Moccasin
    End Sub
    Private Sub ResourcePanel_MouseLeave(ByVal sender As Panel, ByVal e As System.EventArgs)
        'normal
        sender.BackColor = Color.White
    End Sub
    ''' <summary>
    ''' Pressed state, shown as DarkOrange.
    ''' </summary>
    Private Sub ResourcePanel_MouseDown(ByVal sender As Panel, ByVal e As System.Windows.Forms.MouseEventArgs)
        'click
        sender.BackColor = Color.DarkOrange
    End Sub
    ''' <summary>
    ''' Returns to the hover state after release, so the cell keeps showing its load preview.
    ''' </summary>
    Private Sub ResourcePanel_MouseUp(ByVal sender As Panel, ByVal e As System.Windows.Forms.MouseEventArgs)
        'hover
        sender.BackColor = Color.Moccasin
    End Sub
    ''' <summary>
    ''' A non-zero cell is loaded onto the selected ship when WareCanLoad reports a non-zero amount;
    ''' without a selected ship nothing is loaded. A zero-amount cell is removed from every added
    ''' ship and reset to its starting amount. Either way, the cell and every total derived from it
    ''' are repainted.
    ''' </summary>
    Private Sub ResourcePanel_Click(ByVal sender As Panel, ByVal e As System.EventArgs)
        If CBool(sender.Tag.WareAmount) = True Then
            'состояние "выбран"
            If Me.SelectedShip IsNot Nothing Then
                'check ship for this load
                Dim newAmount As Long = Me.SelectedShip.WareCanLoad(sender.Tag.WareId, sender.Tag.WareAmount)
                If newAmount <> 0 Then Me.SelectedShip.WareLoad(CType(sender.Tag, StageWare))
            End If
        Else
            'состояние "не выбран"
            If Me.ships IsNot Nothing Then
                For Each ship As xr_ship In Me.ships
                    ship.StageWareDelete(sender.Tag.WareId, sender.Tag.WareGroup, sender.Tag.SequenceId, sender.Tag.StageIndex)
                Next
            End If
            ' Assigning WareAmount again leaves SourceWareAmount untouched, because that was fixed
            ' by the first assignment.
            sender.Tag.WareAmount = sender.Tag.SourceWareAmount
        End If
        sender.Refresh()
        Dim stageItem As StageWare = CType(sender.Tag, StageWare)
        Dim stageKey As String = stageItem.SequenceId & CStr(stageItem.StageIndex)
        ' These names have to match the ones SetTable builds, since Controls.Item looks panels up
        ' by name and returns Nothing for an unknown name.
        Me.PanelContent.Controls.Item("totalAmount_" & stageItem.WareId).Refresh()
        Me.PanelContent.Controls.Item("price_" & stageKey).Refresh()
        Me.PanelContent.Controls.Item("priceArch_" & stageKey).Refresh()
        Me.PanelContent.Controls.Item("totalPrice").Refresh()
        Me.PanelContent.Controls.Item("totalPriceArch").Refresh()
    End Sub
    ''' <summary>
    ''' Column total for one ware: sums WareAmount over every cell with the same ware id and group.
    ''' When the selected cells sum above zero, that selected sum is shown in white on blue.
    ''' Otherwise the full sum is shown in the ware's cargo colour on the control colour.
    ''' </summary>
    Private Sub TotalAmountPanel_Paint(ByVal sender As Panel, ByVal e As System.Windows.Forms.PaintEventArgs)
        Dim totalSelectedValue As Long = 0
        Dim totalAllValue As Long = 0
        Dim itemWareName As CaptionWare = CType(sender.Tag, CaptionWare)
        Dim totalForeBrush As SolidBrush = Nothing
        Dim textFormat As New StringFormat
        Dim myFont As Font = New Font(Me.Font, FontStyle.Bold)

        textFormat.Alignment = StringAlignment.Center
        textFormat.LineAlignment = StringAlignment.Center

        'Calculate total amount for this cargo
        If Not IsNothing(Me.PanelContent.Controls) Then
            For Each ctrlItem As Control In Me.PanelContent.Controls
                ' Matching on group as well as id keeps a build resource and an upgrade with the
                ' same id in separate totals.
                If TypeOf ctrlItem Is Panel AndAlso
                   TypeOf ctrlItem.Tag Is StageWare AndAlso
                   CType(ctrlItem.Tag, StageWare).WareId = CType(sender.Tag, CaptionWare).WareId AndAlso
                    CType(ctrlItem.Tag, StageWare).WareGroup = CType(sender.Tag, CaptionWare).WareGroup Then
                    With CType(ctrlItem.Tag, StageWare)
                        totalAllValue += .WareAmount
                        If .IsSelected = True Then
                            totalSelectedValue += .WareAmount
                        End If
                    End With
                End If
            Next
        End If

        'Panel rerendering
        Me.myContext = BufferedGraphicsManager.Current
        Me.myBuffer = myContext.Allocate(e.Graphics, sender.DisplayRectangle)
        Dim graph As Graphics = Me.myBuffer.Graphics
        If totalSelectedValue > 0 Then
            graph.Clear(Color.DodgerBlue)
            totalForeBrush = New SolidBrush(Color.White)
            graph.DrawString(Trim$(Format$(totalSelectedValue, "### ### ###")), myFont, totalForeBrush, sender.ClientRectangle, textFormat)
        Else
            graph.Clear(SystemColors.Control)
            totalForeBrush = New SolidBrush(user_interface.GetWareCargoColor(CType(sender.Tag, CaptionWare).WareId))
            graph.DrawString(Trim$(Format$(totalAllValue, "### ### ###")), myFont, totalForeBrush, sender.ClientRectangle, textFormat)
        End If

        'Panel rerendering
        myBuffer.Render(e.Graphics)
        myBuffer.Dispose()
        myContext.Dispose()
        totalForeBrush.Dispose()
        textFormat.Dispose()
        myFont.Dispose()
    End Sub
    ''' <summary>
    ''' Price of one stage: each ware cell whose sequence and stage match the Tag adds WareAmount
    ''' times GetWarePrice. A zero sum prints 0. Otherwise the sum is divided by 1000000 and shown
    ''' with up to three decimals below 1, or grouped with up to two decimals from 1 upward; 450000
    ''' gives 0.45 and 2345678 gives 2.35.
    ''' </summary>
    Private Sub PricePanel_Paint(ByVal sender As Panel, ByVal e As System.Windows.Forms.PaintEventArgs)
        'Panel rerendering
        Dim totalSelectedCosts As Long = 0
        Dim totalForeBrush As New SolidBrush(sender.ForeColor)
        Dim textFormat As New StringFormat
        Dim myFont As Font = New Font(Me.Font, FontStyle.Bold)

        textFormat.Alignment = StringAlignment.Center
        textFormat.LineAlignment = StringAlignment.Center

        'Calculate total costs for select/all wares for this cargo
        If Not IsNothing(Me.PanelContent.Controls) Then
            For Each ctrlItem As Control In Me.PanelContent.Controls
                If TypeOf ctrlItem Is Panel AndAlso _
                   TypeOf ctrlItem.Tag Is StageWare Then
                    Dim ware As StageWare = CType(ctrlItem.Tag, StageWare)
                    If ware.SequenceId = sender.Tag.SequenceId And _
                       ware.StageIndex = sender.Tag.StageIndex Then
                        totalSelectedCosts += ware.WareAmount * GetWarePrice(ware)
                    End If
                End If
            Next
        End If

        'Panel rerendering
        Me.myContext = BufferedGraphicsManager.Current
        Me.myBuffer = myContext.Allocate(e.Graphics, sender.DisplayRectangle)
        Dim graph As Graphics = Me.myBuffer.Graphics
        graph.Clear(sender.BackColor)
        If totalSelectedCosts = 0 Then
            graph.DrawString("0", myFont, totalForeBrush, sender.ClientRectangle, textFormat)
        Else
            ' The / operator yields a Double even for a Long sum, so fractional values survive the
            ' division.
            Dim price As Double = totalSelectedCosts / 1000000
            If price < 1 Then
                graph.DrawString(Trim$(Format$(price, "0.###")), myFont, totalForeBrush, sender.ClientRectangle, textFormat)
            Else
                graph.DrawString(Trim$(Format$(price, "### ### ##0.##")), myFont, totalForeBrush, sender.ClientRectangle, textFormat)
            End If
        End If
        myBuffer.Render(e.Graphics)
        myBuffer.Dispose()
        myContext.Dispose()
        totalForeBrush.Dispose()
        textFormat.Dispose()
        myFont.Dispose()
    End Sub
    ''' <summary>
    ''' Same stage sum as PricePanel_Paint, but the shown value is multiplied by 1.15, so 2000000
    ''' prints 2.3. The below-1 test uses the unscaled value, so 900000 gives 0.9, takes the 0.###
    ''' branch and prints 1.035.
    ''' </summary>
    Private Sub PriceArchPanel_Paint(ByVal sender As Panel, ByVal e As System.Windows.Forms.PaintEventArgs)
        'Panel rerendering
        Dim totalSelectedCosts As Long = 0
        Dim totalForeBrush As New SolidBrush(sender.ForeColor)
        Dim textFormat As New StringFormat
        Dim myFont As Font = New Font(Me.Font, FontStyle.Bold)

        textFormat.Alignment = StringAlignment.Center
        textFormat.LineAlignment = StringAlignment.Center

        'Calculate total costs for select/all wares for this cargo
        If Not IsNothing(Me.PanelContent.Controls) Then
            For Each ctrlItem As Control In Me.PanelContent.Controls
                If TypeOf ctrlItem Is Panel AndAlso _
                   TypeOf ctrlItem.Tag Is StageWare Then
                    Dim ware As StageWare = CType(ctrlItem.Tag, StageWare)
                    If ware.SequenceId = sender.Tag.SequenceId And _
                       ware.StageIndex = sender.Tag.StageIndex Then
                        totalSelectedCosts += ware.WareAmount * GetWarePrice(ware)
                    End If
                End If
            Next
        End If

        'Panel rerendering
        Me.myContext = BufferedGraphicsManager.Current
        Me.myBuffer = myContext.Allocate(e.Graphics, sender.DisplayRectangle)
        Dim graph As Graphics = Me.myBuffer.Graphics
        graph.Clear(sender.BackColor)
        If totalSelectedCosts = 0 Then
            graph.DrawString("0", myFont, totalForeBrush, sender.ClientRectangle, textFormat)
        Else
            Dim price As Double = totalSelectedCosts / 1000000
            If price < 1 Then
                graph.DrawString(Trim$(Format$(price * 1.15, "0.###")), myFont, totalForeBrush, sender.ClientRectangle, textFormat)
            Else
                graph.DrawString(Trim$(Format$(price * 1.15, "### ### ##0.##")), myFont, totalForeBrush, sender.ClientRectangle, textFormat)
            End If
        End If
        myBuffer.Render(e.Graphics)
        myBuffer.Dispose()
        myContext.Dispose()
        totalForeBrush.Dispose()
        textFormat.Dispose()
        myFont.Dispose()
    End Sub
    ''' <summary>
    ''' Grand total: every ware cell adds WareAmount times GetWarePrice regardless of stage. It is
    ''' formatted like the stage price.
    ''' </summary>
    Private Sub TotalPricePanel_Paint(ByVal sender As Panel, ByVal e As System.Windows.Forms.PaintEventArgs)
        'Panel rerendering
        Dim totalPrice As Long = 0
        Dim totalForeBrush As New SolidBrush(sender.ForeColor)
        Dim textFormat As New StringFormat
        Dim myFont As Font = New Font(Me.Font, FontStyle.Bold)

        textFormat.Alignment = StringAlignment.Center
        textFormat.LineAlignment = StringAlignment.Center

        'Calculate total costs for select/all wares for this cargo
        If Not IsNothing(Me.PanelContent.Controls) Then
            For Each ctrlItem As Control In Me.PanelContent.Controls
                If TypeOf ctrlItem Is Panel AndAlso TypeOf ctrlItem.Tag Is StageWare Then
                    Dim ware As StageWare = CType(ctrlItem.Tag, StageWare)
                    totalPrice += ware.WareAmount * GetWarePrice(ware)
                End If
            Next
        End If

        'Panel rerendering
        Me.myContext = BufferedGraphicsManager.Current
        Me.myBuffer = myContext.Allocate(e.Graphics, sender.DisplayRectangle)
        Dim graph As Graphics = Me.myBuffer.Graphics
        graph.Clear(sender.BackColor)
        If totalPrice = 0 Then
            graph.DrawString("0", myFont, totalForeBrush, sender.ClientRectangle, textFormat)
        Else
            Dim price As Double = totalPrice / 1000000
            If price < 1 Then
                graph.DrawString(Trim$(Format$(price, "0.###")), myFont, totalForeBrush, sender.ClientRectangle, textFormat)
            Else
                graph.DrawString(Trim$(Format$(price, "### ### ##0.##")), myFont, totalForeBrush, sender.ClientRectangle, textFormat)
            End If
        End If
        myBuffer.Render(e.Graphics)
        myBuffer.Dispose()
        myContext.Dispose()
        totalForeBrush.Dispose()
        textFormat.Dispose()
        myFont.Dispose()
    End Sub
    ''' <summary>
    ''' Grand total multiplied by 1.15, with the same unscaled below-1 test as PriceArchPanel_Paint.
    ''' </summary>
    Private Sub TotalPriceArchPanel_Paint(ByVal sender As Panel, ByVal e As System.Windows.Forms.PaintEventArgs)
        'Panel rerendering
        Dim totalPrice As Long = 0
        Dim totalForeBrush As New SolidBrush(sender.ForeColor)
        Dim textFormat As New StringFormat
        Dim myFont As Font = New Font(Me.Font, FontStyle.Bold)

        textFormat.Alignment = StringAlignment.Center
        textFormat.LineAlignment = StringAlignment.Center

        'Calculate total costs for select/all wares for this cargo
        If Not IsNothing(Me.PanelContent.Controls) Then
            For Each ctrlItem As Control In Me.PanelContent.Controls
                If TypeOf ctrlItem Is Panel AndAlso _
                   TypeOf ctrlItem.Tag Is StageWare Then
                    Dim ware As StageWare = CType(ctrlItem.Tag, StageWare)
                    totalPrice += ware.WareAmount * GetWarePrice(ware)
                End If
            Next
        End If

        'Panel rerendering
        Me.myContext = BufferedGraphicsManager.Current
        Me.myBuffer = myContext.Allocate(e.Graphics, sender.DisplayRectangle)
        Dim graph As Graphics = Me.myBuffer.Graphics
        graph.Clear(sender.BackColor)
        If totalPrice = 0 Then
            graph.DrawString("0", myFont, totalForeBrush, sender.ClientRectangle, textFormat)
        Else
            Dim price As Double = totalPrice / 1000000
            If price < 1 Then
                graph.DrawString(Trim$(Format$(price * 1.15, "0.###")), myFont, totalForeBrush, sender.ClientRectangle, textFormat)
            Else
                graph.DrawString(Trim$(Format$(price * 1.15, "### ### ##0.##")), myFont, totalForeBrush, sender.ClientRectangle, textFormat)
            End If
        End If
        myBuffer.Render(e.Graphics)
        myBuffer.Dispose()
        myContext.Dispose()
        totalForeBrush.Dispose()
        textFormat.Dispose()
        myFont.Dispose()
    End Sub
    ''' <summary>
    ''' Unit price for one cell. Build resources and NotDefined follow the user's
    ''' UsedBuildResourcesPrice setting, and upgrades follow UsedUpgradesPrice. User takes the
    ''' station's Price_Buy for the ware; Min, Average and Max take the ware table's prices. Any
    ''' other setting leaves 0, so the cell adds nothing to any price.
    ''' </summary>
    Private Function GetWarePrice(ByVal itemStageWare As StageWare) As Long
        Dim itemPrice As Long = 0
        Select Case itemStageWare.WareGroup
            Case WareGroups.NotDefined, WareGroups.BuildResource
                Dim resPrice As user.ProductPrices = user.UsedBuildResourcesPrice
                ' The chosen price source applies to every build-resource cell at once, so
                ' changing the user setting changes every price total on the next paint.
                Select Case resPrice
                    Case user.ProductPrices.User : itemPrice = Me.station.Price_Buy(itemStageWare.WareId)
                    Case user.ProductPrices.Min : itemPrice = xr.Wares(itemStageWare.WareId).Price.Min
                    Case user.ProductPrices.Average : itemPrice = xr.Wares(itemStageWare.WareId).Price.Average
                    Case user.ProductPrices.Max : itemPrice = xr.Wares(itemStageWare.WareId).Price.Max
                End Select

            Case WareGroups.Upgrade
                Select Case user.UsedUpgradesPrice
                    Case user.ProductPrices.User
                        itemPrice = Me.station.Price_Buy(itemStageWare.WareId)
                    Case user.ProductPrices.Min
                        itemPrice = xr.Wares(itemStageWare.WareId).Price.Min
                    Case user.ProductPrices.Average
                        itemPrice = xr.Wares(itemStageWare.WareId).Price.Average
                    Case user.ProductPrices.Max
                        itemPrice = xr.Wares(itemStageWare.WareId).Price.Max
                End Select
        End Select
        Return itemPrice
    End Function
End Class
