''' <summary>
'''   Enthält Informationen oder Dateigrößen von Teilen von bin oder xml-Dateien
'''   
''' </summary>
'''
Public Class xr_file_XML

#Region " Eigenschaften "

  ''' <summary>
  ''' Every value is a plain stored field with no checks; the properties below only read and write
  ''' them, so any consistency between them is up to the caller.
  ''' </summary>
  Private mId As String
  Private mName As String
  Private mPath As String
  Private mStorage As String
  ''' <summary>
  ''' Size and Offset are Long, so they can hold positions beyond the Integer range; nothing here
  ''' checks that they are non-negative or fit inside any file.
  ''' </summary>
  Private mSize As Long
  Private mOffset As Long

  Public Property Id() As String
    Get
      Return mId
    End Get
    Set(ByVal Value As String)
      mId = Value
    End Set
  End Property


  Public Property Name() As String
    Get
      Return mName
    End Get
    Set(ByVal Value As String)
      mName = Value
    End Set
  End Property

  Public Property Path() As String
    Get
      Return mPath
    End Get
    Set(ByVal Value As String)
      mPath = Value
    End Set
  End Property

  Public Property Storage() As String
    Get
      Return mStorage
    End Get
    Set(ByVal Value As String)
      mStorage = Value
    End Set
  End Property

  Public Property Size() As Long
    Get
      Return mSize
    End Get
    Set(ByVal Value As Long)
      mSize = Value
    End Set
  End Property

  Public Property Offset() As Long
    Get
      Return mOffset
    End Get
    Set(ByVal Value As Long)
      mOffset = Value
    End Set
  End Property

#End Region

End Class
