#Region " xr_sequence "

''' <summary>
''' xr_sequence - Datencontainer für Sequenzen
''' </summary>
''' <remarks></remarks>
Public Class xr_sequence

#Region " Lokale Variable "

  Private mId As String
  ''' <summary>
  ''' Stage list, kept in insertion order; Name and Item below rely on that order, so the first
  ''' stage added decides the sequence's name.
  ''' </summary>
  Private mStages As New Collection

#End Region

#Region " Eigenschaften "

  Public Property Id() As String
    Get
      Return mId
    End Get
    Set(ByVal value As String)
      mId = value
    End Set
  End Property

  Public ReadOnly Property Name() As String
    Get
      ' An empty sequence has no stage to take a name from, so a fixed placeholder text is
      ' returned.
      If mStages.Count > 0 Then
        Return mStages.Item(1).Name
      Else
        Return "*неизвестный*"
      End If
    End Get
  End Property

  Public ReadOnly Property Stages() As Collection
    Get
      Return mStages
    End Get
  End Property

  ''' <summary>
  ''' Linear, case-sensitive search by stage id; it returns the first match, and Nothing when no
  ''' stage has that id.
  ''' </summary>
  Default Public ReadOnly Property Item(ByVal StageId As String) As xr_stage

    Get
      For Each myStage As xr_stage In mStages
        If myStage.Id = StageId Then
          Return myStage
        End If
      Next

      Return Nothing
    End Get

  End Property

#End Region

#Region " Methoden "

  ''' <summary>
  ''' New - xr_sequence class initialisierung
  ''' </summary>
  ''' <remarks></remarks>
  Public Sub New()
    ' nichts tun
  End Sub

#End Region

End Class

#End Region

#Region " xr_stage "

''' <summary>
''' xr_stage - Datencontainer für Stufen in Stationen
''' </summary>
''' <remarks></remarks>
Public Class xr_stage

#Region " Lokale Variable "

  Private mId As String
  Private mComponents As New Collection
  Private mGroup As String
  ''' <summary>
  ''' Back-reference to the owning sequence; it stays Nothing until the station's Init_Components
  ''' sets it.
  ''' </summary>
  Private mSequence As xr_sequence

  Public CheckBox As System.Windows.Forms.CheckBox

#End Region

#Region " Eigenschaften "

  Public Property Id() As String
    Get
      Return mId
    End Get
    Set(ByVal Value As String)
      mId = Value
    End Set
  End Property

  Public ReadOnly Property Name() As String
    Get
      ' The default is localized first and then kept unless a defense stage holds a radar
      ' component, which replaces it.
      Dim DefaultName As String = xr.Get_Lang("{1001,1310}")
      For Each MyComponent As xr_component In mComponents
        ' The group is the same on every pass, so the loop only checks components for that one
        ' case. For default and production stages, the first component with productions names the
        ' stage. For defense stages, the loop continues through all components. For storage
        ' stages, any component present yields the fixed storage text. A stage with no components
        ' always returns the default.
        Select Case mGroup
          Case "default", "production"
            If MyComponent.Productions.Count > 0 Then
              Return xr.Get_Lang(MyComponent.Name)
            End If
          Case "defense"
            If MyComponent.ComponentClass = "radar" Then
              DefaultName = xr.Get_Lang("{1001,1706}")
            End If
          Case "storage"
            Return xr.Get_Lang("{20107,6101}")
        End Select
      Next
      Return DefaultName
    End Get
  End Property

  Public Property Sequence() As xr_sequence
    Get
      Return mSequence
    End Get
    Set(ByVal Value As xr_sequence)
      mSequence = Value
    End Set
  End Property

  Public ReadOnly Property Components() As Collection
    Get
      Return mComponents
    End Get
  End Property

  Default Public ReadOnly Property Item(ByVal Key As String) As xr_component
    Get
      ' mComponents is created with the object, so this guard only matters if it is ever cleared
      ' elsewhere.
      If Not mComponents Is Nothing Then
        For Each MyComponent As xr_component In mComponents
          ' Matching on Connection is case-sensitive here, unlike the station's SearchConnection,
          ' which compares lower-cased values.
          If MyComponent.Connection = Key Then
            Return MyComponent
          End If
        Next
      End If
      Return Nothing
    End Get
  End Property

  Default Public ReadOnly Property Item(ByVal Index As Integer) As xr_component
    Get
      ' Collection indexes are 1-based; an index outside 1..Count raises an error rather than
      ' returning Nothing.
      Return mComponents.Item(Index)
    End Get

  End Property


  ''' <summary>
  ''' Sums the primary resources of each component's "default" resource set into one entry per ware,
  ''' keyed by ware id. For example, two components needing 5 and 3 of the same ware give one entry
  ''' with amount 8. Entries with an amount of zero or less are neither created nor added.
  ''' </summary>
  Public ReadOnly Property PrimaryResources() As Collection

    Get
      Dim Result As New Collection
      Dim Match As Boolean = False
      For Each myComponent As xr_component In mComponents

        With myComponent.Resource
          For Each myResource As xr_ware_resource In .Item("default").Primary
            ' A linear scan decides whether the ware already has an entry; a new entry carries
            ' only the ware id, and its amount comes from the addition below.
            Match = False
            For Each myCheckResource As xr_ware_resource In Result
              If myCheckResource.Ware = myResource.Ware Then
                Match = True
                Exit For
              End If
            Next

            If (Not Match) And (myResource.Amount > 0) Then
              Dim tempRes As New xr_ware_resource
              tempRes.Ware = myResource.Ware
              Result.Add(tempRes, myResource.Ware)
            End If

            ' Reached for both new and existing entries, so the first occurrence's amount is
            ' counted exactly once.
            If myResource.Amount > 0 Then Result.Item(myResource.Ware).amount += myResource.Amount

          Next
        End With

      Next

      Return Result

    End Get

  End Property

  ''' <summary>
  ''' Same aggregation as PrimaryResources, but it reads each component's Upgrades list, so each
  ''' ware's upgrade amounts are summed across the stage.
  ''' </summary>
  Public ReadOnly Property SecondaryResources() As Collection

    Get
      Dim Result As New Collection
      Dim Match As Boolean = False
      For Each mycomponent As xr_component In mComponents

        With mycomponent
          For Each myResource As xr_ware_resource In .Upgrades
            Match = False
            For Each myCheckResource As xr_ware_resource In Result
              If myCheckResource.Ware = myResource.Ware Then
                Match = True
                Exit For
              End If
            Next

            If (Not Match) And (myResource.Amount > 0) Then
              Dim tempRes As New xr_ware_resource
              tempRes.Ware = myResource.Ware
              Result.Add(tempRes, myResource.Ware)
            End If

            If myResource.Amount > 0 Then Result.Item(myResource.Ware).amount += myResource.Amount

          Next
        End With

      Next

      Return Result

    End Get

  End Property

  ''' <summary>
  ''' Group selects the naming rule in Name; values other than "default", "production", "defense"
  ''' and "storage" leave the default name.
  ''' </summary>
  Public Property Group As String
    Get
      Return mGroup
    End Get
    Set(ByVal value As String)
      mGroup = value
    End Set
  End Property

#End Region

#Region " Methods "

  Public Sub New()
  End Sub

#End Region

End Class

#End Region
