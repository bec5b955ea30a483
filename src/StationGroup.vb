''' <summary>
''' This is the header for one station: expand icon, used checkbox, state icon, name, view button
''' and status text. The content panel below it is rebuilt on each expand or view change, and its
''' height is the sum of the items added.
''' </summary>
Public Class StationGroup
    Inherits System.Windows.Forms.UserControl

    Dim mIsCollapsed As Boolean
    Private WithEvents mStation As user_station = Nothing
    Dim mSelected As Boolean

    Dim mExpandedHeight As Integer = 0
    ''' <summary>
    ''' Collapsed height is the caption height plus the 3 px top padding plus the 3 px header
    ''' separator. An 18 px caption gives 18 + 3 + 3 = 24. Expanded height starts from this value
    ''' and grows by what the fill functions return.
    ''' </summary>
    Dim mCollapsedHeight As Integer = 0
    Dim mView As StationViews = StationViews.Stages
    Dim mSecondaryControl As Control = Nothing


    ''' <summary>
    ''' Stages lists every sequence with all its stages, while Economics lists the fabrics and
    ''' storages of used stages. Both views begin with the specialists.
    ''' </summary>
    Enum StationViews As Integer
        Stages
        Economics
    End Enum

#Region "Initialize"

    Sub New()
        InitializeComponent()

        Font = SystemFonts.DialogFont

        Dim vFontDialog As New Font(Me.Font, FontStyle.Bold)

        Dim vGraph As Graphics = CreateGraphics()
        Dim vText As String = New String("0"c, 20)
        ' Twenty zeros give the reference size: the status label is as wide as twenty digits, and
        ' the header is the text height plus 5 px.
        Dim vSize As SizeF = vGraph.MeasureString(vText, Me.Font)
        vGraph.Dispose()

        ' Design de l'entte
        PictureState.Width = My.Resources.panel_collapsed.Width
        ' pour ajoute une marge 
        LabelView.Width = My.Resources.show_fabrics_over.Width + 2
        LabelState.Width = My.Resources.fabric_worked.Width + 2

        LabelStation.Font = vFontDialog
        LabelStatus.Width = vSize.Width


        ' Calcul des dimensions avec le design
        PanelCaption.Height = vSize.Height + 5

        ' Padding du sparator = padding du header
        HSeparator1.LeftPadding = PanelCaption.Padding.Left


        ' Calcul des dimensions du group station
        ' Collapsed
        mCollapsedHeight = PanelCaption.Height + Padding.Top + HSeparator1.Height

        ' Expanded
        mExpandedHeight = mCollapsedHeight

        ' Mise en place
        IsCollapsed = True


        ' Initialisation du status en l'absence de station Default color
        Selected = False


        ' Initialise le bouton effet 
        LabelView_MouseLeave(LabelView, New System.EventArgs)

        vSize = Nothing
    End Sub

