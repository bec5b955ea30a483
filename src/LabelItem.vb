''' <summary>
''' Keeps its caption in a bold copy of the dialog font, empties the description, and holds its
''' height to the caption height plus top padding, even after every resize.
''' </summary>
Public Class LabelItem

    Sub New()
        ' InitializeComponent() requis par le concepteur
        InitializeComponent()

        Font = System.Drawing.SystemFonts.DialogFont


        Dim mCaptionFont As New Drawing.Font(Font, FontStyle.Bold)
        LabelCaption.Font = mCaptionFont

        LabelDescription.Text = ""
        Height = LabelCaption.Height + Padding.Top
    End Sub

    Private Sub ItemName_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        Height = LabelCaption.Height + Padding.Top
    End Sub
End Class
