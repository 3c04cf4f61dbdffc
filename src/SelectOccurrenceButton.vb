Imports Inventor

Partial Friend MustInherit Class SelectOccurrenceButton
    Inherits Button

    Private m_StatusBarText As String
    Protected m_CancelCmd As ButtonDefinition
    Protected m_SelectedOccurrence As ComponentOccurrence
    Dim m_UserInputEvents As UserInputEvents
    Private WithEvents m_Interaction As Interaction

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

        ' The Cancel entry of the selection context menu
        m_CancelCmd = StandardAddInServer.InventorApplication.CommandManager.ControlDefinitions.AddButtonDefinition(
            "Cancel", InternalName & ":Cancel", CommandTypesEnum.kQueryOnlyCmdType, ClientId)
        AddHandler m_CancelCmd.OnExecute, AddressOf OnCancelSelection
    End Sub

#Region "Properties"
    'Property to get and set the status bar text
    Public Property StatusBarMessage() As String
        Get
            StatusBarMessage = m_StatusBarText
        End Get
        Set(ByVal Value As String)
            m_StatusBarText = Value
        End Set
    End Property

#End Region

    'Override the default OnExecute method of the ButtonDefinition class
    Protected Overrides Sub ButtonDefinition_OnExecute(ByVal Context As Inventor.NameValueMap)
        ' Any failure during the toggle is swallowed, leaving the button in whatever state it had
        ' reached.
        Try
            'If the command is in progress and the user pressed the button again, stop it now (Toggle)
            If m_CommandIsRunning Then
                StopCommand()
            Else
                'Start the command
                StartCommand()
            End If

        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Requires an assembly as the active edit object. Uses a preselected occurrence when there is
    ''' one, otherwise starts interactive selection. Any failure is reported in a message box and on
    ''' the status bar.
    ''' </summary>
    Protected Overrides Sub StartCommand()
        Try
            'Get a reference to the Inventor Application object
            Dim oInventorApplication As Inventor.Application
            oInventorApplication = StandardAddInServer.InventorApplication

            'Check the active application and the active edit object
            Dim lTargetReady As Integer
            ' lTargetReady is 1 only when an edit object exists and both type checks pass. Any
            ' other case shows the open/activate message and starts nothing.
            If oInventorApplication.ActiveEditObject Is Nothing _
               OrElse Not oInventorApplication.ActiveEditObject.Type = ObjectTypeEnum.kAssemblyDocumentObject _
               OrElse Not oInventorApplication.ActiveEditObject.DocumentType = DocumentTypeEnum.kAssemblyDocumentObject Then
                lTargetReady = 0
            Else
                lTargetReady = 1
            End If

            Dim oCompOcc As ComponentOccurrence
            Dim oResult As DialogResult

            If lTargetReady <> 0 Then
                'Let the base class process the command
                MyBase.StartCommand()

                'Check if the user pre-selected a component occurrence
                oCompOcc = GetPreSelectedComponentOccurrence()
                ' A preselection inside the edit target runs the command at once and never enters
                ' selection mode.
                If oCompOcc IsNot Nothing Then
                    'Check if the selected occurrences was in the current active assembly (EditTarget)
                    If SelectedOccurrenceInEditTarget(oCompOcc) Then
                        'Save the selected occurrence
                        m_SelectedOccurrence = oCompOcc
                        'Execute the command
                        ExecuteCommand()
                        'Stop the command
                        StopCommand()

                    Else
                        'The selected occurrence is not in the Active Assembly (EditTarget)
                        oResult = MessageBox.Show("Unable to process selected component" & vbCrLf _
                                                  & "The component must be within the currently activated assembly" & vbCrLf _
                                                  & "Press Retry to select another component or Cancel to cancel the command", _
                                                  "Assembly Tools", MessageBoxButtons.RetryCancel, MessageBoxIcon.Exclamation)

                        ' Retry falls back to interactive selection. Cancel only releases the
                        ' pressed button.
                        If oResult = DialogResult.Retry Then
                            'Start the selection again
                            StartSelection()
                        Else
                            'The user wants to cancel the command, so set the button to unpressed
                            Me.ButtonDefinition.Pressed = False
                        End If
                    End If
                Else
                    'No preselection was made by the user
                    'Launch the Selection Interaction in the base class
                    StartSelection()
                End If
            Else
                'not ready for this command
                MessageBox.Show("Please open/activate an assembly document to run this command", "Assembly Tools", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If

        Catch
            Dim oInventorApplication As Inventor.Application = StandardAddInServer.InventorApplication
            MessageBox.Show("Unable to select component", "Assembly Tools", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            oInventorApplication.StatusBarText = "Unable to select component"

        End Try
    End Sub

    ''' <summary>
    ''' Stops and drops the selection interaction and lets go of the context menu.
    ''' </summary>
    Protected Overrides Sub StopCommand()
        If m_Interaction IsNot Nothing Then
            m_Interaction.Stop()
            m_Interaction = Nothing
        End If
        If m_UserInputEvents IsNot Nothing Then
            RemoveHandler m_UserInputEvents.OnContextMenu, AddressOf OnContextMenu
            m_UserInputEvents = Nothing
        End If
        MyBase.StopCommand()
    End Sub

