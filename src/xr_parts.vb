''' <summary>
''' Three plain data holders describe station or ship parts: missile turrets, shield generators and
''' turrets. Each stores an id, name, description, part class and hull value, plus its own figures:
''' capacity and rotation speed for missile turrets, recharge, rate and delay for shield generators,
''' and rotation speed for turrets. The classes share this shape but not a base type, so code that
''' handles all three must treat each class on its own. Amount is a public field that starts at 1
''' for each new part. No property validates or converts its value; each one only stores what it is
''' given.
''' </summary>
Public Class xr_part_missileturret

  Private mId As String
  Private mName As String
  Private mDescription As String
  Private mHull As Long
  Private mCapacity As Integer
  Private mRotationSpeed As Integer
  Private mPartClass As String

  Public Amount As Integer = 1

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

  Public Property Description() As String
    Get
      Return mDescription
    End Get
    Set(ByVal Value As String)
      mDescription = Value
    End Set
  End Property

  Public Property PartClass() As String
    Get
      Return mPartClass
    End Get
    Set(ByVal Value As String)
      mPartClass = Value
    End Set
  End Property

  Public Property Hull() As Long
    Get
      Return mHull
    End Get
    Set(ByVal Value As Long)
      mHull = Value
    End Set
  End Property

  Public Property Capacity() As Integer
    Get
      Return mCapacity
    End Get
    Set(ByVal Value As Integer)
      mCapacity = Value
    End Set
  End Property

  Public Property RotationSpeed() As Integer
    Get
      Return mRotationSpeed
    End Get
    Set(ByVal Value As Integer)
      mRotationSpeed = Value
    End Set
  End Property

End Class

Public Class xr_part_shieldgenerator

  Private mId As String
  Private mName As String
  Private mDescription As String
  Private mHull As Long
  Private mRecharge As Long
  Private mRate As Long
  Private mDelay As Integer
  Private mPartClass As String

  Public Amount As Integer = 1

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

  Public Property Description() As String
    Get
      Return mDescription
    End Get
    Set(ByVal Value As String)
      mDescription = Value
    End Set
  End Property

  Public Property PartClass() As String
    Get
      Return mPartClass
    End Get
    Set(ByVal Value As String)
      mPartClass = Value
    End Set
  End Property

  Public Property Hull() As Long
    Get
      Return mHull
    End Get
    Set(ByVal Value As Long)
      mHull = Value
    End Set
  End Property

  Public Property Recharge() As Long
    Get
      Return mRecharge
    End Get
    Set(ByVal Value As Long)
      mRecharge = Value
    End Set
  End Property

  Public Property Rate() As Long
    Get
      Return mRate
    End Get
    Set(ByVal Value As Long)
      mRate = Value
    End Set
  End Property

  Public Property Delay() As Integer
    Get
      Return mDelay
    End Get
    Set(ByVal Value As Integer)
      mDelay = Value
    End Set
  End Property

End Class

Public Class xr_part_turret

  Private mId As String
  Private mName As String
  Private mDescription As String
  Private mHull As Long
  Private mRotationSpeed As Integer
  Private mPartClass As String

  Public Amount As Integer = 1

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

  Public Property Description() As String
    Get
      Return mDescription
    End Get
    Set(ByVal Value As String)
      mDescription = Value
    End Set
  End Property

  Public Property PartClass() As String
    Get
      Return mPartClass
    End Get
    Set(ByVal Value As String)
      mPartClass = Value
    End Set
  End Property

  Public Property Hull() As Long
    Get
      Return mHull
    End Get
    Set(ByVal Value As Long)
      mHull = Value
    End Set
  End Property

  Public Property RotationSpeed() As Integer
    Get
      Return mRotationSpeed
    End Get
    Set(ByVal Value As Integer)
      mRotationSpeed = Value
    End Set
  End Property

End Class
