''' <summary>
''' Склад станции
''' </summary>
Public Class user_storage
    ''' <summary>
    ''' Must be set before Connection, Volume, CargoType, CargoName or Name is called; each of
    ''' these reads it without a null check.
    ''' </summary>
    Public Component As xr_component = Nothing
    Public SequenceId As String = ""
    Public StageIndex As Integer = 0

    ''' <summary>
    ''' Товары, которые числятся на складе.
    ''' </summary>
    ''' <remarks>user_storage_ware</remarks>
    Private mWares As Collection = Nothing
    ''' <summary>
    ''' A value of 0 means the volume has not been computed yet. It is never reset, and Clone
    ''' copies it as it is.
    ''' </summary>
    Private mVolume As Long = 0 'Кеш объёма

    Public Wrecked As Boolean = False 'Уничтожена

    ''' <summary>
    ''' Событие изменения
    ''' </summary>
    Public Event Changed()

    ''' <summary>
    ''' MemberwiseClone also copies the Changed handler list. The clone's list is cleared
    ''' before any ware is re-added, so handlers on the original are not raised.
    ''' </summary>
    Public Function Clone() As user_storage
        'Копируем
        Dim tmp As user_storage = DirectCast(Me.MemberwiseClone(), user_storage)

        'Чистим
        tmp.Wares = Nothing
        tmp.ChangedEvent = Nothing

        'Добавляем товары
        If IsNothing(mWares) = False Then
            ' Reads mWares directly, in its current order, so the Wares getter does not
            ' re-sort the original. Only Id and Amount carry over; Exists, Reserved and
            ' IsProduct start at their defaults.
            For Each ware As user_storage_ware In mWares
                tmp.AddWare(ware.Ware.Id, ware.Amount)
            Next
        End If

        'Возвращаем готовый объект
        Return tmp
    End Function

#Region "Connection"
    ''' <summary>
    ''' Cвязь станции (ID)
    ''' </summary>
    Public ReadOnly Property Connection() As String
        Get
            Return Component.Connection
        End Get
    End Property
#End Region

#Region "mWares"

    ''' <summary>
    ''' Товары, которые числятся на складе, отсортированные по названию.
    ''' </summary>
    Public Property Wares() As Collection
        Get
            'Создаём списки
            If mWares IsNot Nothing Then
                '---Сортируем лист
                Dim wareList As New SortedList(Of String, user_storage_ware)

                ' The sorted names are used only as ordering keys. The rebuilt Collection is
                ' still keyed by Ware.Id.
                Dim wareName As String
                Dim wareNamePlus As String
                Dim premainder As Integer

                For Each war As user_storage_ware In mWares
                    'Если такое название уже есть, добавляем к нему номер
                    wareName = xr.Get_Lang(war.Ware.Name)

                    ' Equal localized names get a numeric suffix so SortedList.Add does not
                    ' throw. For example, a second "Energy Cells" becomes "Energy Cells_1" and
                    ' a third becomes "Energy Cells_2".
                    If wareList.ContainsKey(wareName) = True Then
                        premainder = 1
                        wareNamePlus = wareName
                        Do
                            wareNamePlus = wareName & "_" & premainder
                            premainder += 1
                        Loop While wareList.ContainsKey(wareNamePlus) = True
                        wareName = wareNamePlus
                    End If

                    wareList.Add(wareName, war)
                Next

                '---Создаём новую коллекцию, в соответствии с сортировкой
                mWares = New Collection
                For Each par As KeyValuePair(Of String, user_storage_ware) In wareList
                    mWares.Add(par.Value, par.Value.Ware.Id)
                Next
            End If

            'Выдаём новую коллекцию
            Return mWares
        End Get

        Set(ByVal value As Collection)
            mWares = value
        End Set
    End Property

    ''' <summary>
    ''' Добавляет новый товар
    ''' </summary>
    ''' <param name="wareId">ID товара</param>
    ''' <param name="amount">Кол-во</param>
    Public Sub AddWare(ByVal wareId As String, ByVal amount As Long)
        'Проверяем хорошие ли данные нам подались
        If amount < 0 Then Exit Sub

        'Находим нужный нам товар
        Dim ware As xr_ware = xr.Wares(wareId)
        Dim temp_ware As New user_storage_ware With {.Amount = amount, .Ware = ware}

        If IsNothing(mWares) = True Then mWares = New Collection

        ' Keyed by ware id, so adding an id that is already stored throws instead of summing.
        ' There is at most one entry per ware.
        mWares.Add(temp_ware, wareId)

        RaiseEvent Changed()
    End Sub
#End Region

#Region "Volume"
    ''' <summary>
    ''' Максимальный объём
    ''' </summary>
    Public Function Volume() As Long
        ' Volume is the sum of Cargo over all cargo bays, for example 5000 + 3000 = 8000. A
        ' result of 0 (no parts, or no bays) is not cached, so it is recomputed on every call.
        If mVolume = 0 Then
            If IsNothing(Component.Parts) = False Then
                For Each partObj As Object In Component.Parts
                    If TypeOf partObj Is xr_part_cargobay Then
                        Dim part As xr_part_cargobay = DirectCast(partObj, xr_part_cargobay)
                        mVolume += part.Cargo
                    End If
                Next
            End If

            Return mVolume
        Else
            Return mVolume
        End If
    End Function

    ''' <summary>
    ''' Used volume is Amount times the ware's unit volume, for example 100 × 6 = 600. Entries
    ''' with no Ware count as 0, and an empty store gives 0.
    ''' </summary>
    Public Function FilledVolume() As Long
        Dim tmp As Long = 0

        If IsNothing(mWares) = False Then
            For Each WareElement As user_storage_ware In mWares
                tmp += WareElement.Volume
            Next
        End If

        Return tmp
    End Function
