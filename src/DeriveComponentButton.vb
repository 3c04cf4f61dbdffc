Imports Inventor
Imports System.Windows.Forms

''' <summary>
''' ExecuteCommand works on m_SelectedOccurrence, which comes from the base class.
''' </summary>
Class DeriveComponentButton
    Inherits SelectOccurrenceButton

    ' Constructor
    Public Sub New(ByVal DisplayName As String, _
                   ByVal InternalName As String, _
                   ByVal CommandType As CommandTypesEnum, _
                   ByVal ClientId As String, _
                   Optional ByVal Description As String = "", _
                   Optional ByVal Tooltip As String = "", _
                   Optional ByVal StandardIconName As String = Nothing, _
                   Optional ByVal LargeIconName As String = Nothing, _
                   Optional ByVal ButtonDisplayType As ButtonDisplayEnum = ButtonDisplayEnum.kAlwaysDisplayText)

        ' Call base class constructor
        MyBase.New(DisplayName, InternalName, CommandType, ClientId, Description, Tooltip, StandardIconName, LargeIconName, ButtonDisplayType)

        ' Status bar message to show when command is running
        Try
            ' Wrapped so a failure setting the message never stops construction.
            Me.StatusBarMessage = "Select component to derive from ..."
        Catch : End Try

    End Sub


    ' Button was clicked
    Protected Overrides Sub ExecuteCommand()

        ' Any exception below lands in the single warning at the end, which shows no detail of
        ' what failed, after the half-built part is closed and the transaction aborted.
        Dim Trans As Inventor.Transaction = Nothing
        Dim PartDoc As PartDocument = Nothing
        Try
            ' Get reference to Inventor application
            Dim oInvApp As Inventor.Application = StandardAddInServer.InventorApplication

            ' Check if assembly document is active
            If oInvApp.ActiveEditObject Is Nothing OrElse _
                oInvApp.ActiveEditObject.Type <> ObjectTypeEnum.kAssemblyDocumentObject OrElse _
                oInvApp.ActiveEditObject.DocumentType <> DocumentTypeEnum.kAssemblyDocumentObject Then

                MessageBox.Show("Please open/activate an assembly document to run this command", "Assembly Tools", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Sub
            End If

            ' Get name of file to save derived part to
            Dim oFileSave As SaveFileDialog = New SaveFileDialog()
            With oFileSave
                .Title = "Create Part"
                .Filter = "Inventor Part (*.ipt)|*.ipt"
                .InitialDirectory = oInvApp.FileLocations.Workspace + "\Parts"
                ' RestoreDirectory puts the process's current directory back after the dialog
                ' closes.
                .RestoreDirectory = True
            End With
            oInvApp.StatusBarText = "Enter new Component name..."
            ' Cancelling exits before the transaction starts, so there is nothing to end.
            If oFileSave.ShowDialog() <> DialogResult.OK Then Exit Sub
            Dim sDerivedPart As String = oFileSave.FileName

            ' Check if it file with the same name as currently open/active assembly
            If oInvApp.ActiveDocument.FullFileName = sDerivedPart Then
                MessageBox.Show("Failed to overwrite file because it is the same name as currently open/active assembly", "Assembly Tools", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Sub
            End If

            ' Check if this file is referenced anywhere in the active assembly
            Dim ReferentialDocs As DocumentsEnumerator = oInvApp.ActiveDocument.FindWhereUsed(sDerivedPart)
            ' Any document already using the target file stops the command before anything is
            ' created, so nothing needs undoing.
            If ReferentialDocs.Count > 0 Then
                MessageBox.Show("Failed to overwrite file because it is referenced in currently open/active assembly", "Assembly Tools", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Sub
            End If

            ' Get active assembly document
            Dim oAsmDoc As AssemblyDocument = oInvApp.ActiveEditObject

            ' Start transaction to cancel everything back if we encounter an error
            Trans = oInvApp.TransactionManager.StartTransaction(oAsmDoc, "Derive Component")

            ' Get document to be derived from
            Dim oSourceDoc As Document = m_SelectedOccurrence.Definition.Document
            Dim oSourceUnits As UnitsOfMeasure = oSourceDoc.UnitsOfMeasure

            ' Create new part based on template
            Dim MeasurementSystem As SystemOfMeasureEnum
            ' Length-unit codes are grouped to choose the template's measurement system; a code
            ' matching no case leaves MeasurementSystem at the enum's default value.
            Select Case oSourceUnits.LengthUnits
                Case CType(11271, UnitsTypeEnum), _
                    UnitsTypeEnum.kMillimeterLengthUnits, _
                    CType(11268, UnitsTypeEnum), _
                    CType(11270, UnitsTypeEnum)
                    MeasurementSystem = SystemOfMeasureEnum.kMetricSystemOfMeasure
                Case CType(11324, UnitsTypeEnum), _
                    UnitsTypeEnum.kInchLengthUnits, _
                    CType(11273, UnitsTypeEnum), _
                    CType(11274, UnitsTypeEnum), _
                    CType(11275, UnitsTypeEnum)
                    MeasurementSystem = SystemOfMeasureEnum.kEnglishSystemOfMeasure
                Case UnitsTypeEnum.kDefaultDisplayLengthUnits
                    MeasurementSystem = SystemOfMeasureEnum.kDefaultSystemOfMeasure
            End Select

            Dim TemplateName As String = oInvApp.FileManager.GetTemplateFile(DocumentTypeEnum.kPartDocumentObject, MeasurementSystem)
            ' True opens the new part visibly, which the view change below relies on.
            PartDoc = oInvApp.Documents.Add(DocumentTypeEnum.kPartDocumentObject, TemplateName, True)

            ' Set unit of measures based on derived part
            With PartDoc.UnitsOfMeasure
                ' The template's units are overwritten with the source's right after creation, so
                ' the template only decides the measurement system; precisions are copied too so
                ' displayed values match the source.
                .AngleDisplayPrecision = oSourceUnits.AngleDisplayPrecision
                .AngleUnits = oSourceUnits.AngleUnits
                .LengthDisplayPrecision = oSourceUnits.LengthDisplayPrecision
                .LengthUnits = oSourceUnits.LengthUnits
                .MassUnits = oSourceUnits.MassUnits
                .TimeUnits = oSourceUnits.TimeUnits
            End With

            ' Create Derived Part
            If oSourceDoc.DocumentType = DocumentTypeEnum.kPartDocumentObject Then
                ' From part....
                Dim oUScaleDef As DerivedPartUniformScaleDef
                ' The uniform scale definition takes the source file's full path and is then
                ' passed to Add.
                oUScaleDef = PartDoc.ComponentDefinition.ReferenceComponents.DerivedPartComponents.CreateUniformScaleDef(oSourceDoc.FullFileName)
                PartDoc.ComponentDefinition.ReferenceComponents.DerivedPartComponents.Add(oUScaleDef)
            ElseIf oSourceDoc.DocumentType = DocumentTypeEnum.kAssemblyDocumentObject Then
                ' Get reference to active representations (have to bind to get its properties)
                Dim oCompDef As AssemblyComponentDefinition = oSourceDoc.ComponentDefinition
                ' Representations are read from the source assembly's own definition, not from the
                ' occurrence in the active assembly.
                Dim oRepMgr As RepresentationsManager = oCompDef.RepresentationsManager
                Dim oActiveDVR As DesignViewRepresentation = oRepMgr.ActiveDesignViewRepresentation
                Dim oActivePR As PositionalRepresentation = oRepMgr.ActivePositionalRepresentation

                ' Derive assembly
                Dim DerivedAsmDef As DerivedAssemblyDefinition
                DerivedAsmDef = PartDoc.ComponentDefinition.ReferenceComponents.DerivedAssemblyComponents.CreateDefinition(oSourceDoc.FullDocumentName)
                ' Representation names, not objects, are set on the definition before Add, so the
                ' derived component is built from the source's active view and positions.
                DerivedAsmDef.ActiveDesignViewRepresentation = oActiveDVR.Name
                DerivedAsmDef.ActivePositionalRepresentation = oActivePR.Name
                PartDoc.ComponentDefinition.ReferenceComponents.DerivedAssemblyComponents.Add(DerivedAsmDef)
            End If

            ' Save new part
            PartDoc.SaveAs(sDerivedPart, False)

            ' Fix view
            Dim oCamera As Camera = PartDoc.Views(1).Camera
            ' Views is 1-based; the orientation change is only shown after Apply.
            oCamera.ViewOrientationType = ViewOrientationTypeEnum.kIsoTopRightViewOrientation
            oCamera.Apply()

            ' Make new part active
            PartDoc.Activate()

            ' End transaction
            Trans.End()

        Catch
            If PartDoc IsNot Nothing Then PartDoc.Close(True)
            If Trans IsNot Nothing Then Trans.Abort()
            MessageBox.Show("Unable to derive component", "Assembly Tools", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            StandardAddInServer.InventorApplication.StatusBarText = "Unable to derive component"
        End Try

    End Sub

End Class
