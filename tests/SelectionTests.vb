Imports System.IO
Imports Inventor
Imports Xunit

Public Class SelectionTests

    <Fact>
    Public Sub SaveAndReplaceWritesTheCopyAndPointsOnlyThePreselectedOccurrenceAtIt()
        Dim Host As New TestHost
        Dim Selected As ComponentOccurrence = Host.Occurrence("plate:1")
        ' A second occurrence of the same Plate.ipt is added, so the test can show that only the
        ' selected one is redirected.
        Dim Other As ComponentOccurrence = Host.Top.ComponentDefinition.Occurrences.Add(Path.Combine(Host.Folder, "Plate.ipt"), Host.App.TransientGeometry.CreateMatrix)
        ' The selection is made before the click, so the command acts on it instead of waiting for
        ' a pick.
        Host.Top.SelectSet.Select(Selected)
        Host.Answer("Save|Plate 2.ipt")
        Host.Click("Save And Replace Component")
        Dim Copy As String = Path.Combine(Host.Folder, "Plate 2.ipt")
        ' The dialog suggests the source name plus " copy". Typing Plate 2.ipt overrides that
        ' suggestion.
        Assert.Equal({"Create Part|Plate copy.ipt"}, Host.Answered)
        ' A line-for-line match shows the new file is a copy of Plate.ipt.
        Assert.Equal(File.ReadAllLines(Path.Combine(Host.Folder, "Plate.ipt")), File.ReadAllLines(Copy))
        Assert.Equal(Copy, Selected.Definition.Document.FullFileName)
        ' The unselected occurrence still points at the original file.
        Assert.Equal(Path.Combine(Host.Folder, "Plate.ipt"), Other.Definition.Document.FullFileName)
        Assert.Equal("Component plate:1 has been replaced by " & Copy & ".", Host.App.StatusBarText)
        Assert.False(Host.Button("Save And Replace Component").Pressed)
    End Sub

    <Fact>
    Public Sub SaveAndReplaceRefusesAFileThatTheAssemblyReferences()
        Dim Host As New TestHost
        Dim Bracket() As String = File.ReadAllLines(Path.Combine(Host.Folder, "Bracket.ipt"))
        Host.Top.SelectSet.Select(Host.Occurrence("plate:1"))
        ' Bracket.ipt is already referenced by Top. The two OK steps answer the windows that
        ' follow the save dialog.
        Host.Answer("Save|Bracket.ipt", "OK", "OK")
        Host.Click("Save And Replace Component")
        Assert.Equal(3, Host.Answered.Count)
        ' The refused target is left untouched on disk, and plate:1 is not redirected.
        Assert.Equal(Bracket, File.ReadAllLines(Path.Combine(Host.Folder, "Bracket.ipt")))
        Assert.Equal(Path.Combine(Host.Folder, "Plate.ipt"), Host.Occurrence("plate:1").Definition.Document.FullFileName)
    End Sub

    <Fact>
    Public Sub DeriveMakesAnActivePartFromTheSubAssemblyWithItsRepresentationsAndUnits()
        Dim Host As New TestHost
        Host.Top.SelectSet.Select(Host.Occurrence("Sub:1"))
        Host.Answer("Save|Derived.ipt")
        Host.Click("Derive Component")
        ' The derived part becomes the active document.
        Dim Derived As Document = Host.App.ActiveDocument
        Assert.Equal(Path.Combine(Host.Folder, "Derived.ipt"), Derived.FullFileName)
        ' Views is 1-based. The new part's first view is set to the iso top-right orientation.
        Assert.Equal(ViewOrientationTypeEnum.kIsoTopRightViewOrientation, CType(Derived.Views(1), View).Camera.ViewOrientationType)
        Dim Lines() As String = File.ReadAllLines(Derived.FullFileName)
        ' The derived file records its units, template and angle precision. It also records the
        ' source assembly and the source's active design view and positional representations.
        For Each Expected As String In {"LengthUnits=11268", "Template=Metric.ipt", "AngleDisplayPrecision=2", "DerivedFrom=" & Path.Combine(Host.Folder, "Sub.iam"),
                                        "ActiveDesignViewRepresentation=View1", "ActivePositionalRepresentation=Position1"}
            Assert.Contains(Expected, Lines)
        Next
    End Sub

    <Fact>
    Public Sub ALockedFileEndsEachCommandThatWritesOrPlacesItWithItsTransactionAbortedAndTheAssemblyAsItWas()
        Dim Host As New TestHost
        Dim Locked As String = Path.Combine(Host.Folder, "Locked.ipt")
        ' An empty Locked.ipt is opened with FileShare.None. For the whole loop, any attempt by a
        ' command to write or open it fails.
        File.WriteAllText(Locked, "")
        Dim Lines() As String = Host.Saved("Top.iam")
        Using Lock As New FileStream(Locked, FileMode.Open, FileAccess.Read, FileShare.None)
            For Each Command As String In {"Save And Replace Component", "Derive Component", "Add Part", "Place At Component Origin"}
                ' Clearing and reselecting plate:1 on each pass gives every command the same
                ' preselection.
                Host.Top.SelectSet.Clear()
                Host.Top.SelectSet.Select(Host.Occurrence("plate:1"))
                ' Place opens a file, which takes an Open step and one OK. The three others save,
                ' which takes a Save step and two OKs. That is 3×3 + 2 = 11 answers, checked
                ' below.
                If Command.StartsWith("Place") Then Host.Answer("Open|Locked.ipt", "OK") Else Host.Answer("Save|Locked.ipt", "OK", "OK")
                Host.Click(Command)
                ' After each failure no transaction remains open, and Top stays the active
                ' document.
                Assert.Null(Host.App.TransactionManager.CurrentTransaction)
                Assert.Same(Host.Top, Host.App.ActiveDocument)
            Next
        End Using
        Assert.Equal(11, Host.Answered.Count)
        ' Saving Top.iam again must give the lines captured before the loop.
        Assert.Equal(Lines, Host.Saved("Top.iam"))
    End Sub

    <Fact>
    Public Sub PlaceAtComponentOriginFlushesThePlacedFilePlaneForPlaneAndCancelLeavesTheAssembly()
        Dim Host As New TestHost
        ' Bracket:1 is the component whose origin the placed file is aligned to.
        Host.Top.SelectSet.Select(Host.Occurrence("Bracket:1"))
        Host.Answer("Open|Pin.ipt")
        Host.Click("Place At Component Origin")
        Dim Lines() As String = Host.Saved("Top.iam")
        ' Pin is placed with the identity transform, unrotated at the origin.
        Assert.Contains("Occurrence=" & Path.Combine(Host.Folder, "Pin.ipt") & "|Pin:1|False|1,0,0,0,0,1,0,0,0,0,1,0,0,0,0,1", Lines)
        ' Exactly these four Flush entries are required, in this order.
        Assert.Equal({"Flush=1|3|3|3|0", "Flush=4|3|3|3|0", "Flush=4|2|3|2|0", "Flush=4|1|3|1|0"}, Lines.Where(Function(Line) Line.StartsWith("Flush=")))

        ' Cancelling the open dialog must leave Top.iam as it was and release the button.
        Host.Answer("Cancel")
        Host.Click("Place At Component Origin")
        Assert.Equal(Lines, Host.Saved("Top.iam"))
        Assert.False(Host.Button("Place At Component Origin").Pressed)
    End Sub

    <Fact>
    Public Sub SelectionEndsOnASecondPressAndFromTheContextMenuAndAPickOutsideTheEditedAssemblyOffersRetry()
        Dim Host As New TestHost
        Dim Button As ButtonDefinition = Host.Button("Ground And Root Component")
        Host.Click("Ground And Root Component")
        ' A second press ends selection before any pick, so no command stays active.
        Host.Click("Ground And Root Component")
        Assert.Equal("", Host.App.CommandManager.ActiveCommand)
        Assert.False(Button.Pressed)
        ' A third press starts selection again; while waiting for a pick the active command is
        ' InteractionEvents.
        Host.Click("Ground And Root Component")
        Assert.Equal("InteractionEvents", Host.App.CommandManager.ActiveCommand)
        ' During selection the context menu offers only Cancel, and executing it ends the command.
        Dim Menu As CommandBar = Host.App.CommandManager.UserInputEvents.ContextMenu()
        Assert.Equal({"Cancel"}, Menu.Controls.Cast(Of CommandControl).Select(Function(Control) Control.DisplayName))
        CType(Menu.Controls(1), CommandControl).ControlDefinition.Execute()
        Assert.Equal("", Host.App.CommandManager.ActiveCommand)
        Assert.False(Button.Pressed)

        ' Editing Sub:1 in place, a preselected top-level occurrence is outside it.
        Host.Occurrence("Sub:1").Edit()
        ' plate:1 lies outside Sub:1, which is being edited in place. The warning is answered with
        ' Retry, which keeps the command waiting for a pick.
        Host.Top.SelectSet.Select(Host.Occurrence("plate:1"))
        Host.Answer("Retry")
        Host.Click("Ground And Root Component")
        Assert.Equal("InteractionEvents", Host.App.CommandManager.ActiveCommand)
        ' Picking plate:1 again is still outside, and Cancel on that second warning ends the
        ' command without grounding.
        Host.Answer("Cancel")
        Host.App.CommandManager.Pick(Host.Occurrence("plate:1"))
        Assert.Equal("", Host.App.CommandManager.ActiveCommand)
        Assert.False(Button.Pressed)
        Assert.False(Host.Occurrence("plate:1").Grounded)
        ' One warning was answered for each outside pick.
        Assert.Equal(2, Host.Answered.Count)
    End Sub

End Class