#End Region


    ' Gere la selection
    Public Property Selected() As Boolean
        Get
            Return mSelected
        End Get
        Set(ByVal value As Boolean)
            Dim vTrue As Boolean = True

            mSelected = value
            ' Selection overrides the status colours. When selection is cleared, the name is grey
            ' for an unused station, green when used and existing, blue when used but not
            ' existing, and black when there is no station.
            If mSelected Then

                ' Mode Selectionn
                LabelStation.ForeColor = SystemColors.Window
                LabelStation.BackColor = SystemColors.Highlight

            Else

                ' Mode  non selectionn   
                If Not IsNothing(mStation) Then

                    ' Background color
                    If Not mStation.Used Then

                        LabelStation.ForeColor = Color.Gray

                    ElseIf mStation.Exists Then

                        LabelStation.ForeColor = Color.Green

                    Else

                        LabelStation.ForeColor = Color.Blue

                    End If

                Else

                    LabelStation.ForeColor = Color.Black

                End If
                LabelStation.BackColor = SystemColors.Window

            End If

        End Set
    End Property

    ' Selectionn
    Public Property IsCollapsed() As Boolean
        Get
            Return mIsCollapsed
        End Get
        Set(ByVal value As Boolean)
            mIsCollapsed = value

            ' Mise a jour du controls
            PictureState_MouseLeave(PictureState, New EventArgs)

            ' Depliage du groupement
            GroupScroll()
        End Set
    End Property

    ' Fait rfrence  la station  grer
    Public Property Station() As user_station
        Get
            Return mStation
        End Get
        Set(ByVal value As user_station)
            ' Setting CheckStatus raises CheckedChanged. While CanChangeValue is off, that handler
            ' does not write back to the station, raise UsedChanged or mark the complex as
            ' changed, so loading a station never counts as an edit. It is switched back on
            ' afterwards.
            mStation = value

            ' Affectation des valeurs des composants
            If Not IsNothing(mStation) Then

                ' Mode sans changement de statut
                user_interface.CanChangeValue = False

                ' Derterminer si elle est utilise
                CheckStatus.Checked = mStation.Used

                ' Donne la bonne couleur  la station et fait le bon choix sur le type de checked
                SetStatus()

                ' Remise activer du modegez
                user_interface.CanChangeValue = True

            End If
        End Set
    End Property

    ' Affecte le text 
    Private Sub SetStationName()

        ' mStation must be set here; the only caller is SetStatus, which checks it first.
        LabelStation.Text = mStation.Name

        ' Ajuste uniquement si elle nest pas selectionne
        If mSelected = False Then

            ' Change la couleur
            If mStation.Used Then

                If mStation.Exists Then
                    LabelStation.ForeColor = Color.Green
                Else
                    LabelStation.ForeColor = Color.Blue
                End If

            Else

                LabelStation.ForeColor = Color.Gray

            End If

        End If
    End Sub


    ' Effectue le scroll du group de station
    Private Sub GroupScroll()
        Dim vTrue As Boolean = True

        ' When expanding, FillStationGroup must run before Height is set, because it recomputes
        ' mExpandedHeight from the items it creates.
        If mIsCollapsed Then

            Height = mCollapsedHeight

            ' Supprime les controls
            DeleteItemControls()

            ' Cache le bouton change view 
            LabelView.Hide()

        Else

            ' Rempli 
            FillStationGroup()

            ' Affecte la bonne hauteur
            Height = mExpandedHeight

            ' Affiche le bouton change view 
            LabelView.Show()

        End If


    End Sub

    ' Rempli les sous items
    Private Sub FillStationGroup()

        ' supprime
        DeleteItemControls()

        ' Reinitialise la hauteur 
        mExpandedHeight = mCollapsedHeight

        ' Without a station, the content keeps its previous height but holds no controls, and the
        ' group stays at collapsed height.
        Dim vAmountHeight As Integer = 0


        If Not mStation Is Nothing Then

            ' Rempli en fonction de view
            Select Case mView
                Case StationViews.Stages

                    vAmountHeight = FillStages()

                    ' Toolstip du bouton
                    Form_Main.ToolTip1.SetToolTip(LabelView, Localize.Text("[5,14]"))

                Case StationViews.Economics

                    vAmountHeight = FillEconomics()

                    ' Toolstip du bouton
                    Form_Main.ToolTip1.SetToolTip(LabelView, Localize.Text("[5,15]"))

            End Select


            ' Affecte les nouvelles dimssions
            Panel_Content.Height = vAmountHeight

            ' Augmente la hauteur maxi 
            mExpandedHeight += vAmountHeight

            ' Actulise le groupe 
            Panel_Content.Update()


        End If
    End Sub


    ' Rempli les specialiss  s
    Private Function FillSpecialists() As Integer

        Dim vHeight As Integer = 0

        ' Affichage des reserarcheurs
        If mStation.Specialists.Count > 0 Then

            ' The specialist heading appears whenever the station has at least one specialist,
            ' even if all of them are then skipped.
            vHeight += AddSectionLabel(Localize.Text("[5,16]"))

            For Each mSpecialist As user_specialist In mStation.Specialists

                Dim vObjectHeight As Integer = 0

                ' Cration d'un nouvel lment
                If mSpecialist.Id = "secondaryresource" Then

                    ' Design spcial 
                    Dim vComponent As New SecondaryResourcesGroup

                    ' The "secondaryresource" specialist gets its own group control instead of a
                    ' plain item. It is kept in mSecondaryControl so SetStatus can show or hide it
                    ' without rebuilding the list. The "engineer" entry is skipped while
                    ' Zone_For_NPC_Station is Nothing.
                    vComponent.Name = mSpecialist.Id
                    vComponent.Padding = New Padding(15, 0, 0, 0)

                    ' Affectation de la station
                    vComponent.Specialist = mSpecialist


                    ' Affichage sur le panel
                    vComponent.Dock = DockStyle.Top
                    vComponent.Panel_Content.Padding = New Padding(15, 0, 0, 0)
                    ' Its state column takes the width of this header's status label, so both
                    ' columns line up.
                    Panel_Content.Controls.Add(vComponent)


                    ' Mise en place sur l'avant plan 
                    With vComponent
                        ' Change la largeur 
                        .LabelState.Width = LabelStatus.Width

                        ' With Dock Top, the control at the front of the z-order is docked last.
                        ' Bringing each new control to the front therefore stacks them top to
                        ' bottom in the order they were added.
                        .BringToFront()
                        ' These heights are summed into Panel_Content.Height, so a control added
                        ' without its height being counted is cut off at the bottom.
                        vObjectHeight = .Height + .Padding.Top + .Padding.Bottom
                    End With


                    ' Ajoute la hauteur
                    vHeight += vObjectHeight


                    ' Ajoute une variable de controle
                    mSecondaryControl = vComponent

                    ' Regle l'apparition
                    vComponent.Visible = mStation.SecondaryAviable


                ElseIf mSpecialist.Id = "engineer" And mStation.Zone_For_NPC_Station Is Nothing Then
                    ' NOP
                Else
                    ' Composants normal

                    Dim vName As String = mSpecialist.Name

                    Dim vHName As String = mSpecialist.Name

                    ' Enleve le texte inclue dans "(", ")"
                    If InStr(vHName, "(") Then
                        ' InStr gives the position of "(" or 0, and 0 counts as False, so names
                        ' without a parenthesis are kept whole.
                        vHName = Mid(vHName, 1, InStr(vHName, "(") - 1)
                    End If

                    vName = vHName

                    ' ajoute le nom du npc si existant
                    If Len(mSpecialist.NPC_Name) Then
                        ' Len of Nothing or of an empty NPC name is 0, so no parentheses are added
                        ' in that case.
                        vName &= " (" & mSpecialist.NPC_Name & ")"
                    End If


                    ' Active la couleur
                    Dim vItem As New StationGroup_Item

                    ' Trosi choix du statut
                    ' Nom 
                    ' Name 
                    vItem.Name = mSpecialist.Id
                    vItem.Item = mSpecialist
                    vItem.ItemName = vName
                    vItem.Status = mSpecialist.Used

                    vItem.Dock = DockStyle.Top

                    vItem.Padding = New Padding(30, 0, 0, 0)

                    ' Affichage sur le panel
                    Panel_Content.Controls.Add(vItem)

                    ' Mise en place sur l'avant plan 
                    With vItem
                        .BringToFront()
                        ' Unlike the other fill loops, specialist items count both top and bottom
                        ' padding.
                        vObjectHeight = .Height + .Padding.Top + .Padding.Bottom

                        ' A status toggle in the list only marks the complex as changed; this
                        ' control does not re-evaluate the station here.
                        AddHandler .StatusChanged, AddressOf ItemUsedChanged
                    End With


                    ' Ajoute la hauteur
                    vHeight += vObjectHeight

                End If

            Next
        End If

        Return vHeight
    End Function


    ' Rempli les economies et specialiss 
    ' SPECIFIC FABS / STORAGE
    Private Function FillEconomics() As Integer

        ' Rempli les secondaires
        Dim vHeight As Integer = FillSpecialists()

        ' Etage a, b, ... 
        For e As Integer = 1 To mStation.Sequences.Count
            ' Choose maps sequence positions 1 to 20 onto the keys A to T and returns Nothing
            ' above 20. Sequences are looked up by these letters, so the collection must be keyed
            ' in that order.
            Dim vSequenceID As String = Choose(e, "A", "B", "C", "D", "E", "F", "G", "H", "I", "J", "K", "L", "M", "N", "O", "P", "Q", "R", "S", "T")

            Dim mSequence As user_sequence = mStation.Sequences.Item(vSequenceID)


            Dim vSequenceName As String = vSequenceID & ". " & mSequence.Name
            Dim vSectionFound As Boolean = False

            Dim vStages As Integer = mSequence.Stages.Count
            Dim vStageIndex As Integer
            Dim vStageID As String

            ' Etage sequence 1,2,..
            For vStageIndex = 1 To vStages

                ' affecte l'ID
                vStageID = vSequenceID & CStr(vStageIndex)

                ' Etage en question
                Dim vStage As user_stage = mSequence.Stage(vStageIndex)

                ' Only used stages contribute to the economics view, whereas FillStages lists
                ' every stage whatever its Used value.
                If vStage.Used Then

                    ' Gestion des fabs
                    If vStage.HasFabric Then

                        ' Affichage de la section si ce nest pas fait
                        For Each fabric As user_fabric In vStage.Fabrics

                            ' A sequence heading is added only when its first fabric or storage is
                            ' listed. A sequence with no used stage holding either shows nothing
                            ' at all.
                            If Not vSectionFound Then
                                vHeight += AddSectionLabel(vSequenceName)
                                vSectionFound = True
                            End If

                            ' Creation du control
                            Dim vItem As New StationGroup_Economics_Item

                            vItem.Station = mStation
                            vItem.Component = fabric


                            ' Affichage sur le panel
                            vItem.Dock = DockStyle.Top
                            ' Fabrics are indented 30 px. Top padding is zero, so the height added
                            ' below is the item's own Height.
                            vItem.Padding = New Padding(30, 0, 0, 0)
                            Panel_Content.Controls.Add(vItem)

                            ' Mise en place sur l'avant plan 
                            With vItem
                                .BringToFront()

                                ' Ajoute la hauteur
                                vHeight += .Height + .Padding.Top

                            End With

                        Next

                    End If


                    If vStage.HasStorage Then

                        ' Affichage de la section si ce nest pas fait
                        For Each storage As user_storage In vStage.Storages

                            If Not vSectionFound Then
                                vHeight += AddSectionLabel(vSequenceName)
                                vSectionFound = True
                            End If

                            ' Creation du control
                            Dim vItem As New StationGroup_Economics_Item

                            vItem.Station = mStation
                            vItem.Component = storage


                            ' Affichage sur le panel
                            vItem.Dock = DockStyle.Top
                            ' Storages are indented 50 px, further than the fabrics of the same
                            ' stage.
                            vItem.Padding = New Padding(50, 0, 0, 0)
                            Panel_Content.Controls.Add(vItem)

                            ' Mise en place sur l'avant plan 
                            With vItem
                                .BringToFront()

                                ' Ajoute la hauteur
                                vHeight += .Height + .Padding.Top

                            End With
                        Next

                    End If

                End If
            Next
        Next

        ' Ajoute un separateur au bout
        vHeight += AddSeparator()

        Return vHeight
    End Function

    ' Ajoute les stages et specs
    Private Function FillStages() As Integer

        ' Affichage des reserarcheurs
        Dim vHeight As Integer = FillSpecialists()

        ' Etage a, b, ... 
        For e As Integer = 1 To mStation.Sequences.Count
            ' This uses the same letter mapping as FillEconomics: positions 1 to 20 give keys A to
            ' T, and anything higher gives Nothing.
            Dim vStageID As String = Choose(e, "A", "B", "C", "D", "E", "F", "G", "H", "I", "J", "K", "L", "M", "N", "O", "P", "Q", "R", "S", "T")
            Dim mStage As user_sequence = mStation.Sequences.Item(vStageID)

            Dim vStageName As String = vStageID & ". " & mStage.Name

            ' Ajoute un nouveau label contenant le nom du stage
            vHeight += AddSectionLabel(vStageName)

            ' Etage sequence 1,2,..
            For e2 As Integer = 1 To mStage.Stages.Count

                ' affecte l'ID
                Dim vStageSubID As String = vStageID & CStr(e2)

                ' Etage en question
                Dim mSubStage As user_stage = mStage.Stage(e2)


                ' Texte
                ' Affiche le nom de l'tage Stage A1
                Dim vStageSubName As String = Replace(Localize.Text("[5,17]"), "%%1", mSubStage.Index)

                ' Active la couleur
                Dim vItem As New StationGroup_Item

                ' Trosi choix du statut
                ' Nom 
                ' Name 
                vItem.Name = vStageSubID
                vItem.Item = mSubStage
                vItem.ItemName = vStageSubName
                vItem.Status = mSubStage.Used

                vItem.Dock = DockStyle.Top

                vItem.Padding = New Padding(30, 0, 0, 0)

                AddHandler vItem.StatusChanged, AddressOf ItemUsedChanged


                ' Affichage sur le panel
                Panel_Content.Controls.Add(vItem)

                ' Mise en place sur l'avant plan 
                With vItem
                    .BringToFront()

                    ' Ajoute la hauteur
                    vHeight += .Height + .Padding.Top

                End With

            Next
        Next


        ' Ajoute un separateur
        vHeight += AddSeparator()


        Return vHeight
    End Function


    ' Ajoute un seratur
    Private Function AddSeparator() As Integer

        ' This always returns just the new separator's height.
        Dim vAmountHeight As Integer = 0

        ' Cration du sparator
        Dim vSeparator As New HSeparator
        Panel_Content.Controls.Add(vSeparator)
        vSeparator.Dock = DockStyle.Top
        vSeparator.BringToFront()

        ' Padding du sparator = padding du header
        vSeparator.LeftPadding = PanelCaption.Padding.Left


        Return vAmountHeight + vSeparator.Height
    End Function


    ' Ajust eun text
    Private Function AddSectionLabel(ByVal Text As String) As Integer

        ' Ajoute un nouveau label contenant le nom du stage
        Dim vStageName As New Label

        With vStageName
            .AutoSize = True
            .Padding = New Padding(15, 3, 0, 3)
            .Dock = DockStyle.Top
            ' The function returns the label's Height after it is placed, and that is what the
            ' content height counts.
            .Height = LabelStation.Height + .Padding.Top + .Padding.Bottom
            .TextAlign = ContentAlignment.MiddleLeft

            .Font = New Font(Me.Font, FontStyle.Bold)
            .ForeColor = SystemColors.WindowText
            .BackColor = Me.BackColor

            .Text = Text

            ' Affichage sur le panel
            Panel_Content.Controls.Add(vStageName)

            ' Mise en place sur l'avant plan 
            .BringToFront()
        End With

        Return vStageName.Height
    End Function

    ' Supprime les contrlos
    Private Sub DeleteItemControls()

        ' Rinitialise la hauteur cache (avec legestion des sous controls)
        mExpandedHeight = mCollapsedHeight

        ' The count is read once at the start, and each pass takes the control at index 0.
        ' Disposing a control removes it from Panel_Content, so the next one moves to the front.
        For e As Integer = 1 To Panel_Content.Controls.Count

            ' Rcupre le control
            Dim vControl As Control = Panel_Content.Controls.Item(0)

            ' parcoure la totale
            DeleteItemSubControl(vControl)

            ' Supprime le control
            Controls.Remove(vControl)
            vControl.Dispose()
        Next

    End Sub

    ' Supprime les contrlos associs enlevant les elements de la suprieure
    Private Sub DeleteItemSubControl(ByVal control As Control)

        ' Vrification 
        If control.Controls.Count > 0 Then

            For Each vSubControl As Control In control.Controls

                ' Descend dans la hierarchie
                DeleteItemSubControl(vSubControl)

                ' Supprime le control
                Controls.Remove(vSubControl)
                vSubControl.Dispose()
            Next

        End If

    End Sub