#Region "Selection Processing"
    ''' <summary>
    ''' Waits for the user to pick an occurrence; ObjectSelected receives the pick.
    ''' </summary>
    Protected Sub StartSelection()
        m_Interaction = New Interaction
        m_Interaction.EnableSelection(Interaction.SelectionType.SelCompOccurrence, StatusBarMessage)
        m_UserInputEvents = StandardAddInServer.InventorApplication.CommandManager.UserInputEvents
        AddHandler m_UserInputEvents.OnContextMenu, AddressOf OnContextMenu
        m_Interaction.Start()
    End Sub

    Private Sub InteractionTerminated() Handles m_Interaction.InteractionTerminated
        StopCommand()
    End Sub

    ''' <summary>
    ''' Returns the first item of the active document's select set when it is an occurrence or an
    ''' occurrence proxy, else Nothing. The caller must have confirmed that the active document is
    ''' an assembly; otherwise the cast fails and the catch returns Nothing.
    ''' </summary>
    Protected Function GetPreSelectedComponentOccurrence() As ComponentOccurrence
        Try
            GetPreSelectedComponentOccurrence = Nothing
            'Get the Inventor Application object
            Dim oInventorApplication As Inventor.Application = StandardAddInServer.InventorApplication
            'Get a reference to the active dcument object (make sure it is an assembly - check this before this method is called)
            Dim oAsmDoc As AssemblyDocument = CType(oInventorApplication.ActiveDocument, AssemblyDocument)

            Dim oObject As Object

            'Check if there is a count in the selected set
            If oAsmDoc.SelectSet.Count > 0 Then
                ' SelectSet is 1-based. Only the first selected item is considered, and any
                ' further selections are ignored.
                oObject = oAsmDoc.SelectSet.Item(1)

                'Check if the selected item is a component or a reference
                If TypeOf oObject Is ComponentOccurrence Or TypeOf oObject Is ComponentOccurrenceProxy Then
                    ' Proxies are accepted because ComponentOccurrenceProxy derives from
                    ' ComponentOccurrence, so the cast succeeds for both.
                    GetPreSelectedComponentOccurrence = CType(oObject, ComponentOccurrence)
                    Exit Function
                End If
            End If

        Catch
            GetPreSelectedComponentOccurrence = Nothing
        End Try
    End Function


    ''' <summary>
    ''' Cancel is the only entry placed in the selection context menu.
    ''' </summary>
    Private Sub OnContextMenu(ByVal SelectionDevice As SelectionDeviceEnum, _
                              ByVal AdditionalInfo As Inventor.NameValueMap, _
                              ByVal CmdBar As Inventor.CommandBar)
        Try
            'Current the command bar does not contain enough information to display a relivant context 
            'menu, so we will just add the cancel command to the root context menu
            'Root menu contains cancel only
            CmdBar.Controls.AddButton(m_CancelCmd, 1)

        Catch
        End Try
    End Sub

    Private Sub OnCancelSelection(ByVal Context As Inventor.NameValueMap)
        Try
            'Exit selection mode
            Dim oInventorApplication As Inventor.Application = StandardAddInServer.InventorApplication
            Dim oCommandManager As CommandManager = oInventorApplication.CommandManager
            ' Only the selection interaction is stopped; any other active command is left running.
            If oCommandManager.ActiveCommand = "InteractionEvents" Then
                oCommandManager.StopActiveCommand()
            End If
            oCommandManager = Nothing

        Catch
            MessageBox.Show("Unable to cancel selection", "Assembly Tools", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Dim oInventorApplication As Inventor.Application = StandardAddInServer.InventorApplication
            oInventorApplication.StatusBarText = "Unable to cancel selection"

        End Try
    End Sub

    ''' <summary>
    ''' Runs for each pick made during interactive selection.
    ''' </summary>
    Protected Sub ObjectSelected(ByVal SelObject As Object) Handles m_Interaction.ObjectSelected
        Try
            If SelObject IsNot Nothing Then
                'the selected object is always going to be a component occurrence
                Dim oComponentOccurrence As ComponentOccurrence
                ' A pick that is not an occurrence throws here and is reported by the catch block.
                oComponentOccurrence = CType(SelObject, ComponentOccurrence)
                If SelectedOccurrenceInEditTarget(oComponentOccurrence) Then
                    'save the selected occurrence
                    m_SelectedOccurrence = oComponentOccurrence
                    'execute the command
                    ExecuteCommand()
                    'cancel the command
                    StopCommand()
                Else
                    'make sure the user wants to re-select the component
                    Dim oResult As DialogResult
                    oResult = MessageBox.Show("Unable to process selected component" & vbCrLf _
                                              & "The component must be within the currently activated assembly" & vbCrLf _
                                              & "Press Retry to select another component or Cancel to cancel the command", _
                                              "Assembly Tools", MessageBoxButtons.RetryCancel, MessageBoxIcon.Exclamation)

                    ' On Retry the interaction stays active so the user can pick again; only
                    ' Cancel ends the command.
                    If oResult = DialogResult.Cancel Then
                        StopCommand()
                    End If
                End If
            End If

        Catch
            MessageBox.Show("Unable to process selected component", "Assembly Tools", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Dim oInventorApplication As Inventor.Application = StandardAddInServer.InventorApplication
            oInventorApplication.StatusBarText = "Unable to process selected component"

        End Try
    End Sub

    ''' <summary>
    ''' True when the edit target is the top-level assembly, or when an ancestor of a plain
    ''' occurrence has the edit target document as its definition. A proxy is rejected whenever a
    ''' sub-assembly is being edited. Errors are rethrown to the caller's handler.
    ''' </summary>
    Protected Function SelectedOccurrenceInEditTarget(ByVal ComponentOccurrence As ComponentOccurrence) As Boolean
        Try
            'assume the selected component is directly down
            'in the EditTarget's tree structure
            SelectedOccurrenceInEditTarget = True

            'get a reference to the inventor application object
            Dim oInventorApplication As Inventor.Application
            oInventorApplication = StandardAddInServer.InventorApplication

            'get a reference to the active document object
            Dim oAsmDoc As AssemblyDocument = CType(oInventorApplication.ActiveDocument, AssemblyDocument)

            'get the current active occurrence (the current EditTarget)
            Dim oActiveOcc As ComponentOccurrence = oAsmDoc.ComponentDefinition.ActiveOccurrence

            'check to see if the EditTarget is at the top-level
            If oActiveOcc Is Nothing Then
                Exit Function
            End If

            'check the selected occurrence
            If ComponentOccurrence.Type = ObjectTypeEnum.kComponentOccurrenceObject Then
                Dim oEditTargetDoc As AssemblyDocument
                Dim oParentOcc As ComponentOccurrence

                oEditTargetDoc = CType(oInventorApplication.ActiveEditObject, AssemblyDocument)

                ' The walk starts at the immediate parent and ends when ParentOccurrence returns
                ' Nothing at the top level.
                oParentOcc = ComponentOccurrence.ParentOccurrence

                'loop until top-level is reached
                While Not (oParentOcc Is Nothing)
                    'check to see if the parent occurrence refers to the edit target document
                    If oParentOcc.Definition Is oEditTargetDoc.ComponentDefinition Then
                        SelectedOccurrenceInEditTarget = True
                        Exit Function
                    End If
                    oParentOcc = oParentOcc.ParentOccurrence
                End While

                SelectedOccurrenceInEditTarget = False

            ElseIf ComponentOccurrence.Type = ObjectTypeEnum.kComponentOccurrenceProxyObject Then
                SelectedOccurrenceInEditTarget = False
            End If

        Catch
            ' Rethrown so the calling command reports the failure instead of receiving the default
            ' True.
            Throw

        End Try
    End Function
#End Region

End Class
