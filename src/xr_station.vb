' Models a station as sequences of stages of components and derives station-wide data from them.
' Once the sequences are filled, Initialize must be called. It first builds the specialist list
' from the effects of each produced ware. It then links each stage back to its sequence and each
' component to its stage, and records the station id on each ware the station produces. Lookups by
' sequence id, index, specialist id or component connection walk these nested collections
' linearly. A separate class keeps an integer value per specialist for one skill.
Imports System.Windows.Forms

''' <summary>
''' Baumaschine für Stationen
''' </summary>
''' <remarks></remarks>
Public Class xr_station

  Public Macro As String = ""

  Private mId As String
  Private mName As String
  Private mDescription As String
  Private mBuilder As String
  Private mSequences As New Collection
  ''' <summary>
  ''' Stays Nothing until Init_Specialists creates it, so both Specialists properties need
  ''' Initialize to have run first.
  ''' </summary>
  Private mSpecialists As Collection

  Public Sub SearchConnection(ByVal Connection As String, _
                              ByRef Sequence As String, _
                              ByRef Stage As Integer)

    If Not IsNothing(mSequences) Then
      For Each MySequence As xr_sequence In mSequences
        If Not IsNothing(MySequence.Stages) Then
          For Each MyStage As xr_stage In MySequence.Stages
            If Not IsNothing(MyStage.Components) Then
              For Each MyComponent As xr_component In MyStage.Components
                ' Comparison is case-insensitive. On the first match both ByRef arguments are set
                ' and the search stops; without a match, the caller's values are left untouched.
                If LCase(MyComponent.Connection) = LCase(Connection) Then
                  Sequence = MySequence.Id
                  ' The stage id is a String and is converted implicitly to Integer, so it must
                  ' hold numeric text.
                  Stage = MyStage.Id
                  Exit Sub
                End If
              Next
            End If
          Next
        End If
      Next
    End If

  End Sub

#Region "Eigenschaften"

  Public Property Id() As String
    Get
      Return mId
    End Get
    Set(ByVal value As String)
      mId = value
    End Set
  End Property

  Public Property Name() As String
    Get
      Return mName
    End Get
    Set(ByVal value As String)
      mName = value
    End Set
  End Property

  Public Property Description() As String
    Get
      Return mDescription
    End Get
    Set(ByVal value As String)
      mDescription = value
    End Set
  End Property

  Public Property Builder() As String
    Get
      Return mBuilder
    End Get
    Set(ByVal Value As String)
      mBuilder = Value
    End Set
  End Property

  Public ReadOnly Property Sequences() As Collection
    Get
      Return mSequences
    End Get
  End Property

  Default Public ReadOnly Property Item(ByVal SequenceId As String) As xr_sequence
    Get
      For Each Sequence As xr_sequence In mSequences
        If Sequence.Id = SequenceId Then
          Return Sequence
        End If
      Next
      Return Nothing
    End Get
  End Property

  Default Public ReadOnly Property Item(ByVal index As Integer) As xr_sequence
    Get
      ' Bounds are checked against the 1-based Collection, so 0, negative or too-large indexes
      ' return Nothing instead of raising an error.
      If index > 0 And index <= mSequences.Count Then
        Return CType(mSequences.Item(index), xr_sequence)
      Else
        Return Nothing
      End If
    End Get
  End Property

  Public ReadOnly Property Specialists() As Collection
    Get
      Return mSpecialists
    End Get
  End Property

  Public ReadOnly Property Specialists(ByVal SpecialistId As String) As xr_specialist
    Get
      ' Linear, case-sensitive search by id; it returns Nothing when no specialist matches.
      For Each Specialist As xr_specialist In mSpecialists
        If Specialist.Id = SpecialistId Then
          Return Specialist
        End If
      Next
      Return Nothing
    End Get
  End Property

