Imports Inventor

''' <summary>
''' Base of the add-in's buttons: makes the button definition and runs the command when it is
''' clicked. A plain button starts, executes and stops at once.
''' </summary>
Friend MustInherit Class Button

    Private m_ButtonDefinition As ButtonDefinition
    Protected m_CommandIsRunning As Boolean

    Public Sub New(ByVal DisplayName As String,
                   ByVal InternalName As String,
                   ByVal CommandType As CommandTypesEnum,
                   ByVal ClientId As String,
                   Optional ByVal Description As String = "",
                   Optional ByVal Tooltip As String = "",
                   Optional ByVal StandardIconName As String = Nothing,
                   Optional ByVal LargeIconName As String = Nothing,
                   Optional ByVal ButtonDisplayType As ButtonDisplayEnum = ButtonDisplayEnum.kAlwaysDisplayText)
        ' No icon is loaded: the buttons show their text.
        m_ButtonDefinition = StandardAddInServer.InventorApplication.CommandManager.ControlDefinitions.AddButtonDefinition(
            DisplayName, InternalName, CommandType, ClientId, Description, Tooltip, Nothing, Nothing, ButtonDisplayType)
        AddHandler m_ButtonDefinition.OnExecute, AddressOf ButtonDefinition_OnExecute
    End Sub

    Public ReadOnly Property ButtonDefinition() As ButtonDefinition
        Get
            Return m_ButtonDefinition
        End Get
    End Property

    Protected Overridable Sub ButtonDefinition_OnExecute(ByVal Context As Inventor.NameValueMap)
        StartCommand()
        ExecuteCommand()
        StopCommand()
    End Sub

    Protected Overridable Sub StartCommand()
        m_CommandIsRunning = True
        m_ButtonDefinition.Pressed = True
    End Sub

    Protected MustOverride Sub ExecuteCommand()

    Protected Overridable Sub StopCommand()
        m_CommandIsRunning = False
        m_ButtonDefinition.Pressed = False
    End Sub

End Class
