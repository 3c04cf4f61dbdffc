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