#End Region

  Public Sub Initialize()

    Init_Specialists()
    Init_Components()

  End Sub

  Private Sub Init_Components()

    ' Zuordnung der Baustufen, Komponenten und Produktionen

    For Each MySequence As xr_sequence In mSequences
      For Each MyStage As xr_stage In MySequence.Stages
        ' Sets the back-references that code holding only a stage or component uses to reach its
        ' owner.
        MyStage.Sequence = MySequence
        For Each MyComponent As xr_component In MyStage.Components
          MyComponent.Stage = MyStage
          If MyComponent.ComponentClass = "production" Then
            For Each MyProduction As xr_ware_production In MyComponent.Productions
              ' Each production id must exist in the global ware list, because the ware is fetched
              ' by that key and cast directly.
              Dim MyWare As xr_ware = DirectCast(xr.Wares.Item(MyProduction.Id), xr_ware)
              Dim NotAviable As Boolean = False
              ' Scans for the station id first so that calling Initialize again does not register
              ' the station twice on the same ware.
              For Each StationId As String In MyWare.AviableOnStation
                If StationId = Me.Id Then
                  NotAviable = True
                  Exit For
                End If
              Next
              ' A station without an id is never registered on a ware.
              If Not NotAviable And Not IsNothing(Me.Id) Then MyWare.AviableOnStation.Add(Me.Id, Nothing)
            Next
          End If
        Next
      Next
    Next

  End Sub

  '''
  ''' Initialisiert die Liste der Spezialisten
  '''
  Private Sub Init_Specialists()

    Dim MySpecialistId As String = ""
    Dim IsFound As Boolean = False
    Dim MySpecialist As xr_specialist = Nothing
    Dim FoundSpecialist As Boolean

    ' Rebuilt from scratch on each call, so repeated initialization replaces rather than extends
    ' the list.
    mSpecialists = New Collection

    For Each MySequence As xr_sequence In mSequences
      For Each MyStage As xr_stage In MySequence.Stages
        For Each MyComponent As xr_component In MyStage.Components
          For Each MyProduction As xr_ware_production In MyComponent.Productions
            For Each MyEffect As xr_ware_effect In MyProduction.Effects
              ' A ware with an empty specialist skips all of its production's effects, not just
              ' the current one.
              If xr.Wares.Item(MyProduction.Id).Specialist = "" Then Exit For
              ' An effect typed "specialist" (in any case) uses the ware's own specialist id,
              ' while any other type is itself the specialist id. For example, effects
              ' "specialist" and "x" on a ware whose specialist is "s" give entries "s" and "x".
              If LCase(MyEffect.Type) = "specialist" Then
                MySpecialistId = xr.Wares.Item(MyProduction.Id).Specialist
              Else
                MySpecialistId = MyEffect.Type
              End If
              IsFound = False

              ' MySpecialist is the loop variable here, and it is declared outside the loop so
              ' that after Exit For it still refers to the matched specialist used below.
              For Each MySpecialist In mSpecialists
                If MySpecialist.Id = MySpecialistId Then
                  IsFound = True
                  Exit For
                End If
              Next

              If Not IsFound Then
                mSpecialists.Add(New xr_specialist, MySpecialistId)
                ' Re-fetched by key after adding, so MySpecialist points at the new entry rather
                ' than at the last one scanned.
                MySpecialist = mSpecialists.Item(MySpecialistId)
                With MySpecialist
                  .Id = MySpecialistId
                  If LCase(MyEffect.Type) = "specialist" Then
                    .Name = xr.AddInfo.Item(xr.Wares.Item(MyProduction.Id).Specialist).Name
                  Else
                    .Name = xr.AddInfo.Item(MyEffect.Type).name
                  End If
                End With
              End If

              FoundSpecialist = False

              ' Each distinct effect product is stored once per specialist, keyed "eff_" plus the
              ' value.
              For Each MySingleEffect As Single In MySpecialist.Effects
                If MySingleEffect = MyEffect.Product Then
                  FoundSpecialist = True
                  Exit For
                End If
              Next

              If Not FoundSpecialist Then
                MySpecialist.Effects.Add(MyEffect.Product, "eff_" & MyEffect.Product)
              End If

            Next
          Next
        Next
      Next
    Next

  End Sub

  Public Sub New()
    ' das muss leider sein
  End Sub

End Class

Public Class xr_specialist_skill

  Private mId As String = ""
  Private mName As String = ""
  Private mEffects As Collection = Nothing

  ''' <summary>
  ''' One value per specialist id; the Collection key is the same id, so Add would reject a
  ''' duplicate, and AddEffect avoids that by updating instead.
  ''' </summary>
  Private Class skillEffect
    Public Specialist As String
    Public Value As Integer
  End Class

  Public Property Id() As String
    Get
      Return mId
    End Get
    Set(ByVal value As String)
      mId = value
    End Set
  End Property

  Public Property Name() As String
    Get
      ' The stored text is localized on each read, so the setter should receive a language key or
      ' text that Get_Lang accepts.
      Return xr.Get_Lang(mName)
    End Get
    Set(ByVal value As String)
      mName = value
    End Set
  End Property

  Public Sub AddEffect(ByVal specialist As String, ByVal value As Integer)

    ' An empty specialist id is ignored.
    If specialist <> "" Then
      Dim effect As skillEffect = Nothing
      Dim found As Boolean = False

      If mEffects IsNot Nothing Then
        ' The For Each reuses the outer variable, so after Exit For, effect is the matching entry
        ' and can be updated directly.
        For Each effect In mEffects
          If effect.Specialist = specialist Then
            found = True
            Exit For
          End If
        Next
      End If

      If found = True Then
        effect.Value = value
      Else
        ' The collection is created lazily on the first add.
        If mEffects Is Nothing Then mEffects = New Collection
        mEffects.Add(New skillEffect With {.Specialist = specialist, .Value = value}, specialist)
      End If

    End If

  End Sub

  ''' <summary>
  ''' Returns the stored value for the specialist, or 0 when no entry exists, because the function
  ''' then ends without an explicit Return.
  ''' </summary>
  Public Function Effect(ByVal specialist As String) As Integer

    If mEffects IsNot Nothing Then
      For Each eff As skillEffect In mEffects
        If eff.Specialist = specialist Then
          Return eff.Value
        End If
      Next
    End If

  End Function

End Class
