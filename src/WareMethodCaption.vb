''' <summary>
''' Sizes its caption panel and labels from the dialog font, with a bold caption label. The measured
''' size of eighteen zeros sets the time label width, the amount label width (that width divided by
''' 1.4) and the panel height (text height plus 4). Each resize resets the height to panel plus
''' separator plus top padding.
''' </summary>
Public Class WareMethodCaption
    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        'Adapt to form type.
        Me.Font = System.Drawing.SystemFonts.DialogFont
        Dim LBoldFont As New System.Drawing.Font(Me.Font, FontStyle.Bold)
        Dim LCreator As Graphics = Me.CreateGraphics
        Dim LSample As String = New String("0", 18)
        Dim LSize As SizeF = LCreator.MeasureString(LSample, Me.Font)
        LCreator.Dispose()
        Me.PanelCaption.Height = LSize.Height + 4
        Me.LabelTime.Width = LSize.Width
        Me.LabelAmount.Width = LSize.Width / 1.4
        Me.LabelCaption.Font = LBoldFont
        Me.HSeparator1.LeftPadding = Me.PanelCaption.Padding.Left
        Me.Height = Me.PanelCaption.Height + Me.HSeparator1.Height + Me.Padding.Top

        'Cleanup
        LSize = Nothing

    End Sub

    Private Sub Me_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        Me.Height = Me.PanelCaption.Height + Me.HSeparator1.Height + Me.Padding.Top
    End Sub
End Class
