''' <summary>
''' Shows wares as a vertical stack of WareListItem rows inside this control and tracks which one is
''' highlighted. FillWaresList builds one list from a filtered collection, ordered by key.
''' FillSortedWaresList builds up to four sections, each with a heading label and a separator. Both
''' first clear every existing child. Each row's Click goes to Ware_Click, which moves the highlight
''' and raises SelectedChanged, and both selection setters reuse that path. Rows are docked to the
''' top and brought to the front as they are added, so the first row added shows at the top but sits
''' at the highest index in Controls.
''' </summary>
Public Class WareList
    ''' <summary>
    ''' The highlighted row, read by both selection properties; Nothing until the first selection.
    ''' </summary>
    Private mSelectedItem As WareListItem = Nothing
    ''' <summary>
    ''' Bold font shared by every heading label of the last grouped fill, kept so it can be disposed
    ''' when the next grouped fill replaces it.
    ''' </summary>
    Private mHeadingFont As System.Drawing.Font = Nothing
    Public Event SelectedChanged(ware As xr_ware)

    Public Sub New()

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()
        Me.Font = System.Drawing.SystemFonts.DialogFont

    End Sub

    Public Property SelectedItem As xr_ware
        Get
            If Not IsNothing(mSelectedItem) Then
                Return (mSelectedItem.Ware)
            Else
                Return (Nothing)
            End If
        End Get
        Set(value As xr_ware)
            ' Rows are matched by Id rather than by instance, so a different xr_ware object with
            ' the same Id still selects the row; if no row matches, the selection stays as it was.
            For Each ctlControl As Control In Me.Controls
                If TypeOf (ctlControl) Is WareListItem Then
                    Dim ctlItem As WareListItem = CType(ctlControl, WareListItem)

                    If ctlItem.Ware.Id = value.Id Then
                        Ware_Click(ctlItem)
                        Me.ScrollControlIntoView(ctlItem)
                        Exit For
                    End If
                End If
            Next
        End Set
    End Property

    Public Property SelectedIndex As Integer
        Get
            ' Returns the 1-based position from the top row, as taken by the setter; 0 is returned
            ' when nothing is selected.
            If Not IsNothing(mSelectedItem) Then
                For index As Integer = 0 To Me.Controls.Count - 1
                    If TypeOf (Me.Controls(index)) Is WareListItem AndAlso CType(Me.Controls(index), WareListItem).Ware.Id = mSelectedItem.Ware.Id Then
                        ' Rows are stacked in reverse index order: with 5 controls, index 4 is
                        ' position 1 and index 0 is position 5. Heading and separator controls
                        ' count as positions too.
                        Return (Me.Controls.Count - index)
                    End If
                Next
            End If

            Return (0)
        End Get
        Set(value As Integer)
            ' Position 1 maps to index Count-1; for example, with 6 controls a value of 2 gives
            ' index 4. If that position holds a heading or a separator, nothing happens.
            If value > 0 And value <= Me.Controls.Count Then
                Dim intRealPos As Integer = Me.Controls.Count - value
                If TypeOf (Me.Controls(intRealPos)) Is WareListItem Then
                    Dim ctlItem As WareListItem = CType(Me.Controls(intRealPos), WareListItem)
                    Ware_Click(ctlItem)
                    Me.ScrollControlIntoView(ctlItem)
                End If
            End If
        End Set
    End Property

    Public Sub FillWaresList(wares As Collection)
        DeleteItemControls()

        If Not IsNothing(wares) Then
            Dim xrWare As xr_ware = Nothing
            Dim dicWares As New SortedList(Of String, xr_ware)
            For Each xrWare In wares
                ' Keeps only wares whose size is not part, whose transport is neither inventory
                ' nor equipment, and whose name contains "{" but not "Test".
                If xrWare.Size <> "part" AndAlso (xrWare.Transport = "inventory" Or xrWare.Transport = "equipment") = False _
                   AndAlso InStr(xrWare.Name, "Test") = 0 AndAlso InStr(xrWare.Name, "{") <> 0 Then

                    Dim strDicKey As String = xr.Get_Lang(xrWare.Name)

                    If dicWares.ContainsKey(strDicKey) Then
                        Dim intIndex As Integer = 1
                        Dim strNewDicKey As String = strDicKey

                        ' Suffixes build on each other: if "A" is taken, "A_1" is tried, then
                        ' "A_1_2", then "A_1_2_3", so SortedList.Add never meets a duplicate key.
                        Do
                            strNewDicKey &= "_" & CStr(intIndex)
                            intIndex += 1
                        Loop While dicWares.ContainsKey(strNewDicKey)

                        strDicKey = strNewDicKey
                    End If

                    dicWares.Add(strDicKey, xrWare)
                End If
            Next

            For Each kvpWare As KeyValuePair(Of String, xr_ware) In dicWares
                xrWare = kvpWare.Value
                Dim ctlItem As New WareListItem() With {.Name = "ware_list_item_" & xrWare.Id, .Ware = xrWare, .Dock = DockStyle.Top}
                With ctlItem
                    Me.Controls.Add(ctlItem)
                    ' Bringing each new row to the front makes it dock below the rows already
                    ' added, so the SortedList order reads top to bottom.
                    .BringToFront()
                    AddHandler .Click, AddressOf Ware_Click
                End With
            Next
        End If
    End Sub

    Public Sub FillSortedWaresList(wares As Collection)
        DeleteItemControls()

        ' The old font is disposed here, after DeleteItemControls has removed the labels that used
        ' it.
        If Not IsNothing(mHeadingFont) Then mHeadingFont.Dispose()
        mHeadingFont = New System.Drawing.Font(Me.Font, FontStyle.Bold)
        Dim fntHeading As System.Drawing.Font = mHeadingFont
        Dim g As Graphics = Me.CreateGraphics
        ' The height of 18 zeros in the bold font sets the heading height; the extra 6 covers the
        ' label's 3 + 3 vertical padding.
        Dim x As String = New String("0"c, 18)
        Dim sz As SizeF = g.MeasureString(x, fntHeading)
        g.Dispose()


        Dim waresProduction As Collection = Nothing
        Dim waresOther As Collection = Nothing
        Dim waresIllegal As Collection = Nothing
        Dim waresSr As Collection = Nothing

        ' Fills the four group collections by reference; a group left Nothing gets no heading.
        xr.Get_WaresByGroup(wares, waresProduction, waresOther, waresIllegal, waresSr)

        Dim colWares As Collection = Nothing
        Dim strHeading As String = ""

        ' Sections appear top to bottom in the order waresProduction, waresOther, waresIllegal,
        ' waresSr, each as heading, separator, then its wares in collection order.
        For index As Integer = 1 To 4
            Select Case index
                Case 1
                    colWares = waresProduction
                    strHeading = xr.Localize.Text("[7,11]")
                Case 2
                    colWares = waresOther
                    strHeading = xr.Localize.Text("[7,12]")
                Case 3
                    colWares = waresIllegal
                    strHeading = xr.Localize.Text("[7,13]")
                Case 4
                    colWares = waresSr
                    strHeading = xr.Localize.Text("[7,14]")
            End Select
            If Not IsNothing(colWares) Then
                Dim lblHeading As New Label
                With lblHeading
                    .AutoSize = False
                    .Padding = New Padding(0, 3, 0, 3)
                    .Dock = DockStyle.Top
                    .Height = CInt(sz.Height + 6)
                    .TextAlign = ContentAlignment.MiddleCenter
                    .Font = fntHeading
                    .ForeColor = SystemColors.WindowText
                    .BackColor = SystemColors.ButtonFace
                    .Text = strHeading
                    Me.Controls.Add(lblHeading)
                    .BringToFront()
                End With

                Dim ctlSeparator As New HSeparator() With {.Dock = DockStyle.Top}
                With ctlSeparator
                    Me.Controls.Add(ctlSeparator)
                    .BringToFront()
                End With

                For Each xrWare As xr_ware In colWares
                    Dim ctlItem As New WareListItem() With {.Name = "ware_list_item_" & xrWare.Id, .Ware = xrWare, .Dock = DockStyle.Top}
                    With ctlItem
                        Me.Controls.Add(ctlItem)
                        .BringToFront()
                        AddHandler .Click, AddressOf Ware_Click
                    End With
                Next
            End If
        Next
    End Sub

    Private Sub DeleteItemControls()
        ' The loop bound is read once, so the loop runs once per original child and always takes
        ' the current first child.
        For index As Integer = 1 To Me.Controls.Count
            Dim ctlItem As Control = Me.Controls.Item(0)
            DeleteItemSubControls(ctlItem)
            Me.Controls.Remove(ctlItem)
            ctlItem.Dispose()
        Next
    End Sub

    Private Sub DeleteItemSubControls(c As Control)
        If c.Controls.Count > 0 Then
            For Each ctlItem As Control In c.Controls
                DeleteItemSubControls(ctlItem)
                Me.Controls.Remove(ctlItem)
                ctlItem.Dispose()
            Next
        End If
    End Sub

    ''' <summary>
    ''' Every selection path runs through here, including both property setters; SelectedChanged is
    ''' raised even when the same row is chosen again.
    ''' </summary>
    Private Sub Ware_Click(sender As WareListItem)
        If Not IsNothing(mSelectedItem) Then
            mSelectedItem.Selected = False
        End If
        mSelectedItem = sender
        mSelectedItem.Selected = True

        RaiseEvent SelectedChanged(sender.Ware)
    End Sub

End Class
