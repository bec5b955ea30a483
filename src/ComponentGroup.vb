''' <summary>
''' A collapsible group control that shows a caption row and, when expanded, a stack of
''' ComponentItem child controls built from a Collection. Assigning ComponentsCollection either
''' updates the amounts of the existing items, when the new collection lists the same ids in the
''' same order, or rebuilds the items and adds their heights to the expanded height. The IsCollapsed
''' setter, a click on the state picture and every Resize all go through GroupScroll, which sets
''' Height from the stored collapsed or expanded value and shows or hides the caption's column
''' labels.
''' </summary>
Public Class ComponentGroup

#Region "Member Variables"
    Private mIsCollapsed As Boolean
    Private mExpandedHeight As Integer = 0
    ''' <summary>
    ''' Height of the caption alone, fixed in the constructor. mExpandedHeight starts from this
    ''' value and grows by each item's height.
    ''' </summary>
    Private mCollapsedHeight As Integer = 0
    Private mComponents As Collection = Nothing
    ''' <summary>
    ''' Each item control is named this prefix plus its id, and UpdateItemControls finds the item
    ''' again by that name.
    ''' </summary>
    Private mItemNamePrefix As String = "component_item_"
#End Region

    ''' <summary>
    ''' Создаёт новый компонент
    ''' </summary>
    Public Sub New()

        InitializeComponent()

        Dim bold_font As Font, char_size As SizeF

        Me.Font = System.Drawing.SystemFonts.DialogFont
        bold_font = New Drawing.Font(Me.Font, FontStyle.Bold)

        Dim g As Graphics = Me.CreateGraphics
        ' Eighteen zeros in the dialog font set the caption height and the column widths. For
        ' example, a width of 126 gives amount and parameter columns of 126 / 1.4 = 90 pixels.
        char_size = g.MeasureString(New String("0"c, 18), Me.Font)
        g.Dispose()

        PictureState.Width = My.Resources.panel_collapsed.Width
        PanelCaption.Height = char_size.Height + 5
        HSeparator1.LeftPadding = PanelCaption.Padding.Left
        LabelSpacer.Width = char_size.Width
        LabelCaption.Font = bold_font
        LabelParameter.Width = char_size.Width / 1.4
        LabelAmount.Width = char_size.Width / 1.4

        ' Computed before any items exist, so collapsed and expanded heights start out equal.
        mCollapsedHeight = PanelCaption.Height + Me.Padding.Top + HSeparator1.Height
        mExpandedHeight = mCollapsedHeight
        ' Goes through the setter, so the initial picture image and Height are applied here.
        IsCollapsed = False

        char_size = Nothing


    End Sub
    'Метод New

#Region "Properties"
    ''' <summary>
    ''' Отображает или скрывает содержимое группы. Если группа свёрнута, то будет отображаться только заголовок
    ''' </summary>
    Public Property IsCollapsed() As Boolean

        Get
            Return mIsCollapsed
        End Get

        Set(ByVal Value As Boolean)

            mIsCollapsed = Value

            ' Calls the leave handler directly to show the non-hover image for the new state.
            PictureState_MouseLeave(PictureState, New EventArgs)
            GroupScroll()

        End Set

    End Property
    'Свойство IsCollapsed

    ''' <summary>
    ''' Возвращает или задаёт содержимое
    ''' </summary>
    Public Property ComponentsCollection() As Collection

        Get
            Return mComponents
        End Get

        Set(ByVal Value As Collection)

            ' Same ids in the same order means only the amounts change, so item controls are kept.
            ' Assigning Nothing stores Nothing and leaves the existing item controls in place.
            If IsEqualsCollections(mComponents, Value) Then
                mComponents = Value
                UpdateItemControls()
            Else
                mComponents = Value
                If Not IsNothing(mComponents) Then FillBalanceGroup()
            End If

        End Set

    End Property
    'Свойство ComponentsCollection

    Private Function IsEqualsCollections(ByVal ColA As Collection, ByVal ColB As Collection) As Boolean

        Dim Result As Boolean = True

        ' A Nothing on either side counts as not equal, which forces the rebuild branch.
        If IsNothing(ColA) Or IsNothing(ColB) Then Return False

        If ColA.Count = ColB.Count Then

            For i As Integer = 1 To ColA.Count

                Dim obj_A_Flag As Integer = 0
                Dim obj_A As Object = ColA.Item(i)
                ' Flag 1 marks an xr_component_part compared by its own Id. Any other object is
                ' compared through late-bound .Component.Id. The loop keeps running after a
                ' mismatch, and Result stays False.
                If TypeOf (obj_A) Is xr_component_part Then obj_A_Flag = 1

                Dim obj_B_Flag As Integer = 0
                Dim obj_B As Object = ColB.Item(i)
                If TypeOf (obj_B) Is xr_component_part Then obj_B_Flag = 1

                If obj_A_Flag = obj_B_Flag Then
                    If obj_A_Flag = 0 Then  'unit_part
                        If obj_A.Component.Id <> obj_B.Component.Id Then Result = False
                    Else                    'part_part
                        If obj_A.Id <> obj_B.Id Then Result = False
                    End If
                Else
                    Result = False
                End If

            Next

        Else
            Result = False
        End If

        Return Result

    End Function
    'Метод IsEqualsCollections

