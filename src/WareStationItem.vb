Public Class WareStationItem

    Public Sub New()

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
        Me.Font = SystemFonts.DialogFont
        ' The size of eighteen zeros in the dialog font sets the builder column width, and its
        ' height plus five sets the caption row.
        With CreateGraphics()
            Dim label As String = New String("0", 18)
            Dim s As SizeF = .MeasureString(label, Me.Font)
            .Dispose()

            PanelCaption.Height = CInt(s.Height + 5)
            HSeparator1.LeftPadding = PanelCaption.Padding.Left

            LabelBuilder.Width = CInt(s.Width)

            Me.Height = PanelCaption.Height + Me.Padding.Top + HSeparator1.Height
            s = Nothing
        End With
    End Sub

End Class
