' The example host: plays the CAD host's part for AssemblyTools, on the stand-in in stubs/Inventor.
' Host ASSEMBLY "BUTTON" [OCCURRENCE]: loads the add-in, prints its toolbar, opens ASSEMBLY, clicks
' BUTTON, picks the top-level occurrence OCCURRENCE when the command asks for a pick, runs while an
' add-in window is open, prints the status bar, saves the open documents and unloads the add-in.
Imports Inventor

Module Host

    Sub Main(ByVal Args() As String)
        Dim App As New Inventor.Application
        App.FileLocations.Workspace = IO.Path.GetDirectoryName(IO.Path.GetFullPath(Args(0)))
        Dim AddIn As New AssemblyTools.StandardAddInServer
        AddIn.Activate(New ApplicationAddInSite(App), True)

        Dim Toolbar As CommandBar = Nothing
        For Each Env As Inventor.Environment In App.UserInterfaceManager.Environments
            If Env.InternalName = "AMxAssemblyEnvironment" Then
                For Each Bar As CommandBar In Env.PanelBar.CommandBarList
                    If Bar.DisplayName = "Assembly Tools" Then Toolbar = Bar
                Next
            End If
        Next
        For Each Control As CommandControl In Toolbar.Controls
            Console.WriteLine(Control.DisplayName)
        Next

        Dim Assembly As AssemblyDocument = App.Documents.Open(Args(0))
        Console.WriteLine("Opened " & Assembly.FullFileName)
        For Each Control As CommandControl In Toolbar.Controls
            If Control.DisplayName = Args(1) Then Control.ControlDefinition.Execute()
        Next
        If Args.Length > 2 AndAlso App.CommandManager.ActiveCommand = "InteractionEvents" Then
            For Each Occ As ComponentOccurrence In Assembly.ComponentDefinition.Occurrences
                If Occ.Name = Args(2) Then App.CommandManager.Pick(Occ) : Exit For
            Next
        End If
        Do While System.Windows.Forms.Application.OpenForms.Count > 0
            System.Windows.Forms.Application.DoEvents()
            Threading.Thread.Sleep(20)
        Loop

        Console.WriteLine(App.StatusBarText)
        For Each Doc As Document In App.Documents
            Doc.Save()
        Next
        AddIn.Deactivate()
    End Sub

End Module
