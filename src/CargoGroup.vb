''' <summary>
''' Collapsible panel listing one row per storage type present in the assigned volumes. The caption
''' icon toggles between collapsed and expanded height.
''' </summary>
Public Class CargoGroup

    ' Member variables
    Private mIsCollapsed As Boolean

    ' Size variables
    Private mExpandedHeight As Integer = 0
    Private mCollapsedHeight As Integer = 0

    ' Storages
    Private mVolumes As user_CargoVolumes = Nothing

#Region "Initialization"

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Use dialog font
        Me.Font = SystemFonts.DialogFont

        ' Material
        Dim font_bold As New Font(Font, FontStyle.Bold)

        ' Create reference device context
        Dim gr As Graphics = CreateGraphics()

        ' Create ref string for dimensions
        Dim ref_string As New String("0"c, 18)

        ' Get size of dummy string
        Dim size As SizeF = gr.MeasureString(ref_string, Font)

        ' Release device context
        gr.Dispose()

        ' Set sizes to make text fit
        PictureState.Width = My.Resources.panel_collapsed.Width
        PanelCaption.Height = size.Height + 5
        HSeparator1.LeftPadding = PanelCaption.Padding.Left
        ' Eighteen zeros set the width of the volume column. The balance column gets that width
        ' divided by 1.4, so 126 becomes 90.
        LabelVolume.Width = size.Width

        ' Set font of caption
        LabelCaption.Font = font_bold

        ' Set width of balance label
        LabelBalance.Width = size.Width / 1.4

        ' Set window heights
        mCollapsedHeight = PanelCaption.Height + Padding.Top + HSeparator1.Height
        ' For example, a caption of 18 plus top padding 10 plus separator 3 gives 31 collapsed,
        ' and adding the 21-pixel row gives 52 expanded.
        mExpandedHeight = mCollapsedHeight + CargoItem1.Height

        ' This sets the close up to a default value
        Me.IsCollapsed = False

        ' Delete vars
        size = Nothing

    End Sub

#End Region

#Region "Properties"

    Public Property IsCollapsed() As Boolean
        Get

            ' Return variable
            Return mIsCollapsed

        End Get
        Set(ByVal value As Boolean)

            ' Set variable
            mIsCollapsed = value

            ' Set background image explicitly
            PictureState_MouseLeave(PictureState, New EventArgs)

            ' Scroll
            GroupScroll()

        End Set
    End Property

    ''' <summary>
    ''' Only stores the reference, so the rows do not change until Refresh is called.
    ''' </summary>
    Public WriteOnly Property Volumes() As user_CargoVolumes
        Set(ByVal value As user_CargoVolumes)

            mVolumes = value

        End Set
    End Property

#End Region

#Region "Methods"

    ''' <summary>
    ''' Does nothing until Volumes has been set. Collapsing first keeps the panel at caption height
    ''' while the rows are rebuilt. Restoring the previous state then applies the new expanded
    ''' height. A zero volume gets no row, but any nonzero value, including a negative one, does.
    ''' </summary>
    Public Overrides Sub Refresh()

        ' This routine adds sub items according to the storage collection
        If Not IsNothing(mVolumes) Then

            ' Save previous state
            Dim previous_state As Boolean = IsCollapsed

            ' Collapse all items at first
            IsCollapsed = True

            ' Delete controls from the storage property
            DeleteItemControls()

            ' Match window height with caption control height
            mExpandedHeight = mCollapsedHeight

            ' Check if there is liquid storage to handle
            If mVolumes.Liquid <> 0 Then

                ' Create a control representing the storage item
                Dim cargo As New CargoItem With {.StorageType = "liquid", .Balance = mVolumes.Liquid, .Dock = DockStyle.Top}
                Me.Controls.Add(cargo)

                ' Do some cosmetics
                Dim item_control As Control = cargo
                ' Docked controls are laid out from the back of the collection forward, so the
                ' front control docks last and ends up lowest. Bringing each new row to the front
                ' stacks the rows below the caption in the order added: liquid, container, bulk,
                ' energy.
                item_control.BringToFront()
                item_control.Refresh()

                ' Adjust window size
                mExpandedHeight += item_control.Height

                ' Delete object
                item_control = Nothing

            End If

            If mVolumes.Container <> 0 Then

                ' Create a control representing the storage item
                Dim cargo As New CargoItem With {.StorageType = "container", .Balance = mVolumes.Container, .Dock = DockStyle.Top}
                Me.Controls.Add(cargo)

                ' Do some cosmetics
                Dim item_control As Control = cargo
                item_control.BringToFront()
                item_control.Refresh()

                ' Adjust window size
                mExpandedHeight += item_control.Height

                ' Delete object
                item_control = Nothing

            End If

            If mVolumes.Bulk <> 0 Then

                ' Create a control representing the storage item
                Dim cargo As New CargoItem With {.StorageType = "bulk", .Balance = mVolumes.Bulk, .Dock = DockStyle.Top}
                Me.Controls.Add(cargo)

                ' Do some cosmetics
                Dim item_control As Control = cargo
                item_control.BringToFront()
                item_control.Refresh()

                ' Adjust window size
                mExpandedHeight += item_control.Height

                ' Delete object
                item_control = Nothing

            End If

            If mVolumes.EnergyFuel <> 0 Then

                ' Create a control representing the energy storage item
                Dim cargo As New CargoItem With {.StorageType = "energy", .Balance = mVolumes.EnergyFuel, .Dock = DockStyle.Top}
                Me.Controls.Add(cargo)

                ' Do some cosmetics
                Dim item_control As Control = cargo
                item_control.BringToFront()
                item_control.Refresh()

                ' Adjust window size
                mExpandedHeight += item_control.Height

                ' Delete object
                item_control = Nothing

            End If

            ' Expand window
            IsCollapsed = previous_state

        End If

    End Sub