#Region "Action on click"

    ' Effectue une action sur le clique de roulement du groupe
    Private Sub PictureState_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureState.Click

        ' Invertion de l'tat
        mIsCollapsed = Not mIsCollapsed

        ' Mise  jour du controls
        PictureState_MouseEnter(PictureState, New EventArgs)

        ' Depliage du groupement
        GroupScroll()

    End Sub

    ' Change l'affichage lors du pass de la sourie
    Private Sub PictureState_MouseEnter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PictureState.MouseEnter

        ' PictureState_Click calls this after flipping the state, because the cursor is still over
        ' the button. The IsCollapsed setter uses the MouseLeave version instead.
        Dim vTrue As Boolean = True

        If mIsCollapsed Then

            PictureState.Image = My.Resources.panel_collapsed_over

        Else

            PictureState.Image = My.Resources.panel_expanded_over

        End If
    End Sub

    ' Change l'affichage sans le pass de la sourie
    Private Sub PictureState_MouseLeave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PictureState.MouseLeave

        Dim vTrue As Boolean = True

        If mIsCollapsed Then

            PictureState.Image = My.Resources.panel_collapsed

        Else

            PictureState.Image = My.Resources.panel_expanded

        End If

    End Sub

    ' Change l'affichage si la production est active
    Private Sub CheckStatus_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckStatus.CheckedChanged

        ' Ne fais pas le changement si ce nest pas permis
        If user_interface.CanChangeValue AndAlso Not mStation Is Nothing Then

            ' Affecte l'utilisation a la station
            mStation.Used = CheckStatus.Checked

            ' Set le bon type de statut
            SetStatus()

            ' Lanc l'vnement de changement
            RaiseEvent UsedChanged(mStation)

            ' Accroche l'erreur
            mStation.Complex.IsChanged = True

        End If
    End Sub


