' Stand-in for the CAD host's API (namespace Inventor), for AssemblyTools only: not a CAD system.
' Documents are plain text files, one Key=value a line; .ipt is a part, .iam an assembly. An assembly
' has a line "Occurrence=file|name|grounded|matrix" for each occurrence, in browser order, and a line
' "Flush=occurrence|plane|occurrence|plane|offset" for each flush constraint (1-based indexes).
' Members marked "Host action" are what the host or its user does; AssemblyTools never calls them.
Imports System.IO

''' <summary>
''' Keeps one in-memory document per full path. Load reads a file's Key=value lines the first time
''' the file is asked for and returns the same object after that. Occurrences reach their part or
''' sub-assembly through Load, and SaveAs or Save write the lines back. Unlike Inventor, no geometry
''' is read, built or recomputed, so a document holds only its keys, occurrences and flush
''' constraints.
''' </summary>
Public Class Documents
    Implements IEnumerable
    Private ReadOnly m_Application As Application
    Friend ReadOnly m_Documents As New List(Of Document)

    Friend Sub New(ByVal Application As Application)
        m_Application = Application
    End Sub

    Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
        Return m_Documents.GetEnumerator()
    End Function

    ' Host action: the user opens a file; its document becomes the active one.
    Public Function Open(ByVal FullFileName As String) As Document
        Open = Load(FullFileName)
        Open.Activate()
    End Function

    Public Function Add(ByVal DocumentType As DocumentTypeEnum, ByVal TemplateFileName As String, ByVal CreateVisible As Boolean) As Document
        Add = NewDocument(DocumentType, "")
        Add.Value("Template") = TemplateFileName
        ' The template is never read, unlike Inventor, which copies the template's contents into
        ' the new document. Here only a template named English or Metric sets the length units,
        ' and any other name leaves the document with no key but Template.
        Select Case Path.GetFileNameWithoutExtension(TemplateFileName)
            Case "English"
                Add.UnitsOfMeasure.LengthUnits = UnitsTypeEnum.kInchLengthUnits
            Case "Metric"
                Add.UnitsOfMeasure.LengthUnits = UnitsTypeEnum.kMillimeterLengthUnits
        End Select
        If CreateVisible Then Add.Activate()
    End Function

    ' The one document of a file, read when it is first asked for.
    Friend Function Load(ByVal FileName As String) As Document
        Dim FullName As String = Path.GetFullPath(FileName)
        For Each Doc As Document In m_Documents
            If Doc.FullFileName = FullName Then Return Doc
        Next
        Load = NewDocument(If(Path.GetExtension(FullName).ToLower = ".iam", DocumentTypeEnum.kAssemblyDocumentObject,
                              DocumentTypeEnum.kPartDocumentObject), FullName)
        If File.Exists(FullName) Then
            For Each Line As String In File.ReadAllLines(FullName)
                If Line.Contains("=") Then Load.ReadLine(Line.Substring(0, Line.IndexOf("=")), Line.Substring(Line.IndexOf("=") + 1))
            Next
        End If
    End Function

    Private Function NewDocument(ByVal DocumentType As DocumentTypeEnum, ByVal FullFileName As String) As Document
        If DocumentType = DocumentTypeEnum.kAssemblyDocumentObject Then
            NewDocument = New AssemblyDocument(m_Application, FullFileName)
        Else
            NewDocument = New PartDocument(m_Application, FullFileName)
        End If
        m_Documents.Add(NewDocument)
    End Function
End Class

Public Class DocumentsEnumerator
    Inherits ObjectsEnumerator
End Class

Public MustInherit Class Document
    Friend ReadOnly Application As Application
    Private ReadOnly m_Data As New Dictionary(Of String, String)
    Private m_ActivatedFrom As Document
    Public ReadOnly Property FullFileName As String
    Public ReadOnly Property ComponentDefinition As ComponentDefinition
    Public ReadOnly Property PropertySets As New PropertySets(Me)
    Public ReadOnly Property UnitsOfMeasure As New UnitsOfMeasure(Me)
    Public ReadOnly Property SelectSet As New SelectSet
    Public ReadOnly Property Views As New ObjectsEnumerator

    Protected Sub New(ByVal Application As Application, ByVal FullFileName As String, ByVal ComponentDefinition As ComponentDefinition)
        Me.Application = Application
        Me.FullFileName = FullFileName
        Me.ComponentDefinition = ComponentDefinition
        ComponentDefinition.Document = Me
        Views.Items.Add(New View)
    End Sub

    Public MustOverride ReadOnly Property DocumentType As DocumentTypeEnum

    Public ReadOnly Property Type As ObjectTypeEnum
        Get
            Return If(DocumentType = DocumentTypeEnum.kAssemblyDocumentObject, ObjectTypeEnum.kAssemblyDocumentObject, ObjectTypeEnum.kPartDocumentObject)
        End Get
    End Property

    Public ReadOnly Property FullDocumentName As String
        Get
            Return FullFileName
        End Get
    End Property

    ' A key of the file; a missing key reads as empty.
    Friend Property Value(ByVal Key As String) As String
        Get
            Return If(m_Data.ContainsKey(Key), m_Data(Key), "")
        End Get
        Set(ByVal NewValue As String)
            m_Data(Key) = NewValue
        End Set
    End Property

    Friend Overridable Sub ReadLine(ByVal Key As String, ByVal Text As String)
        m_Data(Key) = Text
    End Sub

    Friend Overridable Function Lines() As List(Of String)
        Return m_Data.Select(Function(Pair) Pair.Key & "=" & Pair.Value).ToList()
    End Function

    ' The open documents that place this file.
    Public Function FindWhereUsed(ByVal FullFileName As String) As DocumentsEnumerator
        FindWhereUsed = New DocumentsEnumerator
        Dim FullName As String = Path.GetFullPath(FullFileName)
        For Each Doc As Document In Application.Documents
            Dim Assembly As AssemblyDocument = TryCast(Doc, AssemblyDocument)
            If Assembly IsNot Nothing AndAlso Assembly.ComponentDefinition.Occurrences.Items.Exists(Function(Occ) CType(Occ, ComponentOccurrence).Definition.Document.FullFileName = FullName) Then
                FindWhereUsed.Items.Add(Doc)
            End If
        Next
    End Function

    ' SaveCopyAs writes a copy and the document keeps its file; else the document moves to FileName.
    Public Sub SaveAs(ByVal FileName As String, ByVal SaveCopyAs As Boolean)
        File.WriteAllLines(FileName, Lines())
        If Not SaveCopyAs Then _FullFileName = Path.GetFullPath(FileName)
    End Sub

    ' Host action: the user saves the document.
    Public Sub Save()
        If FullFileName <> "" Then SaveAs(FullFileName, False)
    End Sub

    Public Sub Activate()
        If Application.m_ActiveDocument IsNot Me Then m_ActivatedFrom = Application.m_ActiveDocument
        Application.m_ActiveDocument = Me
    End Sub

    ' Closing the active document activates again the one that was active before it.
    Public Sub Close(Optional ByVal SkipSave As Boolean = False)
        If Not SkipSave Then Save()
        Application.Documents.m_Documents.Remove(Me)
        If Application.m_ActiveDocument Is Me Then Application.m_ActiveDocument = m_ActivatedFrom
    End Sub

    ' Nothing is computed from the model, so there is nothing to update.
    Public Sub Update()
    End Sub
End Class

Public Class PartDocument
    Inherits Document

    Friend Sub New(ByVal Application As Application, ByVal FullFileName As String)
        MyBase.New(Application, FullFileName, New PartComponentDefinition)
    End Sub

    Public Overrides ReadOnly Property DocumentType As DocumentTypeEnum
        Get
            Return DocumentTypeEnum.kPartDocumentObject
        End Get
    End Property

    Public Shadows ReadOnly Property ComponentDefinition As PartComponentDefinition
        Get
            Return CType(MyBase.ComponentDefinition, PartComponentDefinition)
        End Get
    End Property
End Class

Public Class AssemblyDocument
    Inherits Document
    Public ReadOnly Property BrowserPanes As BrowserPanes

    Friend Sub New(ByVal Application As Application, ByVal FullFileName As String)
        MyBase.New(Application, FullFileName, New AssemblyComponentDefinition)
        BrowserPanes = New BrowserPanes(ComponentDefinition)
    End Sub

    Public Overrides ReadOnly Property DocumentType As DocumentTypeEnum
        Get
            Return DocumentTypeEnum.kAssemblyDocumentObject
        End Get
    End Property

    Public Shadows ReadOnly Property ComponentDefinition As AssemblyComponentDefinition
        Get
            Return CType(MyBase.ComponentDefinition, AssemblyComponentDefinition)
        End Get
    End Property

    Friend Overrides Sub ReadLine(ByVal Key As String, ByVal Text As String)
        Dim Fields() As String = Text.Split("|"c)
        Select Case Key
            Case "Occurrence"
                Dim Occ As New ComponentOccurrence(ComponentDefinition, Fields(0), Matrix.Parse(Fields(3)))
                Occ.Name = Fields(1)
                Occ.Grounded = CBool(Fields(2))
                ComponentDefinition.Occurrences.Items.Add(Occ)
            Case "Flush"
                With ComponentDefinition
                    .Constraints.AddFlushConstraint(New WorkPlaneProxy(CInt(Fields(1)), .Occurrences(CInt(Fields(0)))),
                                                    New WorkPlaneProxy(CInt(Fields(3)), .Occurrences(CInt(Fields(2)))), Fields(4))
                End With
            Case Else
                MyBase.ReadLine(Key, Text)
        End Select
    End Sub

    Friend Overrides Function Lines() As List(Of String)
        Lines = MyBase.Lines()
        Dim Occurrences As List(Of Object) = ComponentDefinition.Occurrences.Items
        For Each Occ As ComponentOccurrence In Occurrences
            Lines.Add(String.Join("|", "Occurrence=" & Occ.File, Occ.Name, Occ.Grounded, Occ.Transformation))
        Next
        For Each Flush As FlushConstraint In ComponentDefinition.Constraints
            Lines.Add(String.Join("|", "Flush=" & (Occurrences.IndexOf(Flush.EntityOne.ContainingOccurrence) + 1), Flush.EntityOne.NativeObject.Axis,
                                  Occurrences.IndexOf(Flush.EntityTwo.ContainingOccurrence) + 1, Flush.EntityTwo.NativeObject.Axis, Flush.Offset))
        Next
    End Function
End Class

Public Class ComponentDefinition
    Public Property Document As Document
    ' Work planes 1, 2 and 3 are YZ, XZ and XY.
    Public ReadOnly Property WorkPlanes As New ObjectsEnumerator

    Friend Sub New()
        For Axis As Integer = 1 To 3
            WorkPlanes.Items.Add(New WorkPlane With {.Axis = Axis})
        Next
    End Sub

    Public ReadOnly Property Type As ObjectTypeEnum
        Get
            Return If(TypeOf Me Is AssemblyComponentDefinition, ObjectTypeEnum.kAssemblyComponentDefinitionObject, ObjectTypeEnum.kPartComponentDefinitionObject)
        End Get
    End Property
End Class

Public Class PartComponentDefinition
    Inherits ComponentDefinition

    Public ReadOnly Property ReferenceComponents As New ReferenceComponents(Me)
End Class

Public Class AssemblyComponentDefinition
    Inherits ComponentDefinition
    Public ReadOnly Property Occurrences As New ComponentOccurrences(Me)
    Public ReadOnly Property Constraints As New AssemblyConstraints
    Public ReadOnly Property RepresentationsManager As New RepresentationsManager(Me)
    Public Property ActiveOccurrence As ComponentOccurrence
End Class

Public Class ComponentOccurrences
    Inherits ObjectsEnumerator
    Private ReadOnly m_Definition As AssemblyComponentDefinition

    Friend Sub New(ByVal Definition As AssemblyComponentDefinition)
        m_Definition = Definition
    End Sub

    Public Function Add(ByVal FullDocumentName As String, ByVal Position As Matrix) As ComponentOccurrence
        Add = New ComponentOccurrence(m_Definition, FullDocumentName, Position)
        Add.Name = ""
        Items.Add(Add)
    End Function
End Class

' An occurrence of a document in an assembly. A ComponentOccurrenceProxy stands for an occurrence of a
' sub-assembly, reached through its ParentOccurrence; what is done to it is done to that occurrence.
Public Class ComponentOccurrence
    Friend ReadOnly Native As ComponentOccurrence = Me
    Friend ReadOnly Context As AssemblyComponentDefinition
    Friend File As String
    Private m_Document As Document
    Private m_Name As String
    Private m_Grounded As Boolean
    Private m_Transformation As Matrix
    Public ReadOnly Property ParentOccurrence As ComponentOccurrence

    Friend Sub New(ByVal Context As AssemblyComponentDefinition, ByVal File As String, ByVal Transformation As Matrix)
        Me.Context = Context
        Replace(File, False)
        m_Transformation = Transformation.Copy()
    End Sub

    Protected Sub New(ByVal Native As ComponentOccurrence, ByVal ParentOccurrence As ComponentOccurrence)
        Me.Native = Native
        Me.ParentOccurrence = ParentOccurrence
    End Sub

    Public ReadOnly Property Type As ObjectTypeEnum
        Get
            Return If(Native Is Me, ObjectTypeEnum.kComponentOccurrenceObject, ObjectTypeEnum.kComponentOccurrenceProxyObject)
        End Get
    End Property

    Public ReadOnly Property Definition As ComponentDefinition
        Get
            Return Native.m_Document.ComponentDefinition
        End Get
    End Property

    ' "" gives back the default name, "<file name without extension>:<first free number>".
    Public Property Name As String
        Get
            Return Native.m_Name
        End Get
        Set(ByVal Value As String)
            Dim Number As Integer = 0
            Do While Value = ""
                Number += 1
                Value = Path.GetFileNameWithoutExtension(Native.File) & ":" & Number
                For Each Other As ComponentOccurrence In Native.Context.Occurrences
                    If Other IsNot Native AndAlso Other.m_Name = Value Then Value = ""
                Next
            Loop
            Native.m_Name = Value
        End Set
    End Property

    Public Property Grounded As Boolean
        Get
            Return Native.m_Grounded
        End Get
        Set(ByVal Value As Boolean)
            Native.m_Grounded = Value
        End Set
    End Property

    Public Property Transformation As Matrix
        Get
            Return Native.m_Transformation.Copy()
        End Get
        Set(ByVal Value As Matrix)
            Native.m_Transformation = Value.Copy()
        End Set
    End Property

    Public ReadOnly Property SubOccurrences As ComponentOccurrences
        Get
            SubOccurrences = New ComponentOccurrences(Nothing)
            Dim Assembly As AssemblyComponentDefinition = TryCast(Definition, AssemblyComponentDefinition)
            If Assembly IsNot Nothing Then
                For Each Occ As ComponentOccurrence In Assembly.Occurrences
                    SubOccurrences.Items.Add(New ComponentOccurrenceProxy(Occ, Me))
                Next
            End If
        End Get
    End Property

    ' Points this one occurrence at another file, as given: a relative name is in the assembly's folder.
    Public Sub Replace(ByVal FileName As String, ByVal ReplaceAll As Boolean)
        ' ReplaceAll is ignored here, whereas Inventor replaces every occurrence of the same file
        ' when it is True.
        Dim Folder As String = Path.GetDirectoryName(Native.Context.Document.FullFileName)
        Native.File = FileName
        Native.m_Document = Native.Context.Document.Application.Documents.Load(Path.Combine(Folder, FileName))
    End Sub

    Public Sub Delete()
        Native.Context.Occurrences.Items.Remove(Native)
        Native.Context.Constraints.Items.RemoveAll(Function(Flush) CType(Flush, FlushConstraint).EntityOne.ContainingOccurrence Is Native OrElse
                                                                CType(Flush, FlushConstraint).EntityTwo.ContainingOccurrence Is Native)
    End Sub

    Public Sub CreateGeometryProxy(ByVal Geometry As Object, ByRef Result As Object)
        Result = New WorkPlaneProxy(CType(Geometry, WorkPlane).Axis, Me)
    End Sub

    ' Grounded: none. Else each distinct normal of its flush-constrained planes takes a translation, and
    ' rotation is free about all three axes with no such plane, about that normal with one, else fixed.
    Public Sub GetDegreesOfFreedom(ByRef TranslationDegreesCount As Integer, ByRef TranslationDegreesVectors As ObjectsEnumerator,
                                   ByRef RotationDegreesCount As Integer, ByRef RotationDegreesAxes As ObjectsEnumerator,
                                   ByRef DOFCenter As Point)
        Dim Normals As New List(Of Integer)
        For Each Flush As FlushConstraint In Native.Context.Constraints
            For Each Plane As WorkPlaneProxy In {Flush.EntityOne, Flush.EntityTwo}
                If Plane.ContainingOccurrence.Native Is Native AndAlso Not Normals.Contains(Plane.NativeObject.Axis) Then Normals.Add(Plane.NativeObject.Axis)
            Next
        Next
        TranslationDegreesVectors = New ObjectsEnumerator
        RotationDegreesAxes = New ObjectsEnumerator
        If Not Grounded Then
            For Axis As Integer = 1 To 3
                Dim Unit As New Vector(If(Axis = 1, 1, 0), If(Axis = 2, 1, 0), If(Axis = 3, 1, 0))
                If Not Normals.Contains(Axis) Then TranslationDegreesVectors.Items.Add(Unit)
                If Normals.Count = 0 OrElse (Normals.Count = 1 AndAlso Normals(0) = Axis) Then RotationDegreesAxes.Items.Add(Unit)
            Next
        End If
        TranslationDegreesCount = TranslationDegreesVectors.Count
        RotationDegreesCount = RotationDegreesAxes.Count
        DOFCenter = Native.m_Transformation.Origin
    End Sub

    ' Host action: the user edits this occurrence in place.
    Public Sub Edit()
        Native.Context.ActiveOccurrence = Me
    End Sub
End Class

Public Class ComponentOccurrenceProxy
    Inherits ComponentOccurrence

    Friend Sub New(ByVal Native As ComponentOccurrence, ByVal ParentOccurrence As ComponentOccurrence)
        MyBase.New(Native, ParentOccurrence)
    End Sub
End Class

Public Class AssemblyConstraints
    Inherits ObjectsEnumerator

    Public Function AddFlushConstraint(ByVal EntityOne As Object, ByVal EntityTwo As Object, ByVal Offset As Object) As FlushConstraint
        AddFlushConstraint = New FlushConstraint With {.EntityOne = CType(EntityOne, WorkPlaneProxy), .EntityTwo = CType(EntityTwo, WorkPlaneProxy), .Offset = CStr(Offset)}
        Items.Add(AddFlushConstraint)
    End Function
End Class

Public Class FlushConstraint
    Public Property EntityOne As WorkPlaneProxy
    Public Property EntityTwo As WorkPlaneProxy
    Public Property Offset As String
End Class

Public Class SelectSet
    Inherits ObjectsEnumerator

    Public Sub [Select](ByVal Entity As Object)
        Items.Add(Entity)
    End Sub

    Public Sub Clear()
        Items.Clear()
    End Sub
End Class

' Property Id of set Name is the file's key "Name.Id".
Public Class PropertySets
    Private ReadOnly m_Document As Document

    Friend Sub New(ByVal Document As Document)
        m_Document = Document
    End Sub

    Public Function Item(ByVal Name As String) As PropertySet
        Return New PropertySet With {.Document = m_Document, .Name = Name}
    End Function
End Class

Public Class PropertySet
    Friend Document As Document
    Friend Name As String

    Public Function ItemByPropId(ByVal PropId As Integer) As [Property]
        ' Any set name and id give a property here, empty where the key is missing, while Inventor
        ' raises an error for an unknown set or id. Setting Value on the result changes only that
        ' object and never the document's key, unlike an Inventor property.
        Return New [Property] With {.Value = Document.Value(Name & "." & PropId)}
    End Function
End Class

Public Class [Property]
    Public Property Value As Object
End Class

' Each unit is the file's key of the same name.
Public Class UnitsOfMeasure
    Private ReadOnly m_Document As Document

    Friend Sub New(ByVal Document As Document)
        m_Document = Document
    End Sub

    Private Property Unit(ByVal Key As String) As Integer
        Get
            ' An unset key reads as 0, which is none of UnitsTypeEnum's values, while Inventor
            ' always reports the document's actual unit.
            Return CInt(Val(m_Document.Value(Key)))
        End Get
        Set(ByVal Value As Integer)
            m_Document.Value(Key) = CStr(Value)
        End Set
    End Property

    Public Property LengthUnits As UnitsTypeEnum
        Get
            Return CType(Unit("LengthUnits"), UnitsTypeEnum)
        End Get
        Set(ByVal Value As UnitsTypeEnum)
            Unit("LengthUnits") = Value
        End Set
    End Property

    Public Property AngleUnits As UnitsTypeEnum
        Get
            Return CType(Unit("AngleUnits"), UnitsTypeEnum)
        End Get
        Set(ByVal Value As UnitsTypeEnum)
            Unit("AngleUnits") = Value
        End Set
    End Property

    Public Property MassUnits As UnitsTypeEnum
        Get
            Return CType(Unit("MassUnits"), UnitsTypeEnum)
        End Get
        Set(ByVal Value As UnitsTypeEnum)
            Unit("MassUnits") = Value
        End Set
    End Property

    Public Property TimeUnits As UnitsTypeEnum
        Get
            Return CType(Unit("TimeUnits"), UnitsTypeEnum)
        End Get
        Set(ByVal Value As UnitsTypeEnum)
            Unit("TimeUnits") = Value
        End Set
    End Property

    Public Property LengthDisplayPrecision As Integer
        Get
            Return Unit("LengthDisplayPrecision")
        End Get
        Set(ByVal Value As Integer)
            Unit("LengthDisplayPrecision") = Value
        End Set
    End Property

    Public Property AngleDisplayPrecision As Integer
        Get
            Return Unit("AngleDisplayPrecision")
        End Get
        Set(ByVal Value As Integer)
            Unit("AngleDisplayPrecision") = Value
        End Set
    End Property
End Class

#Region "Derived components and representations"
' A derived part keeps the file it derives from in its key DerivedFrom, and for an assembly the
' representation names in keys of their own names.
Public Class ReferenceComponents
    Public ReadOnly Property DerivedPartComponents As DerivedPartComponents
    Public ReadOnly Property DerivedAssemblyComponents As DerivedAssemblyComponents

    Friend Sub New(ByVal Definition As ComponentDefinition)
        DerivedPartComponents = New DerivedPartComponents With {.Definition = Definition}
        DerivedAssemblyComponents = New DerivedAssemblyComponents With {.Definition = Definition}
    End Sub
End Class

Public Class DerivedPartComponents
    Friend Definition As ComponentDefinition

    Public Function CreateUniformScaleDef(ByVal FullFileName As String) As DerivedPartUniformScaleDef
        Return New DerivedPartUniformScaleDef With {.FullFileName = FullFileName}
    End Function

    Public Sub Add(ByVal DerivedPartDefinition As DerivedPartUniformScaleDef)
        ' Only the source file name is recorded and nothing is returned. Inventor's Add also
        ' brings in the source's geometry and returns the new derived component.
        Definition.Document.Value("DerivedFrom") = DerivedPartDefinition.FullFileName
    End Sub
End Class

Public Class DerivedPartUniformScaleDef
    Public Property FullFileName As String
End Class

Public Class DerivedAssemblyComponents
    Friend Definition As ComponentDefinition

    Public Function CreateDefinition(ByVal FullDocumentName As String) As DerivedAssemblyDefinition
        Return New DerivedAssemblyDefinition With {.FullDocumentName = FullDocumentName}
    End Function

    Public Sub Add(ByVal DerivedAssemblyDefinition As DerivedAssemblyDefinition)
        With Definition.Document
            .Value("DerivedFrom") = DerivedAssemblyDefinition.FullDocumentName
            .Value("ActiveDesignViewRepresentation") = DerivedAssemblyDefinition.ActiveDesignViewRepresentation
            .Value("ActivePositionalRepresentation") = DerivedAssemblyDefinition.ActivePositionalRepresentation
        End With
    End Sub
End Class

Public Class DerivedAssemblyDefinition
    Public Property FullDocumentName As String
    Public Property ActiveDesignViewRepresentation As String
    Public Property ActivePositionalRepresentation As String
End Class

' An assembly's active representations are named by its keys ActiveDesignViewRepresentation and
' ActivePositionalRepresentation.
Public Class RepresentationsManager
    Private ReadOnly m_Definition As ComponentDefinition

    Friend Sub New(ByVal Definition As ComponentDefinition)
        m_Definition = Definition
    End Sub

    Public ReadOnly Property ActiveDesignViewRepresentation As DesignViewRepresentation
        Get
            ' A missing key gives a representation with an empty name here, where an Inventor
            ' assembly always has an active one with a real name.
            Return New DesignViewRepresentation With {.Name = m_Definition.Document.Value("ActiveDesignViewRepresentation")}
        End Get
    End Property

    Public ReadOnly Property ActivePositionalRepresentation As PositionalRepresentation
        Get
            Return New PositionalRepresentation With {.Name = m_Definition.Document.Value("ActivePositionalRepresentation")}
        End Get
    End Property
End Class

Public Class DesignViewRepresentation
    Public Property Name As String
End Class

Public Class PositionalRepresentation
    Public Property Name As String
End Class
#End Region

#Region "Browser"
' The browser shows an assembly's occurrences in their order in the assembly.
Public Class BrowserPanes
    Public ReadOnly Property ActivePane As BrowserPane

    Friend Sub New(ByVal Definition As AssemblyComponentDefinition)
        ActivePane = New BrowserPane With {.Definition = Definition}
    End Sub
End Class

Public Class BrowserPane
    Friend Definition As AssemblyComponentDefinition

    Public Function GetBrowserNodeFromObject(ByVal Entity As Object) As BrowserNode
        Return New BrowserNode With {.NativeObject = Entity}
    End Function

    ' Moves Source before or after TargetNode; a node moved beside itself stays.
    Public Sub Reorder(ByVal TargetNode As BrowserNode, ByVal Before As Boolean, ByVal Source As BrowserNode)
        If Source.NativeObject Is TargetNode.NativeObject Then Exit Sub
        Dim Items As List(Of Object) = Definition.Occurrences.Items
        Items.Remove(Source.NativeObject)
        Items.Insert(Items.IndexOf(TargetNode.NativeObject) + If(Before, 0, 1), Source.NativeObject)
    End Sub
End Class

Public Class BrowserNode
    Public Property NativeObject As Object
End Class
#End Region