#End Region

#Region "Subroutines"

    Private Sub DeleteItemControls()

        ' This sub deletes all controls currently contained in the control list
        mExpandedHeight = mCollapsedHeight
        ' The count is read once before the loop and each pass checks index 0. This only clears
        ' the rows while every CargoItem sits ahead of the caption and separator, which
        ' BringToFront in Refresh ensures. A row placed further back stays in place.
        For i As Integer = 1 To Controls.Count
            Dim item_control As Control = Controls(0)
            If TypeOf item_control Is CargoItem Then
                Controls.Remove(item_control)
                item_control.Dispose()
            End If
        Next

    End Sub

    Private Sub GroupScroll()

        ' Scroll the group
        Select Case mIsCollapsed
            Case True
                Me.Height = mCollapsedHeight
            Case False
                Me.Height = mExpandedHeight
        End Select

        ' Show or hide details
        LabelVolume.Visible = Not mIsCollapsed
        VSeparator1.Visible = Not mIsCollapsed
        LabelBalance.Visible = Not mIsCollapsed
        VSeparator2.Visible = Not mIsCollapsed

    End Sub

    Private Sub PictureState_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PictureState.Click

        ' Change member variables
        mIsCollapsed = Not mIsCollapsed

        ' Set background image explicitly
        PictureState_MouseEnter(PictureState, New EventArgs)

        ' Scroll group
        GroupScroll()

    End Sub

    Private Sub PictureState_MouseEnter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PictureState.MouseEnter

        ' Change image
        Select Case mIsCollapsed
            Case True
                PictureState.Image = My.Resources.panel_collapsed_over
            Case False
                PictureState.Image = My.Resources.panel_expanded_over
        End Select

    End Sub

    Private Sub PictureState_MouseLeave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PictureState.MouseLeave

        ' Change image
        Select Case mIsCollapsed
            Case True
                PictureState.Image = My.Resources.panel_collapsed
            Case False
                PictureState.Image = My.Resources.panel_expanded
        End Select

    End Sub

    ''' <summary>
    ''' Any outside resize snaps back to the collapsed or expanded height. Setting the same height
    ''' again raises no further Resize.
    ''' </summary>
    Private Sub StoragesGroup_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Resize

        ' Adjust
        GroupScroll()

    End Sub

#End Region

End Class
