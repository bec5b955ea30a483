''' <summary>
''' Shows one ship as a two-row strip of cells in a ship-loading list and turns clicks on those
''' cells into actions on the ship. Setting Ship runs SetShipTable, which builds child panels: a
''' name cell, an amount cell and a free-volume cell for each storable ware in buildResources and
''' then upgrades, two price cells and a delete cell. Me_Paint draws the gray grid behind those
''' panels. Each panel paints itself through its own handler, and every handler borrows the shared
''' myContext and myBuffer fields for that one paint only. Clicks call WareUnload or WareUnloadAll,
''' or raise Selected and Deleted, and the ship's WareLoadChanged event repaints everything;
''' buildResources and upgrades must be set before Ship, because panels are only built at that
''' moment.
''' </summary>
Public Class ShipsLoading_Ship
    ''' <summary>
    ''' Raised when the name cell is clicked, after the cell has been marked selected and repainted.
    ''' </summary>
    Public Event Selected(ByVal ship As xr_ship)
    ''' <summary>
    ''' Raised by the delete cell only after WareUnloadAll has run, so listeners receive a ship
    ''' whose wares are already unloaded.
    ''' </summary>
    Public Event Deleted(ByVal ship As xr_ship)
    ''' <summary>
    ''' Wares whose columns come straight after the name cell; every item must be a
    ''' Form_Building.CaptionWare, because the loops in Me_Paint and SetShipTable cast each one to
    ''' that type.
    ''' </summary>
    Public buildResources As Collection = Nothing
    ''' <summary>
    ''' Wares laid out after buildResources and cast the same way; if both lists are Nothing,
    ''' neither the price cells nor the delete cell are created.
    ''' </summary>
    Public upgrades As Collection = Nothing
    Public cargos As Collection = Nothing

    ''' <summary>
    ''' Declared WithEvents so the ship's WareLoadChanged event reaches mShip_WareLoadChanged;
    ''' assign it through Ship so that the panels are built.
    ''' </summary>
    Public WithEvents mShip As xr_ship = Nothing

    'Drawing objects
    Private iWidth As Integer
    ''' <summary>
    ''' iWidth and iHeight are the size of one grid cell, fixed once in the constructor from the
    ''' font; every layout and paint method positions cells in multiples of them.
    ''' </summary>
    Private iHeight As Integer
    ''' <summary>
    ''' Shared by all paint handlers; each handler assigns these at its start and disposes them at
    ''' its end, so they hold nothing usable between paints.
    ''' </summary>
    Private myContext As BufferedGraphicsContext
    Private myBuffer As BufferedGraphics

    ''' <summary>
    ''' Read by ShipNamePanel_Paint; a click on the name cell sets it True, and otherwise only the
    ''' IsSelected setter changes it.
    ''' </summary>
    Private mIsSelected As Boolean = False


    Public Sub New()
        ' Dieser Aufruf ist für Designer erforderlich.
        InitializeComponent()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
        Me.Font = SystemFonts.DialogFont
        ' A temporary Graphics is needed for measuring because no paint event is running yet; it
        ' is disposed once the cell size is known.
        Dim grafic As Graphics = Me.CreateGraphics
        Dim tmpFont As Font = New Font(Me.Font, FontStyle.Bold)
        ' The cell width is the width of the sample number 10000000 grouped with spaces in the
        ' bold font, so an eight-digit amount fits in one cell.
        Dim text As String = Trim(Format(10000000, "### ### ###"))
        Dim measure As SizeF = grafic.MeasureString(text, tmpFont)
        Me.iWidth = CInt(measure.Width)
        ' Adds 9 pixels of vertical room to the text height; for example, a measured height of
        ' 13.4 gives CInt(22.4) = 22.
        Me.iHeight = CInt(measure.Height + 9)
        ' Two rows of cells plus padding; with iHeight 22 and a padding of 3 at top and bottom,
        ' the control is 50 pixels high.
        Me.Height = (Me.iHeight * 2) + Me.Padding.Top + Me.Padding.Bottom
        grafic.Dispose()
        measure = Nothing
        tmpFont.Dispose()
    End Sub


    ''' <summary>
    ''' Draws the grid borders and cell fills underneath the child panels; every panel is inset by
    ''' one pixel, so these DarkGray outlines stay visible around each of them.
    ''' </summary>
    Private Sub Me_Paint(sender As Object, _
                         e As PaintEventArgs) Handles MyClass.Paint
        myContext = BufferedGraphicsManager.Current
        ' Drawing goes to an off-screen buffer that is rendered in a single step, which avoids
        ' flicker while the cells are drawn one by one.
        myBuffer = myContext.Allocate(e.Graphics, sender.DisplayRectangle)

        ' Eigentliche Zeichnung
        'Drawing properties
        Dim grafic As Graphics = myBuffer.Graphics
        grafic.Clear(SystemColors.Control)
        Dim top As Integer = Me.Padding.Top - 1
        Dim left As Integer = Me.Padding.Left
        Dim cellpositionX As Integer = 0
        Dim cellwidth As Integer = iWidth
        Dim cellheight As Integer = iHeight
        Dim myPen As Pen = New Pen(Color.DarkGray)
        Dim mySolidBrush As New SolidBrush(SystemColors.Control)
        Dim tmpRect As System.Drawing.Rectangle = Nothing
        Dim tmpCaptionRect As System.Drawing.Rectangle = Nothing
        Dim tmpCaptionRect2 As System.Drawing.Rectangle = Nothing
        Dim myWhiteBrush As New SolidBrush(Color.Black)
        Dim format As New StringFormat
        format.Alignment = StringAlignment.Near
        format.LineAlignment = StringAlignment.Center
        Dim bFont As New Font(Me.Font, FontStyle.Bold)
        '########### Zeichnung der Überschift ###########
        tmpRect = New Rectangle(CInt(left), CInt(top), CInt(iWidth * 2), CInt(cellheight * 2))
        grafic.DrawRectangle(myPen, tmpRect)
        ' Before a ship is set, the name cell shows a localized placeholder; once a ship is set,
        ' the ship_name panel covers this text.
        If Me.mShip Is Nothing Then
            grafic.DrawString(xr.Localize.Text("[7,48]"), Me.Font, myWhiteBrush, CType(tmpRect, RectangleF), format)
        Else
            grafic.DrawString(Me.mShip.Name, Me.Font, myWhiteBrush, CType(tmpRect, RectangleF), format)
        End If

        cellpositionX = CInt(iWidth * 2)
        If Not Me.mShip Is Nothing Then
            format.Alignment = StringAlignment.Center

            If Not Me.buildResources Is Nothing Then
                ' A column is drawn for every ware in the list, including wares that SetShipTable
                ' skips because the ship cannot store them, so those wares show as empty framed
                ' cells.
                For Each x As Form_Building.CaptionWare In Me.buildResources
                    tmpCaptionRect = New Rectangle(CInt(left + cellpositionX), CInt(top), CInt(cellwidth), CInt(cellheight))
                    tmpCaptionRect2 = New Rectangle(CInt(left + cellpositionX), CInt(top + cellheight), CInt(cellwidth), CInt(cellheight))
                    grafic.FillRectangle(mySolidBrush, tmpCaptionRect)
                    grafic.DrawRectangle(myPen, tmpCaptionRect)
                    grafic.FillRectangle(mySolidBrush, tmpCaptionRect2)
                    grafic.DrawRectangle(myPen, tmpCaptionRect2)
                    cellpositionX += iWidth
                Next
            End If

            If Not Me.upgrades Is Nothing Then
                For Each x As Form_Building.CaptionWare In Me.upgrades
                    tmpCaptionRect = New Rectangle(CInt(left + cellpositionX), CInt(top), CInt(cellwidth), CInt(cellheight))
                    tmpCaptionRect2 = New Rectangle(CInt(left + cellpositionX), CInt(top + cellheight), CInt(cellwidth), CInt(cellheight))
                    grafic.FillRectangle(mySolidBrush, tmpCaptionRect)
                    grafic.DrawRectangle(myPen, tmpCaptionRect)
                    grafic.FillRectangle(mySolidBrush, tmpCaptionRect2)
                    grafic.DrawRectangle(myPen, tmpCaptionRect2)
                    cellpositionX += iWidth
                Next
            End If

            ' After the ware columns come two top cells for the price panels and one double-width
            ' bottom cell for the delete panel; for example, with Padding.Left 0, iWidth 80 and
            ' three wares, they start at x = 160 + 3 * 80 = 400.
            If Not Me.buildResources Is Nothing Or Not Me.upgrades Is Nothing Then
                tmpCaptionRect = New Rectangle(CInt(left + cellpositionX), CInt(top), CInt(cellwidth), CInt(cellheight))
                tmpCaptionRect2 = New Rectangle(CInt(left + cellpositionX + cellwidth), CInt(top), CInt(cellwidth), CInt(cellheight))
                grafic.DrawRectangle(myPen, tmpCaptionRect)
                grafic.DrawRectangle(myPen, tmpCaptionRect2)
                tmpCaptionRect = New Rectangle(CInt(left + cellpositionX), CInt(top + cellheight), CInt(cellwidth * 2), CInt(cellheight))
                grafic.DrawRectangle(myPen, tmpCaptionRect)
            End If


        End If

        ' Anzeige zeichnen
        myBuffer.Render(e.Graphics)

        ' The buffer and context are released at the end of every paint, and the next paint
        ' allocates new ones.
        myBuffer.Dispose()
        myContext.Dispose()
        myPen.Dispose()
        mySolidBrush.Dispose()
        myWhiteBrush.Dispose()
        format.Dispose()
        bFont.Dispose()
    End Sub

    Private Sub Me_Resize(sender As Object, e As System.EventArgs) Handles Me.Resize
        ' Re-applies the two-row height so that an owner can change only the width; the assigned
        ' value never changes, so the Resize this raises settles at once.
        Me.Height = (Me.iHeight * 2) + Me.Padding.Top + Me.Padding.Bottom
    End Sub

    Public Property IsSelected() As Boolean
        Get
            Return Me.mIsSelected
        End Get
        Set(ByVal value As Boolean)
            Me.mIsSelected = value
            ' Repaints the control and its panels only when a ship is present, because without a
            ' ship there is no name panel to show the selection.
            If Not Me.mShip Is Nothing Then Me.Refresh()
        End Set
    End Property

    Public Property Ship As xr_ship
        Get
            Return Me.mShip
        End Get
        Set(value As xr_ship)
            Me.mShip = value
            ' Panels are rebuilt from buildResources and upgrades as they are at this moment;
            ' later changes to those lists do not appear until Ship is assigned again.
            If Not Me.mShip Is Nothing Then Me.SetShipTable()
        End Set
    End Property


    ''' <summary>
    ''' Lays out the panels in columns of width iWidth: the name cell spans two columns and both
    ''' rows; each ware then gets a column with its amount in the top row and its free volume in the
    ''' bottom row; last come the price and second-price cells on top, with a double-width delete
    ''' cell beneath them.
    ''' </summary>
    Private Sub SetShipTable()

        'Drawing properties
        Dim top As Integer = Me.Padding.Top - 1
        Dim left As Integer = Me.Padding.Left
        Dim cellpositionX As Integer = 0
        Dim cellwidth As Integer = Me.iWidth
        Dim cellheight As Integer = Me.iHeight
        Dim myPen As Pen = New Pen(Color.DarkGray)
        Dim mySolidBrush As New SolidBrush(Color.WhiteSmoke)
        Dim tmpRect As New Rectangle
        Dim tmpCaptionRect As New Rectangle
        Dim tmpCaptionRect2 As New Rectangle
        Dim myWhiteBrush As New SolidBrush(Color.Black)
        Dim format As New StringFormat
        format.Alignment = StringAlignment.Near
        format.LineAlignment = StringAlignment.Center
        Dim bFont As New Font(Me.Font, FontStyle.Bold)

        '########### Zeichnung der Überschift ###########
        Me.ClearPanels()
        tmpRect = New Rectangle(CInt(left), CInt(top), CInt(iWidth * 2), CInt(cellheight * 2))
        Dim panelShipName As New Panel
        panelShipName.Name = "ship_name"
        panelShipName.BackColor = Color.White
        Me.Controls.Add(panelShipName)
        ' The one-pixel inset on each side leaves the border drawn by Me_Paint uncovered.
        panelShipName.Left = tmpRect.Left + 1
        panelShipName.Top = tmpRect.Top + 1
        panelShipName.Width = tmpRect.Width - 1
        panelShipName.Height = tmpRect.Height - 1
        AddHandler panelShipName.Paint, AddressOf Me.ShipNamePanel_Paint
        AddHandler panelShipName.MouseEnter, AddressOf Me.ShipNamePanel_MouseEnter
        AddHandler panelShipName.MouseLeave, AddressOf Me.ShipNamePanel_MouseLeave
        AddHandler panelShipName.Click, AddressOf Me.ShipNamePanel_Click

        cellpositionX = CInt(iWidth * 2)
        ' Ship only calls this method with a ship set, so this condition always holds here.
        If Not Me.mShip Is Nothing Then
            format.Alignment = StringAlignment.Center

            '########## Gibt es waren die über spezielle Module geladen werden? ###########
            If Not Me.buildResources Is Nothing Then
                For Each x As Form_Building.CaptionWare In Me.buildResources

                    tmpCaptionRect = New Rectangle(CInt(left + cellpositionX), CInt(top), CInt(cellwidth), CInt(cellheight))
                    tmpCaptionRect2 = New Rectangle(CInt(left + cellpositionX), CInt(top + cellheight), CInt(cellwidth), CInt(cellheight))

                    '########## Kann das Schiff diese Ware mitnehmen ###########
                    If Me.mShip.HasStorage(xr.Wares(x.WareId).Transport) = True Then
                        '######### Event Panels einzeichnen
                        Dim panelWareAmount As New Panel
                        ' The panel name embeds the ware id, and Tag carries the CaptionWare that
                        ' the paint and click handlers read back.
                        panelWareAmount.Name = "wareAmount_" & x.WareId
                        panelWareAmount.BackColor = Color.White
                        panelWareAmount.Tag = x
                        Me.Controls.Add(panelWareAmount)
                        panelWareAmount.Left = tmpCaptionRect.Left + 1
                        panelWareAmount.Top = tmpCaptionRect.Top + 1
                        panelWareAmount.Width = tmpCaptionRect.Width - 1
                        panelWareAmount.Height = tmpCaptionRect.Height - 1
                        AddHandler panelWareAmount.Paint, AddressOf Me.WareAmountPanel_Paint
                        AddHandler panelWareAmount.MouseEnter, AddressOf Me.WareAmountPanel_MouseEnter
                        AddHandler panelWareAmount.MouseLeave, AddressOf Me.WareAmountPanel_MouseLeave
                        AddHandler panelWareAmount.Click, AddressOf Me.WareAmountPanel_Click

                        ' Bottom-row cell showing how much of this ware can still be loaded; it
                        ' has no mouse handlers, so it cannot be clicked.
                        Dim panelWareVolume As New Panel
                        panelWareVolume.Name = "wareVolume_" & x.WareId
                        panelWareVolume.BackColor = Color.White
                        panelWareVolume.Tag = x
                        Me.Controls.Add(panelWareVolume)
                        panelWareVolume.Left = tmpCaptionRect2.Left + 1
                        panelWareVolume.Top = tmpCaptionRect2.Top + 1
                        panelWareVolume.Width = tmpCaptionRect2.Width - 1
                        panelWareVolume.Height = tmpCaptionRect2.Height - 1
                        AddHandler panelWareVolume.Paint, AddressOf Me.WareVolumePanel_Paint
                    End If
                    
                    ' Advances for every ware, storable or not, so later columns line up with the
                    ' grid that Me_Paint draws.
                    cellpositionX += iWidth
                Next
            End If

            '########## Gibt es waren die über spezielle Module geladen werden? ###########
            If Not Me.upgrades Is Nothing Then
                ' Repeats the buildResources steps, so upgrade columns continue straight after the
                ' build-resource columns.
                For Each x As Form_Building.CaptionWare In Me.upgrades
                    tmpCaptionRect = New Rectangle(CInt(left + cellpositionX), CInt(top), CInt(cellwidth), CInt(cellheight))
                    tmpCaptionRect2 = New Rectangle(CInt(left + cellpositionX), CInt(top + cellheight), CInt(cellwidth), CInt(cellheight))

                    '########## Kann das Schiff diese Ware mitnehmen ###########
                    If Me.mShip.HasStorage(xr.Wares(x.WareId).Transport) = True Then
                        '######### Event Panels einzeichnen
                        Dim panelWareAmount As New Panel
                        panelWareAmount.Name = "wareAmount_" & x.WareId
                        panelWareAmount.BackColor = Color.White
                        panelWareAmount.Tag = x
                        Me.Controls.Add(panelWareAmount)
                        panelWareAmount.Left = tmpCaptionRect.Left + 1
                        panelWareAmount.Top = tmpCaptionRect.Top + 1
                        panelWareAmount.Width = tmpCaptionRect.Width - 1
                        panelWareAmount.Height = tmpCaptionRect.Height - 1
                        AddHandler panelWareAmount.Paint, AddressOf Me.WareAmountPanel_Paint
                        AddHandler panelWareAmount.MouseEnter, AddressOf Me.WareAmountPanel_MouseEnter
                        AddHandler panelWareAmount.MouseLeave, AddressOf Me.WareAmountPanel_MouseLeave
                        AddHandler panelWareAmount.Click, AddressOf Me.WareAmountPanel_Click

                        Dim panelWareVolume As New Panel
                        panelWareVolume.Name = "wareVolume_" & x.WareId
                        panelWareVolume.BackColor = Color.White
                        panelWareVolume.Tag = x
                        Me.Controls.Add(panelWareVolume)
                        panelWareVolume.Left = tmpCaptionRect2.Left + 1
                        panelWareVolume.Top = tmpCaptionRect2.Top + 1
                        panelWareVolume.Width = tmpCaptionRect2.Width - 1
                        panelWareVolume.Height = tmpCaptionRect2.Height - 1
                        AddHandler panelWareVolume.Paint, AddressOf Me.WareVolumePanel_Paint
                    End If

                    cellpositionX += iWidth
                Next
            End If


            '########## Preis bzw. Rahmen um Papierkorb zeichnen, wenn Waren vorhanden sind ###########
            If Not Me.buildResources Is Nothing Or Not Me.upgrades Is Nothing Then
                ' Top cell showing the total ware price in millions; the cell to its right shows
                ' the same total multiplied by 1.15.
                tmpCaptionRect = New Rectangle(CInt(left + cellpositionX), CInt(top), CInt(cellwidth), CInt(cellheight))
                Dim panelPrice As New Panel
                panelPrice.Name = "Price"
                ' Keeps the default colors, because PricePanel_Paint clears to the Control color
                ' and writes in the panel's ForeColor.
                Me.Controls.Add(panelPrice)
                panelPrice.Left = tmpCaptionRect.Left + 1
                panelPrice.Top = tmpCaptionRect.Top + 1
                panelPrice.Width = tmpCaptionRect.Width - 1
                panelPrice.Height = tmpCaptionRect.Height - 1
                AddHandler panelPrice.Paint, AddressOf Me.PricePanel_Paint

                tmpCaptionRect2 = New Rectangle(CInt(left + cellpositionX + cellwidth), CInt(top), CInt(cellwidth), CInt(cellheight))
                Dim panelPriceArch As New Panel
                panelPriceArch.Name = "PriceArch"
                Me.Controls.Add(panelPriceArch)
                panelPriceArch.Left = tmpCaptionRect2.Left + 1
                panelPriceArch.Top = tmpCaptionRect2.Top + 1
                panelPriceArch.Width = tmpCaptionRect2.Width - 1
                panelPriceArch.Height = tmpCaptionRect2.Height - 1
                AddHandler panelPriceArch.Paint, AddressOf Me.PriceArchPanel_Paint

                ' The delete cell spans both price columns in the bottom row; its hover look is
                ' driven by the BackColor that its mouse handlers set.
                tmpCaptionRect = New Rectangle(CInt(left + cellpositionX), CInt(top + cellheight), CInt(cellwidth * 2), CInt(cellheight))
                Dim panelShipDelete As New Panel
                panelShipDelete.Name = "panelDeleteShip"
                panelShipDelete.BackColor = SystemColors.Control
                Me.Controls.Add(panelShipDelete)
                panelShipDelete.Left = tmpCaptionRect.Left + 1
                panelShipDelete.Top = tmpCaptionRect.Top + 1
                panelShipDelete.Width = tmpCaptionRect.Width - 1
                panelShipDelete.Height = tmpCaptionRect.Height - 1
                AddHandler panelShipDelete.Paint, AddressOf Me.ShipDeletePanel_Paint
                AddHandler panelShipDelete.MouseEnter, AddressOf Me.ShipDeletePanel_MouseEnter
                AddHandler panelShipDelete.MouseLeave, AddressOf Me.ShipDeletePanel_MouseLeave
                AddHandler panelShipDelete.Click, AddressOf Me.ShipDeletetPanel_Click

            End If


        End If

    End Sub

    Private Sub mShip_WareLoadChanged() Handles mShip.WareLoadChanged
        ' Refresh repaints the control and all its child panels, so the amount, volume and price
        ' cells show the ship's current values.
        Me.Refresh()
    End Sub

    Private Sub ClearPanels()
        ' Counts down because each disposed control drops out of Controls; the lower indexes still
        ' to be visited stay valid.
        For i As Integer = Me.Controls.Count - 1 To 0 Step -1
            Me.Controls(i).Dispose()
        Next
    End Sub


    'Panel Zeichnungen
    Private Sub ShipNamePanel_Paint(sender As Panel, e As PaintEventArgs)

        Me.myContext = BufferedGraphicsManager.Current
        Me.myBuffer = Me.myContext.Allocate(e.Graphics, sender.DisplayRectangle)

        ' Eigentliche Zeichnung
        Dim grafic As Graphics = Me.myBuffer.Graphics
        Dim tmpCaptionRect As New Rectangle(1, 1, sender.Width - 1, sender.Height - 1)

        Dim myWhiteBrush As New SolidBrush(Color.Black)
        Dim text As String = Me.mShip.Name
        Dim format As New StringFormat
        format.Alignment = StringAlignment.Near
        format.LineAlignment = StringAlignment.Center


        Dim myLinearBrush As New System.Drawing.Drawing2D.LinearGradientBrush(New Point(0, 0), New Point(0, sender.Height), Color.White, sender.BackColor)
        If Me.mIsSelected = False Then
            grafic.FillRectangle(myLinearBrush, sender.ClientRectangle)
        Else
            ' Hover is detected only through the BackColor that the MouseEnter and MouseLeave
            ' handlers set.
            If sender.BackColor = Color.LightSkyBlue Then
                myLinearBrush.Dispose()
                myLinearBrush = New System.Drawing.Drawing2D.LinearGradientBrush(New Point(0, 0), New Point(0, sender.Height), sender.BackColor, Color.DodgerBlue)
                grafic.FillRectangle(myLinearBrush, sender.ClientRectangle)
            Else
                grafic.Clear(Color.DodgerBlue)
            End If
            myWhiteBrush.Dispose()
            myWhiteBrush = New SolidBrush(Color.White)
        End If
        grafic.DrawString(text, Me.Font, myWhiteBrush, CType(tmpCaptionRect, System.Drawing.RectangleF), format)

        ' Anzeige zeichnen
        Me.myBuffer.Render(e.Graphics)

        'Objeckte freigeben
        Me.myBuffer.Dispose()
        Me.myContext.Dispose()
        myLinearBrush.Dispose()
        myWhiteBrush.Dispose()
        format.Dispose()

    End Sub
    Private Sub ShipNamePanel_MouseEnter(sender As Panel, e As EventArgs)
        ' Changing BackColor makes the panel repaint, which is how the hover look appears without
        ' an explicit Refresh.
        sender.BackColor = Color.LightSkyBlue
    End Sub
    Private Sub ShipNamePanel_MouseLeave(sender As Panel, e As EventArgs)
        sender.BackColor = Color.White
    End Sub
    Private Sub ShipNamePanel_Click(sender As Panel, e As EventArgs)
        ' Sets the field directly instead of the property, so only this panel repaints before
        ' Selected is raised.
        Me.mIsSelected = True
        sender.Refresh()
        RaiseEvent Selected(Me.mShip)
    End Sub

    ''' <summary>
    ''' Shows the ship's current amount of the tagged ware in the ware's cargo color, on a hover
    ''' gradient only when the amount is above zero.
    ''' </summary>
    Private Sub WareAmountPanel_Paint(sender As Panel, e As PaintEventArgs)

        Dim caption As Form_Building.CaptionWare = sender.Tag
        Dim numberBrush As New SolidBrush(user_interface.GetWareCargoColor(sender.Tag.WareId))
        Dim numberFormat As New StringFormat
        numberFormat.Alignment = StringAlignment.Center
        numberFormat.LineAlignment = StringAlignment.Center
        Dim numberFont As New Font(Me.Font, FontStyle.Bold)
        Dim myLinearBrush As New System.Drawing.Drawing2D.LinearGradientBrush(New Point(0, 0), New Point(0, sender.Height), Color.White, sender.BackColor)

        Me.myContext = BufferedGraphicsManager.Current
        Me.myBuffer = Me.myContext.Allocate(e.Graphics, sender.DisplayRectangle)
        Dim grafic As Graphics = Me.myBuffer.Graphics
        Dim tmpValue As Long = Me.mShip.WareAmount(caption.WareId)
        If tmpValue > 0 Then
            grafic.FillRectangle(myLinearBrush, sender.ClientRectangle)
        Else
            ' With a zero amount the cell stays plain white, so hovering over it shows no change.
            grafic.Clear(Color.White)
        End If

        numberBrush.Dispose()
        numberBrush = New SolidBrush(user_interface.GetWareCargoColor(sender.Tag.WareId))
        ' The "### ### ###" pattern groups thousands with spaces, so 1234567 shows as 1 234 567;
        ' zero produces no digits at all, which leaves the cell blank.
        grafic.DrawString(Trim(Format(tmpValue, "### ### ###")), numberFont, numberBrush, CType(sender.ClientRectangle, RectangleF), numberFormat)

        ' Anzeige zeichnen
        Me.myBuffer.Render(e.Graphics)

        'Objekte freigeben
        Me.myBuffer.Dispose()
        Me.myContext.Dispose()
        myLinearBrush.Dispose()
        numberBrush.Dispose()
        numberFormat.Dispose()
        numberFont.Dispose()
    End Sub
    Private Sub WareAmountPanel_MouseEnter(sender As Panel, e As EventArgs)
        sender.BackColor = Color.LightSkyBlue
    End Sub
    Private Sub WareAmountPanel_MouseLeave(sender As Panel, e As EventArgs)
        sender.BackColor = Color.White
    End Sub
    Private Sub WareAmountPanel_Click(sender As Panel, e As EventArgs)
        ' Passes the CaptionWare from Tag to WareUnload; the cells repaint through
        ' mShip_WareLoadChanged when the ship raises that event.
        Me.mShip.WareUnload(sender.Tag)
    End Sub

    ''' <summary>
    ''' Shows the result of HowWareCanLoad for the tagged ware; the "##0" pattern forces at least
    ''' one digit, so zero shows as 0, unlike the amount cell.
    ''' </summary>
    Private Sub WareVolumePanel_Paint(sender As Panel, e As PaintEventArgs)

        Dim caption As Form_Building.CaptionWare = sender.Tag
        Dim numberBrush As New SolidBrush(SystemColors.ControlDarkDark)
        Dim numberFormat As New StringFormat
        numberFormat.Alignment = StringAlignment.Center
        numberFormat.LineAlignment = StringAlignment.Center
        Dim numberFont As New Font(Me.Font, FontStyle.Bold)
        Me.myContext = BufferedGraphicsManager.Current
        Me.myBuffer = Me.myContext.Allocate(e.Graphics, sender.DisplayRectangle)
        Dim grafic As Graphics = Me.myBuffer.Graphics
        Dim waresVolume As Long = (Me.mShip.WareAmount(caption.WareId) * xr.Wares(caption.WareId).Volume)
        grafic.Clear(SystemColors.Control)
        Dim tmpFreeCargoVolume As Long = 0
        If Not Me.mShip Is Nothing Then
            tmpFreeCargoVolume = Me.mShip.HowWareCanLoad(sender.Tag.wareId)
        End If
        grafic.DrawString(Trim(Format(tmpFreeCargoVolume, "### ### ##0")), numberFont, numberBrush, CType(sender.ClientRectangle, RectangleF), numberFormat)

        ' Anzeige zeichnen
        Me.myBuffer.Render(e.Graphics)

        'Objekte freigeben
        Me.myBuffer.Dispose()
        Me.myContext.Dispose()
        numberBrush.Dispose()
        numberFormat.Dispose()
        numberFont.Dispose()
    End Sub

    ''' <summary>
    ''' Shows WaresPrice in millions; in VB the / operator always divides in floating point, so
    ''' fractions of a million are kept.
    ''' </summary>
    Private Sub PricePanel_Paint(sender As Panel, e As PaintEventArgs)
        Dim numberBrush As New SolidBrush(sender.ForeColor)
        Dim numberFormat As New StringFormat
        numberFormat.Alignment = StringAlignment.Center
        numberFormat.LineAlignment = StringAlignment.Center
        Dim numberFont As New Font(Me.Font, FontStyle.Bold)
        Me.myContext = BufferedGraphicsManager.Current
        Me.myBuffer = Me.myContext.Allocate(e.Graphics, sender.DisplayRectangle)
        Dim grafic As Graphics = Me.myBuffer.Graphics

        'Background fill
        grafic.Clear(SystemColors.Control)

        Dim tmpPrice As Long = 0
        If Not Me.mShip Is Nothing Then tmpPrice = Me.mShip.WaresPrice
        ' Zero is handled separately so that it shows a plain 0 instead of an empty or fractional
        ' result.
        If tmpPrice = 0 Then
            grafic.DrawString("0", numberFont, numberBrush, CType(sender.ClientRectangle, RectangleF), numberFormat)
        ElseIf tmpPrice / 1000000 < 1 Then
            grafic.DrawString(Trim(Format(tmpPrice / 1000000, "0.###")), numberFont, numberBrush, CType(sender.ClientRectangle, RectangleF), numberFormat)
        Else
            ' From one million up, thousands are grouped and up to two decimals are shown:
            ' 12,345,678 gives 12.345678, shown as 12.35.
            grafic.DrawString(Trim(Format(tmpPrice / 1000000, "### ### ##0.##")), numberFont, numberBrush, CType(sender.ClientRectangle, RectangleF), numberFormat)
        End If


        ' Anzeige zeichnen
        Me.myBuffer.Render(e.Graphics)

        'Objekte freigeben
        Me.myBuffer.Dispose()
        Me.myContext.Dispose()
        numberBrush.Dispose()
        numberFormat.Dispose()
        numberFont.Dispose()
    End Sub

    ''' <summary>
    ''' Same as PricePanel_Paint, but the value in millions is multiplied by 1.15 before formatting.
    ''' </summary>
    Private Sub PriceArchPanel_Paint(sender As Panel, e As PaintEventArgs)
        Dim numberBrush As New SolidBrush(sender.ForeColor)
        Dim numberFormat As New StringFormat
        numberFormat.Alignment = StringAlignment.Center
        numberFormat.LineAlignment = StringAlignment.Center
        Dim numberFont As New Font(Me.Font, FontStyle.Bold)
        Me.myContext = BufferedGraphicsManager.Current
        Me.myBuffer = Me.myContext.Allocate(e.Graphics, sender.DisplayRectangle)
        Dim grafic As Graphics = Me.myBuffer.Graphics

        'Background fill
        grafic.Clear(SystemColors.Control)

        Dim tmpPrice As Long = 0
        If Not Me.mShip Is Nothing Then tmpPrice = Me.mShip.WaresPrice
        If tmpPrice = 0 Then
            grafic.DrawString("0", numberFont, numberBrush, CType(sender.ClientRectangle, RectangleF), numberFormat)
        ElseIf tmpPrice / 1000000 < 1 Then
            ' For example, 500,000 gives 0.5 × 1.15 = 0.575, shown as 0.575; 2,000,000 gives 2.3
            ' in the branch below.
            grafic.DrawString(Trim(Format(tmpPrice / 1000000 * 1.15, "0.###")), numberFont, numberBrush, CType(sender.ClientRectangle, RectangleF), numberFormat)
        Else
            grafic.DrawString(Trim(Format(tmpPrice / 1000000 * 1.15, "### ### ##0.##")), numberFont, numberBrush, CType(sender.ClientRectangle, RectangleF), numberFormat)
        End If

        ' Anzeige zeichnen
        Me.myBuffer.Render(e.Graphics)

        'Objekte freigeben
        Me.myBuffer.Dispose()
        Me.myContext.Dispose()
        numberBrush.Dispose()
        numberFormat.Dispose()
        numberFont.Dispose()
    End Sub

    ''' <summary>
    ''' Writes the localized delete label; under the mouse it shows a LightSkyBlue to DodgerBlue
    ''' gradient with white text, and otherwise a plain background in the panel's ForeColor.
    ''' </summary>
    Private Sub ShipDeletePanel_Paint(sender As Panel, e As PaintEventArgs)
        Me.myContext = BufferedGraphicsManager.Current
        Me.myBuffer = Me.myContext.Allocate(e.Graphics, sender.DisplayRectangle)
        ' Eigentliche Zeichnung
        Dim grafic As Graphics = Me.myBuffer.Graphics
        Dim myBrush As New SolidBrush(sender.ForeColor)
        Dim format As New StringFormat
        format.Alignment = StringAlignment.Center
        format.LineAlignment = StringAlignment.Center

        'Background fill
        Dim myLinearBrush As New System.Drawing.Drawing2D.LinearGradientBrush(New Point(0, 0), New Point(0, sender.Height), Color.White, sender.BackColor)

        Dim myFont As New Font(Me.Font, FontStyle.Regular)
        If sender.BackColor = Color.LightSkyBlue Then
            myLinearBrush.Dispose()
            myLinearBrush = New System.Drawing.Drawing2D.LinearGradientBrush(New Point(0, 0), New Point(0, sender.Height), sender.BackColor, Color.DodgerBlue)
            grafic.FillRectangle(myLinearBrush, sender.ClientRectangle)
            myBrush.Dispose()
            myBrush = New SolidBrush(Color.White)
        Else
            grafic.Clear(sender.BackColor)
        End If
        grafic.DrawString(xr.Localize.Text("[3,44]"), myFont, myBrush, sender.DisplayRectangle, format)

        ' Anzeige zeichnen
        Me.myBuffer.Render(e.Graphics)

        'Objekte freigeben
        Me.myBuffer.Dispose()
        Me.myContext.Dispose()
        myLinearBrush.Dispose()
        myBrush.Dispose()
        format.Dispose()
        myFont.Dispose()
    End Sub

    Private Sub ShipDeletePanel_MouseEnter(sender As Panel, e As EventArgs)
        sender.BackColor = Color.LightSkyBlue
    End Sub
    Private Sub ShipDeletePanel_MouseLeave(sender As Panel, e As EventArgs)
        sender.BackColor = SystemColors.Control
    End Sub
    Private Sub ShipDeletetPanel_Click(sender As Panel, e As EventArgs)
        ' Unloads every ware before raising Deleted; this control does not remove itself from its
        ' parent.
        Me.mShip.WareUnloadAll()
        RaiseEvent Deleted(Me.mShip)
    End Sub

End Class
