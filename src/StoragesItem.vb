''' <summary>
''' A list row for one cargo bay that shows its type name and cargo volume, plus a separately set
''' balance, in the colour of the bay's type. The constructor sizes the panel and labels from the
''' measured width of eighteen zeros in the dialog font, and the Resize handler holds the height at
''' caption plus separator. Setting Storage fills the caption and volume labels, and setting Balance
''' fills the balance label.
''' </summary>
Public Class StoragesItem

    ''' <summary>
    ''' Stays Nothing until Storage is set, and the Storage setter accepts Nothing.
    ''' </summary>
    Private mStorage As xr_part_cargobay = Nothing
    Private mBalance As Long = 0

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        Me.InitializeComponent()

        ' Вставьте код инициализации после вызова InitializeComponent().
        Me.Font = SystemFonts.DialogFont
        Dim f As New Font(Me.Font, Drawing.FontStyle.Bold)

        Dim g As Graphics = Me.CreateGraphics
        Dim s As New String("0"c, 18)
        Dim sz As SizeF = g.MeasureString(s, Me.Font)
        g.Dispose()

        Me.PanelCaption.Height = CInt(sz.Height + 4)
        Me.LabelVolume.Width = CInt(sz.Width)
        Me.LabelBalance.Width = CInt(sz.Width / 1.4)

        Me.HSeparator1.LeftPadding = Me.PanelCaption.Padding.Left
        Me.Height = Me.PanelCaption.Height + Me.HSeparator1.Height

        sz = New SizeF : f.Dispose()

    End Sub

    Public Property Storage As xr_part_cargobay
        Get
            Return Me.mStorage
        End Get
        Set(value As xr_part_cargobay)
            Me.mStorage = value

            ' Setting Nothing clears only the field, so the labels keep the previous bay's text
            ' and colours.
            If IsNothing(Me.mStorage) = False Then
                Dim c As String = Me.mStorage.GetTypeName
                Dim b As Drawing.Color = user_interface.GetStorageColor(Me.mStorage.Type)
                Me.LabelCaption.Text = c
                Me.LabelCaption.ForeColor = b
                Me.LabelBalance.ForeColor = b
                ' The volume label is written only here, so it changes only when a new bay is
                ' assigned.
                Me.LabelVolume.Text = Format(Me.mStorage.Cargo, "### ### ### ###") & " m³"
                Me.LabelVolume.ForeColor = b
            End If
        End Set
    End Property

    Public Property Balance As Long
        Get
            Return Me.mBalance
        End Get
        Set(ByVal Value As Long)
            Me.mBalance = Value

            Dim b As String = Format(Me.mBalance, "### ### ### ###") & " m³"
            ' With zero the balance label is emptied, so only a nonzero balance appears beside the
            ' volume.
            If Me.mBalance = 0 Then
                b = ""
            End If

            Me.LabelBalance.Text = b
        End Set
    End Property

    Private Sub StoragesGroup_Item_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        ' Resetting the height on every resize keeps the row exactly caption plus separator tall.
        Me.Height = Me.PanelCaption.Height + Me.HSeparator1.Height
    End Sub

    Private Sub LabelCaption_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles LabelCaption.MouseEnter
        ' Moving the mouse over the caption gives this row the keyboard focus.
        Me.Focus()
    End Sub

End Class
