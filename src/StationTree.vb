''' <summary>
''' Shows one station as a vertical list of WinForms controls. Below a fixed caption panel it lists
''' a specialists section, then each sequence followed by its stages, all rebuilt whenever Station
''' is assigned. The class tracks one selected item (the station, a sequence, a stage or a
''' component) plus an optional product, and reports changes through SelectedChanged and
''' SelectedProductChanged. Caption text, state label and fabric icon are redrawn by RefreshStation,
''' either directly when the station raises Changed or through Refresh when the station's
''' NeedRefreshTree flag is set.
''' </summary>
Public Class StationTree

    Private WithEvents mStation As user_station = Nothing
    Private mSelectedItem As Object = Nothing
    Private mSelectedProduct As user_product = Nothing

    'Booleans de control
    Public IsNPCStation As Boolean = False

    'Controles opcionales
    Private mSecondaryControl As Control = Nothing

    'Deleagación de eventos de modificación
    Public Event SelectedChanged(ByVal sender As Object)
    Public Event SelectedProductChanged(ByVal component As xr_component, ByVal product As user_product)

    'Constructor
    Public Sub New()
        InitializeComponent()
        ' An 18-character string measured in the dialog font sizes the caption panel (its text
        ' height plus 5 pixels) and the state label. Setting the font first makes every later
        ' measurement and bold derivation use the dialog font.
        Me.Font = SystemFonts.DialogFont
        Dim mFontBold As New Font(Me.Font, FontStyle.Bold)
        ' The Graphics object is only needed for MeasureString and is disposed straight away.
        Dim mLabelGraphics As Graphics = Me.CreateGraphics
        Dim mLabelString As String = New String("0"c, 18)
        Dim mLabelSize As SizeF = mLabelGraphics.MeasureString(mLabelString, Me.Font)
        mLabelGraphics.Dispose()
        Me.PanelCaption.Height = mLabelSize.Height + 5
        Me.LabelState.Width = mLabelSize.Width
        Me.LabelCaption.Font = mFontBold
        Me.LabelState.Font = mFontBold
        ' The fabric icon stays hidden until RefreshStation finds that the station has fabrics.
        LabelStatus.Hide()
        mLabelSize = Nothing
    End Sub

    'Producto seleccionado
    Public ReadOnly Property SelectedProduct() As user_product
        Get
            Return mSelectedProduct
        End Get
    End Property

    'Estación que se muestra
    Public Property Station() As user_station
        Get
            Return mStation
        End Get
        Set(ByVal mValue As user_station)
            ' Because mStation is WithEvents, assigning it moves the Changed and LocationChanged
            ' handlers to the new station. The rebuild happens before Refresh, so refreshed
            ' children already belong to the new station.
            mStation = mValue
            FillStationTree()
            Me.Refresh()
        End Set
    End Property
    ''' <summary>
    ''' Rebuilds every item control from mStation. Each control is docked Top and then brought to
    ''' front, so WinForms docks it after the ones already added and the list reads top to bottom in
    ''' creation order. A Nothing station leaves only the caption panel and keeps the previous
    ''' selection fields.
    ''' </summary>
    Private Sub FillStationTree()

        'Borrar los controles que no son la barra de caption
        DeleteItemControls()

        'Verificar que se haya elegido una estación válida
        If Not IsNothing(mStation) Then

            'Obtener los especialistas de la estación
            If mStation.Specialists.Count > 0 Then

                'Crear una etiqueta de título
                Dim mLabelSpecialists As New Label
                With mLabelSpecialists
                    .Name = "section_specialists"
                    .AutoSize = True
                    .Padding = New Padding(10, 3, 0, 3)
                    .Dock = DockStyle.Top
                    .Height = Me.PanelCaption.Height
                    .TextAlign = ContentAlignment.MiddleLeft
                    .Font = New Font(Me.Font, FontStyle.Bold)
                    .ForeColor = SystemColors.WindowText
                    .Text = xr.Localize.Text("[5,16]:")
                End With
                Me.Controls.Add(mLabelSpecialists)
                mLabelSpecialists.BringToFront()

                'Crear uno por uno los especialistas
                For Each mSpecialist As user_specialist In Station.Specialists
                    ' Only the special id gets the group control. That control is kept in
                    ' mSecondaryControl so RefreshStation can toggle its visibility later.
                    Select Case mSpecialist.Id
                        Case "secondaryresource"
                            Dim mSecondaryResource As New SecondaryResourcesGroup
                            With mSecondaryResource
                                .Name = "specialist_" + mSpecialist.Id
                                .Padding = New Padding(10, 0, 0, 0)
                                .Specialist = mSpecialist
                                .Dock = DockStyle.Top
                                .Panel_Content.Padding = New Padding(16, 0, 0, 0)
                                ' The group's state label copies this control's measured width so
                                ' the state columns line up.
                                .LabelState.Width = LabelState.Width
                            End With
                            Me.Controls.Add(mSecondaryResource)
                            mSecondaryResource.BringToFront()
                            mSecondaryControl = mSecondaryResource
                            mSecondaryResource.Visible = mStation.SecondaryAviable
                        Case Else
                            ' An engineer is skipped only when the station has no NPC-station
                            ' zone. Every other specialist always gets a row.
                            If Not (mSpecialist.Id = "engineer" And mStation.Zone_For_NPC_Station Is Nothing) Then
                                Dim mSpecialistItem As New StationTree_Specialist
                                With mSpecialistItem
                                    .Name = "specialist_" + mSpecialist.Id
                                    .Padding = New Padding(21, 0, 0, 0)
                                    .Specialist = mSpecialist
                                    .Dock = DockStyle.Top
                                End With
                                Me.Controls.Add(mSpecialistItem)
                                mSpecialistItem.BringToFront()
                            End If
                    End Select
                Next

            End If

            'Obtener las secuencias del pÁnel
            For mSequenceIndex As Integer = 1 To Station.Sequences.Count

                'Identificador de la secuencia
                Dim mSequenceId As String = Choose(mSequenceIndex, "A", "B", "C", "D", "E", "F", "G", "H", "I", "J", "K", "L", "M", "N", "O", "P", "Q", "R", "S", "T")

                'Objeto secuencia
                Dim mSequence As user_sequence = Me.Station(mSequenceId)

                'Crear la secuencia
                Dim mSequenceItem As New StationTree_Sequence
                With mSequenceItem
                    .Name = "section_sequence_" + mSequenceId
                    .Padding = New Padding(10, 2, 0, 2)
                    .Sequence = mSequence
                    .Dock = DockStyle.Top
                End With
                Me.Controls.Add(mSequenceItem)
                mSequenceItem.BringToFront()
                ' Sequence and stage clicks both go to Element_Click, which works out from the
                ' sender's type what was selected.
                AddHandler mSequenceItem.Click, AddressOf Element_Click

                'Crear las etapas de la secuencia
                For mStageIndex As Integer = 1 To mSequence.Stages.Count

                    'Objeto etapa
                    Dim mStage As user_stage = mSequence(mStageIndex)

                    'Nombre del elemento
                    Dim mStageId As String = "stage_" & mSequenceId & mStageIndex

                    'Crear modulo
                    Dim mStageItem As New StationTree_Stage
                    With mStageItem
                        .Name = mStageId
                        .Padding = New Padding(10, 0, 0, 0)
                        .IsNPCStation = IsNPCStation
                        .Stage = mStage
                        .Dock = DockStyle.Top
                    End With
                    Me.Controls.Add(mStageItem)
                    mStageItem.BringToFront()
                    AddHandler mStageItem.Click, AddressOf Element_Click
                    ' Product changes from a stage's components are filtered by
                    ' Component_SelectedProductChanged before they are raised again from this
                    ' control.
                    AddHandler mStageItem.SelectedProductChanged, AddressOf Component_SelectedProductChanged

                Next

            Next

            'Seleccionar la estación
            mSelectedItem = mStation
            ' Ends every rebuild with the station itself selected. This highlights the caption and
            ' raises SelectedChanged(mStation), as if the caption had been clicked.
            LabelCaption_Click(LabelCaption, New System.EventArgs)

        End If
    End Sub
    ''' <summary>
    ''' Accepts a product change only when the current selection is a component whose Connection
    ''' equals the sender's. Changes from other components are dropped, so SelectedProduct always
    ''' belongs to the selected component.
    ''' </summary>
    Private Sub Component_SelectedProductChanged(ByVal component As xr_component, ByVal product As user_product)
        If TypeOf mSelectedItem Is xr_component Then
            Dim mSelectedComponent As xr_component = mSelectedItem
            If component.Connection = mSelectedComponent.Connection Then
                mSelectedProduct = product
                RaiseEvent SelectedProductChanged(component, product)
            End If
        End If
    End Sub

    'Objeto seleccionado
    Public ReadOnly Property SelectedItem() As Object
        Get
            Return mSelectedItem
        End Get
    End Property

    'Actualización del componente centralizada
    Public Overrides Sub Refresh()
        ' The station's NeedRefreshTree flag gates the expensive caption and child refresh.
        ' RefreshStation clears the flag, so repeated Refresh calls only repaint.
        If mStation IsNot Nothing Then
            If mStation.NeedRefreshTree Then RefreshStation()
        End If
        MyBase.Refresh()
    End Sub
    ''' <summary>
    ''' Redraws the caption, state label, fabric icon and secondary-group visibility from the
    ''' current station, then refreshes each child. It reads mStation without a check, so callers
    ''' must only reach it with a station assigned.
    ''' </summary>
    Private Sub RefreshStation()

        'Estado de la estación
        Dim mStationExists As Boolean = True

        'secundarios
        If Not IsNothing(mSecondaryControl) Then
            mSecondaryControl.Visible = mStation.SecondaryAviable
        End If

        'Colocar título
        Me.LabelCaption.Text = mStation.Name

        'Estado de presencia
        If Not IsNPCStation Then
            If IsNothing(mStation.Complex) Then
                Me.LabelState.Text = xr.Localize.Text("[5,34]")
                Me.LabelState.ForeColor = Color.Green
            ElseIf Not mStation.HasChanged Then
                Me.LabelState.Text = xr.Localize.Text("[5,35]")
                Me.LabelState.ForeColor = Color.Gray
            Else
                Me.LabelState.Text = xr.Localize.Text("[5,36]")
                Me.LabelState.ForeColor = Color.DarkRed
            End If
        Else
            If Not mStation.HasChanged Then
                Me.LabelState.Text = xr.Localize.Text("[5,35]")
                Me.LabelState.ForeColor = Color.Gray
            Else
                Me.LabelState.Text = xr.Localize.Text("[5,36]")
                Me.LabelState.ForeColor = Color.DarkRed
            End If
        End If

        'Verificar si poseé fábricas
        If mStation.HasFabrics Then
            ' mStationExists is always True here, so the second Case is the True branch. A station
            ' with stopped fabrics then shows the off icon if any fabric is off, otherwise the
            ' stopped icon.
            Select Case mStation.HasStoppedFabrics
                Case False
                    Me.LabelStatus.Image = My.Resources.fabric_worked
                    Form_Main.ToolTip1.SetToolTip(Me.LabelStatus, xr.Localize.Text("[5,21]"))
                Case mStationExists
                    If mStation.HasOffFabrics Then
                        Me.LabelStatus.Image = My.Resources.fabric_off
                        Form_Main.ToolTip1.SetToolTip(Me.LabelStatus, xr.Localize.Text("[5,19]"))
                    Else
                        Me.LabelStatus.Image = My.Resources.fabric_stopped
                        Form_Main.ToolTip1.SetToolTip(Me.LabelStatus, xr.Localize.Text("[5,20]"))
                    End If
            End Select
            Me.LabelStatus.Show()
        Else
            Me.LabelStatus.Hide()
        End If

        'Refrescar los controles hijos
        For Each mControl As Control In Me.Controls
            ' Each child redraws its own sequence, stage or specialist state as part of the
            ' station refresh.
            mControl.Refresh()
        Next

        ' Clearing the flag last means a later Refresh will not repeat this work until the station
        ' sets NeedRefreshTree again.
        mStation.NeedRefreshTree = False
    End Sub

    'Borrar los controles correspondientes a los items
    Private Sub DeleteItemControls()
        ' The loop runs for the count taken before any removal and always reads the first control,
        ' because each removal shifts the rest down. This relies on every item having been brought
        ' to front, which leaves PanelCaption behind them.
        For i As Integer = 1 To Me.Controls.Count
            Dim mControl As Control = Me.Controls(0)
            If mControl.Name <> "PanelCaption" Then
                Me.Controls.Remove(mControl)
                mControl.Dispose()
            End If
        Next
    End Sub

    'Seleccionar la estación
    Public Sub UpdateStatus()
        ' Raises the current selection again without changing it, so listeners can resync.
        RaiseEvent SelectedChanged(mSelectedItem)
    End Sub

    'Elemento presionado
    Private Sub Element_Click(ByVal sender As Object)

        'Desleccionar
        Element_Deselect()

        'Verificar si el elemento enviado no esta vacio
        If Not IsNothing(sender) Then

            'Determinar el tipo de elemento
            If TypeOf sender Is StationTree_Sequence Then 'Secuencia
                Dim mItemSequence As StationTree_Sequence = sender
                mItemSequence.Selected = True
                mSelectedItem = mItemSequence.Sequence
                mSelectedProduct = Nothing
                RaiseEvent SelectedChanged(mItemSequence.Sequence)
            ElseIf TypeOf sender Is StationTree_Stage Then 'Etapa
                Dim mItemStage As StationTree_Stage = sender
                mItemStage.Selected = True
                mSelectedItem = mItemStage.Stage
                mSelectedProduct = Nothing
                RaiseEvent SelectedChanged(mItemStage.Stage)
            ElseIf TypeOf sender Is StationTree_Component Then 'Componente
                Dim mItemComponent As StationTree_Component = sender
                mItemComponent.Selected = True
                mSelectedItem = mItemComponent.Component
                ' Only a component carries its own product into the selection. Sequence and stage
                ' selections always clear the product.
                mSelectedProduct = mItemComponent.SelectedProduct
                RaiseEvent SelectedChanged(mItemComponent.Component)
            End If

        End If

    End Sub
    ''' <summary>
    ''' Also called by FillStationTree with a fake event to select the station after a rebuild. The
    ''' caption uses system highlight colours to mark the station as the selected item.
    ''' </summary>
    Private Sub LabelCaption_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LabelCaption.Click
        Element_Deselect()
        Me.LabelCaption.ForeColor = SystemColors.HighlightText
        Me.LabelCaption.BackColor = SystemColors.Highlight
        mSelectedItem = mStation
        mSelectedProduct = Nothing
        RaiseEvent SelectedChanged(mStation)
    End Sub
    Private Sub LabelCaption_MouseEnter(ByVal sender As Label, ByVal e As System.EventArgs) Handles LabelCaption.MouseEnter
        ' Hover adds an underline to the bold caption, and MouseLeave swaps back to bold only.
        Dim mNewFont As New Font(sender.Font, FontStyle.Bold Or FontStyle.Underline)
        sender.Font = mNewFont
    End Sub
    Private Sub LabelCaption_MouseLeave(ByVal sender As Label, ByVal e As System.EventArgs) Handles LabelCaption.MouseLeave
        Dim mNewFont As New Font(sender.Font, FontStyle.Bold)
        sender.Font = mNewFont
    End Sub

    'Deseleccionar la estación
    Private Sub Element_Deselect()
        mSelectedItem = Nothing
        If IsNPCStation Then
            Me.LabelCaption.ForeColor = Color.Gray
            Me.LabelCaption.BackColor = SystemColors.Window
        ElseIf mStation.Exists Then
            Me.LabelCaption.ForeColor = Color.Green
            Me.LabelCaption.BackColor = SystemColors.Window
        Else
            Me.LabelCaption.ForeColor = Color.Blue
            Me.LabelCaption.BackColor = SystemColors.Window
        End If
        For Each mItem As Control In Me.Controls
            If TypeOf mItem Is StationTree_Sequence Then 'Secuencia
                Dim mSequence As StationTree_Sequence = mItem
                mSequence.Selected = False
            ElseIf TypeOf mItem Is StationTree_Stage Then 'Etapa
                Dim mStage As StationTree_Stage = mItem
                mStage.Selected = False
            End If
        Next
    End Sub

#Region "Estaciones"

    'Estación modificada
    Private Sub mStation_Changed(ByVal Station As user_station) Handles mStation.Changed
        ' RefreshStation runs unconditionally here, so a Changed event updates the tree even when
        ' NeedRefreshTree is not set.
        RefreshStation()
        Me.Refresh()
    End Sub

    Private Sub mStation_LocationChanged(ByVal Station As user_station) Handles mStation.LocationChanged
        ' A location change only goes through Refresh, so the caption and state are recomputed
        ' only if the station has flagged NeedRefreshTree.
        Me.Refresh()
    End Sub

#End Region

End Class
