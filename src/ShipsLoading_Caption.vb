''' <summary>
''' Header of the ship-loading grid: a ship box two cells wide, then one cell per build resource,
''' one per upgrade, and a two-cell info box.
''' </summary>
Public Class ShipsLoading_Caption

    Public buildResources As Collection = Nothing
    Public upgrades As Collection = Nothing
    Public cargos As Collection = Nothing

    Private iWidth As Integer
    Private iHeight As Integer
    Private myContext As BufferedGraphicsContext
    Private myBuffer As BufferedGraphics

    Sub New()
        '   Effectue le positionnement des objets (nécessaire à la construction réalisée par le Form Designer
        InitializeComponent()

        '   Dimensionnement du contrôle et de ses composantes
        Font = SystemFonts.DialogFont

        '   Calcul de la dimension du rectangle (doit être adapté en fonction de son contenu)
        Dim oGraphics As Graphics = Me.CreateGraphics
        Dim oFont As New Font(Me.Font, FontStyle.Bold)
        ' The cell width is that of "10 000 000" in bold, and the height adds 9 pixels of margin
        ' to the text.
        Dim sText As String = Trim(Format(10000000, "### ### ###"))
        Dim oSize As SizeF = oGraphics.MeasureString(sText, oFont)

        iWidth = CInt(oSize.Width)
        iHeight = CInt(oSize.Height + 9)

        ' The height is fixed from the measured text plus padding, and Resize restores it.
        Me.Height = iHeight + Me.Padding.Top + Me.Padding.Bottom

        oGraphics.Dispose()
        oSize = Nothing

        oFont.Dispose()

    End Sub
    '   Paints the canvas
    Private Sub Me_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint

        '   Initialise le context
        myContext = BufferedGraphicsManager.Current
        '   Alloue le contexte basé sur la destination du graphique
        Dim oTarget As Graphics = sender.CreateGraphics
        myBuffer = myContext.Allocate(oTarget, sender.DisplayRectangle)
        '   Positionne le canavs
        Dim oGraphics As Graphics = myBuffer.Graphics

        '   Efface entièrement le graphique
        oGraphics.Clear(Me.BackColor)

        '   Objets graphiques à afficher
        Dim oRectangle As New Rectangle
        Dim iTopOffset As Integer = Me.Padding.Top
        Dim iLeftOffset As Integer = Me.Padding.Left
        Dim cursorX As Integer = 0
        ' One pixel less, so the bottom border line falls inside the cell height.
        Dim iHeight As Integer = Me.iHeight - 1

        '   Initialise les objets graphiques
        Dim oPen As New Pen(Color.DarkGray)
        Dim oBrushBackground As New SolidBrush(Me.BackColor)
        Dim oBrushText As New SolidBrush(Color.Black)
        Dim oFormatString As New StringFormat
        Dim oFont As New Font(Me.Font, FontStyle.Bold)

        oFormatString.Alignment = StringAlignment.Near
        oFormatString.LineAlignment = StringAlignment.Center 'Centered

        '   Dessine la case correspondant au vaisseau
        oRectangle = New Rectangle(iLeftOffset, iTopOffset, iWidth * 2, iHeight)
        oGraphics.FillRectangle(oBrushBackground, oRectangle)
        oGraphics.DrawRectangle(oPen, oRectangle)
        ' The ship box uses the regular font with left alignment, and the later boxes are
        ' centered.
        oGraphics.DrawString(xr.Localize.Text("[7,48]"), Me.Font, oBrushText, oRectangle, oFormatString)

        oFormatString.Alignment = StringAlignment.Center

        '   Dessine la case correspondant aux ressources à construire
        If Me.buildResources IsNot Nothing Then
            If Me.buildResources.Count > 0 Then
                ' The boxes follow the ship box, and cursorX adds up their widths: with a 60-pixel
                ' cell and 3 build resources, the upgrades start 120 + 180 = 300 pixels past the
                ' left padding.
                oRectangle = New Rectangle(iLeftOffset + (iWidth * 2), iTopOffset, iWidth * Me.buildResources.Count, iHeight)
                oGraphics.FillRectangle(oBrushBackground, oRectangle)
                oGraphics.DrawRectangle(oPen, oRectangle)

                oGraphics.DrawString(xr.Localize.Text("[7,49]"), Me.Font, oBrushText, oRectangle, oFormatString)

                cursorX = cursorX + (iWidth * Me.buildResources.Count)
            End If
        End If

        '   Dessine la case correspondant aux ressources à mettre à niveau
        If Me.upgrades IsNot Nothing Then
            If Me.upgrades.Count > 0 Then
                oRectangle = New Rectangle(iLeftOffset + (iWidth * 2) + cursorX, iTopOffset, iWidth * Me.upgrades.Count, iHeight)
                oGraphics.FillRectangle(oBrushBackground, oRectangle)
                oGraphics.DrawRectangle(oPen, oRectangle)

                oGraphics.DrawString(xr.Localize.Text("[7,50]"), Me.Font, oBrushText, oRectangle, oFormatString)

                cursorX = cursorX + (iWidth * Me.upgrades.Count)
            End If
        End If

        '   Dessine la case "infos"
        If Me.buildResources IsNot Nothing Or Me.upgrades IsNot Nothing Then
            oRectangle = New Rectangle(iLeftOffset + (iWidth * 2) + cursorX, iTopOffset, iWidth * 2, iHeight)
            oGraphics.FillRectangle(oBrushBackground, oRectangle)
            oGraphics.DrawRectangle(oPen, oRectangle)

            oGraphics.DrawString(xr.Localize.Text("[99,26]"), Me.Font, oBrushText, oRectangle, oFormatString)
        End If

        '   ********************************************************************************************************************
        '   Restitue le contexte sur le graphique
        myBuffer.Render(oTarget)

        '   ********************************************************************************************************************
        '   Dispose
        myBuffer.Dispose()
        oTarget.Dispose()
        myContext.Dispose()
        oPen.Dispose()
        oBrushBackground.Dispose()
        oBrushText.Dispose()
        oFormatString.Dispose()

        oFont.Dispose()


    End Sub

    Private Sub Me_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize

        Me.Height = iHeight + Me.Padding.Top + Me.Padding.Bottom

    End Sub

End Class
