Imports Inventor

''' <summary>
''' Lists the degrees of freedom of the edited assembly's occurrences in DOFAnalysisForm and shows
''' the freedom of the chosen one.
''' </summary>
Class DOFAnalysisButton
    Inherits Button

#Region "Members"
    '======================================================================================
    ' DOF Analysis Button Members
    Private m_DOFAnalysisForm As DOFAnalysisForm
    ' Steps of each animated move, the distance of one step and its angle in radians
    Private Const AnimationSteps As Integer = 10
    ''' <summary>
    ''' One step moves 0.1 times the free vector, and ten steps move the full vector once. With a
    ''' vector of (0, 0, 1) the part travels 1 unit along Z, then snaps back.
    ''' </summary>
    Private Const StepDistance As Double = 0.1
    ''' <summary>
    ''' π/90 is 2 degrees, so ten steps turn 20 degrees about each free axis.
    ''' </summary>
    Private Const StepAngle As Double = Math.PI / 90
#End Region

#Region "Constructor"
    '======================================================================================
    ' DOF Analysis Button Constructor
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
        ' Replaces the base's start-execute-stop sequence with a toggle. The first click opens the
        ' form, and ExecuteCommand then runs only when the form raises DOFAnalysisPerform.
        ' Exceptions from either path are swallowed here.
        Try
            ' A second press closes the running form.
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
        ' MyBase.StartCommand is called only once the assembly check passes. Otherwise
        ' m_CommandIsRunning stays False, and the next click tries to start again.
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

                ' A new form is made on each start. Its three events drive the command: refresh
                ' fills the list, perform analyses the selected row, and finished stops the
                ' command. Show is modeless, so the host stays usable while the form is open.
                m_DOFAnalysisForm = New DOFAnalysisForm
                AddHandler m_DOFAnalysisForm.DOFAnalysisRefresh, AddressOf RefreshComponents
                AddHandler m_DOFAnalysisForm.DOFAnalysisPerform, AddressOf ExecuteCommand
                AddHandler m_DOFAnalysisForm.DOFAnalysisFinished, AddressOf StopCommand
                m_DOFAnalysisForm.Show()

            Else

                MessageBox.Show("Please open/activate an assembly document to run this command",
                                "Assembly Tools",
                                MessageBoxButtons.OK, MessageBoxIcon.Warning)

            End If

        Catch
            MessageBox.Show("Unable to display form for DOF analysis", "Assembly Tools",
                MessageBoxButtons.OK, MessageBoxIcon.Warning)
            StandardAddInServer.InventorApplication.StatusBarText = "Unable to display form for DOF analysis"

        End Try
    End Sub

    '======================================================================================
    ' Implementor for path to Execute Command: the chosen row's occurrence
    Protected Overrides Sub ExecuteCommand()
        Try
            ' With no row selected there is nothing to analyse, and the command returns quietly.
            If m_DOFAnalysisForm.lsvComponents.SelectedItems.Count = 0 Then Exit Sub

            ' Set Inventor Objects
            Dim InvApp As Inventor.Application = StandardAddInServer.InventorApplication
            ' The row's Tag was set to its occurrence by RefreshComponents, so the list must be
            ' refreshed before a row can be analysed.
            Dim CompOccurrence As ComponentOccurrence = m_DOFAnalysisForm.lsvComponents.SelectedItems(0).Tag

            ' Select it in the host
            Dim AssemblyDoc As AssemblyDocument = InvApp.ActiveDocument
            ' Clearing first leaves the chosen occurrence as the only selection.
            AssemblyDoc.SelectSet.Clear()
            AssemblyDoc.SelectSet.Select(CompOccurrence)

            If m_DOFAnalysisForm.Animate.Checked Then AnimateFreedom(CompOccurrence)

        Catch
            MessageBox.Show("Unable to analyse component", "Assembly Tools",
                MessageBoxButtons.OK, MessageBoxIcon.Warning)
            StandardAddInServer.InventorApplication.StatusBarText = "Unable to analyse component"

        End Try
    End Sub

    '======================================================================================
    ' Override stop command
    Protected Overrides Sub StopCommand()
        Try
            ' The base resets the running flag and unpresses the button first, so the next click
            ' starts a new form even if closing this one fails.
            MyBase.StopCommand()

            ' The handler is removed before Close so closing the form does not re-enter
            ' StopCommand.
            If Not m_DOFAnalysisForm.IsClosing Then
                ' This branch runs when the stop came from a second button click rather than from
                ' the form closing.
                RemoveHandler m_DOFAnalysisForm.DOFAnalysisFinished, AddressOf StopCommand
                m_DOFAnalysisForm.Close()
            End If
        Catch
            'ignore
        End Try
    End Sub
#End Region

#Region "Implementation"
    '======================================================================================
    ' One row for each top-level occurrence of the edited assembly
    Private Sub RefreshComponents()
        Dim AssemblyDoc As AssemblyDocument = StandardAddInServer.InventorApplication.ActiveEditObject
        ' Rebuilds the list from scratch. Each row holds the name, then the translational count,
        ' then the rotational count, matching the order the sub-items are added in.
        m_DOFAnalysisForm.lsvComponents.Items.Clear()
        For Each CompOccurrence As ComponentOccurrence In AssemblyDoc.ComponentDefinition.Occurrences
            Dim TransCount, RotCount As Integer
            Dim TransVectors As ObjectsEnumerator = Nothing, RotAxes As ObjectsEnumerator = Nothing
            Dim Center As Inventor.Point = Nothing
            ' Each argument is filled by reference: the two counts, the free translation vectors,
            ' the free rotation axes and the centre that the rotations turn about.
            CompOccurrence.GetDegreesOfFreedom(TransCount, TransVectors, RotCount, RotAxes, Center)
            With m_DOFAnalysisForm.lsvComponents.Items.Add(CompOccurrence.Name)
                .SubItems.Add(CStr(TransCount))
                .SubItems.Add(CStr(RotCount))
                .Tag = CompOccurrence
            End With
        Next
    End Sub

    '======================================================================================
    ' Move a little along each free vector, turn a little about each free axis, then put back
    Private Sub AnimateFreedom(ByVal CompOccurrence As ComponentOccurrence)
        Dim InvApp As Inventor.Application = StandardAddInServer.InventorApplication
        Dim TG As TransientGeometry = InvApp.TransientGeometry
        Dim TransCount, RotCount As Integer
        Dim TransVectors As ObjectsEnumerator = Nothing, RotAxes As ObjectsEnumerator = Nothing
        Dim Center As Inventor.Point = Nothing
        CompOccurrence.GetDegreesOfFreedom(TransCount, TransVectors, RotCount, RotAxes, Center)

        ' The transformation read before any move. It is written back after each move so that the
        ' moves never add up.
        Dim Original As Matrix = CompOccurrence.Transformation
        Dim Moves As New List(Of Matrix)
        ' One translation matrix for each free vector, scaled by StepDistance. A vector (1, 0, 0)
        ' gives a step of (0.1, 0, 0).
        For Each Direction As Vector In TransVectors
            Moves.Add(TG.CreateMatrix)
            Moves(Moves.Count - 1).SetTranslation(TG.CreateVector(Direction.X * StepDistance,
                Direction.Y * StepDistance, Direction.Z * StepDistance))
        Next
        For Each Axis As Vector In RotAxes
            Moves.Add(TG.CreateMatrix)
            ' A rotation of StepAngle about Axis through Center, the point returned with the
            ' degrees of freedom.
            Moves(Moves.Count - 1).SetToRotation(StepAngle, Axis, Center)
        Next
        ' Each move is applied AnimationSteps times in a row. Every step reads the current
        ' transformation, composes one StepMove onto it and writes it back, so the motion
        ' accumulates before the reset. An occurrence with no freedom gives an empty Moves list,
        ' and nothing moves.
        For Each StepMove As Matrix In Moves
            For StepIndex As Integer = 1 To AnimationSteps
                Dim Moved As Matrix = CompOccurrence.Transformation
                Moved.TransformBy(StepMove)
                CompOccurrence.Transformation = Moved
                ' Redraws after each step so the user sees the motion rather than only the end
                ' position.
                InvApp.ActiveView.Update()
            Next
            CompOccurrence.Transformation = Original
            InvApp.ActiveView.Update()
        Next
    End Sub
#End Region

End Class
