''' <summary>
''' A list row that shows a storage's caption and balance in a colour chosen for that storage type.
''' The constructor switches to the dialog font, sizes the caption panel and labels from the
''' measured width of eighteen zeros, and fixes the row height to caption plus separator. The Resize
''' handler keeps that height. StorageType sets caption text and colours, and Balance sets the
''' balance label.
''' </summary>
Public Class CargoItem
    Private mStorageType As String = "container"
    Private mBalance As Long = 0

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        Me.InitializeComponent()

        ' Вставьте код инициализации после вызова InitializeComponent().
        Me.Font = SystemFonts.DialogFont
        Dim f As New Font(Me.Font, Drawing.FontStyle.Bold)

        ' Eighteen zeros give a reference width for numbers up to that many digits, and its height
        ' sets the caption panel height.
        Dim g As Graphics = Me.CreateGraphics
        Dim s As New String("0"c, 18)
        Dim sz As SizeF = g.MeasureString(s, Me.Font)
        g.Dispose()

        ' Four extra pixels of margin, so with a 13-pixel measured height the panel becomes 17.
        Me.PanelCaption.Height = CInt(sz.Height + 4)
        Me.LabelVolume.Width = CInt(sz.Width)
        ' The balance label is narrower than the volume label, so a measured width of 126 gives 90
        ' pixels.
        Me.LabelBalance.Width = CInt(sz.Width / 1.4)

        Me.HSeparator1.LeftPadding = Me.PanelCaption.Padding.Left
        Me.Height = Me.PanelCaption.Height + Me.HSeparator1.Height

        sz = New SizeF : f.Dispose()

    End Sub

    Public Property StorageType As String
        Get
            Return Me.mStorageType
        End Get
        Set(ByVal Value As String)
            Me.mStorageType = Value

            ' The same colour is applied to the caption and the balance label, so both match the
            ' storage type.
            Dim b As Drawing.Color = user_interface.GetStorageColor(Me.mStorageType)

            ' This text stays as the caption when xr.AddInfo is Nothing; otherwise the caption
            ' comes from the entry keyed by the storage type.
            Dim c As String = xr.Localize.Text("[5,23]")
            If IsNothing(xr.AddInfo) = False Then
                c = xr.Get_Lang(CStr(xr.AddInfo(Me.mStorageType).Name))
            End If

            Me.LabelCaption.Text = c
            Me.LabelCaption.ForeColor = b
            Me.LabelBalance.ForeColor = b
        End Set
    End Property

    Public Property Balance As Long
        Get
            Return Me.mBalance
        End Get
        Set(ByVal Value As Long)
            Me.mBalance = Value

            ' Digits are grouped in threes with spaces, so 1234567 reads 1 234 567 followed by the
            ' unit.
            Dim b As String = Format(Me.mBalance, "### ### ### ###") & " m³"
            ' A zero balance shows an empty label rather than a bare unit.
            If Me.mBalance = 0 Then
                b = ""
            End If

            Me.LabelBalance.Text = b
        End Set
    End Property

    Private Sub StoragesGroup_Item_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        ' Any attempt to resize resets the height, so only the width can change.
        Me.Height = Me.PanelCaption.Height + Me.HSeparator1.Height
    End Sub

    Private Sub LabelCaption_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles LabelCaption.MouseEnter
        Me.Focus()
    End Sub
End Class
