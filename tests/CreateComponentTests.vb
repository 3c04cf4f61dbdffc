Imports System.IO
Imports Inventor
Imports Xunit

Public Class CreateComponentTests

    <Fact>
    Public Sub AddPartAndAddAssemblyPlaceANewFileOfTheirTypeAtTheOrigin()
        Dim Host As New TestHost
        ' Host.Answer queues one step per upcoming modal window. This step types New Part.ipt,
        ' inside Host.Folder, into the file name box and then presses Save.
        Host.Answer("Save|New Part.ipt")
        Host.Click("Add Part")
        Host.Answer("Save|New Assembly.iam")
        Host.Click("Add Assembly")
        ' Each entry is the dialog caption, a bar, then the text its file name box showed. The
        ' empty text after each bar means neither save dialog suggested a name.
        Assert.Equal({"Create Part|", "Create Assembly|"}, Host.Answered)
        Assert.Equal("Component New Assembly:1 has been created.", Host.App.StatusBarText)
        Dim Lines() As String = Host.Saved("Top.iam")
        For Each Created As String In {"New Part.ipt", "New Assembly.iam"}
            ' Each occurrence is named after its file without the extension plus ":1". The sixteen
            ' numbers are the identity 4x4 transform, so the new component sits unrotated at the
            ' origin.
            Assert.Contains("Occurrence=" & Path.Combine(Host.Folder, Created) & "|" & Path.GetFileNameWithoutExtension(Created) & ":1|False|1,0,0,0,0,1,0,0,0,0,1,0,0,0,0,1", Lines)
        Next
        Assert.IsType(Of PartDocument)(Host.Occurrence("New Part:1").Definition.Document)
        Assert.IsType(Of AssemblyDocument)(Host.Occurrence("New Assembly:1").Definition.Document)
        Assert.True(File.Exists(Path.Combine(Host.Folder, "New Part.ipt")))
    End Sub

    <Fact>
    Public Sub AddAssemblyRefusesTheActiveAssemblysOwnFile()
        Dim Host As New TestHost
        ' Top.iam is captured before the command so the final comparison proves the file is
        ' unchanged.
        Dim Lines() As String = Host.Saved("Top.iam")
        ' Picking Top.iam, which is the active assembly itself, is followed by two OK presses. The
        ' count of three means all three steps were used.
        Host.Answer("Save|Top.iam", "OK", "OK")
        Host.Click("Add Assembly")
        Assert.Equal(3, Host.Answered.Count)
        ' No occurrence is added; the sample assembly keeps its three.
        Assert.Equal(3, Host.Top.ComponentDefinition.Occurrences.Count)
        Assert.Equal(Lines, Host.Saved("Top.iam"))
    End Sub

End Class
