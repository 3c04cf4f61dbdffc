Imports Inventor

''' <summary>
''' Puts the selected occurrence at the origin of the edited assembly, grounds it and moves it to
''' the top of the browser.
''' </summary>
Class GroundAndRootComponentButton
    Inherits SelectOccurrenceButton

#Region "Constructor"
    '======================================================================================
    ' Ground And Root Component Button Constructor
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
        StatusBarMessage = "Select component to ground and root ..."
    End Sub

#End Region

#Region "Overrides"
    '======================================================================================
    ' Implementor for path to Execute Command
    Protected Overrides Sub ExecuteCommand()
        Try

            ' Set Inventor Objects
            Dim InvApp As Inventor.Application = StandardAddInServer.InventorApplication
            Dim ParentAssembly As AssemblyDocument = InvApp.ActiveEditObject
            Dim Tx As Transaction = InvApp.TransactionManager.StartTransaction(
                ParentAssembly, "Ground And Root Component")

            ' Origin at the assembly's origin, grounded
            m_SelectedOccurrence.Transformation = InvApp.TransientGeometry.CreateMatrix
            m_SelectedOccurrence.Grounded = True

            ' First in the browser
            Dim Pane As BrowserPane = ParentAssembly.BrowserPanes.ActivePane
            Pane.Reorder(Pane.GetBrowserNodeFromObject(ParentAssembly.ComponentDefinition.Occurrences.Item(1)),
                         True, Pane.GetBrowserNodeFromObject(m_SelectedOccurrence))

            Tx.End()

        Catch
            MessageBox.Show("Unable to ground and root component", "Assembly Tools",
                MessageBoxButtons.OK, MessageBoxIcon.Warning)
            StandardAddInServer.InventorApplication.StatusBarText = "Unable to ground and root component"

        End Try
    End Sub
#End Region

End Class
