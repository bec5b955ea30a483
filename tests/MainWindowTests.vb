''' <summary>The main window's controls reach their handlers, as a user clicks them.</summary>
Public Class MainWindowTests
    ''' <summary>
    ''' Program.Start shows the main form only on its first call and then resets the tabs, universe
    ''' and complex on every call. xUnit builds a new instance of the class for each test, so every
    ''' test here starts from the same selection.
    ''' </summary>
    Public Sub New()
        Program.Start()
    End Sub

    ''' <summary>Clicks the button and tells whether a dialog of the type opened; a timer closes it.</summary>
    Private Function OpensDialog(Of T As Form)(button As Button) As Boolean
        Dim opened As Boolean = False
        ' If the button shows its form modally, PerformClick does not return until that form
        ' closes. The timer's Tick runs through the message loop that the dialog keeps pumping, so
        ' it closes the dialog about 300 ms after it opens.
        Dim closer As New Timer With {.Interval = 300}
        AddHandler closer.Tick, Sub()
                                    ' The list is copied first because closing a form removes it
                                    ' from Application.OpenForms, and that would change the
                                    ' collection while it is being enumerated.
                                    For Each f As Form In Application.OpenForms.Cast(Of Form).ToList
                                        If TypeOf f Is T Then opened = True : f.Close()
                                    Next
                                    closer.Stop()
                                End Sub
        closer.Start()
        button.PerformClick()
        ' The timer is stopped again in case no dialog appeared, so it cannot fire later during
        ' another test and close that test's forms.
        closer.Stop()
        Return opened
    End Function

    <Fact>
    Public Sub SettingsAndReputationButtons_OpenTheirForms()
        Assert.True(OpensDialog(Of Form_Settings)(Main.Button_Settings))
        Assert.True(OpensDialog(Of Form_Reputation)(Main.Button_Reputation))
    End Sub

    <Fact>
    Public Sub OnFabricsButton_SwitchesIdleFabricsOfTheSelectedStationOn()
        Main.TabMain.SelectedIndex = 1
        Main.ComboBox_Builders.SelectedIndex = -1
        ' Going through -1 makes SelectedIndex really change, so the builder handler runs even
        ' when builder 0 was already selected.
        Main.ComboBox_Builders.SelectedIndex = 0
        Main.Button_StagesAll.PerformClick()
        Main.Button_Accept.PerformClick()
        Main.TabMain.SelectedIndex = 0
        Dim station As user_station = Main.SelectedComplex.Station(Main.SelectedStation.Key)
        Dim fabric As user_fabric = station.Sequence("A").Stage(1).Fabrics(1)
        ' A fabric in Stopping is idle, so the button has something to switch on; afterwards it
        ' must be Producing.
        fabric.State = user_fabric.ProductionState.Stopping
        Main.ComplexTree.SelectedItem = station
        Main.Button_OnFabrics.PerformClick()
        Assert.Equal(user_fabric.ProductionState.Producing, fabric.State)
    End Sub

    <Fact>
    Public Sub AllFabricsAndReputationBoxes_ReachTheBalancePages()
        Main.Check_AllFabrics_Complex.Checked = True
        ' The single complex box drives OnlyProducingFabrics on both balance pages, inverted:
        ' checked gives False.
        Assert.False(Main.ComplexBalance.OnlyProducingFabrics)
        Assert.False(Main.SystemBalance.OnlyProducingFabrics)
        Main.Check_AllFabrics_Complex.Checked = False
        Assert.True(Main.ComplexBalance.OnlyProducingFabrics)
        Main.Check_Reputation.Checked = True
        Assert.True(Main.SystemBalance.CheckReputation)
        Main.Check_Reputation.Checked = False
        Main.Check_AllFabrics_Station.Checked = True
        Assert.False(Main.StationProduction.OnlyProducingFabrics)
        ' Every box ends unchecked, so later tests find them as Program.Start leaves them.
        Main.Check_AllFabrics_Station.Checked = False
    End Sub

    <Fact>
    Public Sub WareOffersBox_SwitchesTheWareMapToOffers()
        Main.Check_WareOffers.Checked = True
        Assert.True(user_interface.BalanceByOffers_Ware)
        Assert.True(Main.Combo_OfferFilter.Enabled)
        Main.Check_WareOffers.Checked = False
        Assert.False(user_interface.BalanceByOffers_Ware)
    End Sub

    <Fact>
    Public Sub StationBuildPage_StartsHidden()
        ' The station build page stays hidden while the main window itself is visible.
        Assert.False(Main.StationBuild.Visible)
        Assert.True(Main.Visible)
    End Sub
End Class
