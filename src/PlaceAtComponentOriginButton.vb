Imports Inventor

''' <summary>
''' Asks for a part or assembly file, places it, and flush-constrains its work planes to those of
''' the selected occurrence.
''' </summary>
Class PlaceAtComponentOriginButton
    Inherits SelectOccurrenceButton

#Region "Constructor"
    '======================================================================================
    ' Place At Component Origin Button Constructor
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
        Try

            ' Set general properties
            StatusBarMessage = "Select location of component placement ..."

        Catch
            'ignore
        End Try
    End Sub

#End Region

#Region "Overrides"
    '======================================================================================
    ' Implementor for path to Execute Command
    Protected Overrides Sub ExecuteCommand()
        ' Declared outside the Try so the Catch can delete a half-placed occurrence and abort the
        ' transaction.
        Dim NewCompOccur As ComponentOccurrence = Nothing
        Dim Tx As Transaction = Nothing
        Try
            ' Set Inventor Objects
            Dim InvApp As Inventor.Application = StandardAddInServer.InventorApplication

            ' Prompt user for new part or assembly
            Dim fd As New Windows.Forms.OpenFileDialog
            With fd
                .Title = "Open"
                .Filter = "Inventor Files (*.iam;*.ipt)|*.iam;*.ipt"
                .InitialDirectory = InvApp.FileLocations.Workspace & "\Parts"
                .RestoreDirectory = True
            End With
            ' On cancel the button is released and nothing has been added or started yet.
            If fd.ShowDialog() <> Windows.Forms.DialogResult.OK Then
                ButtonDefinition.Pressed = False
                Exit Sub
            End If
            Dim NewDocPath As String = fd.FileName

            ' Create new assembly
            Dim ParentAssembly As AssemblyDocument = InvApp.ActiveEditObject
            ' Groups the placement and the three constraints into one undo step named "Place at
            ' Component Origin".
            Tx = InvApp.TransactionManager.StartTransaction(
                ParentAssembly,
                "Place at Component Origin")
            Dim TG As TransientGeometry = InvApp.TransientGeometry
            ' CreateMatrix gives an identity matrix, so the occurrence first lands at the parent
            ' origin and the constraints then move it.
            Dim Matrix As Matrix = TG.CreateMatrix

            ' Add component - creating the proxy
            NewCompOccur = ParentAssembly.ComponentDefinition.
                Occurrences.Add(NewDocPath, Matrix)

            ' Colocate the new place holder occurrence 
            ColocateOccurrences(ParentAssembly, NewCompOccur, m_SelectedOccurrence)

            Tx.End()

        Catch
            ' On any failure the new occurrence is deleted and the active document updated, so no
            ' unconstrained copy is left, and the transaction is aborted. The error is then rethrown.
            If Not NewCompOccur Is Nothing Then
                NewCompOccur.Delete()
                StandardAddInServer.InventorApplication.ActiveDocument.Update()
            End If
            If Not Tx Is Nothing Then Tx.Abort()
            Throw
        End Try
    End Sub

    '======================================================================================
    ' Link Occurrences at component origins with three plane flushes
    Private Sub ColocateOccurrences(ByRef ParentAssembly As AssemblyDocument,
                                    ByRef NewCompOccurrence As ComponentOccurrence,
                                    ByRef TargetCompOccurrence As ComponentOccurrence)
        ' Planes are paired by index: 1 with 1, 2 with 2, 3 with 3. This relies on both
        ' definitions listing their work planes in the same order.
        Try

            ' Set parent component definition
            Dim CompDef As AssemblyComponentDefinition = ParentAssembly.ComponentDefinition

            ' Get New part xy, xz, yz work planes
            Dim NewPartPlaneXY As WorkPlane =
                NewCompOccurrence.Definition.WorkPlanes.Item(3)
            Dim NewPartPlaneXZ As WorkPlane =
                NewCompOccurrence.Definition.WorkPlanes.Item(2)
            Dim NewPartPlaneYZ As WorkPlane =
                NewCompOccurrence.Definition.WorkPlanes.Item(1)

            ' Get Job part xy, xz, yz work planes
            Dim JobPartPlaneXY As WorkPlane =
                TargetCompOccurrence.Definition.WorkPlanes.Item(3)
            Dim JobPartPlaneXZ As WorkPlane =
                TargetCompOccurrence.Definition.WorkPlanes.Item(2)
            Dim JobPartPlaneYZ As WorkPlane =
                TargetCompOccurrence.Definition.WorkPlanes.Item(1)

            ' Create work plane proxies
            Dim newPlaneProxy1, newPlaneProxy2, newPlaneProxy3 As WorkPlaneProxy
            Dim oppPlaneProxy1, oppPlaneProxy2, oppPlaneProxy3 As WorkPlaneProxy
            Dim pObj As Object = Nothing
            ' Definition planes are in the component's own space. Proxies put them in the parent
            ' assembly's context for the constraints. pObj is overwritten by each call, so it is
            ' copied out right after each one.
            NewCompOccurrence.CreateGeometryProxy(NewPartPlaneXY, pObj)
            newPlaneProxy1 = pObj
            NewCompOccurrence.CreateGeometryProxy(NewPartPlaneXZ, pObj)
            newPlaneProxy2 = pObj
            NewCompOccurrence.CreateGeometryProxy(NewPartPlaneYZ, pObj)
            newPlaneProxy3 = pObj
            TargetCompOccurrence.CreateGeometryProxy(JobPartPlaneXY, pObj)
            oppPlaneProxy1 = pObj
            TargetCompOccurrence.CreateGeometryProxy(JobPartPlaneXZ, pObj)
            oppPlaneProxy2 = pObj
            TargetCompOccurrence.CreateGeometryProxy(JobPartPlaneYZ, pObj)
            oppPlaneProxy3 = pObj

            ' Create flush constraints
            CompDef.Constraints.AddFlushConstraint(
                newPlaneProxy1, oppPlaneProxy1, 0)
            CompDef.Constraints.AddFlushConstraint(
                newPlaneProxy2, oppPlaneProxy2, 0)
            CompDef.Constraints.AddFlushConstraint(
                newPlaneProxy3, oppPlaneProxy3, 0)

        Catch
            ' Errors propagate to ExecuteCommand, whose Catch removes the new occurrence.
            Throw
        End Try
    End Sub
#End Region

End Class
