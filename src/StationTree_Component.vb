Public Class StationTree_Component
    ''' <summary>
    ''' Component shown by this row; assigning it through the Component property rebuilds every
    ''' label, colour and font from its ComponentClass, and a Nothing value leaves the row exactly
    ''' as it was.
    ''' </summary>
    Private mComponent As xr_component = Nothing
    Private mStage As user_stage = Nothing
    ''' <summary>
    ''' Caption colour used only while the row is not selected; the Component setter and
    ''' SetFabricState/SetStorage set it per class, and the Selected setter copies it onto
    ''' LabelCaption.
    ''' </summary>
    Private mCaptionColor As Color = System.Drawing.SystemColors.WindowText
    Private mParamColor As Color = System.Drawing.SystemColors.WindowText
    Private mSelected As Boolean = False
    ''' <summary>
    ''' Product last chosen for a production row; SetFabricState reads it to keep the same product
    ''' selected by name when the combo list is rebuilt.
    ''' </summary>
    Private mSelectedProduct As user_product = Nothing

    Public Event Click(ByVal sender As Object)
    ''' <summary>
    ''' Raised for a single-product fabric directly from SetFabricState, and for a multi-product
    ''' fabric through the combo's SelectedIndexChanged handler.
    ''' </summary>
    Public Event SelectedProductChanged(ByVal component As xr_component, ByVal product As user_product)
    ''' <summary>
    ''' WithEvents: each assignment moves the StateChanged/Changed handlers onto the new instance,
    ''' so only the fabric or storage last assigned by SetFabricState/SetStorage updates this row.
    ''' </summary>
    Private WithEvents mFabric As user_fabric = Nothing
    Private WithEvents mStorage As user_storage = Nothing

    Public Sub New()
        Me.InitializeComponent()

        Dim aGraphic As Graphics
        Dim sText As String
        Dim aSize As SizeF
        ' Establece el tamaño de la fuente
        Me.Font = System.Drawing.SystemFonts.DialogFont
        ' Calcula el tamaño de las etiquetas y cuadros de texto
        aGraphic = Me.CreateGraphics
        ' Eighteen zeros are a width sample; the combo, storage bar and second label all take this
        ' width, and LabelParam1 takes it divided by 1.4, so a sample measuring 126 px gives 126
        ' px and 90 px.
        sText = New String("0", 18)
        aSize = aGraphic.MeasureString(sText, Me.Font)
        aGraphic.Dispose()
        ' The row height is fixed to the combo height, and Me_Resize pins it to PanelCaption from
        ' then on.
        PanelCaption.Height = ComboProducts.Height
        ComboProducts.Width = aSize.Width
        PanelStorage.Width = aSize.Width
        LabelParam2.Width = aSize.Width
        LabelParam1.Width = aSize.Width / 1.4
        Me.Height = PanelCaption.Height
        ' Resto de controles
        LabelStatus.Width = LabelStatus.Height
        LabelStatus.Hide()
        ' Libera memoria
        aSize = Nothing
    End Sub

    Public Property Stage() As user_stage
        Get
            Return mStage
        End Get
        Set(ByVal value As user_stage)
            mStage = value
            ' Re-running the Component setter rebuilds the display against the new stage, because
            ' efficiency, module, fabric and storage lookups all go through mStage.
            Me.Component = mComponent

        End Set
    End Property

    Public Property Component() As xr_component
        Get
            Return mComponent
        End Get
        Set(ByVal value As xr_component)
            Dim aBoldFont As Font
            mComponent = value

            ' Assigning Nothing skips the whole rebuild, so the previous component's text and
            ' colours stay on screen.
            If Not IsNothing(mComponent) Then

                ' Calcula la fuente en negrita
                aBoldFont = New Font(Me.Font, FontStyle.Bold)
                ' Establece el contenido del control y el estilo de letra
                LabelCaption.Font = Me.Font
                LabelCaption.Text = xr.Get_Lang(mComponent.Name)
                ' A component whose localized name is blank falls back to a fixed localized
                ' caption.
                If Trim(LabelCaption.Text) = "" Then LabelCaption.Text = xr.Localize.Text("[5,37]")
                mCaptionColor = System.Drawing.SystemColors.WindowText
                ' Colours are reset here so a row reused for a different class does not keep the
                ' previous class's colour.
                mParamColor = mCaptionColor

                LabelParam1.Font = Me.Font
                LabelParam2.Font = Me.Font
                PanelStorage.Hide()

                Select Case mComponent.ComponentClass
                    Case "destructible"
                        ' This one Id is singled out by the code: dark red caption and no
                        ' efficiency shown, whatever its Efficiency value.
                        If mComponent.Id = "struct_econ_science_weaponplatform_macro" Then
                            mCaptionColor = Color.DarkRed
                            LabelParam1.Text = ""
                        Else
                            mCaptionColor = Color.RoyalBlue
                            LabelParam1.ForeColor = System.Drawing.SystemColors.WindowText

                            ' IF destructibles
                            If mComponent.Efficiency = 0 Then
                                LabelParam1.Text = ""
                            Else
                                ' Comprueba si la destructilbe es un "busted generator"
                                Dim aModule As user_module = mStage.GetModule(mComponent.Connection)
                                If Not IsNothing(aModule) Then
                                    ' Muestra la efficiency como +% en el caso de destructibles
                                    If aModule.Wrecked Then
                                        LabelParam1.Text = xr.Localize.Text("[5,38]")
                                        LabelParam1.ForeColor = Color.Red
                                    Else
                                        ' Format with "###%" multiplies by 100, so an Efficiency
                                        ' of 0.25 shows as "+25%".
                                        LabelParam1.Text = "+" & Format(mComponent.Efficiency, "###%")
                                    End If
                                Else
                                    ' Muestra la efficiency como +% en el caso de destructibles
                                    LabelParam1.Text = "+" & Format(mComponent.Efficiency, "###%")
                                End If
                            End If

                        End If
                        LabelParam2.Text = ""
                        LabelParam2.Show()
                        ComboProducts.Hide()

                    Case "dronelaunchpad"
                        mCaptionColor = Color.MediumVioletRed
                        LabelParam1.Text = ""
                        LabelParam2.Text = ""
                        LabelParam2.Show()
                        ComboProducts.Hide()

                    Case "radar"
                        mCaptionColor = Color.DarkMagenta
                        LabelParam1.Text = ""
                        LabelParam2.Text = ""
                        LabelParam2.Show()
                        ComboProducts.Hide()

                    Case "storage"
                        LabelParam2.Hide()
                        ComboProducts.Hide()
                        ' SetStorage does nothing while the row is disabled; the Enabled setter
                        ' calls it again when the row is re-enabled.
                        SetStorage()

                    Case "room"
                        LabelCaption.Text = xr.Localize.Text("[5,44]")
                        LabelParam1.Visible = False
                        LabelParam2.Visible = False
                        ComboProducts.Hide()
                        ' Goes through this class's Enabled setter, which hides the detail labels;
                        ' that setter also keeps a room row disabled if it is later set to True.
                        Enabled = False

                    Case "production", "buildmodule"
                        ' Production and build-module rows are the only ones drawn in bold, and
                        ' the mouse-hover handlers keep that bold.
                        LabelCaption.Font = aBoldFont
                        LabelParam1.Font = aBoldFont
                        SetFabricState()

                    Case Else
                        LabelParam1.Text = ""
                        LabelParam2.Text = ""
                        LabelParam2.Show()
                        ComboProducts.Hide()

                End Select

                ' Establece en que estado se encuentra
                Selected = mSelected

                ' The overridden Refresh runs SetFabricState or SetStorage again for those classes
                ' before repainting.
                Refresh()

            End If
        End Set
    End Property

    ''' <summary>
    ''' Looks up the storage on the component's connection, shows its capacity, colours the text by
    ''' cargo type and shows the fill bar, whose drawing is left to PanelStorage_Paint.
    ''' </summary>
    Private Sub SetStorage()

        Dim aStorage As user_storage
        If Enabled Then
            ' Busca la factoría a la que se encuentra conectado
            aStorage = mStage.Storage(mComponent.Connection)
            ' Establece el estado de la factoría
            If Not IsNothing(aStorage) Then
                ' Asocia la instancia al evento
                mStorage = aStorage
                ' Muestra la información
                mCaptionColor = Color.Green
                If aStorage.Volume > 0 Then
                    ' The spaces in the pattern group digits, so a volume of 1234567 shows as "1
                    ' 234 567 m³" after Trim removes the padding.
                    LabelParam1.Text = Trim(Format(aStorage.Volume, "### ### ### ###")) & " m³"
                Else
                    ' A zero volume is written out explicitly because the all-# pattern produces
                    ' no digits for zero.
                    LabelParam1.Text = "0 m³"
                End If
                LabelParam1.ForeColor = user_interface.GetStorageColor(aStorage.CargoType)
                PanelStorage.Show()
            End If
        End If

    End Sub

    ''' <summary>
    ''' Rebuilds a production or build-module row from the fabric on the component's connection:
    ''' caption with hull damage, a status icon, and either the product/effect labels or the red
    ''' stop reason; it runs again whenever that fabric raises StateChanged.
    ''' </summary>
    Private Sub SetFabricState()

        Dim aFabric As user_fabric
        Dim aProducts As Collection
        Dim aProduct As user_product
        Dim aSize As Double
        If Enabled Then
            ' Actualiza el color del caption
            If mComponent.ComponentClass = "production" Then
                mCaptionColor = Color.DarkSalmon
            ElseIf mComponent.ComponentClass = "buildmodule" Then
                mCaptionColor = Color.DarkGray
            End If
            ' Busca la factoría a la que se encuentra conectado
            aFabric = mStage.Fabric(mComponent.Connection)
            ' Establece el estado de la factoría
            If Not IsNothing(aFabric) Then
                ' Asocia la instancia al evento
                mFabric = aFabric
                ' Muestra % el daño de la fábrica
                aSize = mFabric.Hull / mFabric.Component.Hull
                If aSize < 1 Then
                    ' Only the first "%%1" in the localized text is replaced; 0.75 becomes "75%)",
                    ' and Fix drops fractions so 0.999 shows 99%.
                    LabelCaption.Text = mFabric.Name & " " & Replace(xr.Localize.Text("[5,39]"), "%%1", CInt(Fix(aSize * 100)) & "%)", 1)
                Else
                    LabelCaption.Text = mFabric.Name
                End If

                ' Establece el estado de la factoria
                Select Case aFabric.State
                    Case user_fabric.ProductionState.Producing
                        LabelStatus.Image = My.Resources.fabric_worked
                        ' Carga la lista de componentes de la factoría en la estación activa
                        aProducts = Nothing
                        ' Products come from the active station's sequence; a row without a stage
                        ' falls through to the empty-label branch below.
                        If Not IsNothing(mStage) Then aProducts = user.Component_Products(mStage.Sequence.Station, mComponent)
                        If Not IsNothing(aProducts) Then
                            Select Case aProducts.Count

                                Case 0
                                    ' Si no hay productos, solo visualizar el caption
                                    LabelParam1.Text = ""
                                    LabelParam2.Text = ""
                                    LabelParam2.Show()
                                    ComboProducts.Hide()
                                    mSelectedProduct = Nothing

                                Case 1
                                    ' Si solo hay un producto, mostrar solo el efecto y el producto
                                    aProduct = aProducts.Item(1)
                                    LabelParam1.Text = aProduct.Effect & "%"
                                    LabelParam2.Text = aProduct.Name
                                    LabelParam2.Show()
                                    ComboProducts.Hide()
                                    mSelectedProduct = aProduct
                                    RaiseEvent SelectedProductChanged(mComponent, mSelectedProduct)

                                Case Is > 1
                                    ' Si hay más de un componente, configura el combo y muestra el efecto del primer componente
                                    aProduct = aProducts.Item(1)
                                    LabelParam1.Text = aProduct.Effect & "%"
                                    ' Must run before SelectedIndex is set below, since it clears
                                    ' and refills the items.
                                    SetDropDownList(aProducts)
                                    LabelParam2.Hide()
                                    ComboProducts.Show()
                                    ' Items.Clear leaves SelectedIndex at -1, so setting it
                                    ' always raises SelectedIndexChanged, which stores the
                                    ' product and raises SelectedProductChanged; the
                                    ' single-product case has to raise that event itself. The
                                    ' product picked before, found by name, stays selected;
                                    ' otherwise the first one is.
                                    ComboProducts.SelectedIndex = If(mSelectedProduct Is Nothing, 0, Math.Max(0, ComboProducts.FindStringExact(mSelectedProduct.Name)))

                            End Select
                        Else
                            LabelParam1.Text = ""
                            LabelParam2.Text = ""
                            LabelParam2.Show()
                            ComboProducts.Hide()
                        End If
                        Dim bFont As Font
                        bFont = New Font(Me.Font, FontStyle.Regular)
                        ' A producing fabric shows its product name in regular black, in contrast
                        ' with the bold red stop reason below.
                        LabelParam2.Font = bFont
                        LabelParam2.ForeColor = Color.Black

                    Case Else
                        LabelStatus.Image = My.Resources.fabric_stopped
                        LabelParam1.Text = ""
                        ComboProducts.Hide()
                        Dim bFont As Font
                        bFont = New Font(Me.Font, FontStyle.Bold)
                        LabelParam2.Font = bFont
                        ' Each non-producing state maps to its own localized message; a state
                        ' outside these four leaves LabelParam2's earlier text in place.
                        Select Case aFabric.State
                            Case user_fabric.ProductionState.Stopping
                                LabelParam2.Text = xr.Localize.Text("[5,30]")
                            Case user_fabric.ProductionState.WaitingForResources
                                LabelParam2.Text = xr.Localize.Text("[5,31]")
                            Case user_fabric.ProductionState.WaitingForStorages
                                LabelParam2.Text = xr.Localize.Text("[5,32]")
                            Case user_fabric.ProductionState.NotWorking
                                LabelParam2.Text = xr.Localize.Text("[5,45]")
                        End Select
                        LabelParam2.ForeColor = Color.Red
                        LabelParam2.Show()

                End Select

            End If
            ' The status icon is shown whenever the row is enabled, even when no fabric is found
            ' on the connection.
            LabelStatus.Show()
        End If

    End Sub

    ''' <summary>
    ''' Fills the combo with the product objects themselves, shown through their Name, and widens
    ''' only the drop-down list so the longest name fits.
    ''' </summary>
    Private Sub SetDropDownList(ByVal products As Collection)

        Dim aGraphics As Graphics
        Dim aSize As SizeF
        Dim aWidth As Integer
        Dim aProduct As user_product

        ' Calcula el ancho del cuadro de texto
        aWidth = ComboProducts.Width
        aGraphics = Me.CreateGraphics
        aSize = New SizeF
        ComboProducts.Items.Clear()
        ComboProducts.DisplayMember = "Name"
        For Each aProduct In products
            ComboProducts.Items.Add(aProduct)
            aSize = aGraphics.MeasureString(aProduct.Name, Me.Font)
            ' The list is never narrower than the combo; a name measuring 140 px against a 126 px
            ' combo gives a 145 px drop-down.
            If (aSize.Width + 5) > aWidth Then aWidth = aSize.Width + 5
        Next
        aGraphics.Dispose()
        ComboProducts.DropDownWidth = aWidth

    End Sub

    Public Property Selected() As Boolean
        Get
            Return mSelected
        End Get
        Set(ByVal value As Boolean)
            ' Selection only recolours the caption; selected rows use the system highlight pair,
            ' others the class colour on the window background.
            mSelected = value
            With LabelCaption
                Select Case mSelected
                    Case False
                        .ForeColor = mCaptionColor
                        .BackColor = System.Drawing.SystemColors.Window
                    Case True
                        .ForeColor = System.Drawing.SystemColors.HighlightText
                        .BackColor = System.Drawing.SystemColors.Highlight
                End Select
            End With
        End Set
    End Property

    Public ReadOnly Property SelectedProduct() As user_product
        Get
            Return mSelectedProduct
        End Get
    End Property

    ''' <summary>
    ''' Overloads hides the base property by name, so only calls made through this class's type
    ''' reach this setter; code holding the row as a plain Control sets the base Enabled directly.
    ''' </summary>
    Public Overloads Property Enabled() As Boolean
        Get
            Return MyBase.Enabled
        End Get
        Set(ByVal value As Boolean)
            Select Case value
                Case False
                    ' Disabling hides every detail control, leaving only the caption.
                    ComboProducts.Hide()
                    LabelParam2.Hide()
                    LabelParam1.Hide()
                    LabelStatus.Hide()
                    PanelStorage.Hide()

                Case True
                    ' Re-enabling restores the detail controls per class, re-running the fabric
                    ' and storage lookups that were skipped while disabled.
                    LabelParam1.Show()
                    If Not IsNothing(mComponent) Then
                        Select Case mComponent.ComponentClass
                            Case "production", "buildmodule"
                                SetFabricState()
                            Case "destructible"
                                LabelParam2.Show()
                            Case "storage"
                                SetStorage()
                            Case "room"
                                ' Room rows are forced to stay disabled even when True is
                                ' requested.
                                value = False
                        End Select
                    End If
            End Select
            MyBase.Enabled = value
        End Set
    End Property

    Public Overrides Sub Refresh()

        If Not IsNothing(mComponent) Then
            ' Select Case True takes the first condition that holds, checking the class against
            ' each name in turn.
            Select Case True
                ' Fabric rows re-query their fabric and products on every Refresh, so the combo is
                ' rebuilt each time.
                Case mComponent.ComponentClass = "production" Or mComponent.ComponentClass = "buildmodule"
                    SetFabricState()
                Case mComponent.ComponentClass = "storage"
                    SetStorage()
                Case mComponent.ComponentClass = "destructible"
                    ' Same efficiency display as the Component setter, repeated so a module
                    ' toggled to wrecked is shown on refresh.
                    LabelParam1.ForeColor = System.Drawing.SystemColors.WindowText
                    ' IF destructibles
                    If mComponent.Efficiency = 0 Then
                        LabelParam1.Text = ""
                    Else
                        ' Comprueba si la destructible es un "busted generator"
                        Dim aModule As user_module = mStage.GetModule(mComponent.Connection)
                        If Not IsNothing(aModule) Then
                            ' Muestra la efficiency como +% en el caso de destructibles
                            If aModule.Wrecked Then
                                LabelParam1.Text = xr.Localize.Text("[5,38]")
                                LabelParam1.ForeColor = Color.Red
                            Else
                                LabelParam1.Text = "+" & Format(mComponent.Efficiency, "###%")
                            End If
                        Else
                            ' Muestra la efficiency como +% en el caso de destructibles
                            LabelParam1.Text = "+" & Format(mComponent.Efficiency, "###%")
                        End If
                    End If
                Case mComponent.ComponentClass = "room"
                    ' Rooms never show the first parameter label.
                    LabelParam1.Hide()

            End Select
        End If

        ' Repaints the control after its labels have been updated.
        MyBase.Refresh()

    End Sub

    Private Sub Me_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        ' Impide cambiar el alto del componente
        Me.Height = PanelCaption.Height
    End Sub

    Private Sub LabelCaption_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles LabelCaption.MouseEnter
        Dim aFont As Font
        ' Hovering underlines the caption to show it is clickable.
        aFont = New Font(LabelCaption.Font, FontStyle.Underline)
        If Not IsNothing(mComponent) Then
            ' Production and build-module rows keep their bold under the underline.
            If mComponent.ComponentClass = "production" Or mComponent.ComponentClass = "buildmodule" Then
                aFont = New Font(LabelCaption.Font, FontStyle.Bold Or FontStyle.Underline)
            End If
        End If
        LabelCaption.Font = aFont
        ' Takes keyboard focus on hover.
        Me.Focus()
    End Sub

    Private Sub LabelCaption_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles LabelCaption.MouseLeave
        Dim aFont As Font
        ' Leaving restores the caption font without the underline: regular for most rows, bold for
        ' fabric rows.
        aFont = New Font(LabelCaption.Font, FontStyle.Regular)
        If Not IsNothing(mComponent) Then
            If mComponent.ComponentClass = "production" Or mComponent.ComponentClass = "buildmodule" Then
                aFont = New Font(LabelCaption.Font, FontStyle.Bold)
            End If
        End If
        LabelCaption.Font = aFont
    End Sub

    Private Sub ComboProducts_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboProducts.SelectedIndexChanged
        ' The items are user_product objects added by SetDropDownList, so SelectedItem is the
        ' product itself.
        mSelectedProduct = ComboProducts.SelectedItem
        RaiseEvent SelectedProductChanged(mComponent, mSelectedProduct)
    End Sub

    Private Sub LabelCaption_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles LabelCaption.Click
        ' The event passes this row, not the label, as its sender.
        RaiseEvent Click(Me)
    End Sub

    Private Sub mFabric_StateChanged() Handles mFabric.StateChanged
        ' A row the tree has disposed still hears its fabric, and it cannot draw its combo.
        If IsDisposed Then Exit Sub
        SetFabricState()
    End Sub

    ''' <summary>
    ''' Clicking the status icon toggles the fabric: Producing becomes Stopping, and any other state
    ''' becomes Producing.
    ''' </summary>
    Private Sub LabelStatus_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles LabelStatus.Click

        If Not IsNothing(mFabric) Then
            ' Establece la fábrica como parada o produciendo
            Select Case True
                Case mFabric.State = user_fabric.ProductionState.Producing
                    mFabric.State = user_fabric.ProductionState.Stopping
                Case Else
                    mFabric.State = user_fabric.ProductionState.Producing
            End Select
            ' Marks the station as modified after the state change.
            mStage.Sequence.Station.HasChanged = True
        End If

    End Sub

    Private Sub mStorage_Changed() Handles mStorage.Changed
        ' Paints directly instead of invalidating; the Paint handler never reads its event
        ' arguments, so Nothing is passed.
        PanelStorage_Paint(PanelStorage, Nothing)
    End Sub

    ''' <summary>
    ''' Draws a gray frame inset 3 px and a bar coloured by cargo type, sized to the filled share of
    ''' the storage volume.
    ''' </summary>
    Private Sub PanelStorage_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles PanelStorage.Paint

        Dim aGraphic As Graphics
        Dim aRectangle As Rectangle
        Dim aPen As Pen
        Dim aPanelWidth As Integer
        Dim aBarSize As Integer
        Dim aPercent As Integer
        Dim aVolume As Long
        Dim aTotalVolume As Long

        ' Si la instancia no esta definida, sale
        If IsNothing(mStorage) Then Exit Sub
        ' A changed storage can still call in after the panel has been disposed, and
        ' CreateGraphics would then fail.
        If PanelStorage.IsDisposed Then Exit Sub
        ' Borra el contenido del panel
        aGraphic = PanelStorage.CreateGraphics
        aGraphic.Clear(System.Drawing.SystemColors.Window)
        ' Crea un rectangulo para dibujar el cuadrado
        aRectangle = New Rectangle
        aRectangle.X = 3
        aRectangle.Y = 3
        aRectangle.Width = PanelStorage.Width - 6
        aRectangle.Height = PanelStorage.Height - 6
        ' Dibuja el bloque
        aPen = New Pen(Brushes.DarkGray)
        aGraphic.DrawRectangle(aPen, aRectangle)
        ' Calcula el ancho máximo de las barras
        aPanelWidth = aRectangle.Width - 1
        ' Calcula la barra verde
        aBarSize = 0
        aVolume = mStorage.FilledVolume
        aTotalVolume = mStorage.Volume
        If aTotalVolume > 0 Then
            ' Whole percent, rounded on conversion; 250 filled of 1000 gives 25, while 4 of 1000
            ' gives 0 and draws no bar.
            aPercent = aVolume * 100 / aTotalVolume
            If aPercent > 0 Then
                ' With a 126 px panel the frame is 120 px wide and the bar span 119 px, so 25%
                ' gives 29.75, stored as 30.
                aBarSize = aPercent * aPanelWidth / 100
                ' Crea un rectangulo para dibujar el cuadrado
                Dim aRectangle2 As Rectangle
                aRectangle2 = New Rectangle
                ' The bar starts one pixel inside the frame so the frame line stays visible.
                aRectangle2.X = aRectangle.X + 1
                aRectangle2.Y = aRectangle.Y + 1
                aRectangle2.Width = aBarSize
                aRectangle2.Height = aRectangle.Height - 1
                ' Pinta la barra verde
                Dim aBrush As SolidBrush
                aBrush = New SolidBrush(user_interface.GetStorageColor(mStorage.CargoType))
                aGraphic.FillRectangle(aBrush, aRectangle2)
            End If
        End If

        ' Libera memoria
        aGraphic.Dispose()

    End Sub

    ''' <summary>
    ''' Double-clicking a destructible's caption toggles its module between wrecked and intact, then
    ''' rebuilds the stage and flags the station as changed.
    ''' </summary>
    Private Sub LabelCaption_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles LabelCaption.DoubleClick

        ' And evaluates both checks, which is harmless here since each is only an IsNothing call.
        If Not IsNothing(mComponent) And Not IsNothing(mStage) Then
            If mComponent.ComponentClass = "destructible" Then
                Dim aModule As user_module = mStage.GetModule(mComponent.Connection)
                If Not IsNothing(aModule) Then
                    aModule.Wrecked = Not aModule.Wrecked
                    ' The stage is re-initialized after the wrecked flag changes, and the station
                    ' is then marked modified.
                    mStage.Initialize(True)
                    mStage.Sequence.Station.HasChanged = True
                End If
            End If
        End If

    End Sub

End Class
