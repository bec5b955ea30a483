''' <summary>
''' Keeps a faction's display names and its relation values toward other factions, keyed by faction
''' id. SetRelation, GetRelation and Relation share the mRelations collection, which is created only
''' when the first nonzero value is stored. SetRelation adds, updates or removes entries,
''' GetRelation returns the raw value, and Relation turns it into a whole-number score. Clone gives
''' the copy its own relation entries.
''' </summary>
Public Class xr_universe_faction
    Public Used As Boolean = True

    Private mId As String
    Public Name As String
    Public Description As String
    Public ShortName As String

    Private mRelations As Collection = Nothing
    Private mRelationLocked As Boolean = False

    Public ReadOnly Property NameUI As String
        Get
            ' Gives Nothing when Name is unset; otherwise it joins both names, each passed through
            ' xr.Get_Lang, in the form Name (ShortName).
            If Name Is Nothing = True Then
                Return Nothing
            Else
                Return xr.Get_Lang(Name) & " " & _
                       "(" & xr.Get_Lang(ShortName) & ")"
            End If
        End Get
    End Property

    Public Property Id As String
        Get
            Return mId
        End Get
        Set(value As String)
            mId = value
            ' Only the id "ownerless" fills in Name and ShortName, both with the same fixed text;
            ' any other id leaves them as they were.
            Select Case mId
                Case "ownerless"
                    Name = "{1001,5202}"
                    ShortName = Name
            End Select
        End Set
    End Property

    Function Clone() As xr_universe_faction
        Dim NewFaction As xr_universe_faction
        ' MemberwiseClone copies fields shallowly, so the clone would still share mRelations;
        ' clearing it and replaying each entry through SetRelation builds a separate collection
        ' with new entry objects.
        NewFaction = MemberwiseClone()

        NewFaction.Relations = Nothing
        If mRelations Is Nothing = False Then
            For Each r As xr_universe_faction_relation In mRelations
                NewFaction.SetRelation(r.Faction, r.Relation)
            Next r
        End If

        Return NewFaction
    End Function

    Public Property Relations As Collection
        Get
            Return mRelations
        End Get
        Set(value As Collection)
            mRelations = value
        End Set
    End Property

    Public Sub SetRelation(ByVal faction As String, _
                           ByVal relation As Single)
        Dim Entry As xr_universe_faction_relation
        If mRelations Is Nothing = False Then
            For Each Entry In mRelations
                If Entry.Faction = faction Then
                    ' A zero value deletes the entry by its faction key instead of storing it, so
                    ' a missing entry and a zero relation read the same; returning right after
                    ' Remove leaves the loop before the changed collection is enumerated again.
                    If relation = 0 Then
                        mRelations.Remove(Entry.Faction)
                    Else
                        Entry.Relation = relation
                    End If
                    Return
                End If
            Next Entry
        End If

        ' The Single converts to True for any nonzero value, so zero for an unknown faction adds
        ' nothing; the faction id is also the collection key, and the loop above keeps a duplicate
        ' key from being added.
        If relation Then
            If mRelations Is Nothing Then
                mRelations = New Collection
            End If
            mRelations.Add(New xr_universe_faction_relation() With {.Faction = faction, _
                                                                    .Relation = relation}, faction)

        End If
    End Sub

    Public Function GetRelation(ByVal faction As String) As Single
        If mRelations Is Nothing = False Then
            For Each Relation As xr_universe_faction_relation In mRelations
                If Relation.Faction = faction Then
                    Return Relation.Relation
                End If
            Next Relation
        End If
        Return 0
    End Function

    ''' <summary>
    ''' Maps the stored value to a signed score. Values within 0.0032 of zero fall into bands of
    ''' width 0.00064, giving 0 to 4 or 0 to -4; larger values use ten times the base-10 log of the
    ''' value times 1000, truncated toward zero. For example, 0.1 gives 20, and an unknown faction
    ''' scores 0.
    ''' </summary>
    Public Function Relation(ByVal faction As String) As Integer
        Dim r2 As Integer = 0

        If mRelations Is Nothing = False Then
            For Each f As xr_universe_faction_relation In mRelations
                If f.Faction = faction Then
                    If f.Relation < 0 Then
                        '(-5dB to -1dB) ^
                        '(-10dB to -5dB) **
                        '(-15dB to -10dB) ^*
                        '(-20dB to -15dB) **
                        '(-25dB to -20dB) *
                        '<= -30dB
                        If f.Relation >= -0.0032 Then
                            Select Case f.Relation
                                Case >= -0.00064, 0
                                    Return 0
                                Case >= -0.00128
                                    Return -1
                                Case >= -0.00192
                                    Return -2
                                Case >= -0.00256
                                    Return -3
                                Case >= -0.0032
                                    Return -4
                                Case -0.032
                                    Return -5
                            End Select
                        End If
                        ' Rounding to five decimals strips the error from widening the Single to
                        ' Double. Single -0.01 widens to just under 0.01 in size, which would make
                        ' the log just under 1 and Fix give -9 instead of -10.
                        Return Fix(-10 * Math.Log10(Math.Round(-f.Relation, 5) * 1000))
                    End If

                    '(+1dB to +5dB) ^
                    '(+5dB to +10dB) **
                    '(+10dB to +15dB) ^*
                    '(+15dB to +20dB) **
                    '(+20dB to +25dB) *
                    '>= +30dB
                    If f.Relation <= 0.0032 Then
                        Select Case f.Relation
                            Case < 0.00064, 0
                                Return 0
                            Case < 0.00128
                                Return 1
                            Case < 0.00192
                                Return 2
                            Case < 0.00256
                                Return 3
                            Case < 0.0032
                                Return 4
                            Case 0.032
                                Return 5
                        End Select
                    End If
                    Return Fix(10 * Math.Log10(Math.Round(f.Relation, 5) * 1000))
                End If
            Next f
        End If

        Return r2
    End Function


    Public Property RelationLocked() As Boolean
        Get
            Return mRelationLocked
        End Get
        Set(value As Boolean)
            mRelationLocked = value
        End Set
    End Property
End Class
