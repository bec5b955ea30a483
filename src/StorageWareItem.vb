''' <summary>
''' Shows one stored ware as a single row: its caption, amount, volume and share of the total
''' storage volume. The constructor sizes the columns from the measured width of an 18-digit string
''' in the dialog font and fills in placeholder values. It also fixes the control's height to the
''' caption panel plus the separator, and the Resize handler enforces that height again on every
''' resize. SetStorageWare replaces the placeholders with real values and colours the caption and
''' volume by ware.
''' </summary>
Public Class StorageWareItem
    Public Sub New()

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.

        Font = SystemFonts.DialogFont

        ' Get the standard font size for a short column
        Dim bold_font As New Font(Font, FontStyle.Bold)
        Dim g As Graphics = CreateGraphics()
        ' Eighteen zeros give the width of the widest expected number; amount and volume get that
        ' width divided by 1.4.
        Dim max_text As String = New String("0"c, 18)
        Dim max_size As SizeF = g.MeasureString(max_text, Font)
        g.Dispose()

        LabelPercentVolume.Width = max_size.Width
        LabelVolume.Width = max_size.Width / 1.4
        LabelAmount.Width = max_size.Width / 1.4

        LabelAmount.Font = bold_font
        PanelCaption.Height = max_size.Height + 4

        HSeparator1.LeftPadding = PanelCaption.Padding.Left
        Me.Height = PanelCaption.Height + HSeparator1.Height

        max_size = Nothing
        bold_font = Nothing
        LabelCaption.Text = "Ware"
        LabelAmount.Text = "10"
        LabelAmount.ForeColor = Color.Green
        LabelVolume.Text = "20 m³"
        LabelVolume.ForeColor = Color.Sienna
        LabelPercentVolume.Text = "0%"
    End Sub

    Public Sub SetStorageWare( _
        ByVal storageWare As user_storage_ware, _
        ByVal storageVolume As Long)

        ' Leaves the placeholders in place when there is no ware or the total volume is zero,
        ' which also avoids dividing by zero below.
        If IsNothing(storageWare) Or storageVolume = 0 Then Exit Sub

        Dim ware_color As Color = user_interface.GetWareCargoColor(storageWare.Ware.Id)

        LabelCaption.ForeColor = ware_color
        LabelCaption.Text = Get_Lang(storageWare.Ware.Name)
        LabelAmount.Text = Trim(Format(storageWare.Amount, "### ### ### ###"))
        LabelVolume.ForeColor = ware_color
        LabelVolume.Text = Trim(Format(storageWare.Volume, "### ### ### ###")) + " m³"
        ' Rounds to a whole percent with banker's rounding, so 250 of 1000 gives 25%, and a 12.5
        ' share shows as 12%.
        Dim percent_volume As Single = CSng(Math.Round(storageWare.Volume * 100 / storageVolume, 0))
        LabelPercentVolume.Text = CStr(percent_volume) & "%"

    End Sub

    Private Sub Me_Resize( _
            ByVal sender As Object, _
            ByVal e As System.EventArgs) Handles Me.Resize
        Me.Height = PanelCaption.Height + HSeparator1.Height

    End Sub

    Private Sub LabelCaption_MouseEnter( _
            ByVal sender As Object, _
            ByVal e As System.EventArgs) Handles LabelCaption.MouseEnter

        Me.Focus()

    End Sub

End Class
