''' <summary>
''' Shows one ware as a row: a bold caption, plus volume and cargo labels colored by transport,
''' above a separator. Sizes are derived once in the constructor from the dialog font, and the
''' Resize handler keeps the height at caption panel plus separator. Setting Ware fills the labels,
''' Selected swaps the caption's highlight colors, and clicking the caption raises Click for the
''' owning list.
''' </summary>
Public Class WareListItem
    Private mSelected As Boolean = False
    Private mWare As xr_ware = Nothing
    Public Event Click(sender As WareListItem)

    Public Sub New()
        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()
        Me.Font = System.Drawing.SystemFonts.DialogFont

        Dim fntBigText As New System.Drawing.Font(Me.Font, FontStyle.Bold)

        Dim g As Graphics = Me.CreateGraphics
        ' Widths come from measuring 18 zeros in the regular font: the cargo label gets the full
        ' width and the volume label that width divided by 1.4, so 140 px gives 100 px.
        Dim x As String = New String("0"c, 18)
        Dim sz As SizeF = g.MeasureString(x, Me.Font)
        g.Dispose()

        LabelCaption.Font = fntBigText
        LabelCargo.Width = CInt(sz.Width)
        LabelVolume.Width = CInt(sz.Width / 1.4)
        PanelCaption.Height = CInt(sz.Height + 4)
        HSeparator1.LeftPadding = PanelCaption.Padding.Left
        Me.Height = PanelCaption.Height + HSeparator1.Height

        sz = Nothing
    End Sub

    Public Property Ware As xr_ware
        Get
            Return (mWare)
        End Get
        Set(value As xr_ware)
            ' A Nothing value or one equal to the current ware is ignored, so the labels are
            ' rebuilt only when the ware changes.
            If Not (IsNothing(value)) AndAlso Not (Equals(mWare, value)) Then
                Dim clCargoColor As Color

                mWare = value

                ' The color comes from the transport stored under this ware's Id in xr.Wares, not
                ' from the passed object. Unmatched transports fall to Other, and the three
                ' energy/fuel values share one color.
                Select Case xr.Wares(Ware.Id).Transport
                    Case "container"
                        clCargoColor = user_interface.CargoColors.Container
                    Case "bulk"
                        clCargoColor = user_interface.CargoColors.Bulk
                    Case "liquid"
                        clCargoColor = user_interface.CargoColors.Liquid
                    Case "energy", "energy fuel", "fuel"
                        clCargoColor = user_interface.CargoColors.EnergyFuel
                    Case "ship"
                        clCargoColor = user_interface.CargoColors.Ship
                    Case Else
                        clCargoColor = user_interface.CargoColors.Other
                End Select

                LabelCaption.Text = xr.Get_Lang(mWare.Name)
                LabelVolume.Text = Format(mWare.Volume, "### ### ### ###") & " m³"
                LabelVolume.ForeColor = clCargoColor
                LabelCargo.Text = xr.Get_Lang(xr.AddInfo(Ware.Transport).Name)
                LabelCargo.ForeColor = clCargoColor
            End If
        End Set
    End Property

    Public Property Selected As Boolean
        Get
            Return (mSelected)
        End Get
        Set(value As Boolean)
            mSelected = value
            Select Case mSelected
                Case False
                    LabelCaption.ForeColor = SystemColors.HotTrack
                    LabelCaption.BackColor = SystemColors.Window
                Case True
                    LabelCaption.ForeColor = SystemColors.HighlightText
                    LabelCaption.BackColor = SystemColors.Highlight
            End Select
        End Set
    End Property

    Private Sub WareListItem_Resize(sender As System.Object, e As EventArgs) Handles Me.Resize
        ' Resets the height on each resize so docking cannot stretch the row.
        Me.Height = PanelCaption.Height + HSeparator1.Height
    End Sub

    Private Sub LabelCaption_Click(sender As Object, e As EventArgs) Handles LabelCaption.Click
        ' An item with no ware never raises Click.
        If Not IsNothing(mWare) Then
            RaiseEvent Click(Me)
        End If
    End Sub

    Private Sub LabelCaption_MouseEnter(sender As Object, e As EventArgs) Handles LabelCaption.MouseEnter
        Dim fntNewFont As New System.Drawing.Font(LabelCaption.Font, FontStyle.Bold Or FontStyle.Underline)
        LabelCaption.Font = fntNewFont

        Me.Focus()
    End Sub

    Private Sub LabelCaption_MouseLeave(sender As Object, e As EventArgs) Handles LabelCaption.MouseLeave
        Dim fntNewFont As New System.Drawing.Font(LabelCaption.Font, FontStyle.Bold)
        LabelCaption.Font = fntNewFont
    End Sub
End Class
