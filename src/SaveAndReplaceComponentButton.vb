Imports Inventor
''' <summary>
''' Saves a copy of the selected occurrence's document under a new name and swaps only that
''' occurrence to the copy.
''' </summary>
Class SaveAndReplaceComponentButton
    Inherits SelectOccurrenceButton

#Region "Constructor"
    '======================================================================================
    ' Save And Replace Component Button Constructor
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
        Dim Tx As Transaction = Nothing
        Try

            ' Set Inventor Objects
            Dim InvApp As Inventor.Application = StandardAddInServer.InventorApplication
            Dim CompDocument As Document =
                m_SelectedOccurrence.Definition.Document

            ' Create part/assembly default name
            Dim DefName As String  ' default new file name
            ' Builds the suggested name by inserting " copy" before the extension. For example,
            ' "Bracket.ipt" becomes "Bracket copy.ipt". A file name with no dot makes Substring
            ' throw, ending in the generic failure message.
            Dim arr() As String = Split(CompDocument.FullFileName, IO.Path.DirectorySeparatorChar)
            DefName = arr(UBound(arr)).Substring(0,
                                      arr(UBound(arr)).LastIndexOf("."))
            DefName += " copy"
            DefName += arr(UBound(arr)).Substring(arr(UBound(arr)).LastIndexOf("."))

            ' Create file dialog
            Dim fd As New Windows.Forms.SaveFileDialog()

            ' Set file dialog filters based on selected occurence type
            With fd
                ' Part and assembly definitions each get their own title, filter and folder. Other
                ' types get only the suggested file name.
                If m_SelectedOccurrence.Definition.Type =
                    ObjectTypeEnum.kPartComponentDefinitionObject Then
                    .Title = "Create Part"
                    .Filter = "Inventor Part (*.ipt)|*.ipt"
                    .InitialDirectory = InvApp.FileLocations.Workspace _
                        & "\Parts"
                ElseIf m_SelectedOccurrence.Definition.Type =
                    ObjectTypeEnum.kAssemblyComponentDefinitionObject Then
                    .Title = "Create Assembly"
                    .Filter = "Inventor Assembly (*.iam)|*.iam"
                    .InitialDirectory = InvApp.FileLocations.Workspace _
                        & "\Assemblies"
                End If
                .FileName = DefName
                .RestoreDirectory = True
            End With

            ' Ask for the new filename
            InvApp.StatusBarText = "Enter new Component name..."
            If fd.ShowDialog = Windows.Forms.DialogResult.OK Then

                ' Set new filename
                Dim NewDocPath As String = fd.FileName

                ' Check the existing file is not the same filename as the new
                ' which can only happen if the comp was placed in another file
                If InvApp.ActiveDocument.FullFileName <> NewDocPath Then

                    ' Check the existing file is not being used by a currently 
                    ' open/active assembly
                    Dim DocsCol As DocumentsEnumerator =
                        InvApp.ActiveDocument.FindWhereUsed(NewDocPath)
                    If DocsCol.Count = 0 Then

                        ' Save document
                        If NewDocPath <> "" Then

                            ' Create assembly
                            Dim ParentAssembly As AssemblyDocument =
                                    InvApp.ActiveEditObject
                            Tx =
                                    InvApp.TransactionManager.StartTransaction(
                                        ParentAssembly,
                                        "Save And Replace Component")

                            ' save the document and replace the occurence
                            CompDocument.SaveAs(NewDocPath, True)
                            m_SelectedOccurrence.Replace(NewDocPath, False)

                            ' Commit the transaction
                            Tx.End()

                        End If

                        ' The name is read after the swap.
                        InvApp.StatusBarText =
                            "Component " & m_SelectedOccurrence.Name _
                            & " has been replaced by " & NewDocPath & "."

                    Else
                        MessageBox.Show("Failed to overwrite file because it is " _
                            & "referenced in currently open/active assembly",
                            "Assembly Tools", MessageBoxButtons.OK,
                            MessageBoxIcon.Warning)
                    End If

                Else
                    MessageBox.Show("Failed to overwrite file because it is " _
                        & "the same name as currently open/active assembly", "Assembly Tools",
                        MessageBoxButtons.OK,
                        MessageBoxIcon.Warning)
                End If
            End If

        Catch
            ' Every failure aborts the transaction and is reported both in a message box and on the
            ' status bar.
            If Tx IsNot Nothing Then Tx.Abort()
            MessageBox.Show("Unable to save and replace component", "Assembly Tools",
                MessageBoxButtons.OK, MessageBoxIcon.Warning)
            StandardAddInServer.InventorApplication.StatusBarText = "Unable to save and replace component"

        End Try
    End Sub
#End Region

End Class
