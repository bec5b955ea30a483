''' <summary>
''' Collapsible group panel that lists the wares of one storage as stacked StorageWareItem rows
''' under a caption bar. GroupScroll is the single path that applies the state: it rebuilds the rows
''' and grows to the expanded height when open, or shrinks to the caption height and disposes the
''' rows when collapsed. The IsCollapsed and Storage setters, the toggle-icon click and every resize
''' all route through it. So in the expanded state the item list is rebuilt each time one of these
''' fires.
''' </summary>
Public Class StorageWaresGroup
    Private mIsCollapsed As Boolean = False
    Private mExpandedHeight As Integer = 0
    Private mCollapsedHeight As Integer = 0
    Private mStorage As user_storage = Nothing

    Public Sub New()
        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.

        Me.Font = SystemFonts.DialogFont

        ' Sample of eighteen digits, measured in the dialog font to size the caption bar and the
        ' numeric column labels.
        Const VOLUME_STRING As String = "000000000000000000"

        Dim doubleSizedFont As New Font(Me.Font, FontStyle.Bold)
        Dim g As Graphics = Me.CreateGraphics
        Dim textSize As SizeF = g.MeasureString(VOLUME_STRING, Me.Font)
        g.Dispose()

        PictureState.Width = My.Resources.panel_collapsed.Width

        PanelCaption.Height = CInt(textSize.Height + 5)
        HSeparator1.LeftPadding = PanelCaption.Padding.Left

        LabelPercentVolume.Width = textSize.Width


        LabelCaption.Font = doubleSizedFont

        ' Volume and amount columns get the measured width divided by 1.4, narrower than the
        ' percent column.
        LabelVolume.Width = textSize.Width / 1.4
        LabelAmount.Width = textSize.Width / 1.4

        ' Collapsed height is caption bar plus top padding plus separator. Expanded height starts
        ' equal and is increased by FillStorageWares.
        mCollapsedHeight = PanelCaption.Height + Me.Padding.Top + HSeparator1.Height
        mExpandedHeight = mCollapsedHeight

        textSize = Nothing

    End Sub

    Public Property IsCollapsed() As Boolean
        Set(ByVal value As Boolean)
            mIsCollapsed = value
            ' Shows the non-hover icon for the new state, since the change comes from code rather
            ' than a click under the pointer.
            Call PictureState_MouseLeave(PictureState, New EventArgs)
            Call GroupScroll()
        End Set
        Get
            Return mIsCollapsed
        End Get
    End Property

    Public Property Storage() As user_storage
        Set(ByVal value As user_storage)
            mStorage = value
            GroupScroll()
        End Set
        Get
            Return mStorage
        End Get
    End Property

    ''' <summary>
    ''' Removes old rows first, then adds one row per ware and sums their heights. For example, two
    ''' rows of height 20 with padding 3 and 3 give totalY 52, added to the collapsed height.
    ''' </summary>
    Private Sub FillStorageWares()
        Call DeleteItemControls()

        If Not IsNothing(mStorage) Then
            Dim totalY As Integer = 0
            mExpandedHeight = mCollapsedHeight

            Dim storageVolume As Long = mStorage.Volume

            If Not IsNothing(mStorage.Wares) Then
                For Each ware As user_storage_ware In mStorage.Wares
                    Dim newStorageWare As New StorageWareItem
                    newStorageWare.Name = "ware_" & ware.Ware.Id
                    newStorageWare.Dock = DockStyle.Top
                    With newStorageWare
                        .SetStorageWare(ware, storageVolume)
                        Panel_Content.Controls.Add(newStorageWare)
                        ' With top docking, the frontmost control docks last. Bringing each new
                        ' row to front places it below the earlier ones, so list order is kept top
                        ' to bottom.
                        .BringToFront()

                        totalY += .Height + .Padding.Top + .Padding.Bottom
                    End With
                Next
            End If

            Panel_Content.Height = totalY
            mExpandedHeight += totalY

            Panel_Content.Update()
        End If
    End Sub

    Private Sub DeleteItemControls()
        mExpandedHeight = mCollapsedHeight

        ' The count is captured up front and index 0 is taken each pass, because disposing a
        ' control removes it from its parent's collection and the next one moves to index 0.
        Dim controlCount As Integer = Panel_Content.Controls.Count
        For i = 1 To controlCount
            Dim control As Control = Panel_Content.Controls.Item(0)

            DeleteItemSubControl(control)
            Me.Controls.Remove(control)
            control.Dispose()

        Next
    End Sub

    Private Sub DeleteItemSubControl(ByVal c As Control)
        If c.Controls.Count > 0 Then
            For Each itemC As Control In c.Controls
                DeleteItemSubControl(itemC)
                Me.Controls.Remove(itemC)
                itemC.Dispose()
            Next
        End If
    End Sub

    Private Sub GroupScroll()
        Select Case mIsCollapsed
            Case True
                ' Height is set before removal when collapsing. When expanding, it must be set
                ' after FillStorageWares, which computes mExpandedHeight.
                Me.Height = mCollapsedHeight

                DeleteItemControls()
            Case False
                FillStorageWares()

                Me.Height = mExpandedHeight
        End Select

        VSeparator3.Visible = Not mIsCollapsed
        LabelAmount.Visible = Not mIsCollapsed

        VSeparator2.Visible = Not mIsCollapsed
        LabelVolume.Visible = Not mIsCollapsed

        VSeparator1.Visible = Not mIsCollapsed
        LabelPercentVolume.Visible = Not mIsCollapsed
    End Sub

    Private Sub PictureState_Click(sender As System.Object, e As System.EventArgs) Handles PictureState.Click
        mIsCollapsed = Not mIsCollapsed

        ' After a click the pointer is still over the icon, so the hover image for the new state
        ' is shown.
        PictureState_MouseEnter(PictureState, New EventArgs)

        GroupScroll()
    End Sub

    Private Sub PictureState_MouseEnter(sender As System.Object, e As System.EventArgs) Handles PictureState.MouseEnter
        Select Case mIsCollapsed
            Case True
                Me.PictureState.Image = My.Resources.panel_collapsed_over
            Case False
                Me.PictureState.Image = My.Resources.panel_expanded_over
        End Select
    End Sub

    Private Sub PictureState_MouseLeave(sender As System.Object, e As System.EventArgs) Handles PictureState.MouseLeave
        Select Case mIsCollapsed
            Case True
                Me.PictureState.Image = My.Resources.panel_collapsed
            Case False
                Me.PictureState.Image = My.Resources.panel_expanded
        End Select
    End Sub

    Private Sub Me_Resize(sender As Object, e As System.EventArgs) Handles Me.Resize
        GroupScroll()
    End Sub
End Class
