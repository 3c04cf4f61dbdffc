Imports Inventor

''' <summary>
''' Puts the edited assembly's top-level occurrences in alphabetical order in the browser.
''' </summary>
Class AlphaSortComponentsButton
    Inherits Button

#Region "Constructor"
    '======================================================================================
    ' Alpha Sort Components Button Constructor
    Public Sub New(ByVal DisplayName As String,
                   ByVal InternalName As String,
                   ByVal CommandType As CommandTypesEnum,
                   ByVal ClientId As String,
                   Optional ByVal Description As String = "",
                   Optional ByVal Tooltip As String = "",
                   Optional ByVal StandardIconName As String = Nothing,
                   Optional ByVal LargeIconName As String = Nothing,
                   Optional ByVal ButtonDisplayType As ButtonDisplayEnum = ButtonDisplayEnum.kAlwaysDisplayText)
        MyBase.New(DisplayName, InternalName, CommandType, ClientId, Description, Tooltip,
                   StandardIconName, LargeIconName, ButtonDisplayType)
    End Sub

#End Region

#Region "Overrides"
    '======================================================================================
    ' Implementor for path to Execute Command
    Protected Overrides Sub ExecuteCommand()
        ' Runs inside the base class's StartCommand/StopCommand pair, so the button shows as
        ' pressed for the whole sort. Any exception in the steps below ends up in the Catch, which
        ' reports it in a message box and in the status bar.
        Try

            ' Set Inventor Objects
            Dim InvApp As Inventor.Application = StandardAddInServer.InventorApplication

            ' Check for assembly
            If InvApp.ActiveEditObject Is Nothing OrElse
                InvApp.ActiveEditObject.Type <> ObjectTypeEnum.kAssemblyDocumentObject OrElse
                InvApp.ActiveEditObject.DocumentType <> DocumentTypeEnum.kAssemblyDocumentObject Then

                MessageBox.Show("Please open/activate an assembly document to run this command",
                                "Assembly Tools", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Sub
            End If

            ' Once the check above has passed, ActiveEditObject is an assembly document. When a
            ' sub-assembly is being edited in place, that sub-assembly is the one sorted, not the
            ' top-level document.
            Dim AssemblyDoc As AssemblyDocument = InvApp.ActiveEditObject
            ' The transaction groups every Reorder call below into one undoable step, named "Alpha
            ' Sort Components".
            Dim Tx As Transaction = InvApp.TransactionManager.StartTransaction(
                AssemblyDoc, "Alpha Sort Components")

            ' Sort the names, case ignored, then put each occurrence after the one before it
            Dim Occurrences As New List(Of ComponentOccurrence)
            For Each CompOccurrence As ComponentOccurrence In AssemblyDoc.ComponentDefinition.Occurrences
                Occurrences.Add(CompOccurrence)
            Next
            ' The third argument True makes String.Compare ignore case. For example, "bolt:1",
            ' "Base:2" and "Axle:1" sort as Axle, Base, bolt. Equal names have no guaranteed
            ' order, because List.Sort is not stable.
            Occurrences.Sort(Function(First, Second) String.Compare(First.Name, Second.Name, True))
            Dim Pane As BrowserPane = AssemblyDoc.BrowserPanes.ActivePane
            ' Chains the occurrences: index 1 puts the second name after the first (False means
            ' after), index 2 puts the third after the second, and so on. The alphabetically first
            ' occurrence is never moved, so the sorted run starts where that one already sits.
            ' With zero or one occurrence the loop does not run.
            For Index As Integer = 1 To Occurrences.Count - 1
                Pane.Reorder(Pane.GetBrowserNodeFromObject(Occurrences(Index - 1)), False,
                             Pane.GetBrowserNodeFromObject(Occurrences(Index)))
            Next

            Tx.End()

        Catch
            MessageBox.Show("Unable to sort components", "Assembly Tools",
                MessageBoxButtons.OK, MessageBoxIcon.Warning)
            StandardAddInServer.InventorApplication.StatusBarText = "Unable to sort components"

        End Try
    End Sub
#End Region

End Class
