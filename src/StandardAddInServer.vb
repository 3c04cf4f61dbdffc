Option Strict On

Imports System.Runtime.InteropServices
Imports Inventor

'This is the primary AddIn Server class that implements the ApplicationAddInServer interface
'that all Inventor AddIns are required to implement. The communication between Inventor and
'the AddIn is via the methods on this interface.

<ProgIdAttribute("AssemblyTools.StandardAddInServer"), _
GuidAttribute("5A5EDB23-68B0-40a3-A33C-A4DB4ECED82A")> _
Partial Public Class StandardAddInServer
    Implements Inventor.ApplicationAddInServer


    ''' <summary>
    ''' Shared so the command classes can reach the application through InventorApplication without
    ''' holding a server instance.
    ''' </summary>
    Private Shared m_InventorApplication As Inventor.Application
    Private m_RenameBrowserNodesButton As RenameBrowserNodesButton
    Private m_AddPartButton As CreateComponentButton
    Private m_AddAssemblyButton As CreateComponentButton
    Private m_SaveAndReplaceComponentButton As SaveAndReplaceComponentButton
    Private m_GroundAndRootComponentButton As GroundAndRootComponentButton
    Private m_DeriveComponentButton As DeriveComponentButton
    Private m_PlaceAtCompOriginButton As PlaceAtComponentOriginButton
    Private m_AlphaSortComponentsButton As AlphaSortComponentsButton
    Private m_DOFAnalysisButton As DOFAnalysisButton
    Private m_UserInterfaceEvents As UserInterfaceEvents

#Region "AddIN Interface"
    Public Sub New()
        MyBase.New()
    End Sub

    'This prefix, followed by a command's name, makes the internal names of the toolbar and the buttons.
    Private Const InternalNamePrefix As String = "Autodesk:AssemblyTools:"

    'The host calls this method when it loads the AddIn.
    Public Sub Activate(ByVal addInSiteObject As Inventor.ApplicationAddInSite, ByVal firstTime As Boolean) Implements Inventor.ApplicationAddInServer.Activate
        m_InventorApplication = addInSiteObject.Application

        Dim ClientId As String = GetType(StandardAddInServer).GUID.ToString("B")
        m_RenameBrowserNodesButton = New RenameBrowserNodesButton("Rename Browser Nodes", InternalNamePrefix & "RenameBrowserNodes", CommandTypesEnum.kShapeEditCmdType, ClientId)
        m_AddPartButton = New CreateComponentButton("Add Part", InternalNamePrefix & "AddPart", CommandTypesEnum.kShapeEditCmdType, ClientId, DocumentTypeEnum.kPartDocumentObject)
        m_AddAssemblyButton = New CreateComponentButton("Add Assembly", InternalNamePrefix & "AddAssembly", CommandTypesEnum.kShapeEditCmdType, ClientId, DocumentTypeEnum.kAssemblyDocumentObject)
        m_SaveAndReplaceComponentButton = New SaveAndReplaceComponentButton("Save And Replace Component", InternalNamePrefix & "SaveAndReplaceComponent", CommandTypesEnum.kShapeEditCmdType, ClientId)
        m_GroundAndRootComponentButton = New GroundAndRootComponentButton("Ground And Root Component", InternalNamePrefix & "GroundAndRootComponent", CommandTypesEnum.kShapeEditCmdType, ClientId)
        m_DeriveComponentButton = New DeriveComponentButton("Derive Component", InternalNamePrefix & "DeriveComponent", CommandTypesEnum.kShapeEditCmdType, ClientId)
        m_PlaceAtCompOriginButton = New PlaceAtComponentOriginButton("Place At Component Origin", InternalNamePrefix & "PlaceAtComponentOrigin", CommandTypesEnum.kShapeEditCmdType, ClientId)
        m_AlphaSortComponentsButton = New AlphaSortComponentsButton("Alpha Sort Components", InternalNamePrefix & "AlphaSortComponents", CommandTypesEnum.kShapeEditCmdType, ClientId)
        m_DOFAnalysisButton = New DOFAnalysisButton("DOF Analysis", InternalNamePrefix & "DOFAnalysis", CommandTypesEnum.kQueryOnlyCmdType, ClientId)

        m_UserInterfaceEvents = m_InventorApplication.UserInterfaceManager.UserInterfaceEvents
        AddHandler m_UserInterfaceEvents.OnResetCommandBars, AddressOf UserInterfaceEvents_OnResetCommandBars
        AddHandler m_UserInterfaceEvents.OnResetEnvironments, AddressOf UserInterfaceEvents_OnResetEnvironments

        If firstTime Then
            'The handlers fill the new toolbar and put it into the assembly environment.
            m_InventorApplication.UserInterfaceManager.CommandBars.Add("Assembly Tools", InternalNamePrefix & "AssemblyToolsToolbar", ClientId)
            UserInterfaceEvents_OnResetCommandBars(m_InventorApplication.UserInterfaceManager.CommandBars, Nothing)
            UserInterfaceEvents_OnResetEnvironments(m_InventorApplication.UserInterfaceManager.Environments, Nothing)
        End If
    End Sub

    'The host calls this method when it unloads the AddIn.
    Public Sub Deactivate() Implements Inventor.ApplicationAddInServer.Deactivate
        RemoveHandler m_UserInterfaceEvents.OnResetCommandBars, AddressOf UserInterfaceEvents_OnResetCommandBars
        RemoveHandler m_UserInterfaceEvents.OnResetEnvironments, AddressOf UserInterfaceEvents_OnResetEnvironments
        m_UserInterfaceEvents = Nothing
        m_RenameBrowserNodesButton = Nothing
        m_AddPartButton = Nothing
        m_AddAssemblyButton = Nothing
        m_SaveAndReplaceComponentButton = Nothing
        m_GroundAndRootComponentButton = Nothing
        m_DeriveComponentButton = Nothing
        m_PlaceAtCompOriginButton = Nothing
        m_AlphaSortComponentsButton = Nothing
        m_DOFAnalysisButton = Nothing
        m_InventorApplication = Nothing
    End Sub

    'Inventor will call this method to get access to the Automation interface for this
    'Inventor Application AddIn.
    Public ReadOnly Property Automation() As Object Implements Inventor.ApplicationAddInServer.Automation
        Get
            'This property isn't used right now, so just return Nothing.
            Return Nothing
        End Get
    End Property

    'Not used by this add-in.
    Public Sub ExecuteCommand(ByVal CommandID As Integer) Implements Inventor.ApplicationAddInServer.ExecuteCommand

    End Sub