#End Region

    ' Etat du programme 
    Sub SetStatus()

        Dim vTrue As Boolean = True

        If Not mStation Is Nothing Then

            ' The secondary group is created only by FillSpecialists, so this step is skipped
            ' until the list has been expanded once.
            If Not mSecondaryControl Is Nothing Then

                ' Vrifie si on doit afficher le spcialiste additionel
                mSecondaryControl.Visible = mStation.SecondaryAviable
            End If

            ' Si elle est utilise
            If mStation.Used Then

                ' Affiche le nom de la zone la station
                If IsNothing(mStation.Buildcon) Then

                    ' Pas de construction
                    LabelStatus.Text = Localize.Text("[5,18]")
                    LabelStatus.ForeColor = Color.Gray

                Else

                    ' Affiche l'tage du district et du secteur
                    Dim vLocalisation As String = mStation.Cluster.ShortName & ">" & mStation.Sector.ShortName & ">" & Get_Lang(mStation.Zone.Name)

                    LabelStatus.Text = vLocalisation
                    LabelStatus.ForeColor = Color.Black

                End If


                ' Indique si la production est active
                Dim vExclamation As user_station.StationProductionExclamation = Station.ProductionExclamation(Form_Main.Check_Reputation.Checked)

                ' ProductionExclamation depends on the main form's reputation checkbox, so the
                ' icon follows that setting. The value None means no warning applies. The icon
                ' then distinguishes stopped fabrics that are off, stopped fabrics that are not
                ' off, and fully working production.
                Select Case vExclamation

                    Case user_station.StationProductionExclamation.None


                        If Station.HasStoppedFabrics Then

                            If Station.HasOffFabrics Then
                                ' SpcificFabsOrStorage_OFF
                                LabelState.Image = My.Resources.fabric_off

                                Form_Main.ToolTip1.SetToolTip(LabelState, Localize.Text("[5,19]"))

                            Else

                                ' SpcificFabsOrStorage_ON
                                LabelState.Image = My.Resources.fabric_stopped

                                Form_Main.ToolTip1.SetToolTip(LabelState, Localize.Text("[5,20]"))
                            End If


                        Else

                            LabelState.Image = My.Resources.fabric_worked
                            Form_Main.ToolTip1.SetToolTip(LabelState, Localize.Text("[5,21]"))

                        End If

                    ' Every other exclamation shares the warning icon and differs only by its
                    ' tooltip. Values not listed here show "?!".
                    Case Else

                        ' Erreur classique
                        LabelState.Image = My.Resources.reserve_over_resource
                        Select Case vExclamation

                            Case user_station.StationProductionExclamation.ZoneUndefined

                                Form_Main.ToolTip1.SetToolTip(LabelState, Localize.Text("[5,41]"))

                            Case user_station.StationProductionExclamation.PrimaryResourcesUnavailable

                                Form_Main.ToolTip1.SetToolTip(LabelState, Localize.Text("[5,42]"))

                            Case user_station.StationProductionExclamation.SecondaryResourceUnavailable

                                Form_Main.ToolTip1.SetToolTip(LabelState, Localize.Text("[5,43]"))

                            Case user_station.StationProductionExclamation.ProductNotNeeded

                                Form_Main.ToolTip1.SetToolTip(LabelState, Localize.Text("[5,46]"))

                            Case Else
                                Form_Main.ToolTip1.SetToolTip(LabelState, "?!")

                        End Select

                End Select

                LabelState.Show()

            Else

                ' An unused station shows its status in dark red and hides the production icon.
                LabelStatus.Text = Localize.Text("[5,22]")
                LabelStatus.ForeColor = Color.DarkRed

                LabelState.Hide()

            End If

            ' Change le statut des controls
            For Each ctrl As Control In Panel_Content.Controls
                ' Items are refreshed so they redraw against the station's new Used and state
                ' values.
                ctrl.Refresh()
            Next

            ' change la couleur 
            Selected = mSelected

            ' Modifie le nom
            SetStationName()

            ' Assure que le status du group control a t altr
            mStation.NeedRefreshTree = False

        End If
    End Sub

    ' Donne le focus  la page de la production complex station A titan refinery
    Private Sub LabelStation_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles LabelStation.Click

        ' Affiche
        If Not mStation Is Nothing Then

            ' Clicking the name raises Click only when a station is assigned, and Refresh raises
            ' the same event to reload the page.
            RaiseEvent Click(Me)

        End If
    End Sub

