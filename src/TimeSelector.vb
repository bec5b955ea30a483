' Shows a combo box of time bases and turns the chosen entry into CurrentTime and
' UsedProductionTime. The entries are the cycle time or a user-entered time, then a fixed hour,
' then an optional other time. The chosen index is kept in SelectedWareTime or SelectedTime,
' depending on IsWareTime, and is restored whenever the list is refilled. Only changes that pass
' the mCanChangeValue guard update that shared selection and raise SelectedTimeChanged. The
' constructor fills the list with default values until SetTimes supplies real ones.
Option Strict On
Option Explicit On 
Option Infer Off

Public Class TimeSelector
    Public Event SelectedTimeChanged()
    ''' <summary>
    ''' While False, SelectedIndexChanged does nothing, so index changes made by code neither
    ''' overwrite the shared selection nor raise SelectedTimeChanged.
    ''' </summary>
    Private mCanChangeValue As Boolean = True
    ''' <summary>
    ''' Equals the hour value until SetTimes supplies a cycle time; the Const mHour can be used here
    ''' even though it is declared below.
    ''' </summary>
    Private mCycleTime As Integer = mHour
    Private mCycleText As String = "CycleText"
    Private Const mHour As Integer = 3600
    Private mHourText As String = ""
    Private mOtherTime As Integer = 0
    Private mOtherText As String = ""
    Private mCurrentTime As Integer = 0
    Private mUserTime As Boolean = False
    Public IsWareTime As Boolean = False

    Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        Font = SystemFonts.DialogFont
        Dim TitleFont As New Font(Font, FontStyle.Bold)
        LabelCaption.Font = TitleFont
        ' Keeps the control at least 22 pixels plus top padding tall: a 21-pixel combo gives 22 +
        ' Padding.Top, and a 25-pixel combo gives 25 + Padding.Top.
        If (ComboTimes.Height + Padding.Top) < (22 + Padding.Top) Then
            Height = 22 + Padding.Top
        Else
            Height = ComboTimes.Height + Padding.Top
        End If
        Button_Time.Width = Button_Time.Height
        Panel_Time.Width = Button_Time.Width + 5

        FillTimeSelector()
    End Sub


    Public Sub SetTimes(ByVal CycleTime As Integer, ByVal CycleText As String, ByVal HourText As String, ByVal OtherTime As Integer, ByVal OtherText As String, Optional ByVal LockedTimeIndex As Integer = -1)
        ' A zero or negative cycle time makes the first entry the user-entered time and shows the
        ' button that edits it; mUserTime must be set before FillTimeSelector reads it.
        If CycleTime <= 0 Then
            mUserTime = True
            Panel_Time.Show()
        Else
            mUserTime = False
            Panel_Time.Hide()
        End If
        mCycleTime = CycleTime
        mCycleText = CycleText
        mHourText = HourText
        mOtherTime = OtherTime
        mOtherText = OtherText
        FillTimeSelector()
        Select Case LockedTimeIndex
            Case Is = -1
                ComboTimes.Enabled = True
            Case Else
                ' Only an index among the filled entries locks the combo; any other value besides
                ' -1 leaves Enabled as it was. The assignment is made while muted, so the shared
                ' selection stays unchanged and no event is raised.
                If LockedTimeIndex >= 0 And LockedTimeIndex <= ComboTimes.Items.Count - 1 Then
                    mCanChangeValue = False
                    ComboTimes.SelectedIndex = LockedTimeIndex
                    ComboTimes.Enabled = False
                    SetCurrentTime()
                    mCanChangeValue = True
                End If
        End Select
        Form_Main.ToolTip1.SetToolTip(Button_Time, Localize.Text("[6,13]..."))
    End Sub

    Public Sub FillTimeSelector()
        With ComboTimes
            mCanChangeValue = False
            .Items.Clear()
            If mUserTime Then
                .Items.Add(Replace(Localize.Text("[6,14]"), "%%1", user.FormatTime(UserTime)))
            Else
                .Items.Add(mCycleText)
            End If
            .Items.Add(mHourText)
            ' The third entry appears only for a positive other time, so the list holds two or
            ' three entries.
            If mOtherTime > 0 Then
                .Items.Add(mOtherText)
            End If
            If IsWareTime Then
                ' A stored selection past the last entry, such as 2 when only two entries exist,
                ' falls back to Hour.
                If CInt(SelectedWareTime) > .Items.Count - 1 Then
                    SelectedWareTime = SelectedTimes.Hour
                End If
                .SelectedIndex = CInt(SelectedWareTime)
                SetCurrentTime()
            Else
                If CInt(SelectedTime) > .Items.Count - 1 Then
                    SelectedTime = SelectedTimes.Hour
                End If
                .SelectedIndex = CInt(SelectedTime)
                SetCurrentTime()
            End If
            mCanChangeValue = True
        End With
    End Sub

    Private Sub TimeSelector_Resize(sender As System.Object, e As System.EventArgs) Handles Me.Resize
        If (ComboTimes.Height + Padding.Top) < (22 + Padding.Top) Then
            Height = 22 + Padding.Top
        Else
            Height = ComboTimes.Height + Padding.Top
        End If
    End Sub


    Public ReadOnly Property CurrentTime() As Integer
        Get
            Return mCurrentTime
        End Get
    End Property
    Private Sub SetCurrentTime()
        ' Index 2 also reports Hour usage; with no selection (-1), both values are left untouched.
        Select Case ComboTimes.SelectedIndex
            Case Is = 0
                If mUserTime Then
                    mCurrentTime = UserTime
                Else
                    mCurrentTime = mCycleTime
                End If
                UsedProductionTime = UsingProductionTime.Cycle
            Case Is = 1
                mCurrentTime = mHour
                UsedProductionTime = UsingProductionTime.Hour
            Case Is = 2
                mCurrentTime = mOtherTime
                UsedProductionTime = UsingProductionTime.Hour
        End Select
    End Sub
    Private Sub ComboTimes_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles ComboTimes.SelectedIndexChanged
        If mCanChangeValue Then
            If IsWareTime Then
                ' The combo position is cast straight to SelectedTimes, so the enum order must
                ' match the entry order.
                SelectedWareTime = CType(ComboTimes.SelectedIndex, SelectedTimes)
            Else
                SelectedTime = CType(ComboTimes.SelectedIndex, SelectedTimes)
            End If
            SetCurrentTime()
            RaiseEvent SelectedTimeChanged()
        End If
    End Sub
    Private Sub Button_Time_Click(sender As System.Object, e As System.EventArgs) Handles Button_Time.Click
        If Form_Time.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            mCanChangeValue = False
            ' Replaces the first entry's text with the newly entered user time while muted.
            ComboTimes.Items.RemoveAt(0)
            ComboTimes.Items.Insert(0, Replace(Localize.Text("[6,14]"), "%%1", user.FormatTime(UserTime)))
            ' Mono keeps index 0 selected through the swap, so the selection is cleared first.
            ComboTimes.SelectedIndex = -1
            mCanChangeValue = True
            ' Assigning 0 while unmuted runs the handler, which stores the selection, recomputes
            ' CurrentTime from the new UserTime and raises SelectedTimeChanged, even if Hour was
            ' selected before.
            ComboTimes.SelectedIndex = 0
        End If
    End Sub
End Class
