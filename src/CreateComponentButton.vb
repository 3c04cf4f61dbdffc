Imports Inventor

''' <summary>
''' Creates a new part or assembly from the host's template and places it at the origin of the
''' edited assembly.
''' </summary>
Class CreateComponentButton
    Inherits Button

#Region "Members"
    '======================================================================================
    ' Create Component Button Members
    Private m_DocumentType As DocumentTypeEnum
#End Region

#Region "Constructor"
    '======================================================================================
    ' Create Component Button Constructor
    Public Sub New(ByVal DisplayName As String,
                   ByVal InternalName As String,
                   ByVal CommandType As CommandTypesEnum,
                   ByVal ClientId As String,
                   ByVal DocumentType As DocumentTypeEnum,
                   Optional ByVal Description As String = "",
                   Optional ByVal Tooltip As String = "",
                   Optional ByVal StandardIconName As String = Nothing,
                   Optional ByVal LargeIconName As String = Nothing,
                   Optional ByVal ButtonDisplayType As ButtonDisplayEnum = ButtonDisplayEnum.kAlwaysDisplayText)
        ' The base constructor creates the button definition and hooks its click handler before
        ' the document type is stored.
        MyBase.New(DisplayName, InternalName, CommandType, ClientId, Description, Tooltip,
                   StandardIconName, LargeIconName, ButtonDisplayType)
        ' Decides the dialog title, filter, starting folder and template below. Any type other
        ' than part takes the assembly branch.
        m_DocumentType = DocumentType
    End Sub

#End Region

#Region "Overrides"
    '======================================================================================
    ' Implementor for path to Execute Command
    Protected Overrides Sub ExecuteCommand()
        ' Tx and NewDoc are declared outside the Try so that the Catch can still see them. Both
        ' stay Nothing until their steps run, which tells the Catch how far the command got.
        Dim Tx As Transaction = Nothing
        Dim NewDoc As Document = Nothing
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

            ' Ask for the new filename
            Dim fd As New Windows.Forms.SaveFileDialog()
            With fd
                If m_DocumentType = DocumentTypeEnum.kPartDocumentObject Then
                    .Title = "Create Part"
                    .Filter = "Inventor Part (*.ipt)|*.ipt"
                    ' With a workspace W this gives W\Parts. An empty Workspace gives "\Parts".
                    .InitialDirectory = InvApp.FileLocations.Workspace & "\Parts"
                Else
                    .Title = "Create Assembly"
                    .Filter = "Inventor Assembly (*.iam)|*.iam"
                    .InitialDirectory = InvApp.FileLocations.Workspace & "\Assemblies"
                End If
                ' Puts the process's current directory back after the dialog closes, so browsing
                ' does not change where later relative paths resolve.
                .RestoreDirectory = True
            End With
            InvApp.StatusBarText = "Enter new Component name..."
            ' On Cancel the command stops before any transaction or document exists, so there is
            ' nothing to roll back.
            If fd.ShowDialog <> Windows.Forms.DialogResult.OK Then Exit Sub
            Dim NewDocPath As String = fd.FileName

            ' Refuse the active assembly's own file and files that the assembly references
            If InvApp.ActiveDocument.FullFileName = NewDocPath Then
                MessageBox.Show("Failed to overwrite file because it is " _
                    & "the same name as currently open/active assembly", "Assembly Tools",
                    MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Sub
            End If
            ' FindWhereUsed looks for references to the chosen file in the active document. Any
            ' hit means saving over that file would replace a component the assembly already uses.
            ' Both checks use ActiveDocument, while the new component goes into ActiveEditObject.
            If InvApp.ActiveDocument.FindWhereUsed(NewDocPath).Count > 0 Then
                MessageBox.Show("Failed to overwrite file because it is " _
                    & "referenced in currently open/active assembly",
                    "Assembly Tools", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Sub
            End If

            ' Create the document from the template and place it at the origin
            Dim ParentAssembly As AssemblyDocument = InvApp.ActiveEditObject
            ' Started only after every check and the dialog, so each earlier Exit Sub leaves no
            ' transaction open.
            Tx = InvApp.TransactionManager.StartTransaction(
                ParentAssembly, "Create Component")
            ' The final False creates the document without a window. GetTemplateFile is called
            ' with only the type, so the default system of measure picks the template.
            NewDoc = InvApp.Documents.Add(m_DocumentType,
                InvApp.FileManager.GetTemplateFile(m_DocumentType), False)
            ' SaveAs with False renames the document itself rather than saving a copy. The file
            ' has to exist at NewDocPath before Occurrences.Add, which places a component by file
            ' path.
            NewDoc.SaveAs(NewDocPath, False)
            ' CreateMatrix gives an identity matrix, so the new occurrence sits at the assembly
            ' origin with no rotation.
            Dim NewCompOccur As ComponentOccurrence = ParentAssembly.ComponentDefinition.
                Occurrences.Add(NewDocPath, InvApp.TransientGeometry.CreateMatrix)
            Tx.End()

            ' Reports the name the host gave the new occurrence, for example "Part1:1" for
            ' Part1.ipt.
            InvApp.StatusBarText = "Component " & NewCompOccur.Name & " has been created."

        Catch
            ' The new document is closed and the transaction aborted before the failure is shown
            If NewDoc IsNot Nothing Then NewDoc.Close(True)
            ' Runs after the new document has been closed with its changes discarded, so the
            ' transaction is aborted last.
            If Tx IsNot Nothing Then Tx.Abort()
            MessageBox.Show("Unable to create component", "Assembly Tools",
                MessageBoxButtons.OK, MessageBoxIcon.Warning)
            StandardAddInServer.InventorApplication.StatusBarText = "Unable to create component"

        End Try
    End Sub
#End Region

End Class
