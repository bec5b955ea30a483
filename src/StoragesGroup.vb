''' <summary>
''' Collapsible group control that shows one StoragesItem row per cargo-bay part and toggles between
''' a caption-only height and a height that fits every row. Storages and Volumes must both be
''' assigned before Refresh builds the rows. Refresh uses Volumes to pick each part's balance from
''' its Type. The PictureState image toggles the state, and GroupScroll applies it. GroupScroll also
''' runs on every Resize, so the height always snaps back to the stored collapsed or expanded value.
''' </summary>
Public Class StoragesGroup

#Region ">--- Private declarations..."

    Private mIsCollapsed As Boolean
    ''' <summary>
    ''' Starts equal to the collapsed height, so expanding shows nothing extra until Refresh adds
    ''' the item heights.
    ''' </summary>
    Private mExpandedHeight As Int32 = 0
    Private mCollapsedHeight As Int32 = 0
    Private mStorages As Collection = Nothing
    Private mVolumes As user_CargoVolumes = Nothing

#End Region

#Region ">--- Public properties..."

    Public Property IsCollapsed() As Boolean
        Get
            Return mIsCollapsed
        End Get
        Set(ByVal value As Boolean)
            mIsCollapsed = value
            ' Shows the non-hover image, because the state may change while the pointer is
            ' elsewhere.
            Me.PictureState_MouseLeave(Me.PictureState, New System.EventArgs())
            Me.GroupScroll()
        End Set
    End Property
    Public WriteOnly Property Volumes() As user_CargoVolumes
        Set(ByVal value As user_CargoVolumes)
            mVolumes = value
        End Set
    End Property
    Public WriteOnly Property Storages() As Collection
        Set(ByVal value As Collection)
            mStorages = value
        End Set
    End Property

#End Region

#Region ">--- Public methods..."

    Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.Font = System.Drawing.SystemFonts.DialogFont
        ' Eighteen zero digits set the reference width for the value labels. For example, if that
        ' string measures 126 by 13 pixels, LabelVolume becomes 126 wide, LabelBalance 90 wide and
        ' the caption 18 high.
        Dim captionFont As New System.Drawing.Font(Me.Font, FontStyle.Bold)
        Dim graphic As Graphics = Me.CreateGraphics
        Dim measureString = New String("0"c, 18)
        Dim mesaureStringSize As SizeF = graphic.MeasureString(measureString, Me.Font)
        graphic.Dispose()

        ' Place the controls.
        Me.PictureState.Width = My.Resources.panel_collapsed.Width
        Me.PanelCaption.Height = CInt(mesaureStringSize.Height + 5)
        Me.HSeparator1.LeftPadding = Me.PanelCaption.Padding.Left
        Me.LabelVolume.Width = CInt(mesaureStringSize.Width)
        Me.LabelCaption.Font = captionFont
        Me.LabelBalance.Width = CInt(mesaureStringSize.Width / 1.4)

        ' Collapse the items.
        Me.mCollapsedHeight = Me.PanelCaption.Height + Me.Padding.Top + Me.HSeparator1.Height
        Me.mExpandedHeight = Me.mCollapsedHeight
        Me.IsCollapsed = False
        mesaureStringSize = Nothing

    End Sub
    Public Overrides Sub Refresh()
        ' Rebuilding needs both collections; if either is missing, the existing rows are kept
        ' unchanged.
        If Not (IsNothing(Me.mStorages) Or IsNothing(Me.mVolumes)) Then
            ' Rebuild.
            Dim displayState As Boolean = Me.IsCollapsed
            ' Collapses during the rebuild so the rows can be added without the height jumping,
            ' then restores the caller's state.
            Me.IsCollapsed = True
            Me.DeleteItemControls()
            Me.mExpandedHeight = Me.mCollapsedHeight
            For Each part As xr_part_cargobay In Me.mStorages
                Dim refItem As StoragesItem
                Dim balance As Int64

                Select Case part.Type
                    Case "container"
                        balance = Me.mVolumes.Container
                    Case "bulk"
                        balance = Me.mVolumes.Bulk
                    Case "liquid"
                        balance = Me.mVolumes.Liquid
                    Case "energy", "energy fuel", "fuel"
                        balance = Me.mVolumes.EnergyFuel
                    ' Any unrecognised Type gets the sum of all four volumes, for example 10 + 20
                    ' + 30 + 40 = 100.
                    Case Else
                        balance =
                            Me.mVolumes.Container +
                            Me.mVolumes.Bulk +
                            Me.mVolumes.Liquid +
                            Me.mVolumes.EnergyFuel
                End Select
                ' Create a new watcher.
                refItem = New StoragesItem With {
                    .Name = part.Type,
                    .Storage = part,
                    .Balance = balance,
                    .Dock = DockStyle.Top
                }
                Me.Controls.Add(refItem)
                With refItem
                    ' Moving each new row to index 0 keeps the item rows at the front of Controls,
                    ' where DeleteItemControls looks for them.
                    .BringToFront()
                    .Refresh()
                    Me.mExpandedHeight += .Height
                End With
            Next
            Me.IsCollapsed = displayState
        End If
    End Sub

#End Region

#Region ">--- Private methods..."

    Private Sub DeleteItemControls()
        With Me
            .mExpandedHeight = .mCollapsedHeight
            ' Each pass reads index 0, because a removal shifts the remaining controls down. The
            ' loop runs once per control counted at the start.
            For i As Int32 = 1 To .Controls.Count
                Dim refControl As Control = .Controls(0)
                If TypeOf refControl Is StoragesItem Then
                    .Controls.Remove(refControl)
                    refControl.Dispose()
                End If
            Next
        End With
    End Sub
    Private Sub GroupScroll()
        ' Collapse the group.
        With Me
            Select Case .mIsCollapsed
                Case True
                    .Height = .mCollapsedHeight
                Case False
                    .Height = .mExpandedHeight
            End Select
            ' The volume and balance headers only make sense above visible rows, so they hide with
            ' the group.
            Me.LabelVolume.Visible = Not .mIsCollapsed
            Me.VSeparator1.Visible = Not .mIsCollapsed
            Me.LabelBalance.Visible = Not .mIsCollapsed
            Me.VSeparator2.Visible = Not .mIsCollapsed
        End With
    End Sub
    Private Sub PictureState_Click(sender As Object, e As EventArgs) Handles PictureState.Click
        ' Toggles the field directly, and then shows the hover image because the pointer is over
        ' the icon when it is clicked.
        Me.mIsCollapsed = Not Me.mIsCollapsed
        Me.PictureState_MouseEnter(Me.PictureState, New System.EventArgs())
        Me.GroupScroll()
    End Sub
    Private Sub PictureState_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureState.MouseEnter
        Select Case Me.mIsCollapsed
            Case True
                Me.PictureState.Image = My.Resources.panel_collapsed_over
            Case False
                Me.PictureState.Image = My.Resources.panel_expanded_over
        End Select
    End Sub
    Private Sub PictureState_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureState.MouseLeave
        Select Case Me.mIsCollapsed
            Case True
                Me.PictureState.Image = My.Resources.panel_collapsed
            Case False
                Me.PictureState.Image = My.Resources.panel_expanded
        End Select
    End Sub
    ''' <summary>
    ''' Any outside height change, such as from docking or layout, is overridden by the stored
    ''' height.
    ''' </summary>
    Private Sub StoragesGroup_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        Me.GroupScroll()
    End Sub

#End Region

End Class
