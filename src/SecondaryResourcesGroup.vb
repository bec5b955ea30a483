''' <summary>
''' A collapsible group control that lists, as checkboxes, the initialized secondary resource flags
''' of a specialist's station and writes each check change back to that station. Setting Specialist
''' or calling Refresh rebuilds the list through FillGroup, which recounts the flags and recomputes
''' the expanded height. The collapse state lives in mIsCollapsed. The IsCollapsed setter, clicks on
''' PictureState and every resize all end in GroupScroll, which derives the control height from
''' mCollapsedHeight and mExpandedHeight. The constructor sizes the caption first because both
''' heights come from it.
''' </summary>
Public Class SecondaryResourcesGroup
    'private
    Dim mIsCollapsed As Boolean = False
    ''' <summary>
    ''' Height of the content panel only; GroupScroll adds the caption height on top of it when the
    ''' group is expanded.
    ''' </summary>
    Dim mExpandedHeight As Integer = 0
    ''' <summary>
    ''' Caption height, fixed in the constructor and used as the whole height when the group is
    ''' collapsed.
    ''' </summary>
    Dim mCollapsedHeight As Integer = 0
    Dim mSpecialist As user_specialist = Nothing
    'public
    Public Sub New()
        ' Cet appel est requis par le concepteur.
        InitializeComponent()
        ' Ajoutez votre initialisation après l'appel InitializeComponent().
        Me.Font = SystemFonts.DialogFont
        ' The caption height and the state label width come from measuring eighteen zeros in the
        ' dialog font, so they follow the system font size.
        Dim lFont As New Font(Me.Font, FontStyle.Bold)
        Dim lGraphics As Graphics = Me.CreateGraphics
        Dim lReferenceString As String = New String("0", 18)
        Dim lStringSize As SizeF = lGraphics.MeasureString(lReferenceString, Me.Font)
        lGraphics.Dispose()
        PictureState.Width = My.Resources.panel_collapsed.Width
        PanelCaption.Height = lStringSize.Height
        LabelState.Width = lStringSize.Width
        LabelState.Font = lFont
        mCollapsedHeight = PanelCaption.Height
        mExpandedHeight = mCollapsedHeight
        ' Going through the setter makes the icon and the height match the initial state.
        Me.IsCollapsed = mIsCollapsed
        lStringSize = Nothing
    End Sub

    Public Property IsCollapsed() As Boolean
        Get
            Return mIsCollapsed
        End Get
        Set(ByVal value As Boolean)
            mIsCollapsed = value
            ' Shows the non-hover icon for the new state before the height is reapplied.
            PictureState_MouseLeave(PictureState, New System.EventArgs)
            GroupScroll()
        End Set
    End Property

    Public Property Specialist() As user_specialist
        Get
            Return mSpecialist
        End Get
        Set(ByVal value As user_specialist)
            mSpecialist = value
            If Not mSpecialist Is Nothing Then
                LabelCaption.Text = xr.Get_Lang(mSpecialist.Name)
                ' Cleared here because FillGroup rewrites it with the used/initialized count.
                LabelState.Text = ""
                FillGroup()
            End If
        End Set
    End Property

    Private Sub FillGroup()

        'I-Delete previous group properties
        DeleteItemControls()
        mExpandedHeight = mCollapsedHeight
        ' Content height restarts at zero so that each added checkbox and the separator can add to
        ' it.
        Panel_Content.Height = 0
        Dim lFlagsCount As Integer = 0
        Dim lUsedFlagsCount As Integer = 0

        'II-If available for current unit...

        If Not mSpecialist Is Nothing Then
            If Not mSpecialist.Station Is Nothing Then

                'III-Detect initialized Flags

                For Each lFlag As user_secondaryresource_flag In mSpecialist.Station.SecondaryResourcesFlags
                    ' Only initialized flags are shown and counted. For example, with three
                    ' initialized flags of which two are used, LabelState reads "2/3".
                    If lFlag.Initialized Then
                        lFlagsCount += 1
                        If lFlag.Used Then lUsedFlagsCount += 1
                        'Add item

                        Dim lCheckerBox = New CheckBox With {.Name = "secondaryflag_" & lFlag.Id, _
                                                                          .Dock = DockStyle.Top, _
                                                                     .Checked = lFlag.Used, _
                                                                       .Text = xr.Get_Lang(xr.Wares(lFlag.Id).Name), _
                                                               .AutoEllipsis = True, _
                                                                        .Tag = lFlag.Id}

                        Me.Panel_Content.Controls.Add(lCheckerBox)
                        With lCheckerBox
                            ' With top docking, the front-most control docks last, so each new
                            ' checkbox lands below the earlier ones and they keep their
                            ' enumeration order.
                            .BringToFront()
                            .AutoSize = True
                            AddHandler .CheckedChanged, AddressOf ResourceCheck
                            ' This is read after AutoSize so that the checkbox's real height is
                            ' added to the panel.
                            Panel_Content.Height += .Height
                        End With
                    End If
                Next
            End If
        End If

        'IV-Update Group Name

        LabelState.Text = lUsedFlagsCount & "/" & lFlagsCount

        '-add HSeparator2
        Panel_Content.Height += HSeparator2.Height
        'V-Update Group  Height
        mExpandedHeight = Panel_Content.Height
        ' Keeps the separator at index 0, which DeleteItemControls checks for so that it can skip
        ' it.
        HSeparator2.BringToFront()
        ' Reapplies the state so that the control takes the newly computed expanded height.
        Me.IsCollapsed = mIsCollapsed
    End Sub

    Public Overrides Sub Refresh()
        FillGroup()
        MyBase.Refresh()
    End Sub

    Private Sub ResourceCheck(sender As Object, e As EventArgs)
        If Not mSpecialist Is Nothing Then
            If Not mSpecialist.Station Is Nothing Then
                ' The checkbox Tag holds the flag Id, so the new checked value is stored against
                ' that flag. LabelState is not recounted until the next fill.
                mSpecialist.Station.SecondaryUsed(sender.Tag) = sender.Checked
            End If
        End If
    End Sub

    'supprimer les enfants directs de type itemcontrol
    Private Sub DeleteItemControls()
        mExpandedHeight = mCollapsedHeight
        ' Each pass removes the front child, or the second one if the front is the separator. With
        ' a separator and three checkboxes, three passes remove the checkboxes and the fourth
        ' finds only the separator and skips.
        For lIndex As Integer = 1 To Panel_Content.Controls.Count
            Dim lChild As Control = Me.Panel_Content.Controls.Item(0)
            If TypeOf lChild Is HSeparator Then
                If Not Panel_Content.Controls.Count > 1 Then Continue For
                lChild = Me.Panel_Content.Controls.Item(1)
            End If
            DeleteItemSubControl(lChild)
            Me.Panel_Content.Controls.Remove(lChild)
            lChild.Dispose()
        Next
    End Sub

    Private Sub DeleteItemSubControl(c As Control)
        If c.Controls.Count > 0 Then
            ' Depth-first, so that descendants are disposed before their parent.
            For Each lChild As Control In c.Controls
                DeleteItemSubControl(lChild)
                Me.Controls.Remove(lChild)
                lChild.Dispose()
            Next
        End If
    End Sub

    Private Sub GroupScroll()
        Dim VRAI As Boolean = True
        Select Case mIsCollapsed
            Case VRAI
                Me.Height = mCollapsedHeight
            Case Else
                Me.Height = mCollapsedHeight + mExpandedHeight
        End Select
    End Sub

    Private Sub PictureState_Click(sender As Object, e As EventArgs) Handles PictureState.Click
        ' Toggles the field directly and shows the hover icon, since the pointer is over the icon
        ' when it is clicked.
        mIsCollapsed = Not mIsCollapsed
        PictureState_MouseEnter(PictureState, New System.EventArgs)
        GroupScroll()
    End Sub

    Private Sub PictureState_MouseEnter(sender As Object, e As EventArgs) Handles PictureState.MouseEnter
        Dim VRAI As Boolean = True
        Select Case mIsCollapsed
            Case VRAI
                PictureState.Image = My.Resources.panel_collapsed_over
            Case Else
                PictureState.Image = My.Resources.panel_expanded_over
        End Select
    End Sub

    Private Sub PictureState_MouseLeave(sender As Object, e As EventArgs) Handles PictureState.MouseLeave
        Dim VRAI As Boolean = True
        Select Case mIsCollapsed
            Case VRAI
                PictureState.Image = My.Resources.panel_collapsed
            Case Else
                PictureState.Image = My.Resources.panel_expanded
        End Select
    End Sub

    Private Sub Me_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        ' Any outside resize is immediately replaced by the height that the current state calls
        ' for.
        GroupScroll()
    End Sub

End Class
