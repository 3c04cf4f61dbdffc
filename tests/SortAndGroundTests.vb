Imports Xunit

Public Class SortAndGroundTests

    <Fact>
    Public Sub GroundAndRootPutsThePickedOccurrenceFirstGroundedAtTheOrigin()
        Dim Host As New TestHost
        Host.Click("Ground And Root Component")
        ' The pick is taken while the command waits for a selection.
        Host.App.CommandManager.Pick(Host.Occurrence("plate:1"))
        ' The third saved line now holds plate:1, grounded (True) with the identity transform.
        Assert.Equal("Occurrence=Plate.ipt|plate:1|True|1,0,0,0,0,1,0,0,0,0,1,0,0,0,0,1", Host.Saved("Top.iam")(2))
        ' The picked occurrence moves to the front, and the others keep their order.
        Assert.Equal({"plate:1", "Sub:1", "Bracket:1"}, Host.Names())
        Assert.False(Host.Button("Ground And Root Component").Pressed)
    End Sub

    <Fact>
    Public Sub AlphaSortOrdersTheOccurrencesByNameIgnoringCase()
        Dim Host As New TestHost
        Host.Click("Alpha Sort Components")
        ' Case is ignored, so "plate" falls between Bracket and Sub. An ordinal sort would put Sub
        ' before plate.
        Assert.Equal({"Bracket:1", "plate:1", "Sub:1"}, Host.Names())
        Assert.False(Host.Button("Alpha Sort Components").Pressed)
    End Sub

End Class
