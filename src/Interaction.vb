' Wraps an Inventor interaction that lets the user pick a single assembly occurrence and reports
' the pick through this class's own events. The constructor creates the interaction events object.
' EnableSelection then hooks the handlers, sets the filter and restriction, and records the
' selection type. Start and Stop run and end the interaction. Picks arrive in
' SelectEvents_OnSelect, which raises ObjectSelected, and Inventor's termination is passed on as
' InteractionTerminated; the stored selection type is the state shared between setup and the
' select handler.
Imports Inventor

Partial Friend Class Interaction
#Region "Members"
    '========================================================================================
    ' Interaction Private Objects
    Private m_InteractionEvents As InteractionEvents
    Private m_SelectEvents As SelectEvents
    ''' <summary>
    ''' Set by EnableSelection and read by the select handler; while it is None, a non-empty
    ''' selection raises no event.
    ''' </summary>
    Private m_SelectionType As SelectionType
#End Region

#Region "Public Custom Events"
    '========================================================================================
    ' Interaction Public Events
    Public Event ObjectSelected(ByVal SelObject As Object)
    Public Event InteractionTerminated()
#End Region

#Region "Constructor"
    '========================================================================================
    ' Interaction Constructor
    Public Sub New()
        Try

            ' Created once per instance and used by every other member, so the constructor must
            ' succeed before any of them is called.
            m_InteractionEvents = StandardAddInServer.InventorApplication.CommandManager.CreateInteractionEvents
            m_SelectionType = SelectionType.None

        Catch ex As Exception

            Throw

        End Try
    End Sub
#End Region

#Region "Selection Enabler"
    '========================================================================================
    ' Interaction Enable Selection 
    Public Sub EnableSelection(ByVal SelectionType As SelectionType,
                               Optional ByVal StatusBarText As String = "")
        Try

            ' Get Inventor Pointers
            InitializeSelectInteraction()

            ' Set Interaction
            Dim AsmDoc As AssemblyDocument = StandardAddInServer.InventorApplication.ActiveDocument
            ' The active document is assigned as an assembly; if it is not one, the assignment
            ' fails and the rethrow passes the error to the caller. ActiveOccurrence is set only
            ' while a sub-component is being edited in place.
            Dim ActiveAsmCompOccur As ComponentOccurrence = AsmDoc.ComponentDefinition.ActiveOccurrence
            With m_InteractionEvents.SelectEvents
                ' Only SelCompOccurrence turns on single select and the occurrence filter; with
                ' None the select events keep their defaults.
                If SelectionType = SelectionType.SelCompOccurrence Then
                    .SingleSelectEnabled = True
                    .AddSelectionFilter(SelectionFilterEnum.kAssemblyOccurrenceFilter)
                End If
                If Not ActiveAsmCompOccur Is Nothing Then
                    ' Limits picks to the occurrence being edited in place, so selections stay
                    ' inside that sub-assembly.
                    .RestrictSelectionToOccurrence = ActiveAsmCompOccur
                End If
            End With
            m_SelectionType = SelectionType

            ' Set Status Bar
            If StatusBarText <> "" Then
                ' An empty StatusBarText leaves the interaction's status bar text unchanged.
                m_InteractionEvents.StatusBarText = StatusBarText
            End If

        Catch ex As Exception

            Throw

        End Try

    End Sub
#End Region

#Region "Start and Stop"
    '========================================================================================
    ' Joins the interaction's events to their handlers
    Private Sub InitializeSelectInteraction()
        ' Runs on each EnableSelection call, ahead of Start, so the handlers are in place when
        ' picks begin.
        AddHandler m_InteractionEvents.SelectEvents.OnSelect, AddressOf SelectEvents_OnSelect
        AddHandler m_InteractionEvents.OnTerminate, AddressOf InteractionEvents_OnTerminate
    End Sub

    Public Sub Start()
        ' Should follow EnableSelection, which hooks the handlers and sets the filter used by the
        ' running interaction.
        m_InteractionEvents.Start()
    End Sub

    Public Sub [Stop]()
        m_InteractionEvents.Stop()
    End Sub
#End Region

#Region "Inventor Interaction Event Handlers"
    '========================================================================================
    ' Interaction Event Handlers
    Private Sub SelectEvents_OnSelect(ByVal JustSelectedEntities As Inventor.ObjectsEnumerator,
                                      ByVal SelectionDevice As Inventor.SelectionDeviceEnum,
                                      ByVal ModelPosition As Inventor.Point,
                                      ByVal ViewPosition As Inventor.Point2d,
                                      ByVal View As Inventor.View)
        Try

            ' Get the selected object if possible
            If Not JustSelectedEntities Is Nothing And JustSelectedEntities.Count > 0 Then

                Dim SelObject As Object
                ' Only the SelCompOccurrence mode reports a pick; the collection is 1-based, so
                ' item 1 is the first object picked and, with single select, the only one.
                If m_SelectionType = SelectionType.SelCompOccurrence Then

                    ' Set SelObject for Selected Component Occurrence
                    SelObject = JustSelectedEntities(1)
                    RaiseEvent ObjectSelected(SelObject)
                End If

                ' Set SelObject for nothing selected
            Else
                ' An empty selection raises ObjectSelected with Nothing, whatever the selection
                ' type.
                RaiseEvent ObjectSelected(Nothing)
            End If

        Catch ex As Exception

            ' Errors here are shown to the user in a message box instead of being passed back into
            ' Inventor's event call.
            MessageBox.Show("Unable to get selected component", "Assembly Tools",
                MessageBoxButtons.OK, MessageBoxIcon.Warning)

        End Try
    End Sub
    Private Sub InteractionEvents_OnTerminate()
        Try
            ' Any exception thrown by a subscriber is swallowed, so the termination handler never
            ' fails.
            RaiseEvent InteractionTerminated()
        Catch
            'ignore
        End Try
    End Sub
#End Region

#Region "Public Interaction Enumerations"

    ''' <summary>
    ''' None means no selection mode; EnableSelection uses SelCompOccurrence to pick single assembly
    ''' occurrences.
    ''' </summary>
    Enum SelectionType

        None
        SelCompOccurrence

    End Enum

#End Region

End Class
