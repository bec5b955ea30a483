''' <summary>
''' A name editor that keeps the last accepted name and shows it in TextName. Pressing Enter with
''' non-empty text accepts the typed name and raises NameChanged. Pressing Enter on empty text
''' beeps, warns and restores the stored name. The file-name characters ? : * \ / " &lt; &gt; | are
''' blocked while typing.
''' </summary>
Public Class ItemName

    Sub New()

        ' Этот вызов является обязательным для конструктора форм Windows Form.
        InitializeComponent()
        ' Добавьте все инициализирующие действия после вызова InitializeComponent().
        Font = SystemFonts.DialogFont

        Dim BoldFont As Font = New Font(Font, FontStyle.Bold)
        LabelCaption.Font = BoldFont

        ' The height is pinned to the text box plus the top padding. The Resize handler reapplies
        ' this, so any height set by a resize is overridden.
        Height = TextName.Height + Padding.Top
        ' Pushes the default "ItemName" into the text box through the setter.
        ItemText = mItemName


    End Sub

    Public Event NameChanged()

    Dim mItemName As String = "ItemName"

    ''' <summary>
    ''' The property is untyped, so it takes and returns Object. Setting it updates the text box but
    ''' does not raise NameChanged.
    ''' </summary>
    Public Property ItemText()
        Get
            ItemText = mItemName
        End Get
        Set(value)
            mItemName = value
            TextName.Text = mItemName
        End Set
    End Property

    Private Sub ItemName_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        Height = TextName.Height + Padding.Top
    End Sub

    Private Sub TextName_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles TextName.KeyDown
        If e.KeyCode = Keys.Enter Then
            If Len(sender.Text) = 0 Then
                Beep()
                MsgBox(xr.Localize.Text("[1001,108]"), MsgBoxStyle.Exclamation) 'Не может быть пустым!
                TextName.Text = mItemName
            Else
                mItemName = TextName.Text
                ' NameChanged is raised only here, after Enter with non-empty text.
                RaiseEvent NameChanged()
            End If
        End If
    End Sub

    Private Sub TextName_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles TextName.KeyPress
        Select Case e.KeyChar
            Case "?"c, ":"c, "*"c, "\"c, "/"c, """"c, "<"c, ">"c, "|"c
                Beep()
                e.Handled = True
        End Select
    End Sub

End Class
