''' <summary>
''' Shows one stage of a station sequence as a collapsible panel. The caption row holds a checkbox,
''' a state label and a fabric status icon, and below it sits one StationTree_Component control per
''' shown component. Setting Stage rebuilds those child controls through FillStageComponents and
''' then calls Refresh, which updates the caption, the checkbox and whether each child is enabled.
''' The panel height switches between mCollapsedHeight and mExpandedHeight in GroupScroll;
''' IsCollapsed, the arrow click and Resize all call it. Clicks and product changes from the
''' children are raised again as this control's own events, and ticking the checkbox changes the
''' Used flags of the stages in the sequence.
''' </summary>
Public Class StationTree_Stage
  Private mIsCollapsed As Boolean = True
  ''' <summary>
  ''' Equals the collapsed height plus the height of every child component control;
  ''' FillStageComponents recomputes it and DeleteItemControls resets it.
  ''' </summary>
  Private mExpandedHeight As Integer = 0
  Private mCollapsedHeight As Integer = 0
  Private mStage As user_stage = Nothing
  ''' <summary>
  ''' Refresh sets this to False while it writes CheckStatus.Checked, so CheckStatus_CheckedChanged
  ''' ignores that change and leaves the model alone.
  ''' </summary>
  Private mCanChangeValue As Boolean = True
  Private mSelected As Boolean = False
  Public IsNPCStation As Boolean = False

  Public Event Click(ByVal sender As Object)
  Public Event Checked(ByVal sender As Object)
  Public Event SelectedProductChanged(ByVal component As xr_component,
                                      ByVal product As user_product)

  Public Sub New()
    MyBase.New()

    Me.InitializeComponent()

    Me.Font = SystemFonts.DialogFont
    Dim font As New Font(Me.Font, FontStyle.Bold)
    Dim graphics As Graphics = Me.CreateGraphics()
    ' The state label is made as wide as eighteen zeros measured in the regular dialog font, and
    ' the caption row is that text's height plus 5.
    Dim testSize As String = StrDup(18, "0")
    Dim size As SizeF = graphics.MeasureString(testSize, Me.Font)
    graphics.Dispose()

    Me.PictureState.Width = My.Resources.panel_collapsed.Width
    Me.PanelCaption.Height = size.Height + 5
    Me.HSeparator1.LeftPadding = Me.PanelCaption.Padding.Left
    Me.LabelState.Width = size.Width
    Me.LabelCaption.Font = font
    Me.LabelState.Font = font
    Me.LabelStatus.Hide()

    ' The collapsed height is the caption row, the top padding and the separator.
    mCollapsedHeight = Me.PanelCaption.Height + Me.Padding.Top + Me.HSeparator1.Height
    mExpandedHeight = mCollapsedHeight

    ' Calls the property setter so the arrow image and the height match the initial collapsed
    ' state.
    Me.IsCollapsed = mIsCollapsed

    'dispose
    size = Nothing
  End Sub

  Public Property IsCollapsed() As Boolean
    Set(ByVal value As Boolean)
      mIsCollapsed = value
      ' Reuses the mouse-leave handler to show the non-hover arrow image for the new state.
      Me.PictureState_MouseLeave(Me.PictureState, New EventArgs)
      Me.GroupScroll()
    End Set
    Get
      Return mIsCollapsed
    End Get
  End Property

  Public Property Stage() As user_stage
    Set(ByVal value As user_stage)
      mStage = value
      ' The children are rebuilt before Refresh, so Refresh enables or disables the new children
      ' according to Used.
      Me.FillStageComponents()
      Me.Refresh()
    End Set
    Get
      Return mStage
    End Get
  End Property

  Public Property Selected() As Boolean
    Set(ByVal value As Boolean)
      mSelected = value

      Select Case mSelected
        Case True
          Me.LabelCaption.ForeColor = SystemColors.HighlightText
          Me.LabelCaption.BackColor = SystemColors.Highlight
        Case False
          ' Deselecting needs mStage to be set. The text colour is only reset to black when the
          ' stage is used.
          If mStage.Used Then Me.LabelCaption.ForeColor = Color.Black
          Me.LabelCaption.BackColor = SystemColors.Window
          Me.DeselectItemControls()
      End Select
    End Set
    Get
      Return mSelected
    End Get
  End Property

  Private Sub FillStageComponents()
    Me.DeleteItemControls()
    If Not IsNothing(mStage) Then
      Dim was_collapsed As Boolean = Me.IsCollapsed
      Me.IsCollapsed = True
      mExpandedHeight = mCollapsedHeight
      ' Looks up the station's stage data by station id, then sequence id, then the stage index as
      ' a string key.
      Dim station_stage As xr_stage = user.Station_GetById(mStage.Sequence.Station.Id)(mStage.Sequence.Id)(CStr(mStage.Index))
      For j = 1 To station_stage.Components.Count
        Dim subcomponent As xr_component = station_stage(j)
        If subcomponent.ComponentClass = "adsign" Then Continue For 'we do not show adsigns as components!!!
        ' Named components containing "{", and production or storage components, get click and
        ' product handlers. Rooms get a control with no handlers, and every other class is
        ' skipped.
        If InStr(subcomponent.Name, "{") > 0 OrElse subcomponent.ComponentClass = "production" OrElse subcomponent.ComponentClass = "storage" Then
          ' The 1-based index keeps the names unique within a stage. For example, sequence "a",
          ' stage 2, component 3 gives "component_A2_3".
          Dim component_control_name = "component_" & UCase(mStage.Sequence.Id & mStage.Index) & "_" & j
          Dim component_padding = 10
          Dim component_control As New StationTree_Component With {
            .Name = component_control_name,
            .Padding = New Padding(component_padding, 0, 0, 0),
            .Stage = mStage,
            .Component = subcomponent,
            .Dock = DockStyle.Top
            }
          Me.Controls.Add(component_control)
          With component_control
            ' With top docking, each control brought to the front docks after the ones already
            ' there, so the children stack downward in loop order.
            .BringToFront()

            AddHandler .Click, AddressOf Me.Component_Click

            AddHandler .SelectedProductChanged, AddressOf Me.Component_SelectedProductChanged

            mExpandedHeight += .Height
          End With
        ElseIf subcomponent.ComponentClass = "room" Then
          Dim component_control_name = "component_" & UCase(mStage.Sequence.Id & mStage.Index) & "_" & j
          Dim component_padding = 10
          Dim component_control As New StationTree_Component With {
            .Name = component_control_name,
            .Padding = New Padding(component_padding, 0, 0, 0),
            .Stage = mStage,
            .Component = subcomponent,
            .Dock = DockStyle.Top
            }
          Me.Controls.Add(component_control)
          With component_control
            .BringToFront()

            mExpandedHeight += .Height
          End With
        End If
      Next
      Me.IsCollapsed = was_collapsed
    End If
  End Sub

  Private Sub Component_SelectedProductChanged(ByVal component As xr_component, ByVal product As user_product)
    RaiseEvent SelectedProductChanged(component, product)
  End Sub

  Public Overrides Sub Refresh()

    If Not IsNothing(mStage) Then
      ' Blocks the CheckedChanged handler while Checked is set from the model.
      mCanChangeValue = False
      Me.CheckStatus.Checked = mStage.Used
      ' The first stage of sequence "A" is always locked. Existing stages and NPC stations are
      ' locked as well.
      If mStage.Index = 1 And UCase(mStage.Sequence.Id) = "A" Then
        Me.CheckStatus.Enabled = False
      ElseIf mStage.Exists Or Me.IsNPCStation Then
        Me.CheckStatus.Enabled = False
      Else
        Me.CheckStatus.Enabled = True
      End If
      mCanChangeValue = True

      ' The localized caption's "%%1" placeholder is replaced by the stage index.
      Me.LabelCaption.Text = Replace(xr.Localize.Text("[5,17]"), "%%1", mStage.Index)
      Me.LabelCaption.Enabled = mStage.Used

      If mStage.Used And mStage.HasFabric() Then
        ' Shows the off icon when any fabric is off, the stopped icon when fabrics are stopped but
        ' none is off, and the worked icon otherwise.
        Select Case mStage.HasStoppedFabrics
          Case True
            If Me.Stage.HasOffFabrics Then
              Me.LabelStatus.Image = My.Resources.fabric_off
              Form_Main.ToolTip1.SetToolTip(Me.LabelStatus, xr.Localize.Text("[5,19]"))
            Else
              Me.LabelStatus.Image = My.Resources.fabric_stopped
              Form_Main.ToolTip1.SetToolTip(Me.LabelStatus, xr.Localize.Text("[5,20]"))
            End If
          Case False
            Me.LabelStatus.Image = My.Resources.fabric_worked
            Form_Main.ToolTip1.SetToolTip(Me.LabelStatus, xr.Localize.Text("[5,21]"))
        End Select

        Me.LabelStatus.Show()
      Else
        Me.LabelStatus.Hide()
        ' When the status icon is hidden and this stage is selected, Click is raised again with
        ' this control as the sender.
        If Me.Selected Then
          RaiseEvent Click(Me)
        End If
      End If

      ' Own stations colour the state (gray, green or dark red), while NPC stations show gray for
      ' both used and unused.
      If Not Me.IsNPCStation Then
        If mStage.Used Then
          If mStage.Builded Then
            Me.LabelState.Text = xr.Localize.Text("[5,24]")
            Me.LabelState.ForeColor = Color.Gray
          Else
            Me.LabelState.Text = xr.Localize.Text("[5,11]")
            Me.LabelState.ForeColor = Color.Green
          End If
        Else
          Me.LabelState.Text = xr.Localize.Text("[5,26]")
          Me.LabelState.ForeColor = Color.DarkRed
        End If
      Else
        If mStage.Used Then
          Me.LabelState.Text = xr.Localize.Text("[5,24]")
          Me.LabelState.ForeColor = Color.Gray
        Else
          Me.LabelState.Text = xr.Localize.Text("[5,26]")
          Me.LabelState.ForeColor = Color.Gray
        End If
      End If
    End If

    ' This loop runs even when mStage is Nothing. Child controls only exist while a stage is set,
    ' because FillStageComponents removes them first.
    For Each control As Control In Me.Controls
      If TypeOf control Is StationTree_Component Then
        With CType(control, StationTree_Component)
          .Enabled = mStage.Used
          .Refresh()
        End With
      End If
    Next

    MyBase.Refresh()
  End Sub

  Private Sub DeleteItemControls()
    ' The expanded height drops back to the caption-only height because the children are being
    ' removed.
    mExpandedHeight = mCollapsedHeight
    For i = 1 To Me.Controls.Count
      Dim control As Control = Me.Controls(0)
      If TypeOf control Is StationTree_Component Then
        Me.Controls.Remove(control)
        control.Dispose()
      End If
    Next
  End Sub

  Private Sub DeselectItemControls()
    For Each control As Control In Me.Controls
      If TypeOf control Is StationTree_Component Then
        CType(control, StationTree_Component).Selected = False
      End If
    Next
  End Sub

  Private Sub GroupScroll()
    Select Case mIsCollapsed
      Case True
        Me.Height = mCollapsedHeight
      Case False
        Me.Height = mExpandedHeight
    End Select
  End Sub

  Private Sub PictureState_Click(ByVal sender As Object,
                                 ByVal e As System.EventArgs) Handles PictureState.Click
    ' Toggles the field directly, then shows the hover image, since the pointer is still over the
    ' arrow.
    mIsCollapsed = Not mIsCollapsed
    Me.PictureState_MouseEnter(Me.PictureState, New EventArgs)
    Me.GroupScroll()
  End Sub

  Private Sub PictureState_MouseEnter(ByVal sender As Object,
                                      ByVal e As System.EventArgs) Handles PictureState.MouseEnter
    Select Case mIsCollapsed
      Case True
        Me.PictureState.Image = My.Resources.panel_collapsed_over
      Case False
        Me.PictureState.Image = My.Resources.panel_expanded_over
    End Select
  End Sub

  Private Sub PictureState_MouseLeave(ByVal sender As Object,
                                      ByVal e As System.EventArgs) Handles PictureState.MouseLeave
    Select Case mIsCollapsed
      Case True
        Me.PictureState.Image = My.Resources.panel_collapsed
      Case False
        Me.PictureState.Image = My.Resources.panel_expanded
    End Select
  End Sub

  Private Sub Me_Resize(ByVal sender As Object,
                        ByVal e As System.EventArgs) Handles Me.Resize
    ' Re-applies the stored height after every resize, so outside layout cannot change the
    ' collapsed or expanded size.
    Me.GroupScroll()
  End Sub

  Private Sub LabelCaption_MouseEnter(ByVal sender As Object,
                                      ByVal e As System.EventArgs) Handles LabelCaption.MouseEnter
    ' Builds the underlined bold font from the caption's current font on each hover.
    Dim font As New Font(Me.LabelCaption.Font, FontStyle.Bold Or FontStyle.Underline)
    Me.LabelCaption.Font = font

    Me.Focus()
  End Sub

  Private Sub LabelCaption_MouseLeave(ByVal sender As Object,
                                      ByVal e As System.EventArgs) Handles LabelCaption.MouseLeave
    Dim font As New Font(Me.LabelCaption.Font, FontStyle.Bold)
    Me.LabelCaption.Font = font
  End Sub

  Private Sub LabelCaption_Click(ByVal sender As Object,
                                 ByVal e As System.EventArgs) Handles LabelCaption.Click
    RaiseEvent Click(Me)
  End Sub

  Private Sub Component_Click(ByVal sender As Object)
    ' Passes the child component on as the sender, so the owner can tell which component was
    ' clicked.
    RaiseEvent Click(sender)
  End Sub

  Private Sub CheckStatus_CheckedChanged(ByVal sender As Object,
                                         ByVal e As System.EventArgs) Handles CheckStatus.CheckedChanged
    ' Does nothing while Refresh is syncing the checkbox or when no stage is assigned.
    If mCanChangeValue AndAlso Not IsNothing(mStage) Then
      Select Case CheckStatus.Checked
        Case True
          Dim station As user_station = mStage.Sequence.Station
          ' The sequence is detached from its station while the Used flags change, then
          ' reattached, and ForceInits runs once.
          mStage.Sequence.Station = Nothing
          ' Ticking a stage marks every earlier stage as used too; ticking stage 3 sets stages 1,
          ' 2 and 3.
          For i = 1 To mStage.Index
            mStage.Sequence.Stage(i).Used = True
          Next
          mStage.Sequence.Station = station
          mStage.Sequence.Station.ForceInits()

          'auto-changed
          station.HasChanged = True
        Case False
          Dim station As user_station = mStage.Sequence.Station
          mStage.Sequence.Station = Nothing
          ' Unticking clears this stage and all later ones, counting down; unticking stage 3 of 5
          ' clears 5, 4 and 3.
          For i = mStage.Sequence.Stages.Count To mStage.Index Step -1
            mStage.Sequence.Stage(i).Used = False
          Next
          mStage.Sequence.Station = station
          mStage.Sequence.Station.ForceInits()

          'auto-changed
          station.HasChanged = True
      End Select
    End If
  End Sub
End Class
