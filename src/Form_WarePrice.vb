' Dialog for choosing the buy or sell price of one ware at one station. The caller sets Ware,
' Station and PriceGroup before showing it. Load limits the slider to the ware's price range and
' starts it at the station's current price. Each slider move updates the label and Price. Apply
' writes Price, or 0 after Reset, back to the station, and returns OK.
Partial Public Class Form_WarePrice
    Inherits System.Windows.Forms.Form

    Public Enum PriceType
        Buy = 1
        Sell = 2
    End Enum

    Public Ware As xr_ware = Nothing
    Public Station As user_station = Nothing
    Public PriceGroup As PriceType = PriceType.Buy
    Public CreditName As String = "Cr"
    ''' <summary>
    ''' Price holds the last slider value. Button_Apply_Click writes it to the station.
    ''' </summary>
    Public Price As Int64

    ''' <summary>
    ''' ResetPrice is set by Reset and cleared by any later slider change. When set, Apply stores 0
    ''' in place of Price.
    ''' </summary>
    Private ResetPrice As Boolean = False

    '*******************************************************************************************************************************

    Private Sub Me_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Without a ware or station, the dialog closes at once with Cancel.
        If (Ware Is Nothing) Or (Station Is Nothing) Then Me.DialogResult = Windows.Forms.DialogResult.Cancel : Exit Sub
        SetFormLocalization()
        Me.Font = SystemFonts.DialogFont
        Me.Text = xr.Get_Lang(Ware.Name)


        With TrackBar_Price
            .Minimum = Ware.Price.Min
            .Maximum = Ware.Price.Max
            ' Ticks mark tenths of the range. For example, with a minimum of 100 and a maximum of
            ' 1100, a tick is placed every 100.
            .TickFrequency = CInt((.Maximum - .Minimum) / 10)

            '*** Setup value
            Dim Value As Int64 = 0
            If PriceGroup = PriceType.Buy Then
                Value = Station.Price_Buy(Ware.Id)
            Else
                Value = Station.Price_Sell(Ware.Id)
            End If
            ' A stored price of 0 means none is set, so the slider starts at the ware's average. A
            ' stored price outside Min..Max makes the TrackBar throw.
            If Value = 0 Then Value = Ware.Price.Average
            .Value = Value
            ' Called directly because assigning a value equal to the current one raises no
            ' ValueChanged event, and the label and Price would stay empty.
            TrackBar_Price_ValueChanged(TrackBar_Price, EventArgs.Empty)
        End With

    End Sub


    Private Sub Button_Apply_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button_Apply.Click
        Select Case PriceGroup
            Case PriceType.Buy
                If ResetPrice = True Then
                    ' Storing 0 clears the custom price. The next time the dialog loads, it falls
                    ' back to the average.
                    Station.Price_Buy(Ware.Id) = 0
                Else
                    Station.Price_Buy(Ware.Id) = Price
                End If
            Case PriceType.Sell
                If ResetPrice = True Then
                    Station.Price_Sell(Ware.Id) = 0
                Else
                    Station.Price_Sell(Ware.Id) = Price
                End If
        End Select

        Me.DialogResult = Windows.Forms.DialogResult.OK

    End Sub

    Private Sub Button_Cancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button_Cancel.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel

    End Sub

    Private Sub TrackBar_Price_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TrackBar_Price.ValueChanged
        If (Ware Is Nothing) Or (Station Is Nothing) Then Exit Sub

        Dim NewValue As String = ""

        CreditName = xr.Localize.Text("[99,10]")

        If PriceGroup = PriceType.Buy Then
            NewValue = xr.Localize.Text("[99,24]: ") & TrackBar_Price.Value & " " & CreditName
        Else
            NewValue = xr.Localize.Text("[99,25]: ") & TrackBar_Price.Value & " " & CreditName
        End If

        Label_Price.Text = NewValue
        Price = TrackBar_Price.Value
        ResetPrice = False
    End Sub

    Private Sub Button_Reset_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button_Reset.Click
        ' Moving the slider raises ValueChanged, which clears ResetPrice, so the flag must be set
        ' afterwards. It is still set when the slider was already at the average.
        TrackBar_Price.Value = Ware.Price.Average
        ResetPrice = True

    End Sub

    Private Sub SetFormLocalization()
        '*** Only if has children
        If HasChildren = True Then
            '*** translation of all Controls
            For Each ControlList As Control In Me.Controls
                user_interface.SetLocalization(ControlList)
            Next
        End If

    End Sub


End Class
