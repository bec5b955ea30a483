''' <summary>
''' Represents one specialist at a station, holding an id, integer values per skill and a used flag.
''' Skill values are resolved through xr.NPCSkills: a skill whose Effect for this specialist's id is
''' positive counts as specialized, which gives it a floor and a default value. SkillsFactor
''' combines every listed skill's value with its effect into one multiplier. Setting Used walks the
''' assigned station's sequences and stages and re-initializes any stage that has fabric, then its
''' sequence, then the station. Name and Effects read data keyed by the id, and Effects needs
''' Station to be set first.
''' </summary>
Public Class user_specialist

    Public NPC_Name As String = ""
    Private mId As String
    Private mResources As Collection = Nothing
    Private mUsed As Boolean = False
    Private mStation As user_station = Nothing
    ''' <summary>
    ''' Holds user_specialist_skill items; entries added through SetSkillValue are keyed by skill
    ''' id, and Nothing means no stored values, so SkillValue falls back to its defaults.
    ''' </summary>
    Public Skills As Collection = Nothing
    ''' <summary>
    ''' Floor applied to a stored value of a specialized skill, so a stored 0 is read as 1.
    ''' </summary>
    Private Const minSpecializedSkillValue As Integer = 1
    ''' <summary>
    ''' Value reported for a specialized skill that has no stored entry.
    ''' </summary>
    Private Const startSpecializedSkillValue As Integer = 3


    Public Property Id() As String
        Get
            Return mId
        End Get
        Set(ByVal value As String)
            mId = value
        End Set
    End Property

    ''' <summary>
    ''' Sets mUsed directly, without the station sweep that the Used setter runs.
    ''' </summary>
    Public WriteOnly Property SetUsedValue As Boolean
        Set(ByVal value As Boolean)
            mUsed = value
        End Set
    End Property
    Public Property Used As Boolean
        Get
            ' The "secondaryresource" id always reports used, whatever mUsed holds.
            If mId = "secondaryresource" Then Return True

            Return mUsed
        End Get
        Set(value As Boolean)
            mUsed = value
            'sanity test; if a null fabric asign occured, remove
            If Not mStation Is Nothing Then
                Dim station_changed As Boolean = False
                If Not mStation.Sequences Is Nothing Then
                    For Each ms As user_sequence In mStation.Sequences
                        Dim seq_has_changed As Boolean = False
                        If Not ms.Stages Is Nothing Then
                            For Each st As user_stage In ms.Stages
                                If st.HasFabric Then
                                    st.Initialize(False)
                                    seq_has_changed = True
                                End If
                            Next
                        End If
                        If seq_has_changed Then
                            ms.Initialize(False)
                            station_changed = True
                        End If

                    Next
                End If
                If station_changed Then
                    mStation.Initialize()
                    mStation.HasChanged = True
                End If

            End If
        End Set
    End Property

    Public Property Station As user_station
        Set(value As user_station)
            mStation = value
        End Set
        Get
            Return mStation
        End Get
    End Property
    Public ReadOnly Property Name() As String
        Get
            ' The localized name is cut before the first "(", so "Abc (x)" gives "Abc " with its
            ' trailing space kept.
            Dim result As String = xr.Get_Lang(CType(xr.AddInfo.Item(mId), Object).Name)
            Dim pos As Integer = InStr(result, "(")
            If pos > 0 Then result = Left(result, pos - 1)
            Return result
        End Get
    End Property
    Public ReadOnly Property Effects() As Collection
        Get
            ' Throws if Station was never set, because mStation.Id is read here.
            Dim xrs As xr_station = user.Station_GetById(mStation.Id)
            If Not xrs.Specialists(mId) Is Nothing Then
                Return xrs.Specialists(mId).Effects
            End If
            Return Nothing
        End Get
    End Property

    Public Function Clone() As user_specialist

        ' MemberwiseClone shares the station and resource references with the source, so Skills is
        ' rebuilt below to give the copy its own skill objects. The rebuilt collection has no
        ' keys.
        Dim result As user_specialist = MemberwiseClone()
        result.Skills = Nothing
        If Not Skills Is Nothing Then
            For Each s As user_specialist_skill In Skills
                If result.Skills Is Nothing Then result.Skills = New Collection
                result.Skills.Add(New user_specialist_skill With {.Skill = s.Skill, .Value = s.Value})
            Next
        End If
        Return result
    End Function

    ''' <summary>
    ''' A stored entry wins, but a specialized skill is raised to at least minSpecializedSkillValue.
    ''' With no entry, a specialized skill gives startSpecializedSkillValue (3) and any other skill
    ''' gives 0.
    ''' </summary>
    Public Function SkillValue(ByVal skill As String) As Integer
        If Not Skills Is Nothing Then
            For Each st As user_specialist_skill In Skills
                If st.Skill = skill Then
                    'specialized skills must have at least minSpecializedSkillValue specialist. (except NPC).
                    'minSpecializedSkillValue = 0 then there are NO binvding between the specialist unit
                    'and the specilized skill
                    If IsSpecializedSkill(skill) Then
                        If st.Value < minSpecializedSkillValue Then
                            Return minSpecializedSkillValue
                        End If
                        Return st.Value
                    End If
                    Return st.Value
                End If
            Next
        End If
        If IsSpecializedSkill(skill) Then
            Return startSpecializedSkillValue
        Else
            Return 0
        End If
    End Function
    ''' <summary>
    ''' Only ids listed in xr.NPCSkills are accepted, and other ids are ignored silently. An
    ''' existing entry is updated in place, otherwise a new one is added under the skill id as key.
    ''' </summary>
    Public Sub SetSkillValue(ByVal skill As String, value As Integer)
        'only exisiting skills can be set or added
        If Not xr.NPCSkills Is Nothing Then
            Dim found As Boolean = False
            For Each s As xr_specialist_skill In xr.NPCSkills
                If s.Id = skill Then
                    found = True
                    Exit For
                End If
            Next
            If found Then
                'search for skill and change or add it
                Dim xss As user_specialist_skill = Nothing
                found = False
                If Not Skills Is Nothing Then
                    For Each ss As user_specialist_skill In Skills
                        ' xss tracks the current item, and the found flag guards its use, because
                        ' without a match it is left on the last item.
                        xss = ss
                        If ss.Skill = skill Then
                            found = True
                            Exit For
                        End If
                    Next
                End If
                If found Then
                    'exist change value
                    xss.Value = value
                    Exit Sub
                End If
                If Skills Is Nothing Then Skills = New Collection
                Skills.Add(New user_specialist_skill With {.Skill = skill, .Value = value}, skill)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Sums value times effect over all skills in xr.NPCSkills and divides by 100. For example,
    ''' values 3 and 5 with effects 10 and 20 give (30 + 100) / 100 = 1.3.
    ''' </summary>
    Public Function SkillsFactor() As Single
        Dim skillFactor As Single = 0.0
        Dim skillId As String = ""
        Dim skillValue_ As Integer = 0
        Dim skillEffect As Integer = 0
        ' These two ids skip the skill sum and give a neutral factor of 1.
        If mId = "secondaryresource" Or mId = "sunlight" Then Return 1.0
        If Not xr.NPCSkills Is Nothing Then
            For Each s As xr_specialist_skill In xr.NPCSkills
                skillId = s.Id
                skillValue_ = SkillValue(skillId)
                skillEffect = s.Effect(mId)
                skillFactor += (skillValue_ * skillEffect)
            Next
        End If
        Return skillFactor / 100.0F
    End Function

    ''' <summary>
    ''' True only when the skill appears in xr.NPCSkills and its Effect for this specialist's id is
    ''' above zero. Unknown skills are not specialized.
    ''' </summary>
    Public Function IsSpecializedSkill(ByVal skill As String) As Boolean
        If Not xr.NPCSkills Is Nothing Then
            For Each ss As xr_specialist_skill In xr.NPCSkills
                If ss.Id = skill Then
                    If ss.Effect(mId) > 0 Then
                        Return True
                    End If
                End If
            Next
        End If
        Return False
    End Function

    ''' <summary>
    ''' Builds values for eight fixed skills through SkillValue. Specialized skills come first,
    ''' ordered by descending effect, and the rest follow, ordered by their localized name. Each
    ''' skill lands in exactly one list, so the result holds all eight.
    ''' </summary>
    Public Function GetSkillsList() As Collection
        Dim ss As New Collection
        ss.Add(New user_specialist_skill With {.Skill = "boarding", .Value = SkillValue("boarding")})
        ss.Add(New user_specialist_skill With {.Skill = "combat", .Value = SkillValue("combat")})
        ss.Add(New user_specialist_skill With {.Skill = "engineering", .Value = SkillValue("engineering")})
        ss.Add(New user_specialist_skill With {.Skill = "leadership", .Value = SkillValue("leadership")})
        ss.Add(New user_specialist_skill With {.Skill = "management", .Value = SkillValue("management")})
        ss.Add(New user_specialist_skill With {.Skill = "morale", .Value = SkillValue("morale")})
        ss.Add(New user_specialist_skill With {.Skill = "navigation", .Value = SkillValue("navigation")})
        ss.Add(New user_specialist_skill With {.Skill = "science", .Value = SkillValue("science")})
        Dim result As Collection = Nothing
        Dim specializedSkillsList As New SortedList(Of Integer, user_specialist_skill)
        Dim otherSkillsList As New SortedList(Of String, user_specialist_skill)
        For Each uss As user_specialist_skill In ss
            If IsSpecializedSkill(uss.Skill) Then
                'skill specilized order by effect in decrescend
                specializedSkillsList.Add(-CType(xr.NPCSkills(uss.Skill), Object).effect(Id), uss)
            Else
                'skill standard order by name
                otherSkillsList.Add(xr.Get_Lang(CType(xr.AddInfo.Item(uss.Skill), Object).Name), uss)
            End If
        Next
        'first speciaized skills list
        If specializedSkillsList.Count > 0 Then
            For Each pair As KeyValuePair(Of Integer, user_specialist_skill) In specializedSkillsList
                If result Is Nothing Then result = New Collection
                result.Add(pair.Value, pair.Value.Skill)
            Next
        End If
        'after other skills
        If otherSkillsList.Count > 0 Then
            For Each pair As KeyValuePair(Of String, user_specialist_skill) In otherSkillsList
                If result Is Nothing Then result = New Collection
                result.Add(pair.Value, pair.Value.Skill)
            Next
        End If

        Return result
    End Function
End Class
''' <summary>
''' Pairs a skill id with its integer value; it serves both as a stored skill and as an entry in
''' GetSkillsList.
''' </summary>
Public Class user_specialist_skill
    Public Skill As String = ""
    Public Value As Integer = 0
End Class
