' Stand-in for the CAD host's API (namespace Inventor), for AssemblyTools only: not a CAD system.
' The application, the add-in interface, the user interface, commands, interactions and transactions.
' Members marked "Host action" are what the host or its user does; AssemblyTools never calls them.

Public Interface ApplicationAddInServer
    Sub Activate(ByVal AddInSiteObject As ApplicationAddInSite, ByVal FirstTime As Boolean)
    Sub Deactivate()
    Sub ExecuteCommand(ByVal CommandID As Integer)
    ReadOnly Property Automation As Object
End Interface

' Host action: the site that the host hands to an add-in it loads.
Public Class ApplicationAddInSite
    Public ReadOnly Property Application As Application

    Public Sub New(ByVal Application As Application)
        Me.Application = Application
    End Sub
End Class

' Host action: New Application() starts the host, with no document open.
Public Class Application
    Public ReadOnly Property CommandManager As New CommandManager
    Public ReadOnly Property UserInterfaceManager As New UserInterfaceManager
    Public ReadOnly Property TransactionManager As New TransactionManager
    Public ReadOnly Property FileLocations As New FileLocations
    Public ReadOnly Property FileManager As New FileManager
    Public ReadOnly Property TransientGeometry As New TransientGeometry
    Public ReadOnly Property Documents As New Documents(Me)
    Public Property StatusBarText As String = ""
    Friend m_ActiveDocument As Document

    Public ReadOnly Property ActiveDocument As Document
        Get
            Return m_ActiveDocument
        End Get
    End Property

    ' The document of the occurrence edited in place, else the active document.
    Public ReadOnly Property ActiveEditObject As Object
        Get
            Dim Assembly As AssemblyDocument = TryCast(m_ActiveDocument, AssemblyDocument)
            If Assembly IsNot Nothing AndAlso Assembly.ComponentDefinition.ActiveOccurrence IsNot Nothing Then
                Return Assembly.ComponentDefinition.ActiveOccurrence.Definition.Document
            End If
            Return m_ActiveDocument
        End Get
    End Property

    Public ReadOnly Property ActiveView As View
        Get
            Return CType(m_ActiveDocument.Views(1), View)
        End Get
    End Property
End Class

Public Class NameValueMap
End Class

' A read-only, 1-based list of objects.
Public Class ObjectsEnumerator
    Implements IEnumerable
    Friend ReadOnly Items As New List(Of Object)

    Public ReadOnly Property Count As Integer
        Get
            Return Items.Count
        End Get
    End Property

    Default Public ReadOnly Property Item(ByVal Index As Integer) As Object
        Get
            Return Items(Index - 1)
        End Get
    End Property

    Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
        Return Items.GetEnumerator()
    End Function
End Class

' The stand-in keeps no undo history: a transaction is open until it ends or is aborted.
Public Class TransactionManager
    Public Property CurrentTransaction As Transaction

    Public Function StartTransaction(ByVal Document As Document, ByVal DisplayName As String) As Transaction
        CurrentTransaction = New Transaction With {.Manager = Me}
        Return CurrentTransaction
    End Function
End Class

