''' <summary>
''' A user control that shows a bold caption beside a combo box listing a galaxy followed, depth
''' first, by each of its clusters, each cluster's sectors and each sector's zones. Assigning Galaxy
''' fills the combo, widens its drop-down to fit the longest measured name and selects the entry at
''' mSelectedIndex. SystemChanged carries the current item when the combo selection changes and when
''' the caption is clicked. Selected only recolours the caption, and the control's height stays
''' fixed to the caption panel plus separator plus vertical padding.
''' </summary>
Public Class SystemBalance
    Public Event SystemChanged(ByVal universeItem As Object)
    Private mCanChangeValue As Boolean = False
    Private mSelectedSystem As Object = Nothing
    ''' <summary>
    ''' Position in the flattened list chosen after each refill; at 0 it picks the galaxy, which is
    ''' always added first.
    ''' </summary>
    Private mSelectedIndex As Integer = 0
    Private mSelected As Boolean

    Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Dim lNewFont As Font

        Me.Font = SystemFonts.DialogFont
        lNewFont = New Font(Me.Font, FontStyle.Bold)
        Me.LabelCaption.Font = lNewFont
        ' The caption panel is kept two pixels taller than the combo box.
        Me.PanelCaption.Height = Me.ComboSystem.Height + 2

        ' For example, a panel of 23, a separator of 2 and padding of 3 and 3 give a height of 31.
        Me.Height = Me.PanelCaption.Height + Me.HSeparator1.Height + Me.Padding.Top + Me.Padding.Bottom
    End Sub

    Public Property Selected() As Boolean
        Get
            Return mSelected
        End Get
        Set(ByVal newVal As Boolean)
            mSelected = newVal

            Select Case mSelected
                Case True
                    ' Selected uses the system highlight colours; unselected shows black on the
                    ' window colour.
                    Me.LabelCaption.ForeColor = SystemColors.Window
                    Me.LabelCaption.BackColor = SystemColors.Highlight
                Case False
                    Me.LabelCaption.ForeColor = Color.Black
                    Me.LabelCaption.BackColor = SystemColors.Window
            End Select
        End Set
    End Property

    Public WriteOnly Property Galaxy() As xr_universe_galaxy
        Set(ByVal newVal As xr_universe_galaxy)
            ' A Nothing galaxy returns before the existing items are cleared.
            If IsNothing(newVal) = True Then Exit Property

            ' Starting from the combo's own width keeps the drop-down at least as wide as the box.
            Dim lMaxWidth As Integer = ComboSystem.Width
            Dim lGraphics As Graphics = Me.CreateGraphics
            Dim lNewSize As SizeF = Nothing

            mCanChangeValue = False
            Me.ComboSystem.DisplayMember = "SystemName"
            With Me.ComboSystem
                .Items.Clear()

                .Items.Add(newVal)
                lNewSize = lGraphics.MeasureString(newVal.SystemName, Me.Font)
                ' Adds a 5-pixel margin; a name measuring 140.4 against a 121-wide box gives
                ' 145.4, stored in the Integer as 145.
                If (lNewSize.Width + 5) > lMaxWidth Then lMaxWidth = lNewSize.Width + 5
                If IsNothing(newVal.Clusters) = False Then
                    For Each lCluster As xr_universe_cluster In newVal.Clusters
                        .Items.Add(lCluster)
                        lNewSize = lGraphics.MeasureString(lCluster.SystemName, Me.Font)
                        If (lNewSize.Width + 5) > lMaxWidth Then lMaxWidth = lNewSize.Width + 5
                        If IsNothing(lCluster.Sectors) = False Then
                            For Each lSector As xr_universe_sector In lCluster.Sectors
                                .Items.Add(lSector)
                                lNewSize = lGraphics.MeasureString(lSector.SystemName, Me.Font)
                                If (lNewSize.Width + 5) > lMaxWidth Then lMaxWidth = lNewSize.Width + 5
                                If IsNothing(lSector.Zones) = False Then
                                    For Each lZone As xr_universe_zone In lSector.Zones
                                        .Items.Add(lZone)
                                        lNewSize = lGraphics.MeasureString(lZone.SystemName, Me.Font)
                                        If (lNewSize.Width + 5) > lMaxWidth Then lMaxWidth = lNewSize.Width + 5
                                    Next
                                End If
                            Next
                        End If
                    Next
                End If

                ' This can raise SelectedValueChanged, so SystemChanged may fire while the galaxy
                ' is being loaded.
                .SelectedIndex = mSelectedIndex
            End With

            ' Stored after the selection, so the galaxy overrides whatever the selection handler
            ' recorded.
            mSelectedSystem = newVal
            mCanChangeValue = True
            Me.ComboSystem.DropDownWidth = lMaxWidth

            lGraphics.Dispose()
        End Set
    End Property

    Public ReadOnly Property SelectedSystem() As Object
        Get
            Return mSelectedSystem
        End Get
    End Property

    Private Sub LabelCaption_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles LabelCaption.Click
        ' Re-raises the current item without changing it, letting listeners treat the caption as a
        ' link.
        RaiseEvent SystemChanged(mSelectedSystem)
    End Sub
    Private Sub LabelCaption_MouseEnter(ByVal sender As System.Windows.Forms.Label, ByVal e As System.EventArgs) Handles LabelCaption.MouseEnter
        ' The underline on hover marks the caption as clickable; MouseLeave restores plain bold.
        Dim lNewFont As New Font(sender.Font, FontStyle.Bold Or FontStyle.Underline)

        sender.Font = lNewFont
    End Sub
    Private Sub LabelCaption_MouseLeave(ByVal sender As System.Windows.Forms.Label, ByVal e As System.EventArgs) Handles LabelCaption.MouseLeave
        Dim lNewFont As New Font(sender.Font, FontStyle.Bold)

        sender.Font = lNewFont
    End Sub
    Private Sub Me_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        ' Reapplies the fixed height, so resizes can change only the width.
        Me.Height = Me.PanelCaption.Height + Me.HSeparator1.Height + Me.Padding.Top + Me.Padding.Bottom
    End Sub

    Private Sub ComboSystem_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboSystem.SelectedValueChanged
        ' Holds whichever galaxy, cluster, sector or zone object the user picked.
        mSelectedSystem = ComboSystem.SelectedItem
        RaiseEvent SystemChanged(mSelectedSystem)
    End Sub
End Class
