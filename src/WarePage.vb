''' <summary>
''' Shows the details of one ware and rebuilds all of its child controls whenever a different,
''' non-null ware is assigned through Ware. FillPage adds, in order, a name caption, a description
''' label, a price group, the production methods, the stations that offer the ware and the wares
''' that use it as a resource. Each control is docked to the top and then brought to the front, so
''' the controls stack downward in the order they are added. WareSelected events from the method
''' groups and the resource group pass through WareClicked and are raised again as this page's
''' WareSelected.
''' </summary>
Public Class WarePage

    ''' <summary>
    ''' Stays Nothing until a ware is assigned, and FillPage reads it without a null check.
    ''' </summary>
    Private mWare As xr_ware = Nothing

    Public Event WareSelected(ByVal ware As xr_ware)

    Public Sub New()

        ' Этот вызов является обязательным для конструктора форм Windows.Forms.
        InitializeComponent()
		Font = SystemFonts.DialogFont
        ' Добавляет все инициализирующие данные после вызова InitializeComponent().

    End Sub

    Public Property Ware As xr_ware

        Get

            Return Me.mWare

        End Get

        Set(ByVal value As xr_Ware)

            ' A Nothing value is ignored, so the page keeps its previous content. Assigning the
            ' same ware again does not rebuild the page.
            If IsNothing(value) = False Then

                If Object.Equals(Me.mWare, value) = False Then

                    Me.mWare = value
                    Me.FillPage()

                End If

            End If

        End Set

    End Property

    Private Sub FillPage()
        ' Clears the previous ware's controls first so that groups from an earlier ware do not
        ' remain on the page.
        Me.DeleteSubControls()

        Dim label_name As New LabelItem With {.Name = "ware_name", .Dock = DockStyle.Top}
        With label_name
            .LabelCaption.Text = xr.Get_Lang(Me.mWare.Name)
            Me.Controls.Add(label_name)
            .BringToFront()
        End With

        Dim label_description As New Label With {.Name = "ware_description", .AutoSize = False, .Padding = New Padding(10, 0, 0, 0), .Dock = DockStyle.Top}
        With label_description
            .Text = xr.Get_Lang(Me.mWare.Description)
            ' The label has AutoSize off, so its height is set only by this handler as the page
            ' width changes.
            AddHandler label_description.Resize, AddressOf LabelDescription_Resize
            Me.Controls.Add(label_description)
            .BringToFront()
        End With

        Dim pricegroup As New PriceGroup With {.Name = "prices", .Dock = DockStyle.Top}
        With pricegroup
            .SetPrices(Me.Ware.Price.Min, Me.Ware.Price.Average, Me.Ware.Price.Max)
            .LabelCaption.Text = xr.Localize.Text("[99,19]")
            .CreditName = xr.Localize.Text("[99,10]")
            Me.Controls.Add(pricegroup)
            .BringToFront()
        End With

        ' If Productions is Nothing, no method controls are added. If it is empty, the caption is
        ' skipped and the loop runs zero times.
        If IsNothing(Me.Ware.Productions) = False Then
            If Me.Ware.Productions.Count > 0 Then
                Dim ware_caption As New WareMethodCaption With {.Name = "method_ware_caption", .Dock = DockStyle.Top}
                With ware_caption
                    .LabelCaption.Text = xr.Localize.Text("[7,44]")
                    .LabelAmount.Text = xr.Localize.Text("[7,20]")
                    .LabelTime.Text = xr.Localize.Text("[7,45]")
                    Me.Controls.Add(ware_caption)
                    .BringToFront()
                End With
            End If

            For Each pr As xr_ware_production In Me.Ware.Productions
                Dim method_amount As Integer = pr.Time
                Dim amount As Integer = pr.Amount
                Dim method_name As String = pr.MethodName
                Dim method As String = pr.Method
                ' Each production gets its own group, named by its method name, and its selections
                ' are forwarded by WareClicked.
                Dim waregroup As New WareMethodGroup With {.Name = pr.MethodName, .Method = pr, .Ware = Me.Ware, .Dock = DockStyle.Top}
                With waregroup
                    Me.Controls.Add(waregroup)
                    .BringToFront()
                    AddHandler .WareSelected, AddressOf WareClicked
                End With
            Next
        End If

        If IsNothing(Me.Ware.AviableOnStation) = False Then
            If Me.Ware.AviableOnStation.Count > 0 Then
                Dim waregroup As New WareStationGroup With {.Name = "ware_station_product", .Dock = DockStyle.Top, .Ware = Me.mWare}
                With waregroup
                    .LabelCaption.Text = xr.Localize.Text("[7,86]")
                    .LabelBuilder.Text = xr.Localize.Text("[2,16]")
                    .IsCollapsed = False
                    Me.Controls.Add(waregroup)
                    .BringToFront()

                End With
            End If
        End If

        ' The resource group is added whenever IsResource returns a collection, even an empty one,
        ' and it starts collapsed.
        Dim wares As Collection = Me.mWare.IsResource
        If IsNothing(wares) = False Then
            Dim waregroup As New WareResourceGroup With {.Name = "ware_for_products", .Dock = DockStyle.Top, .ProductsList = wares}
            With waregroup
                .LabelCaption.Text = xr.Localize.Text("[7,87]")
                .IsCollapsed = True
                Me.Controls.Add(waregroup)
                .BringToFront()
                AddHandler .WareSelected, AddressOf WareClicked
            End With

        End If
    End Sub

    Private Sub DeleteSubControls()
        ' The count is read once at the start, and item 0 is removed each time, so the index stays
        ' valid as the collection shrinks. For example, with 3 controls, index 0 is removed three
        ' times and each control is disposed.
        For i = 1 To Me.Controls.Count
            Dim c As Control = Me.Controls.Item(0)
            Me.Controls.Remove(c)
            c.Dispose()
        Next
    End Sub

    ''' <summary>
    ''' Fits the description label's height to its word-wrapped text. The wrap width is the page
    ''' width minus the page's horizontal padding and the label's left padding, so a 300-pixel page
    ''' with no padding wraps at 290. The sender is used late-bound as the label.
    ''' </summary>
    Private Sub LabelDescription_Resize(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim g As Graphics = Me.CreateGraphics
        Dim w As Integer = Me.Width - Me.Padding.Left - Me.Padding.Right - sender.Padding.Left
        Dim size As SizeF = g.MeasureString(sender.Text, Me.Font, w)
        sender.Height = size.Height + 2

        g.Dispose()
        size = Nothing
    End Sub

    ''' <summary>
    ''' Raises the same ware again at page level so the host sees selections from any child group.
    ''' </summary>
    Private Sub WareClicked(ByVal ware As xr_ware)
        RaiseEvent WareSelected(ware)
    End Sub

End Class
