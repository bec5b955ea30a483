''' <summary>
''' Панель отображения информации о транспортных отсеках или хранилищах товаров
''' </summary>
Public Class StorageReserveGroup

#Region "Variables Declaration"

    Private mIsCollapsed As Boolean = False
    Private mExpandedHeight As Integer = 0
    Private mCollapsedHeight As Integer = 0
    Private mTextHeight As Integer = 0

    Private mStorage As user_station_storage = Nothing
    Private mDefault As Boolean = False

#End Region

#Region "Constructor"

    Public Sub New()

        ' Этот вызов является обязательным для конструктора форм Windows Forms.
        InitializeComponent()

        ' Добавьте все инициализирующие действия после вызова InitializeComponent().
        Me.Font = SystemFonts.DialogFont
        Dim fBold As New Font(Me.Font, FontStyle.Bold)

        ' Считаем размеры главного надписи для выставления пользовательского интерфейса
        Dim objG As Graphics = Me.CreateGraphics
        ' Eighteen zeros serve as the width template for both number columns and the height of the
        ' header row.
        Dim stringToMeasure As New String("0"c, 18)
        Dim stringSize As SizeF = objG.MeasureString(stringToMeasure, Me.Font)
        objG.Dispose()

        ' Задаем общие размеры контролов (отступов)
        Me.PictureState.Width = My.Resources.panel_collapsed.Width
        ' Measured Single height plus 5 is rounded to Integer, e.g. 13.8 + 5 gives 19.
        Me.PanelCaption.Height = stringSize.Height + 5
        mTextHeight = Me.PanelCaption.Height

        Me.HSeparator1.LeftPadding = Me.PanelCaption.Padding.Left
        Me.LabelReserve.Width = stringSize.Width
        Me.LabelAmount.Width = stringSize.Width

        ' Выставляем в надписях жирный шрифт
        Me.LabelCaption.Font = fBold
        ' Caption starts without the icon; only IsDefault = True shows it.
        Me.LabelCaption.Image = Nothing

        ' Считаем высоту панели
        mCollapsedHeight = Me.PanelCaption.Height + Me.Padding.Top + Me.HSeparator1.Height
        ' Until wares are added, expanding shows nothing beyond the header.
        mExpandedHeight = mCollapsedHeight

        ' Выставляем размер и состояние панелей
        Me.IsCollapsed = True

        ' Отпускаем
        stringSize = Nothing

    End Sub

#End Region

#Region "Property Accessors"

    ''' <summary>
    ''' Возвращает или задает значение, показывающее, свернута ли панель
    ''' </summary>
    Public Property IsCollapsed() As Boolean
        Get
            Return mIsCollapsed
        End Get
        Set(ByVal value As Boolean)
            'Сохраняем значение состояния группы
            mIsCollapsed = value

            'Обновляем состояние стрелки
            Me.PictureState_MouseLeave(Me.PictureState, New EventArgs)
            'Сдвигаем всю панель вверх
            GroupScroll()
        End Set
    End Property

    ''' <summary>
    ''' Возвращает или задает значение, показывающее, пустой ли данный транспорт или хранилище
    ''' </summary>
    Public Property IsDefault() As Boolean
        Get
            Return mDefault
        End Get
        Set(ByVal value As Boolean)
            mDefault = value
            If mDefault Then
                ' Index 0 is the only image in ImageList1.
                Me.LabelCaption.Image = Me.ImageList1.Images(0)
            Else
                Me.LabelCaption.Image = Nothing
            End If
        End Set
    End Property

    ''' <summary>
    ''' Возвращает или задает хранилище, чьё содержимое выводится в данном контроле
    ''' </summary>
    Public Property Storage() As user_station_storage
        Get
            Return mStorage
        End Get
        Set(ByVal value As user_station_storage)
            ' Задаем и выставляем значение
            mStorage = value
            ' Nothing leaves the previous labels and wares on screen.
            If mStorage IsNot Nothing Then
                ' Выставляем текст в надписи. 
                ' Выставляем жирный шрифт
                Dim fBold As New Font(Me.Font, FontStyle.Bold)
                ' Задаем цвет
                Dim cItemColor As Color = GetStorageColor(mStorage.Type)
                Me.LabelCaption.Text = GetStorageTypeName(mStorage.Type)
                Me.LabelCaption.ForeColor = cItemColor
                Me.LabelCaption.Font = fBold

                ' Выставляем объем
                Me.LabelAmount.Text = Format(mStorage.Volume, "### ### ### ###") + " m³"
                Me.LabelAmount.ForeColor = cItemColor
                Me.LabelAmount.Font = fBold

                ' Выставляем текущую загрузку
                If mStorage.LoadingFactor = 0D Then
                    ' "###%" scales by 100 and prints no digit for zero (0.45 gives "45%", 0 gives
                    ' only "%"), so zero is written out explicitly.
                    Me.LabelReserve.Text = "0%"
                Else
                    Me.LabelReserve.Text = Format(mStorage.LoadingFactor, "###%")
                End If
                Me.LabelReserve.ForeColor = cItemColor
                Me.LabelReserve.Font = fBold

                ' Отпускаем

                ' Выставляем содержимое
                FillWareReserve()
            End If
        End Set
    End Property