#End Region

#Region "Methods"
    ''' <summary>
    ''' Relies on the equality check having confirmed that every id already has an item control.
    ''' </summary>
    Private Sub UpdateItemControls()

        For Each obj As Object In mComponents

            Dim Id As String = ""

            If TypeOf (obj) Is user_component Then
                Id = obj.Component.Id
            ElseIf TypeOf (obj) Is xr_component_part Then
                Id = obj.Id
            End If

            CType(Me.Controls.Item(mItemNamePrefix & Id), ComponentItem).Amount = obj.Amount

        Next

    End Sub
    'Метод UpdateItemControls

    Private Sub FillBalanceGroup()

        ' Collapses while items are rebuilt, then restores the caller's state. Reassigning
        ' IsCollapsed at the end makes GroupScroll apply the new expanded height.
        Dim enable_ = IsCollapsed

        IsCollapsed = True
        DeleteItemControls()

        'Заменить компоненты новыми
        For Each obj As Object In mComponents

            Dim Item As ComponentItem = Nothing

            If TypeOf (obj) Is user_component Then
                Item = New ComponentItem With {.Name = mItemNamePrefix & obj.Component.Id, _
                                               .Amount = obj.Amount, _
                                               .Component = obj.Component, _
                                               .Dock = DockStyle.Top}
            ElseIf TypeOf (obj) Is xr_component_part Then
                Item = New ComponentItem With {.Name = mItemNamePrefix & obj.Id, _
                                               .Amount = obj.Amount, _
                                               .Component = obj, _
                                               .Dock = DockStyle.Top}
            End If

            Me.Controls.Add(Item)
            With Item
                ' For top-docked controls, BringToFront docks each new item below the ones already
                ' placed, so items appear in collection order.
                .BringToFront()
                mExpandedHeight += .Height
            End With

        Next

        IsCollapsed = enable_

    End Sub
    'Метод FillBalanceGroup

    Private Sub DeleteItemControls()

        ' Item heights are dropped here and added back as FillBalanceGroup creates new items.
        mExpandedHeight = mCollapsedHeight
        For i As Integer = 1 To Controls.Count
            Dim c = Controls(0)
            If TypeOf (c) Is ComponentItem Then
                Controls.Remove(c)
                c.Dispose()
            End If
        Next

    End Sub
    'Метод DeleteItemControls

    Private Sub GroupScroll()

        ' Select Case True runs the first branch whose condition is true.
        Select Case True

            Case mIsCollapsed = True

                Me.Height = mCollapsedHeight

            Case mIsCollapsed = False

                Me.Height = mExpandedHeight

        End Select

        ' The column labels show only when expanded, so a collapsed group displays just the
        ' caption and the state picture.
        VSeparator3.Visible = Not mIsCollapsed
        LabelAmount.Visible = Not mIsCollapsed
        VSeparator2.Visible = Not mIsCollapsed
        LabelParameter.Visible = Not mIsCollapsed
        VSeparator1.Visible = Not mIsCollapsed
        LabelSpacer.Visible = Not mIsCollapsed

    End Sub
    'Метод GroupScroll

#End Region

#Region "Events"
    Private Sub PictureState_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureState.Click

        ' Writes the field directly rather than the property. The hover image is chosen because
        ' the pointer is over the picture when it is clicked.
        mIsCollapsed = Not mIsCollapsed

        PictureState_MouseEnter(PictureState, New EventArgs)
        GroupScroll()

    End Sub
    'Событие PictureState_Click

    Private Sub PictureState_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureState.MouseEnter

        Select Case True

            Case mIsCollapsed = True

                PictureState.Image = My.Resources.panel_collapsed_over

            Case mIsCollapsed = False

                PictureState.Image = My.Resources.panel_expanded_over

        End Select

    End Sub
    'Событие PictureState_MouseEnter

    Private Sub PictureState_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureState.MouseLeave

        Select Case True

            Case mIsCollapsed = True

                PictureState.Image = My.Resources.panel_collapsed

            Case mIsCollapsed = False

                PictureState.Image = My.Resources.panel_expanded

        End Select

    End Sub
    'Событие PictureState_MouseLeave

    Private Sub BalanceGroup_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize

        ' Any resize from outside snaps the height back to the stored collapsed or expanded value.
        GroupScroll()

    End Sub
    'Событие BalanceGroup_Resize

#End Region

End Class
'Класс ComponentGroup