#End Region

#Region "Cargo"
    ''' <summary>
    ''' Only the first cargo bay found is used. The result is "unknown" when there are no parts
    ''' or no bay.
    ''' </summary>
    Public Function CargoType() As String
        If IsNothing(Component.Parts) = False Then
            For Each partObj As Object In Component.Parts
                If TypeOf partObj Is xr_part_cargobay Then
                    Return DirectCast(partObj, xr_part_cargobay).Type
                End If
            Next
        End If

        Return "unknown"
    End Function

    ''' <summary>
    ''' Returns Object because no type is declared. It gives the first bay's type name, or the
    ''' fixed text when there is none.
    ''' </summary>
    Public Function CargoName()
        If IsNothing(Component.Parts) = False Then
            For Each partObj As Object In Component.Parts
                If TypeOf partObj Is xr_part_cargobay Then
                    Return DirectCast(partObj, xr_part_cargobay).GetTypeName
                End If
            Next
        End If

        Return "(не установлен)"
    End Function
#End Region

#Region "Name"
    Public Function Name() As String
        ' SequenceId and StageIndex are joined with no separator. For example, "A" and 2 give
        ' "A2.<localized name>".
        Return SequenceId & StageIndex & "." & xr.Get_Lang(Component.Name)
    End Function
#End Region

    ''' <summary>
    ''' Returns 0 when the ware is absent or the store is empty.
    ''' </summary>
    Public Function GetWareExist(ByVal WareId As String) As Long
        'Ищем количество указанного товара
        Dim tmp As Long = 0

        If mWares IsNot Nothing Then
            For Each war As user_storage_ware In mWares
                If war.Ware.Id = WareId Then tmp += war.Amount
            Next
        End If

        Return tmp
    End Function
End Class

''' <summary>
''' Товар на складе
''' </summary>
Public Class user_storage_ware
    ''' <summary>
    ''' Кол-во товара
    ''' </summary>
    Public Amount As Long = 0 'Кол-во

    ''' <summary>
    ''' Объём товара
    ''' </summary>
    Public ReadOnly Property Volume() As Long
        Get
            ' A ware without a Ware reference takes up no volume.
            If IsNothing(Ware) = False Then
                Return Amount * Ware.Volume
            Else
                Return 0
            End If
        End Get
    End Property

    ''' <summary>
    ''' Кол-во существующего товара
    ''' </summary>
    Public Exists As Long = 0
    Public Reserved As Long = 0

    ''' <summary>
    ''' Товар
    ''' </summary>
    Public Ware As xr_ware = Nothing

    ''' <summary>
    ''' Является товаром, который производится заводом, и должен назначаться на продажу.
    ''' </summary>
    Public IsProduct As Boolean = False
End Class
