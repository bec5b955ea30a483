''' <summary>
''' Displays one component or component part as a row with three pieces: its localized caption, a
''' bold amount, and a parameter text, plus an optional coloured type label. The constructor sizes
''' the labels from the dialog font and fills them with sample text. Setting Component replaces the
''' caption and parameter text, and setting Amount replaces the amount label. The row height is
''' always the caption panel plus the separator, and it is applied again on every resize.
''' </summary>
Public Class ComponentItem

#Region "Declarations"
    Private mComponent As Object = Nothing
    Private mAmount As Integer = 0
#End Region

#Region "Constructor"
    Public Sub New()

        ' Dieser Aufruf ist für den Designer erforderlich.
        Me.InitializeComponent()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.

        Me.Font = System.Drawing.SystemFonts.DialogFont

        Dim BoldFont As New Font(Me.Font, FontStyle.Bold)
        Dim g As Graphics = Me.CreateGraphics
        ' Widths come from the measured width of eighteen zeros. The spacer gets the full width,
        ' while the parameter and amount labels get that width divided by 1.4, so a width of 126
        ' pixels gives each of them 90.
        Dim tmp As String = New String("0"c, 18)
        Dim tsize As SizeF = g.MeasureString(tmp, Me.Font)
        g.Dispose()

        Me.LabelSpacer.Width = tsize.Width
        Me.LabelParameter.Width = tsize.Width / 1.4
        Me.LabelAmount.Width = tsize.Width / 1.4

        Me.LabelAmount.Font = BoldFont

        ' The caption panel is the text height plus a 4-pixel margin.
        Me.PanelCaption.Height = tsize.Height + 4
        Me.HSeparator1.LeftPadding = Me.PanelCaption.Padding.Left
        Me.Height = PanelCaption.Height + HSeparator1.Height

        tsize = Nothing

        Me.LabelCaption.Text = "Component"
        Me.LabelAmount.Text = "1"
        Me.LabelAmount.ForeColor = Color.Green
        Me.LabelParameter.Text = "+6%"

    End Sub
#End Region

#Region "Properties"
    Public Property Component() As Object
        Get
            Return Me.mComponent
        End Get
        Set(ByVal value As Object)
            Me.mComponent = value
            ' Assigning Nothing only clears the field, and the labels keep their previous text.
            If Not IsNothing(Me.mComponent) Then
                Dim tmp_Parameters As String = ""
                Dim tmp_Color As Color = Color.Black
                ' The spacer is cleared so that a new value without a cargo bay does not keep the
                ' previous type name.
                Me.LabelSpacer.Text = ""
                If TypeOf Me.mComponent Is xr_component Then
                    xr.Get_Lang(Me.mComponent.Name)
                    If Me.mComponent.Efficiency > 0 Then
                        ' The efficiency fraction becomes a percentage, so 0.5 shows as "+50%".
                        tmp_Parameters = "+" & Me.mComponent.Efficiency * 100 & "%"
                    End If

                    If Me.mComponent.ComponentClass = "storage" Then
                        ' Each cargobay part overwrites the parameter text, so the last cargobay
                        ' in the list wins and replaces any efficiency text.
                        For Each part As xr_component_part In Me.mComponent.GetPartsList
                            If part.PartClass = "cargobay" Then
                                Dim tmp_Part As xr_part_cargobay = part.Part
                                tmp_Parameters = Trim(Format(tmp_Part.Cargo, "### ### ### ###")) & " m³"
                                tmp_Color = user_interface.GetStorageColor(tmp_Part.Type)
                                Me.LabelSpacer.Text = tmp_Part.GetTypeName
                                Me.LabelSpacer.ForeColor = tmp_Color
                            End If
                        Next
                    End If
                ElseIf TypeOf Me.mComponent Is xr_component_part Then
                    Dim part As xr_component_part = Me.mComponent
                    xr.Get_Lang(part.Name)
                    If TypeOf part.Part Is xr_part_cargobay Then
                        ' Cargo is multiplied by the part's amount, and the format groups the
                        ' digits with spaces.
                        tmp_Parameters = Format(part.Part.Cargo * part.Amount, "### ### ### ###") & " m³"
                        tmp_Color = user_interface.GetStorageColor(part.Part.Type)
                        Me.LabelSpacer.Text = part.Part.GetTypeName
                        Me.LabelSpacer.ForeColor = tmp_Color
                    ElseIf TypeOf part.Part Is xr_part_shieldgenerator Then
                        tmp_Parameters = Format(part.Part.Recharge * part.Amount, "### ### ### ###") & " W"
                    End If
                End If

                ' Both branches reach here, and the member calls are late-bound because the field
                ' is typed Object.
                Me.LabelCaption.Text = xr.Get_Lang(Me.mComponent.Name)
                Me.LabelParameter.ForeColor = tmp_Color
                Me.LabelParameter.Text = tmp_Parameters
            End If
        End Set
    End Property

    Public Property Amount() As Integer
        Get
            Return Me.mAmount
        End Get
        Set(ByVal value As Integer)
            Me.mAmount = value
            Me.LabelAmount.Text = Me.Amount
        End Set
    End Property
#End Region

#Region "Events"

    Private Sub BalanceGroup_Item_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        ' Only the height is fixed here, so resizing can still change the width.
        Me.Height = PanelCaption.Height + HSeparator1.Height
    End Sub

    Private Sub LabelCaption_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles LabelCaption.MouseEnter
        Me.Focus()
    End Sub

#End Region

End Class
