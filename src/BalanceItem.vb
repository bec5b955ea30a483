''' <summary>
''' Shows one ware's line in a balance list: a coloured caption, then debit, credit and balance
''' labels. The constructor sizes the labels from the dialog font and fills them with sample values.
''' Assigning bn sets the caption and calls Restore, which colours each figure by its sign. Restore
''' reads the item held in mBalanceItem, so bn must be set before it is called directly. Changing
''' Factor or ShowZeroValue has no visible effect until the next Restore.
''' </summary>
Public Class BalanceItem

    Private mBalanceItem As user_balance_item = Nothing
    Private mFactor As Double = 0
    Public ShowZeroValue As Boolean = False


    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        Me.Font = SystemFonts.DialogFont

        ' The bold copy is used only by the balance label. The width is measured with the regular
        ' font, so bold digits get no extra room.
        Dim Font As New Font(Me.Font, FontStyle.Bold)
        ' Eighteen zeros give the width for the widest figure expected in the balance column.
        Dim Template As New String("0"c, 18)
        Dim g As Graphics = CreateGraphics()
        Dim Size As SizeF = g.MeasureString(Template, Me.Font)
        g.Dispose()
        LabelBalance.Width = Size.Width
        LabelBalance.Font = Font
        ' Debit and credit get the measured width divided by 1.4, so a text about 13 zeros wide
        ' fits.
        LabelCredit.Width = Size.Width / 1.4
        LabelDebit.Width = Size.Width / 1.4
        ' The four extra pixels give a margin above and below the text. The Resize handler keeps
        ' the control at this caption height plus the separator.
        PanelCaption.Height = Size.Height + 4
        HSeparator1.LeftPadding = PanelCaption.Padding.Left
        Me.Height = PanelCaption.Height + HSeparator1.Height

        Size = Nothing

        '*** Setup
        LabelCaption.Text = "Ware"
        LabelCaption.ForeColor = Color.Sienna

        LabelDebit.Text = "100"
        LabelDebit.ForeColor = Color.Green

        LabelCredit.Text = "- 40"
        LabelCredit.ForeColor = Color.DarkRed

        LabelBalance.Text = "60"
        LabelBalance.ForeColor = Color.Green


    End Sub


    Public Property Factor As Double
        Get
            Return mFactor
        End Get
        Set(ByVal value As Double)
            ' A refresh happens only when the value actually changes and an item is loaded. `And`
            ' evaluates both sides, but both are plain tests.
            Dim Restore As Boolean = False
            If mFactor <> value Then Restore = True
            mFactor = value
            If Not IsNothing(mBalanceItem) And Restore = True Then Me.Restore()
        End Set
    End Property


    '*************************************************************************************************************************
    Public Property bn As user_balance_item
        Get
            Return mBalanceItem
        End Get
        Set(ByVal value As user_balance_item)
            ' Assigning Nothing keeps the caption and figures that are already shown.
            mBalanceItem = value
            If Not IsNothing(mBalanceItem) Then
                Dim Transp As String = xr.Wares.Item(mBalanceItem.Ware.Id).Transport

                ' The caption colour comes from the ware's cargo colour, so captions differ by
                ' ware type.
                Dim c As Color = user_interface.GetWareCargoColor(mBalanceItem.Ware.Id)
                LabelCaption.ForeColor = c
                LabelCaption.Text = xr.Get_Lang(xr.Wares.Item(mBalanceItem.Ware.Id).name)

                '*** Update components
                Restore()
            End If
        End Set
    End Property


    ''' <summary>
    ''' Sign rules for each figure: positive is green and negative is dark red, and both show the
    ''' item's preformatted text. Zero is gray. For example, a debit of -5 turns LabelDebit dark red
    ''' with DebitText. A NaN value matches no Case, so that label keeps its earlier text.
    ''' </summary>
    Public Sub Restore()

        '*** Groups summary
        Dim D As Double = mBalanceItem.Debit
        Dim C As Double = mBalanceItem.Credit
        Dim B As Double = mBalanceItem.Balance
        Dim DText As String = mBalanceItem.DebitText
        Dim CText As String = mBalanceItem.CreditText
        Dim BText As String = mBalanceItem.BalanceText

        Select Case D
            Case Is > 0
                LabelDebit.ForeColor = Color.Green
                LabelDebit.Text = DText
            Case Is < 0
                LabelDebit.ForeColor = Color.DarkRed
                LabelDebit.Text = DText
            Case 0
                ' A zero debit or credit is blank unless ShowZeroValue is set.
                If ShowZeroValue = True Then
                    LabelDebit.Text = "0"
                Else
                    LabelDebit.Text = ""
                End If
                LabelDebit.ForeColor = Color.Gray
        End Select

        Select Case C
            Case Is > 0
                LabelCredit.ForeColor = Color.Green
                LabelCredit.Text = CText
            Case Is < 0
                LabelCredit.ForeColor = Color.DarkRed
                LabelCredit.Text = CText
            Case 0
                If ShowZeroValue = True Then
                    LabelCredit.Text = "0"
                Else
                    LabelCredit.Text = ""
                End If
                LabelCredit.ForeColor = Color.Gray
        End Select

        Select Case B
            Case Is > 0
                LabelBalance.ForeColor = Color.Green
                LabelBalance.Text = BText
            Case Is < 0
                LabelBalance.ForeColor = Color.DarkRed
                LabelBalance.Text = BText
            ' The balance always shows "0" when it is zero, whatever ShowZeroValue says, so the
            ' total column is never empty.
            Case 0
                LabelBalance.ForeColor = Color.Gray
                LabelBalance.Text = "0"
        End Select

    End Sub

    '*************************************************************************************************
    Private Sub BalanceGroup_Item_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        ' Height is reset on every resize, so only the width can be changed from outside.
        Me.Height = PanelCaption.Height + HSeparator1.Height
    End Sub

    Private Sub LabelCaption_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles LabelCaption.MouseEnter

        Me.Focus()
    End Sub
End Class
