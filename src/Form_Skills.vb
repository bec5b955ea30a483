' Shows a specialist's eight skills in a window opened at the mouse cursor. The caller sets
' Specialist before the form loads, and the load handler uses it for the title and hands each
' listed skill to its Skill control.
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms

Public Class Form_Skills

    Public Specialist As user_specialist = Nothing

    Private Sub Me_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        'Initialize the form:
        Me.Font = SystemFonts.DialogFont

        ' The height is cut off just below Skill8, plus the top and bottom padding, so the last
        ' skill control ends the window.
        Me.ClientSize = _
            New Size(Me.Width, _
                     Me.Skill8.Top + Me.Skill8.Height + Me.Padding.Top + Me.Padding.Bottom)
        Me.Location = Cursor.Position

        If Not Specialist Is Nothing Then
            Me.Text = Get_Lang(Specialist.Name)
        End If

        If Len(Trim(Specialist.NPC_Name)) <> 0 Then Me.Text &= " (" & Specialist.NPC_Name & ")"

        Dim l As Collection = Specialist.GetSkillsList
        ' VB Collection indices start at 1, so Skill1 through Skill8 take items 1 to 8, and the
        ' list needs at least eight entries.
        For i As Integer = 1 To 8
            With CType(Me.Controls("Skill" & i), Skill)
                .bo = l(i).Skill
                .Specialist = Specialist
            End With
        Next
    End Sub

End Class
