Imports System.Windows.Forms
Imports Xunit

Public Class DOFAnalysisTests

    <Fact>
    Public Sub TheFormListsTheFreedomOfEachOccurrenceAndAChosenRowIsSelectedAndAnimatedInPlace()
        Dim Host As New TestHost
        Host.Click("DOF Analysis")
        Dim Form As Form = TestHost.OpenForm("DOFAnalysisForm")
        Dim Rows As ListView = TestHost.Find(Of ListView)(Form, "lsvComponents")
        ' One row per occurrence of Top, in occurrence order. Each row shows the name and then two
        ' counts; Bracket:1 has none free.
        Assert.Equal({"Sub:1 2 1", "plate:1 3 3", "Bracket:1 0 0"},
                     Rows.Items.Cast(Of ListViewItem).Select(Function(Row) String.Join(" ", Row.SubItems.Cast(Of ListViewItem.ListViewSubItem).Select(Function(Cell) Cell.Text))))

        Dim Plate As Inventor.ComponentOccurrence = Host.Occurrence("plate:1")
        ' The transform is captured as text before the row is chosen. Equality afterwards shows
        ' that animating returns the part to where it was.
        Dim Start As String = Plate.Transformation.ToString()
        TestHost.Find(Of CheckBox)(Form, "Animate").Checked = True
        Rows.Items(1).Selected = True
        ' SelectSet is 1-based, so item 1 is the row just chosen.
        Assert.Same(Plate, Host.Top.SelectSet(1))
        Assert.Equal(Start, Plate.Transformation.ToString())

        Form.Close()
        Assert.False(Host.Button("DOF Analysis").Pressed)
        ' The first click opens the form and the second ends the command. Afterwards no form is
        ' left and the button is released.
        Host.Click("DOF Analysis")
        Host.Click("DOF Analysis")
        Assert.Null(TestHost.OpenForm("DOFAnalysisForm"))
        Assert.False(Host.Button("DOF Analysis").Pressed)
    End Sub

End Class
