''' <summary>
''' Control for displaying ware production methods.
''' </summary>
Public Class WareMethodGroup
    ''' <summary><seealso cref="IsCollapsed"/></summary>
    Private mIsCollapsed As Boolean
    
    ''' <summary>Height of expanded control.</summary>
    Private mExpandedHeight As Integer = 0
    
    ''' <summary>Height of collapsed control.</summary>
    Private mCollapsedHeight As Integer = 0
    
    ''' <summary>Currently displayed ware production method.</summary>
    Private mMethod As xr_ware_production = Nothing
    
    ''' <summary>Current ware.</summary>
    Private mWare As xr_ware = Nothing
    
    ''' <summary>Height of text labels.</summary>
    Private mTextHeight As Integer = 0
    
    ''' <summary>Event raised when a ware is clicked.</summary>
    Public Event WareSelected(ByVal ware As xr_ware)
    
    ''' <summary>
    ''' Creates a new ware method group control.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
        ' The font is set before measuring so all sizes derive from the dialog font.
        Me.Font = SystemFonts.DialogFont
        
        Dim fontBold As New Font(Me.Font, FontStyle.Bold)
        Dim g As Graphics = Me.CreateGraphics()
        ' Eighteen zeros serve as the reference width for the time label.
        Dim maxText As String = New String("0"c, 18)
        Dim textSize As SizeF = g.MeasureString(maxText, Me.Font)
        g.Dispose()
        
        Me.PictureState.Width = My.Resources.panel_collapsed.Width
        ' The caption is the text height plus 5 px. Group labels reuse this height through
        ' mTextHeight.
        Me.PanelCaption.Height = CInt(textSize.Height + 5)
        Me.mTextHeight = Me.PanelCaption.Height
        Me.HSeparator1.LeftPadding = Me.PanelCaption.Padding.Left
        
        ' Set label widths for right alignment
        Me.LabelTime.Width = CInt(textSize.Width)
        Me.LabelCaption.Font = fontBold
        ' The amount label gets the reference width divided by 1.4. For example, 126 px gives 90
        ' px.
        Me.LabelAmount.Width = CInt(textSize.Width / 1.4)
        Me.LabelAmount.Font = fontBold
        
        ' Set expanded and collapsed sizes
        Me.mCollapsedHeight = Me.PanelCaption.Height + Me.Padding.Top + _
                              Me.HSeparator1.Height
        ' Expanded starts equal to collapsed, so toggling changes nothing until items are filled.
        Me.mExpandedHeight = Me.mCollapsedHeight
        ' This sets the initial image and height through the property.
        Me.IsCollapsed = True
        textSize = Nothing
    End Sub
    
    ''' <summary>
    ''' If the group is collapsed, the <see cref="Height"/> is set to
    ''' <see cref="mCollapsedHeight"/>. Otherwise, if the group is expanded,
    ''' <see cref="Height"/> is set to <see cref="mExpandedHeight"/>.
    ''' </summary>
    Public Property IsCollapsed() As Boolean
        Get
            Return Me.mIsCollapsed
        End Get
        Set(ByVal value As Boolean)
            ' The field must be set before the image reset and GroupScroll, since both read it.
            Me.mIsCollapsed = value
            ' Reset pic state and collapse state
            PictureState_MouseLeave(PictureState, New EventArgs)
            Me.GroupScroll()
        End Set
    End Property
    
    ''' <summary>
    ''' Sets up the labels in the caption to display the amount of ware
    ''' produced, cycle time and produced ware name.
    ''' </summary>
    Public Property Method() As xr_ware_production
        Get
            Return Me.mMethod
        End Get
        Set(ByVal value As xr_ware_production)
            Me.mMethod = value
            If IsNothing(Me.mMethod) = False Then
                ' Show time and amount in caption
                Me.LabelTime.Text = user.FormatTime(Me.mMethod.Time)
                Me.LabelAmount.Text = Me.mMethod.Amount
                Me.LabelCaption.Text = xr.Get_Lang(Me.mMethod.MethodName)
                
                ' Setting Nothing leaves the previous caption texts and items showing.
                FillMethodGroup()
            End If
        End Set
    End Property
    
    ''' <summary>
    ''' Sets <see cref="mWare"/>, then calls <see cref="FillMethodGroup"/>.
    ''' </summary>
    Public Property Ware() As xr_ware
        Get
            Return Me.mWare
        End Get
        Set(ByVal value As xr_ware)
            Me.mWare = value
            ' A Nothing ware makes FillMethodGroup return at once, leaving existing items.
            FillMethodGroup()
        End Set
    End Property
    
    ''' <summary>
    ''' Creates labels for displaying resources and effects, and controls for
    ''' displaying the actual resources.
    ''' </summary>
    ''' <remarks>
    ''' The price of all required resources is summed up and compared with the
    ''' ware's average price in order to create a tooltip for the caption
    ''' label.
    ''' </remarks>
    Private Sub FillMethodGroup()
        ' Both a method and a ware are required. Setting either property while the other is
        ' Nothing leaves the current items in place.
        If IsNothing(Me.mMethod) = True Or IsNothing(Me.mWare) = True Then
            Exit Sub
        End If
        
        ' Disable all scrolling actions
        Dim wasCollapsed As Boolean = Me.IsCollapsed
        ' Collapsing while rebuilding keeps Height at the collapsed value as controls are added.
        ' Restoring the old state at the end applies the newly summed expanded height.
        Me.IsCollapsed = True

        ' Delete controls for displaying resources
        DeleteItemControls()
        ' Group is collapsed
        Me.mExpandedHeight = Me.mCollapsedHeight

        ' This holds the summed average-price cost of every resource shown.
        Dim sumPrimaryPrice As Long = 0
        Dim fontBold As New Font(Me.Font, FontStyle.Bold)
        
        ' Display primary resources
        If Me.mMethod.Primary.Count > 0 Then
            ' Create label for showing group name
            Dim groupLabel As New Label With {.Name = "primary_resources", _
                                              .AutoSize = False, _
                                              .Font = fontBold, _
                                              .Text = xr.Localize.Text("[7,23]:"), _
                                              .Padding = New Padding(10, 0, 0, 0), _
                                              .Dock = DockStyle.Top, _
                                              .Height = Me.mTextHeight, _
                                              .TextAlign = ContentAlignment.MiddleLeft}
            ' Add label to pnl
            Me.Controls.Add(groupLabel)
            ' Move label to top
            groupLabel.BringToFront()
            ' Adjust height
            Me.mExpandedHeight += groupLabel.Height

            ' BringToFront puts each new top-docked control below the ones already added, because
            ' docking is laid out from the back of the z-order forward. The caption and separator
            ' stay at the back and so stay on top.
            Dim separator As New HSeparator With {.Name = "separator_primary"}
            ' Add separator to pnl
            Me.Controls.Add(separator)
            separator.Dock = DockStyle.Top
            ' Move separator to top
            separator.BringToFront()
            ' Adjust height
            Me.mExpandedHeight += separator.Height

            ' Holds primary resources in sorted list
            Dim sortList As New SortedList(Of String, xr_ware_resource)

            ' Sort wares
            For Each _resource As xr_ware_resource In Me.mMethod.Primary
                ' SortedList.Add throws on a duplicate key, so two resources with the same
                ' localized ware name in one group raise an error here.
                sortList.Add(xr.Get_Lang(xr.Wares(_resource.Ware).name), _
                                         _resource)
            Next
            
            ' Holds sorted primary wares
            Dim primaryWares As New Collection

            ' Add wares and amounts to collection
            For Each primaryResource As KeyValuePair(Of String, xr_ware_resource) In sortList
                ' Keying the collection by ware also raises an error if one ware is listed twice.
                primaryWares.Add(primaryResource.Value, _
                                 primaryResource.Value.Ware)
            Next
            
            ' Create one control for each resource and add it to pnl
            For Each primaryResource As xr_ware_resource In primaryWares
                ' Load ware from list
                Dim itemWare As xr_ware = xr.Wares(primaryResource.Ware)
                ' Create new control
                Dim methItem As New WareMethodItem With {.Name = "primary_resource_" & itemWare.Id, _
                                                         .Padding = New Padding(10, 0, 0, 0), _
                                                         .Ware = primaryResource, _
                                                         .Dock = DockStyle.Top}
                ' Add it
                Me.Controls.Add(methItem)
                ' Bring to front
                methItem.BringToFront()
                ' Handle ware click
                AddHandler methItem.WareClicked, AddressOf WareClicked
                ' Adjust height
                Me.mExpandedHeight += methItem.Height

                ' Each resource adds its ware's average price times the required amount.
                sumPrimaryPrice += (itemWare.Price.Average * primaryResource.Amount)
            Next
        End If
        
        ' Display secondary resources
        If Me.mMethod.Secondary.Count > 0 Then
            ' Create label for showing group name
            Dim groupLabel As New Label With {.Name = "secondary_resources", _
                                              .AutoSize = False, _
                                              .Font = fontBold, _
                                              .Text = xr.Localize.Text("[7,24]:"), _
                                              .Padding = New Padding(10, 0, 0, 0), _
                                              .Dock = DockStyle.Top, _
                                              .Height = Me.mTextHeight, _
                                              .TextAlign = ContentAlignment.MiddleLeft}
            ' Add label to pnl
            Me.Controls.Add(groupLabel)
            ' Move label to top
            groupLabel.BringToFront()
            ' Adjust height
            Me.mExpandedHeight += groupLabel.Height

            Dim separator As New HSeparator With {.Name = "separator_secondary"}
            ' Add separator to pnl
            Me.Controls.Add(separator)
            separator.Dock = DockStyle.Top
            ' Move separator to top
            separator.BringToFront()
            ' Adjust height
            Me.mExpandedHeight += separator.Height

            ' Holds secondary resources in sorted list
            Dim sortList As New SortedList(Of String, xr_ware_resource)

            ' Sort wares
            For Each _resource As xr_ware_resource In Me.mMethod.Secondary
                sortList.Add(xr.Get_Lang(xr.Wares(_resource.Ware).name), _
                                         _resource)
            Next
        
            ' Holds sorted secondary wares
            Dim secondaryWares As New Collection

            ' Add wares and amounts to collection
            For Each secondaryResource As KeyValuePair(Of String, xr_ware_resource) In sortList
                secondaryWares.Add(secondaryResource.Value, _
                                   secondaryResource.Value.Ware)
            Next
            
            ' Create one control for each resource and add it to pnl
            For Each secondaryResource As xr_ware_resource In secondaryWares
                ' Load ware from list
                Dim itemWare As xr_ware = xr.Wares(secondaryResource.Ware)
                ' Create new control
                Dim methItem As New WareMethodItem With {.Name = "secondary_resource_" & itemWare.Id, _
                                                         .Padding = New Padding(10, 0, 0, 0), _
                                                         .Ware = secondaryResource, _
                                                         .Dock = DockStyle.Top}
                ' Add it
                Me.Controls.Add(methItem)
                ' Set to top
                methItem.BringToFront()
                ' Raises event when clicked
                AddHandler methItem.WareClicked, AddressOf WareClicked
                ' Adjust height
                Me.mExpandedHeight += methItem.Height
                ' Secondary resources are added to the same total, so the yield subtracts the cost
                ' of both groups.
                sumPrimaryPrice += (itemWare.Price.Average * secondaryResource.Amount)
            Next
        End If
        
        ' Try to calculate effect of method
        ' Income for producing one item is price*method.amount-price of resources 
        Dim yield As Long = Me.mWare.Price.Average * Me.mMethod.Amount - sumPrimaryPrice
        
        ' Yield is ware average price times output amount minus resource cost. For example, 1000 *
        ' 5 - 3200 = 1800. Spaces in the pattern are literal group separators, so 1234567 shows as
        ' "1 234 567", and Trim drops leading spaces left by unused placeholders.
        My.Forms.Form_Main.ToolTip1.SetToolTip(Me.LabelCaption, _
                       xr.Localize.Text("[7,85]: ") & _
                       Trim(Format(yield, "### ### ##0.##")) & " " & _
                       xr.Localize.Text("[99,10]"))
        
        ' Effects are listed after the tooltip is set and take no part in the yield.
        If Me.mMethod.Effects.Count > 0 Then
            ' Create label for showing group name
            Dim groupLabel As New Label With {.Name = "effects", _
                                              .AutoSize = False, _
                                              .Font = fontBold, _
                                              .Text = xr.Localize.Text("[5,16]:"), _
                                              .Padding = New Padding(10, 0, 0, 0), _
                                              .Dock = DockStyle.Top, _
                                              .Height = Me.mTextHeight, _
                                              .TextAlign = ContentAlignment.MiddleLeft}
            ' Add label to pnl
            Me.Controls.Add(groupLabel)
            ' Move label to top
            groupLabel.BringToFront()
            ' Adjust height
            Me.mExpandedHeight += groupLabel.Height

            Dim separator As New HSeparator With {.Name = "separator_effects"}
            ' Add separator to pnl
            Me.Controls.Add(separator)
            separator.BringToFront()
            separator.Dock = DockStyle.Top
            ' Adjust height
            Me.mExpandedHeight += separator.Height

            ' Holds caption for display in control
            Dim caption As String
            
            ' Display effects
            For Each effect As xr_ware_effect In Me.mMethod.Effects
                ' Reset caption
                caption = ""
                
                ' Only display effect sources if there are any producers of
                ' secondary resources
                If effect.Type = "secondaryresource" AndAlso _
                   (IsNothing(Me.mMethod.Secondary) = True OrElse _
                    Me.mMethod.Secondary.Count = 0) Then
                    Continue For
                End If
                
                ' Specialist effects
                If effect.Type = "specialist" Then
                    ' An empty specialist shows a fixed text and avoids the AddInfo lookup.
                    If Me.Ware.Specialist = "" Then
                        caption = xr.Localize.Text("[7,46]")
                    Else
                        ' Get name of method effect contributes with and display
                        caption = xr.Get_Lang(xr.AddInfo.Item(Me.mWare.Specialist).name)
                        ' Strip percentage
                        If InStr(caption, "(") Then
                            ' This keeps text up to the first "(". "Name (10%)" becomes "Name "
                            ' with its trailing space.
                            caption = Strings.Left(caption, _
                                                   InStr(caption, "(") - 1)
                        End If
                    End If
                
                ' Sunlight effect
                ElseIf effect.Type = "sunlight" Then
                    caption = xr.Localize.Text("[7,47]")
                
                ' All other effects
                Else
                    ' The effect type is used directly as the AddInfo key.
                    caption = xr.Get_Lang(xr.AddInfo.Item(effect.Type).name)
                    ' Strip percentage
                    Dim idx As Integer = InStr(caption, "(")
                    ' InStr is 1-based and returns 0 when "(" is absent, so only a real match is
                    ' cut.
                    If idx > 0 Then
                        caption = Strings.Left(caption, idx - 1)
                    End If
                End If
                
                ' Create ware spec item
                Dim spec As New WareSpec With {.Name = "effect_" & effect.Type, _
                                               .Padding = New Padding(10, 0, 0, 0), _
                                               .Dock = DockStyle.Top}
                ' Add it
                Me.Controls.Add(spec)
                ' Bring to front
                spec.BringToFront()
                ' Set caption/description and amount/percentage
                spec.LabelCaption.Text = caption
                ' The % specifier multiplies by 100, so a product of 0.25 shows as "+25%".
                spec.LabelAmount.Text = Format(effect.Product, "+###%")
                ' Adjust height
                Me.mExpandedHeight += spec.Height
            Next
        End If

        
        ' Reset scroll state
        Me.IsCollapsed = wasCollapsed
    End Sub
    
    ''' <summary>
    ''' Raises <see cref="WareSelected"/>.
    ''' </summary>
    ''' <param name="ware">Raised when ware in one of the
    ''' <see cref="WareMethodItem"/> controls is clicked.
    ''' </param>
    Private Sub WareClicked(ByVal ware As xr_ware)
        ' Clicks from every resource item, primary or secondary, are forwarded here.
        RaiseEvent WareSelected(ware)
    End Sub
    
    ''' <summary>
    ''' Removes all controls added since creation of the user control Except
    ''' the caption and resize the height.
    ''' </summary>
    Private Sub DeleteItemControls()
        Me.mExpandedHeight = Me.mCollapsedHeight
        ' The loop always takes index 0 and runs once per control counted at the start. Each added
        ' control was brought to front, so it sits ahead of the caption panel and separator. The
        ' last iterations land on those two and skip them, so only added controls are removed.
        For slots As Integer = 1 To Controls.Count
            ' Do not remove the caption or the separator!
            Dim c As Control = Controls(0)
            
            If c.Name = PanelCaption.Name OrElse c.Name = HSeparator1.Name Then
               Continue For
            End If
            
            Controls.Remove(c)
            c.Dispose()
        Next slots
    End Sub

    ''' <summary>
    ''' Sets <see cref="Height"/> to <see cref="mExpandedHeight"/> or
    ''' <see cref="mCollapsedHeight"/> if the group is expanded or collapsed.
    ''' </summary>
    Private Sub GroupScroll()
        ' Change size depending on state
        Select Case mIsCollapsed
            Case True
                ' This assignment raises Resize, which calls back here once with an unchanged
                ' value.
                Me.Height = Me.mCollapsedHeight
            Case False
                Me.Height = Me.mExpandedHeight
        End Select
    End Sub
    
    ''' <summary>
    ''' Toggles the collapsed state of the control.
    ''' </summary>
    Private Sub PictureState_Click(ByVal sender As Object, ByVal e As EventArgs) Handles PictureState.Click
        ' Invert state
        Me.mIsCollapsed = Not Me.mIsCollapsed
        ' Set image
        PictureState_MouseEnter(PictureState, New EventArgs)
        ' Scroll
        Me.GroupScroll()
    End Sub
    
    ''' <summary>
    ''' Changes <see cref="PictureState"/>'s image to a highlighted version
    ''' of the collapse / expand image. 
    ''' </summary>
    Private Sub PictureState_MouseEnter(ByVal sender As Object, ByVal e As EventArgs) Handles PictureState.MouseEnter
        ' Swap image
        Select Case Me.mIsCollapsed
            Case True
                PictureState.Image = My.Resources.panel_collapsed_over
            Case False
                PictureState.Image = My.Resources.panel_expanded_over
        End Select
    End Sub
    
    ''' <summary>
    ''' Resets <see cref="PictureState"/>'s image.
    ''' </summary>
    Private Sub PictureState_MouseLeave(ByVal sender As Object, ByVal e As EventArgs) Handles PictureState.MouseLeave
        ' Swap image
        Select Case Me.mIsCollapsed
            Case True
                PictureState.Image = My.Resources.panel_collapsed
            Case False
                PictureState.Image = My.Resources.panel_expanded
        End Select
    End Sub
    
    ''' <summary>
    ''' Calls <see cref="GroupScroll"/> to modify the control's height if
    ''' need be.
    ''' </summary>
    Private Sub StoragesGroup_Resize(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Resize
        ' Any outside change to the height is snapped back to the collapsed or expanded height.
        ' Setting the same height again raises no further Resize.
        Me.GroupScroll()
    End Sub
End Class
