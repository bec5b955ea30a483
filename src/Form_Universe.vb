' Edits a universe object that the caller assigns to the public Universe field before showing the
' dialog: the user can rename it and choose NPC station options (fabrics, secondary and
' specialist, the last two each with an on/off radio pair). Load closes at once if no universe was
' given; otherwise it sizes, localizes and resets the controls. The typed name is buffered in
' universeName and replaced there only by non-empty text. Accept applies the options and the
' buffered name and marks the universe changed, Restore calls Universe.Restore and clears the
' change flag, and Cancel leaves the universe untouched.
Option Explicit On
Option Strict Off

Public Class Form_Universe
    ''' <summary>
    ''' Must be set before the form loads; if it is Nothing, Load closes the dialog.
    ''' </summary>
    Public Universe As user_universe = Nothing
    ''' <summary>
    ''' Last accepted name. It is put back into the text box when an empty entry is rejected, and it
    ''' is what Accept writes to Universe.Name.
    ''' </summary>
    Private universeName As String
    '================================================================================================================
    ' Localisation du formulaire
    '================================================================================================================
    Private Sub SetFormLocalization()
        Me.Text = xr.Localize.Text("[3,21]")
        If Me.HasChildren Then
            ' Only the form's direct child controls are passed here; the form caption is localized
            ' separately above.
            For Each ctrl As Control In Me.Controls
                user_interface.SetLocalization(ctrl)
            Next
        End If
    End Sub
    '================================================================================================================
    ' Formulaire
    '================================================================================================================
    Private Sub Form_Universe_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Vérifie que l'univers à produire existe
        If Me.Universe Is Nothing Then
            ' With no universe there is nothing to edit, so the dialog closes before any control
            ' is touched.
            Me.Close()
            Exit Sub
        End If
        ' La police système
        Me.Font = SystemFonts.DialogFont
        ' On ajuste la taille du formulaire
        Me.ClientSize = New Size With {.Width = Me.ClientSize.Width, .Height = Me.Padding.Top + Me.Group_Universe.Height + Me.Panel_Separator.Height + Me.Group_NPC.Height + Me.Panel_Buttons.Height + Me.Padding.Bottom}
        ' Localisation du formulaire
        SetFormLocalization()
        ' Paramètre initiaux
        Me.Radio_Secondary_On.Checked = True
        ' Both radio pairs default to On, but they are disabled until their checkbox is ticked.
        Me.Radio_Specialist_On.Checked = True
        Me.Check_Secondary.Checked = False
        Me.Check_Specialist.Checked = False
        Me.Check_Fabrics.Checked = False
        ' The handlers are called directly so the radios' enabled state matches the unchecked
        ' boxes even if no CheckedChanged event fires. Passing Nothing is harmless because neither
        ' handler reads its arguments.
        Check_Secondary_CheckedChanged(Nothing, Nothing)
        Check_Specialist_CheckedChanged(Nothing, Nothing)
        ' The universe's ClearName is the starting value for both the buffer and the text box.
        Me.universeName = Me.Universe.ClearName
        Me.Text_Name.Text = Me.universeName
    End Sub
    '================================================================================================================
    ' Boutons généraux
    '================================================================================================================
    Private Sub Button_Cancel_Click(sender As Object, e As EventArgs) Handles Button_Cancel.Click
        ' Fermeture de la fenêtre
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub
    '================================================================================================================
    ' Retour à l'univers général
    '================================================================================================================
    Private Sub Button_Restore_Click(sender As Object, e As EventArgs) Handles Button_Restore.Click
        ' Empeche toute action pendant la création de l'univers
        Me.Enabled = False
        Me.Cursor = Cursors.WaitCursor
        ' Restore de l'univers
        Me.Universe.Restore()
        ' After a restore the galaxy is flagged as non-standard and HasChanged is cleared, so the
        ' restored state counts as unmodified.
        Me.Universe.Galaxy.IsStandartGalaxy = False
        Me.Universe.HasChanged = False
        ' Réactivation de la fenêtre
        Me.Cursor = Cursors.Default
        Me.Enabled = True
        ' Fermeture de la fenêtre
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub
    '================================================================================================================
    ' Validation du formulaire
    '================================================================================================================
    Private Sub Button_Accept_Click(sender As Object, e As EventArgs) Handles Button_Accept.Click
        ' Empeche toute action pendant la création de l'univers
        Me.Enabled = False
        Me.Cursor = Cursors.WaitCursor
        ' Lecture des informations
        Dim fabrics As Boolean = Me.Check_Fabrics.Checked
        Dim secondary As Boolean = Me.Check_Secondary.Checked
        ' The radio values are read even when their checkbox is unticked and are passed to
        ' ChangeNPCStations alongside the checkbox flags.
        Dim secondaryOpen As Boolean = Me.Radio_Secondary_On.Checked
        Dim specialist As Boolean = Me.Check_Specialist.Checked
        Dim specialistOpen As Boolean = Me.Radio_Specialist_On.Checked
        ' modifications apportées à l'univers
        Me.Universe.Galaxy.ChangeNPCStations(fabrics, secondary, secondaryOpen, specialist, specialistOpen)
        ' The buffered name is written rather than the text box contents, so only a name that has
        ' passed the empty check is used.
        Me.Universe.Name = Me.universeName
        Me.Universe.HasChanged = True
        ' Réactivation de la fenêtre
        Me.Cursor = Cursors.Default
        Me.Enabled = True
        ' Fermeture de la fenêtre
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub
    '================================================================================================================
    ' Changement de nom
    '================================================================================================================
    Private Sub Text_Name_KeyDown(sender As Object, e As KeyEventArgs) Handles Text_Name.KeyDown
        ' Fait échapper au focus
        If e.KeyCode = Keys.Enter Then
            ' Enter confirms the name. Empty text is refused and the previous name is restored;
            ' otherwise the text becomes the new buffered name.
            If Len(sender.Text) = 0 Then
                ' Erreur
                Beep()
                MsgBox(xr.Localize.Text("[1001,108]"), MsgBoxStyle.Exclamation)
                Me.Text_Name.Text = Me.universeName
            Else
                Me.universeName = Me.Text_Name.Text
            End If
        End If
    End Sub
    Private Sub Text_Name_KeyPress(sender As Object, e As KeyPressEventArgs) Handles Text_Name.KeyPress
        ' Empêche certains signes
        Select Case e.KeyChar
            ' Typed characters that Windows forbids in file names are swallowed with a beep, so
            ' they never reach the text box.
            Case ControlChars.Quote, "*"c, "/"c, ":"c, "<"c, ">"c, "?"c, "\"c, "|"c
                Beep()
                e.Handled = True
        End Select
    End Sub
    Private Sub Text_Name_LostFocus(sender As Object, e As EventArgs) Handles Text_Name.LostFocus
        ' Leaving the box applies the same rule as Enter: empty text is reverted to the last
        ' accepted name, and anything else is accepted.
        If Len(sender.Text) = 0 Then
            ' Erreur
            Beep()
            MsgBox(xr.Localize.Text("[1001,108]"), MsgBoxStyle.Exclamation)
            Me.Text_Name.Text = Me.universeName
        Else
            Me.universeName = Me.Text_Name.Text
        End If
    End Sub
    '================================================================================================================
    ' Changement d'options
    '================================================================================================================
    Private Sub Check_Secondary_CheckedChanged(sender As Object, e As EventArgs) Handles Check_Secondary.CheckedChanged
        Dim checked As Boolean = Me.Check_Secondary.Checked
        ' The on/off radios can be used only while their option is ticked; unticking disables them
        ' but keeps their selection.
        Me.Radio_Secondary_On.Enabled = checked
        Me.Radio_Secondary_Off.Enabled = checked
    End Sub
    '----------------------------------------------------------------------------------------------------------------
    Private Sub Check_Specialist_CheckedChanged(sender As Object, e As EventArgs) Handles Check_Specialist.CheckedChanged
        Dim checked As Boolean = Me.Check_Specialist.Checked
        Me.Radio_Specialist_On.Enabled = checked
        Me.Radio_Specialist_Off.Enabled = checked
    End Sub

End Class
