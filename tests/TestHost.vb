Imports System.IO
Imports System.Windows.Forms
Imports Inventor
Imports Xunit

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Plays the host for one test: a copy of the sample documents, the add-in loaded as the host loads
''' it, the sample assembly open, and a user who clicks and answers dialogs.
''' </summary>
Friend Class TestHost
    Public ReadOnly App As New Inventor.Application
    Public ReadOnly Folder As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
    Public ReadOnly Top As AssemblyDocument
    ' Caption and file name box of each window answered, as they were shown
    Public ReadOnly Answered As New List(Of String)

    Public Sub New()
        For Each Left As Form In System.Windows.Forms.Application.OpenForms.Cast(Of Form).ToList()
            Left.Dispose()
        Next
        Directory.CreateDirectory(Folder)
        For Each Sample As String In Directory.GetFiles(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "samples"))
            File.Copy(Sample, Path.Combine(Folder, Path.GetFileName(Sample)))
        Next
        App.FileLocations.Workspace = Folder
        Dim AddIn As New AssemblyTools.StandardAddInServer
        AddIn.Activate(New ApplicationAddInSite(App), True)
        Top = CType(App.Documents.Open(Path.Combine(Folder, "Top.iam")), AssemblyDocument)
    End Sub

    Public Function Toolbar() As List(Of CommandControl)
        Toolbar = New List(Of CommandControl)
        For Each Env As Inventor.Environment In App.UserInterfaceManager.Environments
            If Env.InternalName = "AMxAssemblyEnvironment" Then
                For Each Bar As CommandBar In Env.PanelBar.CommandBarList
                    Toolbar.AddRange(Bar.Controls.Cast(Of CommandControl))
                Next
            End If
        Next
    End Function

    Public Function Button(ByVal DisplayName As String) As ButtonDefinition
        Return Toolbar.First(Function(Control) Control.DisplayName = DisplayName).ControlDefinition
    End Function

    Public Sub Click(ByVal DisplayName As String)
        Button(DisplayName).Execute()
        System.Windows.Forms.Application.DoEvents()
    End Sub

    Public Function Occurrence(ByVal Name As String, Optional ByVal Assembly As AssemblyDocument = Nothing) As ComponentOccurrence
        Return (If(Assembly, Top)).ComponentDefinition.Occurrences.Cast(Of ComponentOccurrence).First(Function(Occ) Occ.Name = Name)
    End Function

    Public Function Names(Optional ByVal Occurrences As ComponentOccurrences = Nothing) As String()
        Return (If(Occurrences, Top.ComponentDefinition.Occurrences)).Cast(Of ComponentOccurrence).Select(Function(Occ) Occ.Name).ToArray()
    End Function

    ' The lines of FileName once the open documents are saved
    Public Function Saved(ByVal FileName As String) As String()
        For Each Doc As Document In App.Documents
            Doc.Save()
        Next
        Return File.ReadAllLines(Path.Combine(Folder, FileName))
    End Function

    Public Shared Function OpenForm(ByVal Name As String) As Form
        Return System.Windows.Forms.Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(F) F.Name = Name)
    End Function

    Public Shared Function Find(Of T As Control)(ByVal Parent As Control, ByVal Name As String) As T
        Return CType(Parent.Controls.Find(Name, True).First(), T)
    End Function

    ''' <summary>
    ''' Answers the next modal windows, one step each: "Button" presses that button, and
    ''' "Button|file" first types the file's name in the folder into the file name box.
    ''' </summary>
    Public Sub Answer(ByVal ParamArray Steps() As String)
        Dim Pending As New Queue(Of String)(Steps)
        Dim Done As New HashSet(Of Form)
        Dim Clock As New Timer With {.Interval = 50}
        AddHandler Clock.Tick,
            Sub()
                Dim Modal As Form = System.Windows.Forms.Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(F) F.Modal AndAlso Not Done.Contains(F))
                If Modal Is Nothing Then Return
                Done.Add(Modal)
                Dim Parts() As String = Pending.Dequeue().Split("|"c)
                Dim FileBox As ComboBox = All(Modal).OfType(Of ComboBox).FirstOrDefault(Function(Box) Box.DropDownStyle = ComboBoxStyle.DropDown)
                Answered.Add(Modal.Text & "|" & If(FileBox Is Nothing, "", FileBox.Text))
                If Parts.Length > 1 Then FileBox.Text = Path.Combine(Folder, Parts(1))
                If Pending.Count = 0 Then Clock.Stop()
                ' Pressed once this tick is over, so that a window it opens is answered by the next tick
                Dim Pressed As System.Windows.Forms.Button = All(Modal).OfType(Of System.Windows.Forms.Button).First(Function(B) B.Text = Parts(0))
                Modal.BeginInvoke(New MethodInvoker(AddressOf Pressed.PerformClick))
            End Sub
        Clock.Start()
    End Sub

    Private Shared Iterator Function All(ByVal Parent As Control) As IEnumerable(Of Control)
        For Each Child As Control In Parent.Controls
            Yield Child
            For Each Descendant As Control In All(Child)
                Yield Descendant
            Next
        Next
    End Function
End Class
