' A row control that shows one item, either a specialist or a stage, with a checkbox for its used
' flag, a name label, a state text and, for stages, a fabric status icon. Setting Item or calling
' Refresh copies the item's Used value into Status, whose setter repaints the checkbox and labels
' while the shared user_interface.CanChangeValue flag is False. That flag makes the CheckedChanged
' handler ignore these programmatic changes. A user click writes Used back to the item, cascading
' to neighbouring stages, and raises StatusChanged.
#Region "Imports"
Imports System.Drawing
Imports System.Windows.Forms
#End Region

Public Class StationGroup_Item
	#Region "Privates"
	Private mItem As Object = Nothing
	Private mItemName As String = Nothing
	Private mStatus As Boolean = False
	Private mHoverFont As Font = Nothing
	#End Region

	#Region "Events"
	Public Event StatusChanged(ByVal sender As Object)
	#End Region

	#Region "Initialization"
	Public Sub New()

		' Dieser Aufruf ist für den Designer erforderlich.
		InitializeComponent()

		' Initialisierungen hinzufügen.
		Font = SystemFonts.DialogFont			' Schrift einstellen

		' Measures twenty zeros in the dialog font to size the state label's width and the row
		' height, which gets 5 pixels of padding.
		Dim G As Graphics = CreateGraphics()
		Dim s As String = New String("0"c, 20)
		Dim Size As SizeF = G.MeasureString(s, Font)
		G.Dispose()

		LabelState.Width = CInt(Size.Width)
		Height = CInt(Size.Height + 5.0!)

		Size = Nothing
	End Sub
	#End Region

	#Region "Properties"
	Public Property Item() As Object
		Get
			Return mItem
		End Get
		Set(ByVal Value As Object)
			mItem = Value
			Refresh()
		End Set
	End Property

	Public Property ItemName As String
		Get
			Return mItemName
		End Get
		Set(ByVal value As String)
			mItemName = value
			' Nothing also compares equal to "" in VB, so a missing name shows the localized
			' placeholder and skips Refresh.
			If mItemName = "" Then
				LabelItem.Text = xr.Localize.Text("[5,27]")
			Else
				LabelItem.Text = mItemName
				' Refresh runs only with an item present; for specialists it rewrites
				' LabelItem.Text again and appends the skills percentage.
				If Not mItem Is Nothing Then Refresh()
			End If
		End Set
	End Property

	Public Property Status() As Boolean
		Get
			Return mStatus
		End Get
		Set(ByVal Value As Boolean)
			' Initialisierungen
			user_interface.CanChangeValue = False

			' Methode
			mStatus = Value

			' The CheckStatus.Checked assignments below raise CheckedChanged, which does nothing
			' because CanChangeValue is False until the end of this setter.
			Select Case mStatus
				Case True
					CheckStatus.Checked = True
					LabelState.ForeColor = Color.Green

					If Not IsNothing(mItem) Then
						If TypeOf mItem Is user_specialist Then
							Dim specialist As user_specialist = CType(mItem, user_specialist)
							' The sunlight specialist's checkbox is always disabled; without a
							' Buildcon its state text is shown in gray.
							If specialist.Id = "sunlight" Then
								If IsNothing(specialist.Station.Buildcon) Then
									LabelState.Text = xr.Localize.Text("[5,23]")
									LabelState.ForeColor = Color.Gray
								Else
									specialist.Station.Initialize()
									LabelState.Text = user.Specialist_GetEffects(specialist)
								End If
								CheckStatus.Enabled = False
							Else
								LabelState.Text = user.Specialist_GetEffects(specialist)
								CheckStatus.Enabled = True
							End If
						ElseIf TypeOf mItem Is user_stage Then
							Dim Stage As user_stage = CType(mItem, user_stage)

							' A stage's checkbox is disabled when it is stage 1 of sequence "A"
							' (case-insensitive, so "a" also matches) or when the stage already
							' Exists.
							Dim CanEnable As Boolean = True
							If Not IsNothing(Stage.Sequence) Then
								If Stage.Index = 1 And UCase(Stage.Sequence.Id) = "A" Then CanEnable = False
							End If
							If Stage.Exists Then CanEnable = False
							CheckStatus.Enabled = CanEnable


							If Stage.HasStoppedFabrics() Then
								LabelItem.ForeColor = Color.Red
							Else
								LabelItem.ForeColor = SystemColors.WindowText
							End If

							If Stage.Exists Then
								LabelState.Text = xr.Localize.Text("[5,24]")
								LabelState.ForeColor = Color.Gray
							Else
								LabelState.Text = xr.Localize.Text("[5,25]")
							End If
						End If
					Else
						LabelState.Text = xr.Localize.Text("[5,25]")
					End If
				Case False
					CheckStatus.Checked = False
					LabelState.ForeColor = Color.DarkRed
					LabelState.Text = xr.Localize.Text("[5,26]")
			End Select

			' Abschluss
			user_interface.CanChangeValue = True
		End Set
	End Property

	''' <summary>
	''' The Status setter also sets CheckStatus.Enabled, so a later Status assignment can undo this
	''' lock.
	''' </summary>
	Public Property StatusLocked() As Boolean
		Get
			Return Not CheckStatus.Enabled
		End Get
		Set(ByVal Value As Boolean)
			CheckStatus.Enabled = Not Value
		End Set
	End Property
	#End Region

	#Region "Eventhandlers"
	''' <summary>
	''' Runs only for user clicks; programmatic changes come through the Status setter with
	''' CanChangeValue False.
	''' </summary>
	Private Sub CheckStatus_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckStatus.CheckedChanged
		' Initialisierungen
		Dim Station As user_station = Nothing

		' Methode
		If user_interface.CanChangeValue Then
			Status = CheckStatus.Checked

			If Not IsNothing(mItem) Then
				If TypeOf mItem Is user_stage Then
					Dim Stage As user_stage = CType(mItem, user_stage)

					user_interface.CanChangeValue = False

					' The station is detached while Used flags change and reattached before
					' ForceInits and HasChanged are applied.
					Station = Stage.Sequence.Station
					' Stage.Used still holds the old value here. Unchecking stage 2 of 4 clears
					' stages 3 and 4. Checking stage 3 sets stages 3, 2 and 1.
					If Stage.Used Then
						If Stage.Index <= Stage.Sequence.Stages.Count Then
							Stage.Sequence.Station = Nothing
							For i As Integer = (Stage.Index + 1) To Stage.Sequence.Stages.Count
								Stage.Sequence(i).Used = False
							Next
							Stage.Sequence.Station = Station
						End If
					Else
						If Stage.Index > 1 Then
							Stage.Sequence.Station = Nothing
							For i As Integer = Stage.Index To 1 Step -1
								Stage.Sequence(i).Used = True
							Next
							Stage.Sequence.Station = Station
						End If
					End If
					Stage.Sequence.Station = Nothing
					' The clicked stage itself gets the checkbox value last, after the cascade.
					Stage.Used = CheckStatus.Checked
					Stage.Sequence.Station = Station
					Stage.Sequence.Station.ForceInits()
					Station.HasChanged = True

					user_interface.CanChangeValue = True
				Else
					' Other item types are accessed late-bound; the item must expose a used
					' member.
					mItem.used = CheckStatus.Checked
				End If

				RaiseEvent StatusChanged(mItem)
			End If
		End If
	End Sub

	Public Overrides Sub Refresh()
		' eigentliche Methode
		If Not IsNothing(mItem) Then
			' Reading Used late-bound and assigning it through Status repaints the checkbox and
			' state label.
			Status = mItem.Used
		End If

		If TypeOf mItem Is user_stage Then
			Dim Stage As user_stage = CType(mItem, user_stage)
			' The icon appears only for used stages that have fabrics. Off fabrics take precedence
			' over stopped ones, and anything else shows the worked icon.
			If Stage.Used And Stage.HasFabric() Then
				Select Case Stage.HasStoppedFabrics()
					Case True
						If Stage.HasOffFabrics() Then
							LabelStatus.Image = My.Resources.fabric_off
							Form_Main.ToolTip1.SetToolTip(LabelStatus, xr.Localize.Text("[5,19]"))
						Else
							LabelStatus.Image = My.Resources.fabric_stopped
							Form_Main.ToolTip1.SetToolTip(LabelStatus, xr.Localize.Text("[5,20]"))
						End If
					Case False
						LabelStatus.Image = My.Resources.fabric_worked
						Form_Main.ToolTip1.SetToolTip(LabelStatus, xr.Localize.Text("[5,21]"))
				End Select
				LabelStatus.Show()
			Else
				LabelStatus.Hide()
			End If
		Else
			LabelStatus.Hide()
			If TypeOf mItem Is user_specialist Then
				Dim Specialist As user_specialist = CType(mItem, user_specialist)

				LabelItem.Enabled = Specialist.Used
				LabelItem.Text = mItemName
				' The "###%" format multiplies by 100, so a factor of 1.25 gives "125%" and 0
				' gives just "%".
				If Not Specialist.Id = "secondaryresource" And Not Specialist.Id = "sunlight" Then LabelItem.Text &= " " & Format(Specialist.SkillsFactor(), "###%")
			End If
		End If

		' Abschluss
		MyBase.Refresh()
	End Sub

	Private Sub LabelItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles LabelItem.Click
		If Not mItem Is Nothing Then
			If TypeOf mItem Is user_specialist Then
				Dim Specialist As user_specialist = CType(mItem, user_specialist)

				If Not Specialist.Id = "secondaryresource" And Not Specialist.Id = "sunlight" Then
					' The dialog is modal, so the station's HasChanged flag is checked only after
					' it closes.
					Form_Skills.Specialist = Specialist
					Form_Skills.ShowDialog()
					If mItem.Station.HasChanged AndAlso Not mItem.Station.Complex Is Nothing Then mItem.Station.Complex.IsChanged = True			' Komplex kann auch Nothing sein
				End If
			End If
		End If
	End Sub

	Private Sub LabelItem_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles LabelItem.MouseEnter
		' Initialisierungen
		Me.Focus()

		' Methode
		If Not mItem Is Nothing Then
			If TypeOf mItem Is user_specialist Then
				Dim Specialist As user_specialist = CType(mItem, user_specialist)

				If Not Specialist.Id = "secondaryresource" And Not Specialist.Id = "sunlight" Then
					' The underlined font is created once per hover and reused until MouseLeave
					' disposes it.
					If mHoverFont Is Nothing Then mHoverFont = New Font(Me.Font, FontStyle.Underline)
					LabelItem.Font = mHoverFont
				End If
			End If
		End If
	End Sub

	Private Sub LabelItem_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles LabelItem.MouseLeave
		' The label gets its normal font back before the hover font is disposed, so it never holds
		' a disposed font.
		LabelItem.Font = Me.Font										' Original-Schrift nach verlassen des MouseOver wiederherstellen
		If Not mHoverFont Is Nothing Then
			mHoverFont.Dispose()
			mHoverFont = Nothing
		End If
	End Sub
	#End Region
End Class
