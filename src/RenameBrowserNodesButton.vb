' Provides a toggle command that renames the component occurrences of the active assembly,
' recursing into sub-assemblies, according to a choice made on a form. Pressing the button starts
' the command, which checks for an assembly and shows the form. Each Apply on the form runs
' ExecuteCommand, which wraps the renaming in one transaction. The form's finish event or a second
' press runs StopCommand. The form field is the shared state: it is created at start, read for the
' naming choice on every rename, and closed at stop.
Imports Inventor

Class RenameBrowserNodesButton
    Inherits Button

#Region "Members"
    '======================================================================================
    ' Rename Browser Nodes Button Members
    Private m_BrowserTypeForm As BrowserTypeForm
#End Region

#Region "Constructor"
    '======================================================================================
    ' Rename Browser Nodes Button Contructor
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
    ' Override of Button Definition_OnExecute
    Protected Overrides Sub ButtonDefinition_OnExecute(ByVal Context As Inventor.NameValueMap)
        ' Errors are ignored here because both StartCommand and StopCommand catch and report or
        ' swallow their own failures.
        Try
            ' A second press stops the running command, closing its form.
            If m_CommandIsRunning Then
                StopCommand()
            Else
                StartCommand()
            End If
        Catch

        End Try

    End Sub

    '======================================================================================
    ' Implementor for path to Start Command
    Protected Overrides Sub StartCommand()
        ' The active edit object must be an assembly document; both its Type and DocumentType are
        ' checked before the form is created.
        Try

            ' Set Inventor Object
            Dim InvApp As Inventor.Application = StandardAddInServer.InventorApplication

            ' Check for assembly
            If Not InvApp.ActiveEditObject Is Nothing AndAlso
                InvApp.ActiveEditObject.Type = ObjectTypeEnum.kAssemblyDocumentObject AndAlso
                InvApp.ActiveEditObject.DocumentType =
                    DocumentTypeEnum.kAssemblyDocumentObject Then

                ' assembly found
                MyBase.StartCommand()

                ' A new form is created on every start; its Apply event triggers a rename pass and
                ' its Finished event ends the command.
                m_BrowserTypeForm = New BrowserTypeForm
                AddHandler m_BrowserTypeForm.BrowserRenameApply, AddressOf ExecuteCommand
                AddHandler m_BrowserTypeForm.BrowserRenameFinished, AddressOf StopCommand
                ' Show is modeless, so the user can keep working in Inventor while the form stays
                ' open and can apply several times.
                m_BrowserTypeForm.Show()

            Else

                MessageBox.Show("Please open/activate an assembly document to run this command",
                                "Assembly Tools",
                                MessageBoxButtons.OK, MessageBoxIcon.Warning)

            End If

        Catch
            ' Failures are reported both in a message box and on the status bar.
            MessageBox.Show("Unable to display form to rename browser nodes", "Assembly Tools",
                MessageBoxButtons.OK, MessageBoxIcon.Warning)
            StandardAddInServer.InventorApplication.StatusBarText = "Unable to display form to rename browser nodes"

        End Try
    End Sub

    '======================================================================================
    ' Implementor for path to Execute Command
    Protected Overrides Sub ExecuteCommand()
        Try

            ' Set Inventor Objects
            Dim InvApp As Inventor.Application = StandardAddInServer.InventorApplication

            ' Rename components from a file
            If Not InvApp.ActiveEditObject Is Nothing AndAlso
                InvApp.ActiveEditObject.Type = ObjectTypeEnum.kAssemblyDocumentObject AndAlso
                InvApp.ActiveEditObject.DocumentType =
                    DocumentTypeEnum.kAssemblyDocumentObject Then

                ' assembly found
                Dim AssemblyDoc As AssemblyDocument = InvApp.ActiveEditObject
                ' One transaction covers the whole recursive rename, so a single undo reverts
                ' every name changed in this pass.
                Dim Tx As Transaction = InvApp.TransactionManager.StartTransaction(
                    AssemblyDoc, "Rename Browser Nodes")
                RenameOccurrences(AssemblyDoc.ComponentDefinition.Occurrences)
                ' RenameOccurrences catches all of its own errors, so End is reached whenever the
                ' transaction was started.
                Tx.End()

            Else

                MessageBox.Show("Please open/activate an assembly document to run this command",
                                "Assembly Tools",
                                MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

            End If

        Catch
            MsgBox("Unable to complete the browser rename", MsgBoxStyle.Exclamation)
        End Try
    End Sub

    '======================================================================================
    ' Override stop command
    Protected Overrides Sub StopCommand()
        Try
            ' deal with forms being left open
            MyBase.StopCommand()

            ' If the form reports it is already closing, it is left alone. Otherwise the Finished
            ' handler is removed first, so that closing the form cannot call StopCommand a second
            ' time.
            If Not m_BrowserTypeForm.IsClosing Then
                RemoveHandler m_BrowserTypeForm.BrowserRenameFinished, AddressOf StopCommand
                m_BrowserTypeForm.Close()
            End If
        Catch
            'ignore
        End Try
    End Sub
#End Region

#Region "Implementation"
    '======================================================================================
    ' Rename Component Occurrences based on form input
    Private Sub RenameOccurrences(ByVal ComponentOccurrencesCollection _
                                  As ComponentOccurrences)
        Try

            ' Compute and rename
            For lOccurIndex As Long = 1 To ComponentOccurrencesCollection.Count
                ' Each occurrence has its own Try, so a failure on one skips only that item.
                ' Inventor collections are 1-based, so indexes run from 1 to Count.
                Try
                    Dim CompOccurrence As ComponentOccurrence =
                        ComponentOccurrencesCollection.Item(lOccurIndex)
                    Dim CompDef As ComponentDefinition = CompOccurrence.Definition
                    ' Occurrences without a definition are neither renamed nor descended into.
                    If Not CompDef Is Nothing Then
                        Dim CompDocument As Document = CompDef.Document
                        ' The naming choice is read from the form's combo text. The three checks
                        ' are independent; text matching none of them leaves the name as is, but
                        ' the recursion below still runs.
                        Try
                            If m_BrowserTypeForm.cboBrowserType.Text = "Part Number" Then
                                ' Part Number mode uses the value at property id 5 of the given
                                ' property set, followed by the occurrence's 1-based index. For
                                ' example, a value of ABC-100 at index 3 gives ABC-100:3, and an
                                ' empty value gives <Missing data!>:3.
                                If CompDocument.PropertySets.Item("{32853F0F-3444-11d1-9E93-0060B03C1CA6}") _
                                    .ItemByPropId(5).Value <> "" Then
                                    CompOccurrence.Name = CompDocument.PropertySets _
                                        .Item("{32853F0F-3444-11d1-9E93-0060B03C1CA6}").
                                        ItemByPropId(5).Value & ":" & lOccurIndex
                                Else
                                    CompOccurrence.Name = "<Missing data!>:" _
                                        & lOccurIndex
                                End If
                            End If
                            If m_BrowserTypeForm.cboBrowserType.Text = "Filename" Then
                                ' Splitting the full path on the directory separator leaves the
                                ' file name with its extension as the last element, so
                                ' C:\Work\Bracket.ipt at index 2 gives Bracket.ipt:2.
                                Dim arr() As String = Split(CompDocument.FullFileName, IO.Path.DirectorySeparatorChar)
                                CompOccurrence.Name = arr(UBound(arr)) & ":" & lOccurIndex
                            End If
                            If m_BrowserTypeForm.cboBrowserType.Text = "Default" Then
                                ' Default mode assigns an empty name, with no index suffix.
                                CompOccurrence.Name = ""
                            End If
                        Catch
                            'ignore
                        End Try
                        ' Sub-assemblies are descended into even when renaming this occurrence
                        ' failed. Each recursive call starts its own loop, so indexes restart at 1
                        ' in every sub-assembly and suffixes can repeat across levels.
                        If CompDocument.DocumentType =
                            DocumentTypeEnum.kAssemblyDocumentObject Then _
                            RenameOccurrences(CompOccurrence.SubOccurrences)
                    End If

                Catch
                    'ignore
                End Try
            Next
        Catch
            'ignore
        End Try
    End Sub
#End Region
End Class
