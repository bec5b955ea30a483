''' <summary>
''' Shows a collapsible group listing the stations where a ware is available, with each row naming
''' the builders whose build module contains that station. Setting Ware rebuilds the child rows and
''' adds each row's height to the expanded height. IsCollapsed and clicks on PictureState switch
''' between the collapsed height (caption only) and the expanded height, hide or show the builder
''' column, and swap the arrow image. Resize runs GroupScroll again, so the height snaps back to the
''' value for the current state.
''' </summary>
Public Class WareStationGroup

    ' Beschreibt ob die Stationsgruppe kollabiert ist
    Dim mIsCollapsed As Boolean

    ' Die Höhe der Max- bzw. Minimumhöhe der Control
    Dim mExpandedHeight As Integer = 0
    ''' <summary>
    ''' Fixed in the constructor; mExpandedHeight is this value plus the height of every row added
    ''' by FillStationGroup.
    ''' </summary>
    Dim mCollapsedHeight As Integer = 0

    Dim mWare As xr_ware = Nothing

    Public Sub New()
        InitializeComponent() ' Required by the Windows Form Designer

        ' Add any initialization after the InitializeComponent() call.
        Me.Font = SystemFonts.DialogFont
        Dim tFont As New Font(Me.Font, FontStyle.Bold)

        Dim tGraph As Graphics = Me.CreateGraphics
        Dim tText As String = New String("0", 18)
        Dim tSize As SizeF = tGraph.MeasureString(tText, Me.Font)
        tGraph.Dispose()

        PictureState.Width = My.Resources.panel_collapsed.Width
        PanelCaption.Height = CInt(tSize.Height + 5)
        HSeparator1.LeftPadding = Me.PanelCaption.Padding.Left
        LabelBuilder.Width = CInt(tSize.Width)
        LabelCaption.Font = tFont

        mCollapsedHeight = PanelCaption.Height + Me.Padding.Top + HSeparator1.Height
        mExpandedHeight = mCollapsedHeight
        ' Going through the property sets both the arrow image and the initial height.
        IsCollapsed = True

        tSize = Nothing
    End Sub

    ' Reading IsCollapsed
    Public Property IsCollapsed As Boolean
        Get
            Return mIsCollapsed
        End Get
        Set(value As Boolean)
            mIsCollapsed = value
            ' Reuses the leave handler to pick the non-hover arrow image for the new state.
            PictureState_MouseLeave(PictureState, New EventArgs)
            GroupScroll()
        End Set
    End Property

    ' Die Ware in dieser Stationsgruppe
    Public Property Ware As xr_ware
        Get
            Return mWare
        End Get
        Set(value As xr_ware)
            mWare = value
            FillStationGroup()
        End Set
    End Property
    Private Sub FillStationGroup()
        If Not mWare Is Nothing Then
            ' The state is saved, the group is collapsed during the rebuild, and the state is
            ' restored at the end so GroupScroll applies the new expanded height.
            Dim tIsCollapsed As Boolean = IsCollapsed
            IsCollapsed = True
            DeleteItemControls()
            mExpandedHeight = mCollapsedHeight

            If Not mWare.AviableOnStation Is Nothing And Not xr.Builders Is Nothing Then
                If mWare.AviableOnStation.Count > 0 Then
                    For Each tstat As String In mWare.AviableOnStation
                        Dim tcap2 As String = ""

                        ' Each builder whose stations include this id contributes its short name,
                        ' e.g. two builders give "A / B"; Exit For lists a builder at most once
                        ' per station.
                        For Each tbuilder As xr_builder In xr.Builders

                            If Not tbuilder.Buildmodule.Stations Is Nothing Then
                                For Each tstat2 As xr_station In tbuilder.Buildmodule.Stations
                                    If tstat2.Id = tstat Then
                                        If Len(tcap2) Then tcap2 &= " / "
                                        tcap2 &= tbuilder.ShortName
                                        Exit For
                                    End If
                                Next
                            End If
                        Next


                        ' An id that Station_GetById does not resolve gets no row and adds no
                        ' height.
                        Dim tstat3 As xr_station = user.Station_GetById(tstat)
                        If Not tstat3 Is Nothing Then

                            Dim tItemControl As WareStationItem = New WareStationItem With {.Name = tstat3.Id, .Padding = New Padding(10, 0, 0, 0)}
                            With tItemControl
                                .Dock = DockStyle.Top
                                .LabelCaption.Text = xr.Get_Lang(tstat3.Name)
                                .LabelBuilder.Text = tcap2
                                Me.Controls.Add(tItemControl)
                                ' With top docking, bringing each new row to the front places it
                                ' below the rows added before it.
                                .BringToFront()
                            End With
                            mExpandedHeight += tItemControl.Height

                        End If
                    Next
                End If
            End If
            IsCollapsed = tIsCollapsed
        End If
    End Sub
    Private Sub DeleteItemControls()
        mExpandedHeight = mCollapsedHeight

        ' Each pass inspects only index 0; rows brought to the front occupy the leading indices
        ' and go one per pass, and once a kept control is at index 0 the remaining passes remove
        ' nothing.
        For i As Integer = 1 To Me.Controls.Count
            Dim tControl As Control = Me.Controls.Item(0)

            ' Kept controls are recognized by Name.
            If tControl.Name <> PictureState.Name Then
                If tControl.Name <> PanelCaption.Name Then
                    If tControl.Name <> HSeparator1.Name Then
                        Me.Controls.Remove(tControl)
                        tControl.Dispose()
                    End If
                End If
            End If

        Next

    End Sub

    Private Sub GroupScroll()

        Const STAND As Boolean = True

        ' Matching against the constant True is a plain test of whether the group is collapsed.
        Select Case mIsCollapsed
            Case STAND

                Me.Height = mCollapsedHeight
                VSeparator1.Visible = False
                LabelBuilder.Visible = False


            Case Else
                'Inaktiv...
                Me.Height = mExpandedHeight

                VSeparator1.Visible = True
                LabelBuilder.Visible = True

        End Select

    End Sub

    Private Sub PictureState_Click(sender As System.Object, e As System.EventArgs) Handles PictureState.Click

        ' The field is toggled directly and the hover image is set, since the pointer is over the
        ' arrow when it is clicked.
        mIsCollapsed = Not mIsCollapsed

        PictureState_MouseEnter(PictureState, New EventArgs)

        GroupScroll()

    End Sub

    Private Sub PictureState_MouseEnter(sender As System.Object, e As System.EventArgs) Handles PictureState.MouseEnter

        Const STAND As Boolean = True

        Select Case mIsCollapsed
            Case STAND

                PictureState.Image = My.Resources.panel_collapsed_over

            Case Else
                'Inaktiv...
                PictureState.Image = My.Resources.panel_expanded_over

        End Select

    End Sub

    Private Sub PictureState_MouseLeave(sender As System.Object, e As System.EventArgs) Handles PictureState.MouseLeave

        Const STAND As Boolean = True

        Select Case mIsCollapsed
            Case STAND

                PictureState.Image = My.Resources.panel_collapsed

            Case Else
                'Inaktiv...
                PictureState.Image = My.Resources.panel_expanded

        End Select

    End Sub

    ' Wenn das Steuerelement eine andere Höhe bekommt
    Private Sub WareStationGroup_Resize(sender As Object, e As System.EventArgs) Handles Me.Resize
        ' Keeps the height pinned to the value for the current state whenever the layout changes
        ' it.
        GroupScroll()
    End Sub
End Class
