''' <summary>
''' Shows one faction's relation toward another faction as a number and as a 31-cell red and green
''' bar, and lets the user edit it with a track bar. SetValues loads the faction and reads the
''' relation. Clicking the number toggles the track, and each track change is written back to the
''' faction, marks the selected universe as changed and redraws the bar. Me_Paint sets the control
''' height according to whether the track is shown.
''' </summary>
Public Class Reputation

    ''' <summary>
    ''' Until SetValues runs this holds a random placeholder: Int(60 * Rnd() + 1) lies in 1..60, so
    ''' the value lies in -29..30.
    ''' </summary>
    Private mRelationValue As Integer = CInt(Int(60 * Rnd() + 1)) - 30
    Private mCanChangeValue As Boolean = False
    Private mTrackEnabled As Boolean = False

    Private mFaction As xr_universe_faction = Nothing
    Private mRelationFactionId As String = Nothing

    Public Sub New()
        InitializeComponent()

        '' Load standard form font
        Me.Font = SystemFonts.DialogFont

        '' Define font for faction relationship value
        Dim rFont As New Font(Me.Font.FontFamily, 12.0F, FontStyle.Bold)

        '' Calculate height for faction panel
        Dim g As Graphics = Me.CreateGraphics()
        ' Eighteen zeros measured in the dialog font give the faction panel's height, plus a 5
        ' pixel margin.
        Dim daStr As String = New String("0", 18)
        Dim SizeF As SizeF = g.MeasureString(daStr, Me.Font)
        g.Dispose()
        Me.Panel_Faction.Height = CInt(SizeF.Height + 5)

        '' Set label propetries
        Me.Label_Relation.Font = rFont

        '' Set form height
        Me.Height = Me.Panel_Faction.Height + Me.Panel_Reputation.Height + 5

        '' Release resources
        SizeF = Nothing

        '' Set values            
        Me.Label_Faction.Text = "(not defined)"
        Me.Label_Relation.Text = CStr(Me.mRelationValue)
    End Sub

    Private Sub Me_Paint(ByVal sender As Object, ByVal e As PaintEventArgs) Handles Me.Paint
        If Me.mTrackEnabled Then
            Me.Height = Me.Panel_Faction.Height + Me.Panel_Reputation.Height + Me.Track_Reputation.Height
        Else
            Me.Height = Me.Panel_Faction.Height + Me.Panel_Reputation.Height + 5
        End If
    End Sub

    Public Sub SetValues(ByVal faction As xr_universe_faction, ByVal relationFactionId As String)
        ' If either argument is missing, the previously loaded faction and displayed values stay
        ' unchanged.
        If faction Is Nothing Or relationFactionId Is Nothing Then
            Exit Sub
        End If

        Me.mFaction = faction
        Me.mRelationFactionId = relationFactionId

        Me.Label_Faction.Text = faction.NameUI

        Me.mRelationValue = faction.Relation(relationFactionId)
        Me.Label_Relation.Text = CStr(Me.mRelationValue)
        ' The track is only synchronized while editing is off, so an open track keeps the user's
        ' position; its ValueChanged handler ignores changes while editing is off.
        If Not Me.mCanChangeValue Then
            Me.Track_Reputation.Value = Me.mRelationValue
        End If
    End Sub

    Private Sub Panel_Reputation_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Panel_Reputation.Paint
        ' Thirty-one cells of width w0 for i = -30..30 step 2, centered on x0; e.g. panel width
        ' 320 gives w = 310, w0 = 310 / 31 - 2 = 8, x0 = 160, so i = -30 starts at 156 - 150 = 6
        ' and i = 30 ends at 306 + 8 = 314.
        Dim w As Integer = Me.Panel_Reputation.Width - 10
        Dim x0 As Integer = CInt(Me.Panel_Reputation.Width / 2)
        Dim deltaX As Integer = 2
        Dim padding As Integer = 2
        Dim w0 As Integer = CInt(w / (62 / deltaX) - padding)
        Dim y0 As Integer = 1
        Dim h As Integer = Me.Panel_Reputation.Height - 2
        Dim r As Rectangle

        Dim graphics As Graphics = Me.Panel_Reputation.CreateGraphics()
        graphics.Clear(Me.BackColor)

        Dim pen As New Pen(Color.Gray)
        Dim brush As SolidBrush = Nothing

        For i As Integer = -30 To 30 Step deltaX
            Select Case i
                Case -30 To -11
                    brush = New SolidBrush(Color.Red)
                Case -10 To -1
                    ' Cells from -10 to -2 fade by alpha 25 per unit, e.g. i = -4 gives alpha 100;
                    ' the positive side mirrors this in green.
                    brush = New SolidBrush(Color.FromArgb(-25 * i, Color.Red))
                Case 0
                    brush = New SolidBrush(Color.White)
                Case 1 To 10
                    brush = New SolidBrush(Color.FromArgb(25 * i, Color.Green))
                Case 11 To 30
                    brush = New SolidBrush(Color.Green)
            End Select

            ' Only cells between zero and the current value keep their color, the rest take the
            ' background color, and the center cell gets a faint tint of the value's sign; a zero
            ' relation blanks every cell.
            If Me.mRelationValue < 0 Then
                If i < Me.mRelationValue Then
                    brush.Dispose()
                    brush = New SolidBrush(Me.BackColor)
                End If
                If i >= 0 Then
                    brush.Dispose()
                    brush = New SolidBrush(Me.BackColor)
                End If
                If i = 0 Then
                    brush.Dispose()
                    brush = New SolidBrush(Color.FromArgb(25, Color.Red))
                End If
            ElseIf Me.mRelationValue = 0 Then
                brush.Dispose()
                brush = New SolidBrush(Me.BackColor)
            ElseIf Me.mRelationValue > 0 Then
                If i > Me.mRelationValue And i > 0 Then
                    brush.Dispose()
                    brush = New SolidBrush(Me.BackColor)
                End If
                If i <= 0 Then
                    brush.Dispose()
                    brush = New SolidBrush(Me.BackColor)
                End If
                If i = 0 Then
                    brush.Dispose()
                    brush = New SolidBrush(Color.FromArgb(25, Color.Green))
                End If
            End If

            r = Nothing
            r.X = CInt((x0 - w0 / 2) + (w0 + padding) * (i / deltaX))
            r.Y = y0
            r.Width = w0
            r.Height = h

            graphics.FillRectangle(brush, r)
            graphics.DrawRectangle(pen, r)
            brush.Dispose()

        Next

        '' Release resources
        pen.Dispose()
        brush.Dispose()
        graphics.Dispose()

    End Sub

    Private Sub Track_Reputation_ValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles Track_Reputation.ValueChanged
        If Not Me.mCanChangeValue Then
            Exit Sub
        End If
        If Me.mFaction Is Nothing Then
            Exit Sub
        End If

        Dim pRelationValue As Single = 0
        If Me.Track_Reputation.Value > 0 Then
            ' The track position maps exponentially onto the raw relation: v = 30 gives 10^3 /
            ' 1000 = 1, v = 10 gives 0.01, v = -20 gives -0.1, and 0 stays 0.
            pRelationValue = CSng((10 ^ (Me.Track_Reputation.Value / 10)) / 1000)
        ElseIf Me.Track_Reputation.Value < 0 Then
            pRelationValue = CSng(-(10 ^ ((0 - Me.Track_Reputation.Value) / 10)) / 1000)
        End If

        Me.mFaction.SetRelation(Me.mRelationFactionId, pRelationValue)

        '' Castmanship
        If Me.mFaction.Relation(Me.mRelationFactionId) > Me.Track_Reputation.Value Then
            ' The raw value is then nudged in steps of 0.00064 until the faction reports exactly
            ' the track position, correcting any difference left by the mapping.
            Do
                pRelationValue -= 0.00064
                Me.mFaction.SetRelation(Me.mRelationFactionId, pRelationValue)
            Loop Until Me.mFaction.Relation(Me.mRelationFactionId) = Me.Track_Reputation.Value
        ElseIf Me.mFaction.Relation(Me.mRelationFactionId) < Me.Track_Reputation.Value Then
            Do
                pRelationValue += 0.00064
                Me.mFaction.SetRelation(Me.mRelationFactionId, pRelationValue)
            Loop Until Me.mFaction.Relation(Me.mRelationFactionId) = Me.Track_Reputation.Value
        End If

        ' The label and cached value take the faction's reported relation, and the bar is
        ' repainted by calling its paint handler directly, which draws through its own Graphics
        ' object.
        Me.Label_Relation.Text = CStr(Me.mFaction.Relation(Me.mRelationFactionId))
        Me.mRelationValue = Me.mFaction.Relation(Me.mRelationFactionId)
        Form_Main.SelectedUniverse.HasChanged = True
        Me.Panel_Reputation_Paint(Nothing, Nothing)
    End Sub

    Private Sub Label_Relation_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Label_Relation.Click
        Me.mTrackEnabled = Not Me.mTrackEnabled

        If Me.mTrackEnabled Then
            ' Editing is locked when no faction is loaded, when either faction has RelationLocked
            ' set, or when the selected galaxy is a standard one; a locked track is still shown,
            ' only disabled.
            Dim locked As Boolean = Me.mFaction Is Nothing OrElse Me.mFaction.RelationLocked
            If Form_Main.SelectedUniverse.Galaxy.IsStandartGalaxy Then
                locked = True
            End If
            If Not locked Then
                Dim pFaction As xr_universe_faction = CType(Form_Main.SelectedUniverse.Galaxy.Factions(Me.mRelationFactionId), xr_universe_faction)
                If Not pFaction Is Nothing Then
                    locked = pFaction.RelationLocked
                End If
            End If

            Me.Track_Reputation.Enabled = Not locked

            Me.Track_Reputation.Show()
            Me.Me_Paint(Nothing, Nothing)
            ' Setting the flag makes SetValues stop moving the track and makes ValueChanged start
            ' writing changes back to the faction.
            Me.mCanChangeValue = True
        Else
            Me.Track_Reputation.Enabled = False
            Me.Track_Reputation.Hide()
            Me.Me_Paint(Nothing, Nothing)
            Me.mCanChangeValue = False
        End If
    End Sub
End Class
