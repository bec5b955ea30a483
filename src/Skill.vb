''' <summary>
''' Shows one skill of a specialist as a label beside five star picture boxes and lets the user set
''' the skill level by clicking a star. The skill key comes from bo and the specialist from
''' Specialist. Nothing is drawn or changed until both are set. The star handlers are attached only
''' in the Specialist setter, and only once, so bo should be assigned before Specialist. Hovering
''' previews a level, leaving restores the real one through Refresh, and a click writes the new
''' level back to the specialist.
''' </summary>
Public Class Skill

    Sub New()

        ' Cet appel de méthode est requis par le Concepteur Windows Form.
        InitializeComponent()

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().
        Me.Height = My.Resources.stars_off.Height
    End Sub

    Private mSpecialist As user_specialist = Nothing
    Private mSkill As String = Nothing
    Private mSpecialized As Boolean = False

    ''' <summary>
    ''' The star number of the last accepted click. Clicking the same star again is ignored and
    ''' clears this value, so a third click on it acts again.
    ''' </summary>
    Private lastSkillLevel As Integer = 0

    Private initialized As Boolean = False

    Private boldFont As Font = Nothing

    Private Sub Me_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        ' The bold font is built lazily in Refresh and reused, so it is released here.
        If Not boldFont Is Nothing Then boldFont.Dispose()
        boldFont = Nothing
    End Sub

    Private Sub Me_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        ' Keeps the control exactly one star image high, whatever size the parent asks for.
        Me.Height = My.Resources.stars_off.Height
    End Sub

    Public Property Specialist() As user_specialist
        Get
            Return mSpecialist
        End Get
        Set(ByVal value As user_specialist)
            mSpecialist = value
            If Not mSkill Is Nothing And Not mSpecialist Is Nothing Then
                mSpecialized = mSpecialist.IsSpecializedSkill(mSkill)
                If Not initialized Then
                    For v As Integer = 1 To 5
                        Dim t As PictureBox = Me.Controls.Item("PictureStar_" & v.ToString)
                        AddHandler t.MouseClick, AddressOf PictureStar_Click
                        AddHandler t.MouseEnter, AddressOf PictureStar_MouseEnter
                        AddHandler t.MouseLeave, AddressOf PictureStar_MouseLeave
                    Next
                    initialized = True
                End If
            End If
            Me.Refresh()
        End Set
    End Property

    Public Property bo() As String
        Get
            Return mSkill
        End Get
        Set(ByVal value As String)
            mSkill = value
            ' A blank or whitespace-only key becomes Nothing, which every method treats as no
            ' skill.
            If Trim(mSkill) = "" Then mSkill = Nothing
            If Not mSpecialist Is Nothing Then mSpecialized = mSpecialist.IsSpecializedSkill(mSkill)
        End Set
    End Property

    Public Overrides Sub Refresh()
        If Not mSpecialist Is Nothing And Not mSkill Is Nothing Then
            Me.LabelSkill.Text = xr.Get_Lang(xr.AddInfo.Item(mSkill).Name)
            For n As Integer = 1 To 5
                Dim c As PictureBox = Me.Controls.Item("PictureStar_" & n.ToString)
                Dim v As Integer = mSpecialist.SkillValue(mSkill)
                ' Star n is lit when n is at most the skill value. For example, a value of 3
                ' lights stars 1 to 3.
                If n > v Then
                    c.Image = My.Resources.stars_off
                Else
                    c.Image = My.Resources.stars_on
                End If
            Next
            If mSpecialist.IsSpecializedSkill(mSkill) Then
                If boldFont Is Nothing Then boldFont = New Font(Me.Font, FontStyle.Bold)
                Me.LabelSkill.Font = boldFont
                ' Specialized skills get a bold label with the effect text for this specialist's
                ' Id appended.
                Me.LabelSkill.Text &= " (" & xr.NPCSkills.Item(mSkill).effect(mSpecialist.Id) & ")"
            Else
                Me.LabelSkill.Font = Me.Font
            End If
        End If
        MyBase.Refresh()
    End Sub

    Private Sub PictureStar_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        If Not mSpecialist Is Nothing And Not mSkill Is Nothing Then
            ' Each star's Tag holds its position, 1 to 5.
            Dim c As Integer = sender.tag
            If lastSkillLevel = c Then
                lastSkillLevel = 0
                Return
            Else
                lastSkillLevel = c
            End If
            Dim v As Integer = mSpecialist.SkillValue(mSkill)
            ' Clicking above the current level raises it to that star. Clicking at or below it
            ' drops to one less. For example, at level 3, star 2 gives 1 and star 3 gives 2.
            If c > v Then
                mSpecialist.SetSkillValue(mSkill, c)
            Else
                mSpecialist.SetSkillValue(mSkill, c - 1)
            End If
            Me.Refresh()
            ' The specialist is flagged as used only after a click actually changes its level.
            mSpecialist.Used = True
        End If
    End Sub

    Private Sub PictureStar_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs)
        If Not mSpecialist Is Nothing And Not mSkill Is Nothing Then
            Dim c As Integer = sender.tag
            Dim v As Integer = mSpecialist.SkillValue(mSkill)
            If c > v Then
                ' The preview lights stars 1 to c, or dims stars c to 5.
                For n As Integer = 1 To c
                    Dim t As PictureBox = Me.Controls.Item("PictureStar_" & n.ToString)
                    t.Image = My.Resources.stars_on
                Next
            ElseIf c <= v Then
                For n As Integer = c To 5
                    ' For a specialized skill, star 1 is never dimmed in the preview.
                    If Not (n = 1 And mSpecialized) Then
                        Dim t As PictureBox = Me.Controls.Item("PictureStar_" & n.ToString)
                        t.Image = My.Resources.stars_off
                    End If
                Next
            End If
        End If
    End Sub

    Private Sub PictureStar_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.Refresh()
    End Sub

End Class
