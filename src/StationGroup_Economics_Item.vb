''' <summary>
''' Displays one row for a station component, in one of two modes: a production module (fabric) or a
''' storage. Assigning Component picks the mode and clears the other field, and the overridden
''' Refresh re-runs SetFabric or SetStorage to rebuild the labels. Fabric mode shows a status icon
''' plus a product name, a product dropdown, or red status text; storage mode shows name, capacity
''' and a fill bar drawn on PanelStorage. Station should be assigned before Component, because
''' SetFabric does nothing without a station and the Station setter does not rebuild the content.
''' Events raised by the fabric or the storage redraw the row, and clicking the status icon toggles
''' production and marks the station as changed.
''' </summary>
Public Class StationGroup_Economics_Item

    ''' <summary>
    ''' Used for the product lookup and the change flags; SetFabric does nothing while it is
    ''' Nothing, and LabelStatus_Click dereferences it.
    ''' </summary>
    Private mStation As user_station = Nothing
    ''' <summary>
    ''' Declared WithEvents so that the StateChanged and Changed handlers below are wired; the
    ''' Component setter, SetFabric and SetStorage keep at most one of the two fields set.
    ''' </summary>
    Private WithEvents mFabric As user_fabric = Nothing
    Private WithEvents mStorage As user_storage = Nothing

    Public Sub New()

        ' Cet appel est requis par le concepteur.
        Me.InitializeComponent()

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().
        Me.Font = SystemFonts.DialogFont

        ' Width of twenty zeros in the dialog font, used as the common width of the combo, the
        ' storage panel and the parameter label.
        Dim oGraphics As Graphics = Me.CreateGraphics
        Dim sLabel As String = New String("0"c, 20)
        Dim oSize As SizeF = oGraphics.MeasureString(sLabel, Me.Font)

        oGraphics.Dispose()

        ' Row height follows the combo box height, and the Resize handler re-applies it so the row
        ' cannot be stretched.
        Me.Height = Me.ComboProducts.Height

        Me.ComboProducts.Width = CInt(oSize.Width)
        Me.PanelStorage.Width = CInt(oSize.Width)
        Me.LabelParam.Width = CInt(oSize.Width)

        ' Makes the status label square so it fits the icon.
        Me.LabelStatus.Width = Me.LabelStatus.Height
        Me.LabelStatus.Hide()

        oSize = Nothing

    End Sub

    Private Sub Me_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize

        Me.Height = Me.ComboProducts.Height

    End Sub
    ''' <summary>
    ''' Rebuilds the content from whichever component is set before repainting; with neither set,
    ''' only the base repaint happens.
    ''' </summary>
    Public Overrides Sub Refresh()

        If mFabric IsNot Nothing Then Call SetFabric()
        If mStorage IsNot Nothing Then Call SetStorage()

        MyBase.Refresh()

    End Sub
    Public Property Station() As user_station
        Get
            Return (mStation)
        End Get
        Set(ByVal value As user_station)
            ' MyBase.Refresh does not call the override above, so a component already shown is not
            ' rebuilt with the new station.
            mStation = value
            MyBase.Refresh()
        End Set
    End Property
    ''' <summary>
    ''' When both fields are set, the fabric is returned first.
    ''' </summary>
    Public Property Component() As Object
        Get
            If mFabric IsNot Nothing Then
                Return (mFabric)
            ElseIf mStorage IsNot Nothing Then
                Return (mStorage)
            Else
                Return Nothing
            End If
        End Get
        Set(ByVal value As Object)

            ' Nothing and objects of other types are ignored, so the previous component stays
            ' displayed.
            If value Is Nothing = False Then

                If TypeOf (value) Is user_fabric = True Then
                    mFabric = CType(value, user_fabric)
                    mStorage = Nothing
                    Me.Refresh()
                ElseIf TypeOf (value) Is user_storage = True Then
                    mStorage = CType(value, user_storage)
                    mFabric = Nothing
                    Me.Refresh()
                End If
            End If
        End Set
    End Property
    ''' <summary>
    ''' The dropdown list is never narrower than the combo box and widens to the widest product name
    ''' plus 5 pixels; for example, a combo 120 wide and a name measuring 140.3 give CInt(145.3) =
    ''' 145.
    ''' </summary>
    Private Sub SetDropDownList(ByVal products As Collection)

        Dim iWidth As Integer = Me.ComboProducts.Width
        Dim oGraphics As Graphics = Me.CreateGraphics
        Dim oSize As New SizeF

        Me.ComboProducts.Items.Clear()
        ' The items are the product objects themselves, shown through their Name property.
        Me.ComboProducts.DisplayMember = "Name"

        For Each oProduct As user_product In products
            Me.ComboProducts.Items.Add(oProduct)
            oSize = oGraphics.MeasureString(oProduct.Name, Me.Font)

            If oSize.Width + 5 > iWidth Then iWidth = CInt(oSize.Width + 5)
        Next oProduct

        oGraphics.Dispose()

        Me.ComboProducts.DropDownWidth = iWidth

    End Sub
    ''' <summary>
    ''' Switches the row to storage mode by hiding the fabric widgets before filling the caption and
    ''' capacity.
    ''' </summary>
    Private Sub SetStorage()

        mFabric = Nothing
        LabelStatus.Hide()
        Me.ComboProducts.Hide()

        If IsNothing(mStorage) = False Then

            Me.LabelCaption.Font = Me.Font
            Me.LabelCaption.ForeColor = Color.Green
            Me.LabelCaption.Text = mStorage.Name

            ' A zero value formats to nothing with a pattern made only of # placeholders, so zero
            ' or negative volumes get the explicit "0 m³" text.
            If mStorage.Volume > 0 Then
                Me.LabelParam.Text = Trim(Format(mStorage.Volume, "### ### ### ###")) & " " & "m³"
            Else
                Me.LabelParam.Text = "0 m³"
            End If

            SetStorageToolTip()

            Me.LabelParam.ForeColor = user_interface.GetStorageColor(mStorage.CargoType)
            Me.LabelParam.Show()
            Me.PanelStorage.Show()

        End If

    End Sub
    Private Sub SetStorageToolTip()

        ' Each ware line gives its amount and its share of the total capacity, followed by a final
        ' line with the overall fill ratio.
        Dim cVolume As Long = mStorage.Volume
        Dim cVolFilled As Long = mStorage.FilledVolume

        '   Création du contenu multiligne de la bulle d'aide
        Dim sToolTip As String = ""

        If cVolume > 0 Then

            ' Fraction of capacity in use; the "###%" format multiplies by 100, so 250 filled of
            ' 1000 prints "25%".
            Dim rPercent As Single = CSng(cVolFilled / cVolume)

            If rPercent > 0 Then
                If mStorage.Wares IsNot Nothing Then
                    For Each oWareInfos As user_storage_ware In mStorage.Wares

                        ' Share is relative to capacity, not to the filled volume: 333 m³ of a
                        ' 1000 m³ storage gives 33.3, which rounds to 33.
                        Dim rPercWare As Single = CSng(Math.Round((oWareInfos.Volume * 100) / cVolume, 0))
                        Dim sWareTip As String = ""

                        sWareTip = sWareTip & xr.Get_Lang(oWareInfos.Ware.Name) & ": "
                        sWareTip = sWareTip & Trim(Format(oWareInfos.Amount, "### ### ### ###"))
                        sWareTip = sWareTip & " " & "(" & CStr(rPercWare) & "%)"

                        sToolTip = sToolTip & sWareTip & vbNewLine
                    Next
                End If
                sToolTip = sToolTip & Replace(xr.Localize.Text("[5,33]"), "%%1", Format(rPercent, "###%"))
            Else
                sToolTip = sToolTip & Replace(xr.Localize.Text("[5,33]"), "%%1", "0%")
            End If
            ' With zero capacity this is skipped, so any earlier tooltip on the panel stays.
            Form_Main.ToolTip1.SetToolTip(Me.PanelStorage, sToolTip)
        End If

    End Sub
    ''' <summary>
    ''' Requires both a station and a fabric; switches the row to fabric mode and picks the widgets
    ''' from the production state.
    ''' </summary>
    Private Sub SetFabric()

        If mStation IsNot Nothing And mFabric IsNot Nothing Then

            mStorage = Nothing
            LabelStatus.Show()
            PanelStorage.Hide()

            ' Bold font for the status text of a module that is not producing. The label keeps it,
            ' so it is not disposed.
            Dim oFont As New Font(Me.Font, FontStyle.Bold)

            If IsNothing(mFabric) = False Then
                If mFabric.Component.ComponentClass = "production" Then
                    Me.LabelCaption.ForeColor = Color.Black
                ElseIf mFabric.Component.ComponentClass = "buildmodule" Then
                    Me.LabelCaption.ForeColor = Color.DarkGray
                End If
                Me.LabelCaption.Text = mFabric.Name

                Select Case mFabric.State
                    Case user_fabric.ProductionState.Producing

                        LabelStatus.Image = My.Resources.fabric_worked

                        Form_Main.ToolTip1.SetToolTip(LabelStatus, xr.Localize.Text("[5,28]"))

                        Dim oProducts As Collection = Nothing

                        If IsNothing(mStation) = False Then
                            oProducts = user.Component_Products(mStation, mFabric.Component)
                        End If

                        If IsNothing(oProducts) = False Then

                            ' Zero products leave an empty label, one product shows its name, and
                            ' several fill the dropdown with the first one selected.
                            Select Case oProducts.Count
                                Case 0
                                    Me.ComboProducts.Hide()
                                    Me.LabelParam.Text = ""
                                    Me.LabelParam.Show()
                                Case 1
                                    Dim oProduct As user_product = CType(oProducts(1), user_product)
                                    Me.ComboProducts.Hide()
                                    Me.LabelParam.Text = oProduct.Name
                                    Me.LabelParam.Show()
                                Case Is > 1
                                    Dim oProduct As user_product = CType(oProducts(1), user_product)
                                    Call SetDropDownList(oProducts)
                                    Me.LabelParam.Hide()
                                    Me.ComboProducts.Show()
                                    Me.ComboProducts.SelectedIndex = 0
                            End Select
                        Else
                            Me.LabelParam.Text = ""
                            Me.LabelParam.Show()
                            Me.ComboProducts.Hide()
                        End If

                        '   Set param label font
                        Dim oFontPL As New Font(Me.Font, FontStyle.Regular)
                        Me.LabelParam.Font = oFontPL
                        Me.LabelParam.ForeColor = Color.Black

                    ' Non-producing states get bold red text; a state not listed below keeps the
                    ' previous text and icon.
                    Case Else

                        Form_Main.ToolTip1.SetToolTip(Me.LabelStatus, xr.Localize.Text("[5,29]"))

                        Me.LabelParam.Font = oFont

                        Select Case mFabric.State
                            Case user_fabric.ProductionState.Stopping
                                Me.LabelParam.Text = xr.Localize.Text("[5,30]")
                                Me.LabelStatus.Image = My.Resources.fabric_off
                            Case user_fabric.ProductionState.WaitingForResources
                                Me.LabelParam.Text = xr.Localize.Text("[5,31]")
                                Me.LabelStatus.Image = My.Resources.fabric_stopped
                            Case user_fabric.ProductionState.WaitingForStorages
                                Me.LabelParam.Text = xr.Localize.Text("[5,32]")
                                Me.LabelStatus.Image = My.Resources.fabric_stopped
                            Case user_fabric.ProductionState.NotWorking
                                Me.LabelParam.Text = xr.Localize.Text("[5,45]")
                                Me.LabelStatus.Image = My.Resources.fabric_stopped
                        End Select
                        Me.ComboProducts.Hide()
                        Me.LabelParam.ForeColor = Color.Red
                        Me.LabelParam.Show()

                End Select
            End If
        End If

    End Sub
    ''' <summary>
    ''' Rebuilds the row whenever the fabric reports a new state.
    ''' </summary>
    Private Sub mFabric_StateChanged() Handles mFabric.StateChanged

        Call SetFabric()

    End Sub
    Private Sub mStorage_Changed() Handles mStorage.Changed

        ' Calls the paint handler directly; it ignores its arguments and draws through
        ' CreateGraphics, so Nothing is acceptable here.
        Call PanelStorage_Paint(Nothing, Nothing)

    End Sub
    ''' <summary>
    ''' Draws on the panel's own Graphics rather than e.Graphics: a 3-pixel inset frame, then a bar
    ''' in the cargo colour whose width is the fill percentage.
    ''' </summary>
    Private Sub PanelStorage_Paint(sender As Object, e As System.Windows.Forms.PaintEventArgs) Handles PanelStorage.Paint

        If IsNothing(mStorage) = False Then

            Dim oGraphics As Graphics = Nothing

            Try
                oGraphics = PanelStorage.CreateGraphics
            Catch ex As Exception
                ' If a Graphics cannot be created for the panel, nothing is drawn.
                Exit Sub
            End Try

            oGraphics.Clear(SystemColors.Window)

            Const iXOffset As Integer = 3
            Const iYOffset As Integer = 3
            Dim oRectangle As New Rectangle

            oRectangle.X = iXOffset
            oRectangle.Y = iYOffset
            oRectangle.Width = PanelStorage.Width - (iXOffset * 2)
            oRectangle.Height = PanelStorage.Height - (iYOffset * 2)

            Dim oPen As New Pen(Brushes.DarkGray)

            oGraphics.DrawRectangle(oPen, oRectangle)

            Dim iWidth As Integer = oRectangle.Width - 1
            Dim iFilledWidth As Integer = 0
            Dim cFilledVolume As Long = mStorage.FilledVolume
            Dim cVolume As Long = mStorage.Volume

            If cVolume > 0 Then

                ' Whole-number percentage; for example, 250 filled of 1000 with a 100-pixel frame
                ' gives iWidth 99, 25 * 99 / 100 = 24.75 and a bar 25 pixels wide.
                Dim rPercVolume As Integer = CInt((cFilledVolume * 100) / cVolume)

                If rPercVolume > 0 Then
                    iFilledWidth = CInt((rPercVolume * iWidth) / 100)
                    Dim oStorageRect As New Rectangle

                    oStorageRect.X = oRectangle.X + 1
                    oStorageRect.Y = oRectangle.Y + 1
                    oStorageRect.Width = iFilledWidth
                    oStorageRect.Height = oRectangle.Height - 1

                    Dim oShadowBrush As New SolidBrush(user_interface.GetStorageColor(mStorage.CargoType))

                    oGraphics.FillRectangle(oShadowBrush, oStorageRect)
                End If
            End If

            '   Dispose
            oGraphics.Dispose()
        End If
    End Sub
    ''' <summary>
    ''' Producing switches to Stopping, and any other state switches to Producing; mStation must be
    ''' set because its flags are written unconditionally.
    ''' </summary>
    Private Sub LabelStatus_Click(sender As Object, e As System.EventArgs) Handles LabelStatus.Click

        If IsNothing(mFabric) = False Then

            Select Case mFabric.State
                Case user_fabric.ProductionState.Producing
                    mFabric.State = user_fabric.ProductionState.Stopping
                Case Else
                    mFabric.State = user_fabric.ProductionState.Producing
            End Select

            mStation.HasChanged = True
            ' The owning complex, when there is one, is flagged as changed as well.
            If mStation.Complex IsNot Nothing Then mStation.Complex.IsChanged = True

        End If

    End Sub

End Class