#Region "Validate the mouse activity"


    ' Changement de la police
    Private Sub LabelStation_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles LabelStation.MouseEnter
        Dim vFont As New Font(LabelStation.Font, FontStyle.Bold Or FontStyle.Underline)
        LabelStation.Font = vFont

        ' resoud le probleme de clique impossible 
        Focus()

    End Sub

    Private Sub LabelStation_MouseLeave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LabelStation.MouseLeave
        Dim vFont As New Font(LabelStation.Font, FontStyle.Bold)
        LabelStation.Font = vFont
    End Sub

#End Region

    ''' <summary>
    ''' This handles StatusChanged for every StationGroup_Item; the argument is not used.
    ''' </summary>
    Private Sub ItemUsedChanged(ByVal Item)

        ' Accroche l'erreur
        mStation.Complex.IsChanged = True

    End Sub


#Region "Events"

    ' Evnement Click sur la station
    Public Event Click(ByVal sender As Object)
    ''' <summary>
    ''' UsedChanged is raised only when the user toggles the checkbox, not when Station is assigned.
    ''' </summary>
    Public Event UsedChanged(ByVal station As user_station)


    ' Rafraichis le control
    Public Overrides Sub Refresh()
        ' Appel les evenements de rafraichisement
        If Not IsNothing(mStation) Then

            ' Refraichis l'tat du bouton s'il est ncessaire
            If mStation.NeedRefreshTree Then
                ' rafraichis le status
                SetStatus()
            End If

            ' NeedRefreshTree is cleared at the end of SetStatus, so the header is rebuilt once
            ' per flag. NeedRefreshPage has the Click listener reload the station page and is then
            ' cleared here.
            If mStation.NeedRefreshPage Then
                ' Rafraichis la page 
                RaiseEvent Click(Me)
                mStation.NeedRefreshPage = False
            End If
        End If


        ' appel le refresh de la classe parente
        MyBase.Refresh()
    End Sub

    ''' <summary>
    ''' This only updates anything when NeedRefreshTree or NeedRefreshPage is already set on the
    ''' station.
    ''' </summary>
    Private Sub mStation_Changed(ByVal Station As user_station) Handles mStation.Changed
        ' Rafraichis le logiciel
        Refresh()
    End Sub

    Private Sub mStation_LocationChanged(ByVal Station As user_station) Handles mStation.LocationChanged
        ' Signale que la station 
        mStation.NeedRefreshPage = True
        ' Both flags are set so that the Refresh below redraws the header and reloads the station
        ' page for the new location.
        mStation.NeedRefreshTree = True

        ' Rafraichis le logiciel
        Refresh()
    End Sub

