''' <summary>
''' Класс вспомогательного объекта станции
''' </summary>
Public Class xr_component_part

#Region "Переменные"
	Private mName As String
	Private mAmount As Integer
	Private mPartClass As String
	Private mId As String
	''' <summary>
	''' Held as Object, so any value is accepted and callers must cast it before use.
	''' </summary>
	Private mPart As Object
#End Region

#Region "Свойства"
    ''' <summary>
    ''' Идентификатор детали
    ''' </summary>
    ''' <value>Строка (String)</value>
    ''' <returns>Строка (String)</returns>
	Public Property Id() As String
		Get
			Return mId
		End Get
		Set(ByVal value As String)
			' Stored as given. Nothing here ties the id to Name or Part.
			mId = value
		End Set
	End Property
    ''' <summary>
    ''' Название детали в данный момент
    ''' </summary>
    ''' <value>Строка (String)</value>
    ''' <returns>Строка (String)</returns>
	Public Property Name() As String
		Get
			Return mName
		End Get
		Set(ByVal value As String)
			mName = value
		End Set
	End Property
    ''' <summary>
    ''' Класс детали
    ''' </summary>
    ''' <value>Строка (String)</value>
    ''' <returns>Строка (String)</returns>
    ''' <remarks>Доступные классы:
    ''' part_restore - Деталь, после уничтожения может быть восстановлена
    ''' part_destroy -  Деталь, после уничтожения восстановлена быть не может, и объект становится неработоспособным</remarks>
	Public Property PartClass() As String
		Get
			Return mPartClass
		End Get
		Set(ByVal value As String)
			' Any string is stored. It is not checked against the classes listed above.
			mPartClass = value
		End Set
	End Property
    ''' <summary>
    ''' Количество таких деталей
    ''' </summary>
    ''' <value>Целое число (Integer)</value>
    ''' <returns>Целое число (Integer)</returns>
	Public Property Amount() As Integer
		Get
			Return mAmount
		End Get
		Set(ByVal value As Integer)
			' Stored as given. Zero or negative amounts are not rejected here.
			mAmount = value
		End Set
	End Property
    ''' <summary>
    ''' Ссылка на деталь в базе данных
    ''' </summary>
    ''' <value>Объект (Object)</value>
    ''' <returns>Объект (Object)</returns>
    Public Property Part() As Object
        Get
            Return mPart
        End Get
        Set(ByVal value As Object)
            ' Visual Basic names are case-insensitive, so mpart is the mPart field.
            mpart = value
        End Set
    End Property

#End Region

End Class
