Imports Microsoft.Win32

''' <summary>
''' Writes and removes the registry keys by which the host finds the add-in.
''' </summary>
Friend Module AddInRegistration

    ' The host's category of add-ins.
    Private Const AddInCategory As String = "{39AD2B5C-7A29-11D6-8E0A-0010B541CAA8}"

    Public Sub RegisterInventorAddIn(ByVal t As Type)
        Using ClsIdKey As RegistryKey = Registry.ClassesRoot.CreateSubKey("CLSID\" & t.GUID.ToString("B"))
            ClsIdKey.SetValue("", "AssemblyTools")
            ClsIdKey.CreateSubKey("Implemented Categories\" & AddInCategory).Close()
            ClsIdKey.CreateSubKey("Description").SetValue("", "AssemblyTools")
            Using SettingsKey As RegistryKey = ClsIdKey.CreateSubKey("Settings")
                SettingsKey.SetValue("AddInType", "Standard")
                SettingsKey.SetValue("LoadOnStartUp", "1")
            End Using
        End Using
    End Sub

    Public Sub UnregisterInventorAddIn(ByVal t As Type)
        Registry.ClassesRoot.DeleteSubKeyTree("CLSID\" & t.GUID.ToString("B"), False)
    End Sub

End Module