#End Region

#Region "Change view"

    ''' <summary>
    ''' The view button is hidden while collapsed, so the toggle always happens on an expanded
    ''' group. GroupScroll then rebuilds the list for the new view.
    ''' </summary>
    Private Sub LabelView_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles LabelView.Click

        ' Bascule la vue
        Select Case mView
            Case StationViews.Stages
                mView = StationViews.Economics
            Case StationViews.Economics
                mView = StationViews.Stages
        End Select

        ' Change l'image 
        LabelView_MouseEnter(LabelView, New System.EventArgs)

        ' Execute la mise a jour
        GroupScroll()

    End Sub
    ''' <summary>
    ''' The hover image shows the view a click will switch to: fabrics while stages are shown, and
    ''' stages while economics are shown.
    ''' </summary>
    Private Sub LabelView_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles LabelView.MouseEnter

        Select Case mView
            Case StationViews.Stages
                LabelView.Image = My.Resources.show_fabrics_over
            Case StationViews.Economics
                LabelView.Image = My.Resources.show_stages_over
        End Select

    End Sub

    Private Sub LabelView_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles LabelView.MouseLeave

        Select Case mView
            Case StationViews.Stages
                LabelView.Image = My.Resources.show_fabrics_leave
            Case StationViews.Economics
                LabelView.Image = My.Resources.show_stages_leave
        End Select

    End Sub

#End Region

End Class
