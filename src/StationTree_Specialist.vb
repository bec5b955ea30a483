''' <summary>
''' List entry for one specialist. The checkbox mirrors Used, the caption shows the name, worker and
''' skill percentage, and the status label shows effects or a localized state.
''' </summary>
Public Class StationTree_Specialist

    '! ########################### MEMBERS ###########################

    Private mSpecialist As user_specialist = Nothing
    ''' <summary>
    ''' This stays False while Refresh writes CheckStatus.Checked. The CheckedChanged that follows
    ''' then neither writes back to Used nor starts another Refresh.
    ''' </summary>
    Private mCanChangeValue As Boolean = True


    '! ########################### CONSTRUCTOR ###########################

    Public Sub New()

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        '! Add any initialization after the InitializeComponent() call.

        ' We need the CaptionFont for some calcs
        Me.Font = System.Drawing.SystemFonts.DialogFont
        Dim myFontCaption As New Font(Me.Font, FontStyle.Bold)

        ' Determine dimensions
        Dim myGraphics As Graphics = MyClass.CreateGraphics
        Dim myText As String = New String("0"c, 18)
        Dim myDimension As SizeF = myGraphics.MeasureString(myText, Me.Font)
        myGraphics.Dispose()

        ' Set dimensions
        Me.PanelCaption.Height = CInt(myDimension.Height + 5)
        ' The status column is as wide as eighteen zeros in the regular dialog font. The caption
        ' fills the remaining width and shows an ellipsis when cut.
        Me.LabelStatus.Width = CInt(myDimension.Width)

        ' Set control properties
        Me.LabelStatus.Font = myFontCaption

        ' Determine total control dimensions
        Me.Height = PanelCaption.Height + Me.Padding.Top

        ' clean up
        myDimension = Nothing
    End Sub


    '! ########################### PROPERTIES ###########################

    Public Property Specialist() As user_specialist
        Get
            Return mSpecialist
        End Get
        Set(ByVal value As user_specialist)
            mSpecialist = value
            MyClass.Refresh()
        End Set
    End Property

    Public Overrides Sub Refresh()
        If Not IsNothing(mSpecialist) Then
            ' Update Checkmark
            mCanChangeValue = False
            CheckStatus.Checked = mSpecialist.Used
            mCanChangeValue = True
            ' Update caption
            Dim mySpecialistName As String = mSpecialist.Name
            ' Cut unused information
            If InStr(mySpecialistName, "(") <> 0 Then
                ' Keeps only the text before the first "(", so "Miner (extra)" becomes "Miner "
                ' with the space kept.
                mySpecialistName = Mid(mySpecialistName, 1, InStr(mySpecialistName, "(") - 1)
            End If
            ' Add name of asigned worker
            Dim mySpecialistText As String = mySpecialistName
            ' Len gives 0 for Nothing or an empty name, so a worker name is only appended when it
            ' has text.
            If Len(mSpecialist.NPC_Name) Then
                mySpecialistText = mySpecialistText & " (" & mSpecialist.NPC_Name & ")"
            End If
            ' Special output for sunlight:
            If mSpecialist.Id = "sunlight" And IsNothing(mSpecialist.Station.Zone) Then
                ' print special output
                LabelCaption.Text = mySpecialistText
                LabelStatus.Text = xr.Localize.Text("[5,23]")
                LabelStatus.ForeColor = Color.Gray
                ' disable checkbox
                mCanChangeValue = False
                ' When there is no zone, sunlight is shown unchecked even if Used is True. The
                ' guard leaves Used itself unchanged.
                CheckStatus.Checked = False
                CheckStatus.Enabled = False
                mCanChangeValue = True
            Else
                ' Caption
                LabelCaption.Text = mySpecialistText
                ' Status
                Select Case mSpecialist.Used
                    Case True
                        LabelStatus.Text = user.Specialist_GetEffects(mSpecialist)
                        ' The skill percentage below is formatted with "###%", so a factor of 0.85
                        ' shows as "85%". Secondary resource and sunlight never get a percentage.
                        LabelStatus.ForeColor = Color.Green
                        ' Add Skill factor
                        If mSpecialist.Id <> "secondaryresource" And mSpecialist.Id <> "sunlight" Then
                            ' We use here the station-based as this includes all the workermods from specialist-workers.
                            LabelCaption.Text = mySpecialistText & " " & Format(mSpecialist.SkillsFactor, "###%")
                        End If
                    Case False
                        ' Specialist not used. Just give some simple info about it.
                        LabelStatus.Text = xr.Localize.Text("[5,26]")
                        LabelStatus.ForeColor = Color.DarkRed
                End Select
                ' Checkmark
                mCanChangeValue = False
                CheckStatus.Checked = mSpecialist.Used
                mCanChangeValue = True
            End If
            ' We cannot use some Specialists. (Example: sunlight)
            If mSpecialist.Id = "sunlight" Then
                ' The user can never toggle sunlight, whether or not a zone exists.
                CheckStatus.Enabled = False
            End If
            ' Make Caption gray if not used!
            LabelCaption.Enabled = mSpecialist.Used
        End If

        ' The base Refresh repaints the control even when no specialist is set.
        MyBase.Refresh()
    End Sub

    Private Sub CheckStatus_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles CheckStatus.CheckedChanged
        If mCanChangeValue AndAlso Not IsNothing(mSpecialist) Then
            ' A toggle by the user is written back to Used, and then the status and caption are
            ' rebuilt.
            mSpecialist.Used = CheckStatus.Checked
            MyClass.Refresh()
        End If
    End Sub


    '! ########################### Visual Effects ###########################

    Private Sub LabelCaption_MouseEnter(ByVal sender As Object, ByVal e As EventArgs) Handles LabelCaption.MouseEnter
        ' Give focus to us
        Me.Focus()
        ' underline Font
        If mSpecialist.Id <> "secondaryresource" And mSpecialist.Id <> "sunlight" Then
            LabelCaption.Font = New Font(Me.Font, FontStyle.Underline)
        End If
    End Sub

    Private Sub LabelCaption_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LabelCaption.Click
        ' Open special form if Specialist can be used
        If mSpecialist IsNot Nothing AndAlso (mSpecialist.Id <> "secondaryresource" And mSpecialist.Id <> "sunlight") Then
            ' The specialist must be set on the shared form instance before the modal dialog
            ' opens.
            My.Forms.Form_Skills.Specialist = mSpecialist
            My.Forms.Form_Skills.ShowDialog()
        End If
    End Sub

    Private Sub LabelCaption_MouseLeave(ByVal sender As Object, ByVal e As EventArgs) Handles LabelCaption.MouseLeave
        ' Resets the caption to the control's dialog font, which removes the underline added on
        ' enter.
        Dim myOldFont As Font = LabelCaption.Font
        LabelCaption.Font = Me.Font
        If myOldFont IsNot Me.Font AndAlso myOldFont.Underline Then
            myOldFont.Dispose()
        End If
    End Sub


    '! ########################### EVENTS ###########################

    Public Event Checked(ByVal sender As Object)

End Class
