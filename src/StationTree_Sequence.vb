''' <summary>
''' Shows one sequence as a caption line, "Id. Name:", sized to the system dialog font. The
''' constructor measures text once to fix the caption height, and Resize keeps the control height
''' tied to it. Setting Sequence writes the caption text, and Selected switches the caption between
''' highlight colours and green on the window colour. Clicks on the caption are raised again as this
''' control's own Click event.
''' </summary>
Public Class StationTree_Sequence

    Private mSequence As user_sequence = Nothing
    Private mSelected As Boolean = False ' default value

    Public Sub New()

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.

        ' We need the CaptionFont for some calcs
        Me.Font = System.Drawing.SystemFonts.DialogFont
        Dim myFontCaption As New Font(Me.Font, FontStyle.Bold)

        ' Determine dimensions
        Dim myGraphics As Graphics = MyClass.CreateGraphics
        ' Eighteen zeros give a stable line height in the dialog font; the caption panel gets that
        ' height plus 4 pixels.
        Dim myText As String = New String("0"c, 18)
        Dim myDimension As SizeF = myGraphics.MeasureString(myText, Me.Font)
        myGraphics.Dispose()

        ' Set dimensions
        Me.PanelCaption.Height = CInt(myDimension.Height + 4)

        ' Set control properties
        Me.LabelCaption.Font = myFontCaption

        ' Determine total control dimensions
        Me.Height = PanelCaption.Height + Me.Padding.Top

        ' clean up
        myDimension = Nothing

    End Sub


    Property Sequence() As user_sequence
        Get
            Return mSequence
        End Get
        Set(ByVal value As user_sequence)
            ' A Nothing value is stored, but the caption keeps its previous text.
            mSequence = value
            ' Set captions
            If Not IsNothing(mSequence) Then
                ' Caption
                LabelCaption.Text = mSequence.Id & ". " & mSequence.Name & ":"
            End If
        End Set
    End Property

    Property Selected() As Boolean
        Get
            Return mSelected
        End Get
        Set(ByVal value As Boolean)
            mSelected = value
            Select Case mSelected
                Case True
                    Me.LabelCaption.ForeColor = SystemColors.HighlightText
                    Me.LabelCaption.BackColor = SystemColors.Highlight
                Case False
                    Me.LabelCaption.ForeColor = Color.Green
                    Me.LabelCaption.BackColor = SystemColors.Window
            End Select
        End Set
    End Property

    Private Sub LabelCaption_MouseEnter(ByVal sender As Object, ByVal e As EventArgs) Handles LabelCaption.MouseEnter
        ' The font takes the label's current font and adds underline; MouseLeave drops the
        ' underline and keeps bold.
        Dim myFontCaption As New Font(Me.LabelCaption.Font, FontStyle.Bold Or FontStyle.Underline)
        Me.LabelCaption.Font = myFontCaption
        Me.Focus()
    End Sub

    Private Sub LabelCaption_MouseLeave(ByVal sender As Object, ByVal e As EventArgs) Handles LabelCaption.MouseLeave
        Dim myFontCaption As New Font(Me.LabelCaption.Font, FontStyle.Bold)
        Me.LabelCaption.Font = myFontCaption
    End Sub

    Public Event Click(ByVal sender As Object)

    Private Sub LabelCaption_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LabelCaption.Click
        ' The sender is this control, not the label, so handlers can read its Sequence.
        RaiseEvent Click(Me)
    End Sub

    Private Sub Me_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyClass.Resize
        ' The height is reset on every resize, so a parent cannot stretch the control vertically.
        Me.Height = PanelCaption.Height + Me.Padding.Top
    End Sub
End Class
