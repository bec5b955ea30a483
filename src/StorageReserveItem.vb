''' <summary>
''' A user control row that shows one storage's type name, volume and loading factor. Assigning
''' StorageReserve fills three labels with bold text, colored by storage type. The constructor sizes
''' the caption panel and the value labels from measured text, and the Resize handler keeps the
''' height fixed.
''' </summary>
Public Class StorageReserveItem

    '''<summary>This storage stock data</summary>
    Private mStorage As user_station_storage = Nothing

    '''<summary>This storage stock data</summary>
    Public Property StorageReserve() As user_station_storage
        Get
            Return mStorage
        End Get
        Set(ByVal value As user_station_storage)
            mStorage = value

            ' Assigning Nothing still stores it but keeps the labels' previous text, color and
            ' font.
            If mStorage Is Nothing = False Then

                ' Set fonts
                Dim FontStyleBold As New Font(Me.Font, FontStyle.Bold)
                Dim StorageColor As Color = user_interface.GetStorageColor(mStorage.Type)

                ' Get type name
                LabelCaption.Text = user_interface.GetStorageTypeName(mStorage.Type)
                LabelCaption.ForeColor = StorageColor
                LabelCaption.Font = FontStyleBold

                ' Set capacity
                LabelAmount.Text = Format(mStorage.Volume, "### ### ### ###") & " m³"
                LabelAmount.ForeColor = StorageColor
                LabelAmount.Font = FontStyleBold

                ' Set loading factor
                LabelReserve.Text = Format(mStorage.LoadingFactor, "###%")
                LabelReserve.ForeColor = StorageColor
                LabelReserve.Font = FontStyleBold

            End If
        End Set
    End Property

    Public Sub New()
        ' This call is required by the designer.
        MyClass.InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.Font = SystemFonts.DialogFont

        ' Eighteen zeros in the dialog font set the value label width, and their height plus 4
        ' pixels sets the caption height.
        Dim g As Graphics = Me.CreateGraphics
        Dim SampleString As String = New String("0"c, 18)
        Dim s As SizeF = g.MeasureString(SampleString, Me.Font)
        g.Dispose()
        Me.PanelCaption.Height = CInt(s.Height + 4)
        Me.LabelReserve.Width = CInt(s.Width)
        Me.LabelAmount.Width = CInt(s.Width)
        Me.HSeparator1.LeftPadding = Me.PanelCaption.Padding.Left
        Me.Height = Me.PanelCaption.Height + Me.HSeparator1.Height
        s = Nothing
    End Sub

    Private Sub Me_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        ' Reapplies the caption-plus-separator height, so the row cannot be stretched vertically.
        Me.Height = Me.PanelCaption.Height + Me.HSeparator1.Height
    End Sub
End Class