#End Region

#Region "User Interface Definition"

    'Event handler to be called each time the command bars need to be reset or changed
    'due to application context change.
    Private Sub UserInterfaceEvents_OnResetCommandBars(ByVal CommandBars As Inventor.ObjectsEnumerator, _
                                                       ByVal Context As Inventor.NameValueMap)
        ' Fills the add-in's toolbar whenever Inventor rebuilds its command bars. All errors are
        ' swallowed so a reset never fails because of this add-in.
        Try
            Dim oCommandBar As CommandBar
            For Each oCommandBar In CommandBars
                ' This internal name must match the one looked up in OnResetEnvironments.
                If oCommandBar.InternalName = "Autodesk:AssemblyTools:AssemblyToolsToolbar" Then
                    'Add buttons to the command bar
                    Try
                        oCommandBar.Controls.AddButton(m_RenameBrowserNodesButton.ButtonDefinition, 0)
                    Catch
                    End Try
                    Try
                        oCommandBar.Controls.AddButton(m_AddPartButton.ButtonDefinition, 0)
                    Catch
                    End Try
                    Try
                        oCommandBar.Controls.AddButton(m_AddAssemblyButton.ButtonDefinition, 0)
                    Catch
                    End Try
                    Try
                        oCommandBar.Controls.AddButton(m_SaveAndReplaceComponentButton.ButtonDefinition, 0)
                    Catch
                    End Try
                    Try
                        oCommandBar.Controls.AddButton(m_GroundAndRootComponentButton.ButtonDefinition, 0)
                    Catch
                    End Try
                    Try
                        oCommandBar.Controls.AddButton(m_DeriveComponentButton.ButtonDefinition, 0)
                    Catch
                    End Try

                    Try
                        oCommandBar.Controls.AddButton(m_PlaceAtCompOriginButton.ButtonDefinition, 0)
                    Catch
                    End Try

                    Try
                        oCommandBar.Controls.AddButton(m_AlphaSortComponentsButton.ButtonDefinition, 0)
                    Catch
                    End Try

                    Try
                        oCommandBar.Controls.AddButton(m_DOFAnalysisButton.ButtonDefinition, 0)
                    Catch
                    End Try

                    'exit the subroutine
                    Exit Sub
                End If
            Next

        Catch
        End Try
    End Sub

    'Event handler to be called each time the environments need to be reset.
    Private Sub UserInterfaceEvents_OnResetEnvironments(ByVal Environments As Inventor.ObjectsEnumerator, _
                                                        ByVal Context As Inventor.NameValueMap)
        Try
            Dim oEnvironment As Inventor.Environment
            For Each oEnvironment In Environments
                ' Only the assembly environment gets the toolbar, and the loop stops at the first
                ' match.
                If oEnvironment.InternalName = "AMxAssemblyEnvironment" Then
                    ' Item throws if the toolbar does not exist yet; the outer Catch then leaves
                    ' the panel bar unchanged.
                    CType(oEnvironment.PanelBar, Inventor.PanelBarObject).CommandBarList.Add(m_InventorApplication.UserInterfaceManager.CommandBars.Item("Autodesk:AssemblyTools:AssemblyToolsToolbar"))
                    Exit Sub
                End If
            Next

        Catch
        End Try
    End Sub

#End Region

    'ComRegisterFunctionAttribute is used when this DLL is registered with COM. Only functions
    'marked with ComRegisterFunctionAttribute will be called when the add-in is registered.
    <ComRegisterFunctionAttribute()> _
    Public Shared Sub RegisterFunction(ByVal t As Type)
        ' Runs when the DLL is registered with COM; t is the type of this class.
        AddInRegistration.RegisterInventorAddIn(t)
    End Sub

    'ComUnregisterFunctionAttribute is used when this DLL is unregistered with COM. Only functions
    'marked with ComUnregisterFunctionAttribute will be called when the add-in is unregistered.
    <ComUnregisterFunctionAttribute()> _
    Public Shared Sub UnregisterFunction(ByVal t As Type)
        AddInRegistration.UnregisterInventorAddIn(t)
    End Sub

    ''' <summary>
    ''' Shared accessor used by the command and button classes.
    ''' </summary>
    Friend Shared ReadOnly Property InventorApplication() As Inventor.Application
        Get
            Return m_InventorApplication
        End Get
    End Property

End Class
