Imports System.Drawing
Imports System.Windows.Forms
Imports Xunit

Public Class RenameTests

    <Fact>
    Public Sub ApplyRenamesEveryLevelInEachModeAndTheFormKeepsItsPosition()
        ' Stored settings are removed so the form opens at its default position. DeleteSetting
        ' throws when the section does not exist, hence the empty Catch.
        Try
            DeleteSetting("AssemblyTools")
        Catch
        End Try
        Dim Host As New TestHost
        Host.Click("Rename Browser Nodes")
        Dim Form As Form = TestHost.OpenForm("BrowserTypeForm")
        Dim Mode As ComboBox = TestHost.Find(Of ComboBox)(Form, "cboBrowserType")
        Dim Apply As Windows.Forms.Button = TestHost.Find(Of Windows.Forms.Button)(Form, "cmdApply")
        Assert.Equal(New Point(100, 250), Form.Location)
        Assert.Equal("Filename", Mode.Text)
        ' The nested collection is kept so the level inside Sub:1 can be checked after each Apply.
        Dim SubOccurrences As Inventor.ComponentOccurrences = Host.Occurrence("Sub:1").SubOccurrences

        Apply.PerformClick()
        ' In Filename mode a node is named by its file name with the extension, plus its position
        ' within its own level. That gives :2 and :3 here, while Pin restarts at :1 one level
        ' down.
        Assert.Equal({"Sub.iam:1", "Plate.ipt:2", "Bracket.ipt:3"}, Host.Names())
        Assert.Equal({"Pin.ipt:1"}, Host.Names(SubOccurrences))
        Mode.Text = "Part Number"
        Apply.PerformClick()
        ' Plate has no part number, so the placeholder text stands in and the position suffix is
        ' still added.
        Assert.Equal({"SA-200:1", "<Missing data!>:2", "BR-100:3"}, Host.Names())
        Assert.Equal({"PN-7:1"}, Host.Names(SubOccurrences))
        Mode.Text = "Default"
        Apply.PerformClick()
        ' Default names come from the file name again. The lowercase plate:1 of the sample
        ' therefore comes back as Plate:1.
        Assert.Equal({"Sub:1", "Plate:1", "Bracket:1"}, Host.Names())
        ' Saving Sub.iam shows that the nested Pin occurrence was also written back under its
        ' default name.
        Assert.Contains("Occurrence=Pin.ipt|Pin:1|False|1,0,0,0,0,1,0,0,0,0,1,0,0,0,0,1", Host.Saved("Sub.iam"))

        ' Close ends the command and keeps the position; pressing again while open ends it too.
        Form.Location = New Point(150, 300)
        TestHost.Find(Of Windows.Forms.Button)(Form, "cmdClose").PerformClick()
        Assert.False(Host.Button("Rename Browser Nodes").Pressed)
        Host.Click("Rename Browser Nodes")
        Form = TestHost.OpenForm("BrowserTypeForm")
        ' The reopened form appears where it was moved before Close, not at its default.
        Assert.Equal(New Point(150, 300), Form.Location)
        Host.Click("Rename Browser Nodes")
        ' A second press while the form is open disposes it and releases the button.
        Assert.True(Form.IsDisposed)
        Assert.False(Host.Button("Rename Browser Nodes").Pressed)
        Assert.Null(TestHost.OpenForm("BrowserTypeForm"))
    End Sub

    <Fact>
    Public Sub WithNoAssemblyActiveItWarnsAndOpensNoForm()
        Dim Host As New TestHost
        ' Opening a part makes a non-assembly document active for the next click.
        Host.App.Documents.Open(IO.Path.Combine(Host.Folder, "Bracket.ipt"))
        Host.Answer("OK")
        Host.Click("Rename Browser Nodes")
        ' One message box captioned Assembly Tools, which has no file box, is answered with OK. No
        ' form follows.
        Assert.Equal({"Assembly Tools|"}, Host.Answered)
        Assert.Null(TestHost.OpenForm("BrowserTypeForm"))
    End Sub

End Class
