Imports Microsoft.Win32
Imports Xunit

Public Class LoadingTests

    <Fact>
    Public Sub LoadingPutsTheNineButtonsOnTheAssemblyToolbarOnceEvenAfterAReset()
        Dim Host As New TestHost
        ' The order matters. Toolbar gathers the controls of every command bar on the assembly
        ' environment's panel bar, in sequence.
        Dim Expected() As String = {"Rename Browser Nodes", "Add Part", "Add Assembly", "Save And Replace Component",
                                    "Ground And Root Component", "Derive Component", "Place At Component Origin",
                                    "Alpha Sort Components", "DOF Analysis"}
        Assert.Equal(Expected, Host.Toolbar.Select(Function(Control) Control.DisplayName))
        ' After the host's interface Reset, the list must still be exactly these nine, so no
        ' button may be lost or added twice.
        Host.App.UserInterfaceManager.Reset()
        Assert.Equal(Expected, Host.Toolbar.Select(Function(Control) Control.DisplayName))
    End Sub

    <Fact>
    Public Sub RegisteringWritesTheAddInKeysAndUnregisteringRemovesThem()
        ' The key lives in the machine's real HKEY_CLASSES_ROOT, so the test writes there and
        ' removes the key again at its end.
        Const ClsId As String = "CLSID\{5a5edb23-68b0-40a3-a33c-a4db4eced82a}"
        AssemblyTools.StandardAddInServer.RegisterFunction(GetType(AssemblyTools.StandardAddInServer))
        Using Key As RegistryKey = Registry.ClassesRoot.OpenSubKey(ClsId)
            ' The key's default value, read with the empty name, holds the add-in's display name.
            Assert.Equal("AssemblyTools", Key.GetValue(""))
            Assert.NotNull(Key.OpenSubKey("Implemented Categories\{39AD2B5C-7A29-11D6-8E0A-0010B541CAA8}"))
            Assert.NotNull(Key.OpenSubKey("Description"))
            ' Settings must name a standard add-in that loads on start-up; both values are stored
            ' as strings.
            Assert.Equal("Standard", Key.OpenSubKey("Settings").GetValue("AddInType"))
            Assert.Equal("1", Key.OpenSubKey("Settings").GetValue("LoadOnStartUp"))
        End Using
        ' Unregistering must remove the whole CLSID key, not just its subkeys, which is why
        ' OpenSubKey returns Nothing.
        AssemblyTools.StandardAddInServer.UnregisterFunction(GetType(AssemblyTools.StandardAddInServer))
        Assert.Null(Registry.ClassesRoot.OpenSubKey(ClsId))
    End Sub

End Class