#End Region

#Region "Subs Declaration"

    ''' <summary>
    ''' Заполняет панель содержимого товарами хранилища
    ''' </summary>
    Private Sub FillWareReserve()

        If mStorage IsNot Nothing Then

            ' The group is collapsed while rebuilding and then restored. Restoring reapplies the
            ' height with the freshly computed mExpandedHeight, so an open group grows or shrinks
            ' to fit the new wares.
            Dim bIsCollapsed As Boolean = Me.IsCollapsed

            ' Сворачиваем группу и выставляем высоту вернеей панели
            Me.IsCollapsed = True
            ' Удаляем старые контролы
            DeleteItemControls()
            ' Задаем отступ
            mExpandedHeight = mCollapsedHeight

            ' Выставляем полноту отсеков и грузов.
            Dim iOverallHeight As Integer = 0
            For Each ware As user_storage_ware In mStorage.Wares
                Dim usrItem As New WareReserveItem With {.Dock = DockStyle.Top}
                Me.Panel_Content.Controls.Add(usrItem)
                usrItem.WareReserve = ware
                ' Docked controls are laid out from the back of the z-order. Bringing each new
                ' item to the front puts it below the earlier ones, so wares appear top to bottom
                ' in list order.
                usrItem.BringToFront()
                ' Height is read after WareReserve is assigned, so it reflects the filled item.
                iOverallHeight += usrItem.Height
            Next ware

            ' Задаем размеры (устанавливая и задавая отступы для хорошего отображения)
            Me.Panel_Content.Height = iOverallHeight
            ' Expanded height is the header height plus every item's height, e.g. 3 items of 20 px
            ' add 60.
            mExpandedHeight += iOverallHeight
            ' Показываем панели
            Me.Panel_Content.Show()

            ' Задаем предыдущее значение размера
            Me.IsCollapsed = bIsCollapsed

        End If

    End Sub

    ''' <summary>
    ''' Удаляет все контролы, расположенные на панели
    ''' </summary>
    Private Sub DeleteItemControls()
        ' Удаляем отступ
        mExpandedHeight = mCollapsedHeight
        If Me.Panel_Content.Controls.Count Then
            For i As Integer = 1 To Me.Panel_Content.Controls.Count
                ' Always take item 0, because each removal shifts the rest down. The loop bound is
                ' read once at the start, so it runs once per original child, and each removed
                ' child is disposed here.
                Dim e As Control = Me.Panel_Content.Controls.Item(0)
                Me.Panel_Content.Controls.Remove(e)
                e.Dispose()
            Next i
        End If
    End Sub

    ''' <summary>
    ''' Производит сдвиг группы
    ''' </summary>
    Private Sub GroupScroll()
        ' Производим сдвиг всей колонки
        Select Case mIsCollapsed
            ' Setting Height raises Resize, which calls back into GroupScroll. The second pass
            ' sets the same height, and WinForms raises no Resize for an unchanged size, so the
            ' recursion stops. GroupScrollChanged can still fire twice for one change.
            Case True : Me.Height = mCollapsedHeight + Me.Padding.Top
            Case False : Me.Height = mExpandedHeight + Me.Padding.Top
        End Select
        ' Производим сдвиг групп
        RaiseEvent GroupScrollChanged()
    End Sub

    Private Sub Me_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        'Передвигаем группы
        Me.GroupScroll()
    End Sub

    Private Sub PictureState_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureState.Click
        'Изменяем состояние сворачиваемости группы
        mIsCollapsed = Not mIsCollapsed
        'Обновляем состояние стрелки
        Me.PictureState_MouseEnter(Me.PictureState, New EventArgs)
        'Сдвигаем всю панель вверх
        Me.GroupScroll()
    End Sub

    Private Sub PictureState_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureState.MouseEnter
        'Проверяем, находится ли курсор на стрелке
        Select Case mIsCollapsed
            ' The cursor is over the arrow after a click, so the hover image is shown.
            Case True : Me.PictureState.Image = My.Resources.panel_collapsed_over
            Case False : Me.PictureState.Image = My.Resources.panel_expanded_over
        End Select
    End Sub

    Private Sub PictureState_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureState.MouseLeave
        'Проверяем, находится ли курсор на стрелке
        Select Case mIsCollapsed
            Case True : Me.PictureState.Image = My.Resources.panel_collapsed
            Case False : Me.PictureState.Image = My.Resources.panel_expanded
        End Select
    End Sub

    ''' <summary>
    ''' Вызывается при изменении размера группы
    ''' </summary>
    Public Event GroupScrollChanged()

#End Region

End Class