Public Class Transaction
    Friend Manager As TransactionManager

    Public Sub [End]()
        Manager.CurrentTransaction = Nothing
    End Sub

    ''' <summary>
    ''' End and Abort only clear CurrentTransaction in this stub. In Inventor, Abort rolls back the
    ''' changes made since StartTransaction and End makes them one undo step, so here an aborted
    ''' command keeps every change it made.
    ''' </summary>
    Public Sub Abort()
        Manager.CurrentTransaction = Nothing
    End Sub
End Class

' Workspace is a setting that the host gives.
Public Class FileLocations
    Public Property Workspace As String = ""
End Class

' Names a template by system of measure; Documents.Add gives the new document that system's units.
Public Class FileManager
    Public Function GetTemplateFile(ByVal DocumentType As DocumentTypeEnum,
                                    Optional ByVal SystemOfMeasure As SystemOfMeasureEnum = SystemOfMeasureEnum.kDefaultSystemOfMeasure) As String
        ' Gives a bare file name with no folder, using SystemOfMeasure as an index into the array.
        ' Inventor's GetTemplateFile returns the full path of the template file.
        Return {"Standard", "English", "Metric"}(SystemOfMeasure) & If(DocumentType = DocumentTypeEnum.kPartDocumentObject, ".ipt", ".iam")
    End Function
End Class

#Region "User interface"
Public Class UserInterfaceManager
    Public ReadOnly Property CommandBars As New CommandBars
    Public ReadOnly Property Environments As New Environments
    Public ReadOnly Property UserInterfaceEvents As New UserInterfaceEvents

    ' Host action: the host rebuilds its user interface; the add-ins fill the emptied bars again.
    Public Sub Reset()
        For Each Bar As CommandBar In CommandBars
            Bar.Controls.Items.Clear()
        Next
        For Each Env As Environment In Environments
            Env.PanelBar.CommandBarList.Items.Clear()
        Next
        UserInterfaceEvents.Raise(CommandBars, Environments)
    End Sub
End Class

Public Class UserInterfaceEvents
    Public Event OnResetCommandBars(ByVal CommandBars As ObjectsEnumerator, ByVal Context As NameValueMap)
    Public Event OnResetEnvironments(ByVal Environments As ObjectsEnumerator, ByVal Context As NameValueMap)

    Friend Sub Raise(ByVal CommandBars As ObjectsEnumerator, ByVal Environments As ObjectsEnumerator)
        RaiseEvent OnResetCommandBars(CommandBars, New NameValueMap)
        RaiseEvent OnResetEnvironments(Environments, New NameValueMap)
    End Sub
End Class

Public Class CommandBars
    Inherits ObjectsEnumerator

    Default Public Overloads ReadOnly Property Item(ByVal InternalName As String) As CommandBar
        Get
            For Each Bar As CommandBar In Items
                If Bar.InternalName = InternalName Then Return Bar
            Next
            Throw New ArgumentException("No command bar named " & InternalName)
        End Get
    End Property

    Public Function Add(ByVal DisplayName As String, ByVal InternalName As String, Optional ByVal ClientId As String = "") As CommandBar
        Add = New CommandBar(DisplayName, InternalName)
        Items.Add(Add)
    End Function
End Class

Public Class CommandBar
    Public ReadOnly Property DisplayName As String
    Public ReadOnly Property InternalName As String
    Public ReadOnly Property Controls As New CommandBarControls

    Friend Sub New(ByVal DisplayName As String, ByVal InternalName As String)
        Me.DisplayName = DisplayName
        Me.InternalName = InternalName
    End Sub
End Class

Public Class CommandBarControls
    Inherits ObjectsEnumerator

    ' Before = 0 appends; n > 0 inserts before control n.
    Public Function AddButton(ByVal ButtonDefinition As ButtonDefinition, Optional ByVal Before As Integer = 0) As CommandControl
        AddButton = New CommandControl(ButtonDefinition)
        If Before > 0 Then Items.Insert(Before - 1, AddButton) Else Items.Add(AddButton)
    End Function
End Class

Public Class CommandControl
    Public ReadOnly Property ControlDefinition As ButtonDefinition

    Friend Sub New(ByVal ControlDefinition As ButtonDefinition)
        Me.ControlDefinition = ControlDefinition
    End Sub

    Public ReadOnly Property DisplayName As String
        Get
            Return ControlDefinition.DisplayName
        End Get
    End Property
End Class

' The host has one environment, the assembly environment.
Public Class Environments
    Inherits ObjectsEnumerator

    Friend Sub New()
        Items.Add(New Environment With {.InternalName = "AMxAssemblyEnvironment"})
    End Sub
End Class

Public Class Environment
    Public Property InternalName As String
    Public ReadOnly Property PanelBar As New PanelBarObject
End Class

Public Class PanelBarObject
    Public ReadOnly Property CommandBarList As New CommandBarList
End Class

Public Class CommandBarList
    Inherits ObjectsEnumerator

    Public Sub Add(ByVal CommandBar As CommandBar)
        Items.Add(CommandBar)
    End Sub
End Class
#End Region

#Region "Commands"
Public Class CommandManager
    Public ReadOnly Property ControlDefinitions As New ControlDefinitions
    Public ReadOnly Property UserInputEvents As New UserInputEvents
    Friend RunningInteraction As InteractionEvents

    Public Function CreateInteractionEvents() As InteractionEvents
        Return New InteractionEvents(Me)
    End Function

    Public ReadOnly Property ActiveCommand As String
        Get
            Return If(RunningInteraction Is Nothing, "", "InteractionEvents")
        End Get
    End Property

    ' Ends the running interaction and tells it so.
    Public Sub StopActiveCommand()
        Dim Running As InteractionEvents = RunningInteraction
        If Running IsNot Nothing Then
            Running.Stop()
            Running.Terminate()
        End If
    End Sub

    ' Host action: the user picks Entity while an interaction runs.
    Public Sub Pick(ByVal Entity As Object)
        RunningInteraction.SelectEvents.Pick(Entity)
    End Sub
End Class

Public Class ControlDefinitions
    Public Function AddButtonDefinition(ByVal DisplayName As String, ByVal InternalName As String,
                                        ByVal Classification As CommandTypesEnum,
                                        Optional ByVal ClientId As String = "",
                                        Optional ByVal DescriptionText As String = "",
                                        Optional ByVal ToolTipText As String = "",
                                        Optional ByVal StandardIcon As Object = Nothing,
                                        Optional ByVal LargeIcon As Object = Nothing,
                                        Optional ByVal ButtonDisplay As ButtonDisplayEnum = ButtonDisplayEnum.kAlwaysDisplayText) As ButtonDefinition
        ' Keeps only DisplayName. The stub drops the internal name, client id, description,
        ' tooltip and icons, and does not record the definition, so a repeated internal name makes
        ' a second definition here, whereas Inventor refuses an internal name that is already in
        ' use.
        Return New ButtonDefinition With {.DisplayName = DisplayName}
    End Function
End Class

Public Class ButtonDefinition
    Public Event OnExecute(ByVal Context As NameValueMap)
    Public Property DisplayName As String
    Public Property Pressed As Boolean

    ' Host action: the user clicks the button.
    Public Sub Execute()
        RaiseEvent OnExecute(New NameValueMap)
    End Sub
End Class

Public Class UserInputEvents
    Public Event OnContextMenu(ByVal SelectionDevice As SelectionDeviceEnum, ByVal AdditionalInfo As NameValueMap, ByVal CommandBar As CommandBar)

    ' Host action: the user right-clicks; gives back the new context menu as the add-ins filled it.
    Public Function ContextMenu() As CommandBar
        ContextMenu = New CommandBar("", "")
        RaiseEvent OnContextMenu(SelectionDeviceEnum.kGraphicsWindowSelection, New NameValueMap, ContextMenu)
    End Function
End Class

Public Class InteractionEvents
    Private ReadOnly m_CommandManager As CommandManager
    Public Event OnTerminate()
    Public ReadOnly Property SelectEvents As New SelectEvents
    Public Property StatusBarText As String = ""

    Friend Sub New(ByVal CommandManager As CommandManager)
        m_CommandManager = CommandManager
    End Sub

    Public Sub Start()
        m_CommandManager.RunningInteraction = Me
    End Sub

    ' Ends the interaction without OnTerminate.
    Public Sub [Stop]()
        If m_CommandManager.RunningInteraction Is Me Then m_CommandManager.RunningInteraction = Nothing
    End Sub

    Friend Sub Terminate()
        RaiseEvent OnTerminate()
    End Sub
End Class

Public Class SelectEvents
    Public Event OnSelect(ByVal JustSelectedEntities As ObjectsEnumerator, ByVal SelectionDevice As SelectionDeviceEnum,
                          ByVal ModelPosition As Point, ByVal ViewPosition As Point2d, ByVal View As View)
    Public Property SingleSelectEnabled As Boolean
    Public Property RestrictSelectionToOccurrence As ComponentOccurrence

    ' The stand-in's picks are occurrences, the one filter that is asked for.
    Public Sub AddSelectionFilter(ByVal Filter As SelectionFilterEnum)
    End Sub

    Friend Sub Pick(ByVal Entity As Object)
        Dim Entities As New ObjectsEnumerator
        Entities.Items.Add(Entity)
        RaiseEvent OnSelect(Entities, SelectionDeviceEnum.kGraphicsWindowSelection, Nothing, Nothing, Nothing)
    End Sub
End Class
#End Region
