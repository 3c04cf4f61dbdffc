' Small dialog that offers three browser naming choices and reports the user's actions to its
' owner through events instead of doing the work itself. Apply raises BrowserRenameApply. Closing
' marks IsClosing, raises BrowserRenameFinished and then saves the window position, which Load
' reads back the next time the form opens.
Option Strict On

Partial Friend Class BrowserTypeForm

    Private Const ApplicationName As String = "AssemblyTools"
    Private Const RegSection As String = "StartUp"
    Private Const BrowserRenameFormXPos As String = "BrowserRenameFormXPos"
    Private Const BrowserRenameFormYPos As String = "BrowserRenameFormYPos"

    ''' <summary>
    ''' Set only while closing and never reset, so a handler can tell a closing form from a live
    ''' one.
    ''' </summary>
    Private m_IsClosing As Boolean
    Public ReadOnly Property IsClosing As Boolean
        Get
            Return m_IsClosing
        End Get
    End Property

    Public Event BrowserRenameApply()
    Public Event BrowserRenameFinished()

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

    Private Sub BrowserTypeForm_Load(sender As Object, e As System.EventArgs) Handles Me.Load
        Try
            Dim lXPos As Integer
            Dim lYPos As Integer
            ' GetSetting returns the default when nothing was saved, so the first opening places
            ' the form at (100, 250).
            lXPos = CInt(GetSetting(ApplicationName, RegSection, _
                                    BrowserRenameFormXPos, CStr(100)))
            lYPos = CInt(GetSetting(ApplicationName, RegSection, _
                                    BrowserRenameFormYPos, CStr(250)))

            Me.Location = New System.Drawing.Point(lXPos, lYPos)

            cboBrowserType.Items.Add("Filename")
            cboBrowserType.Items.Add("Part Number")
            cboBrowserType.Items.Add("Default")
            ' Shows Filename as the initial choice.
            cboBrowserType.Text = "Filename"

        Catch
        End Try
    End Sub

    Private Sub cmdClose_Click(sender As Object, e As System.EventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub

    Private Sub cmdApply_Click(sender As Object, e As System.EventArgs) Handles cmdApply.Click
        Try
            RaiseEvent BrowserRenameApply()

        Catch
        End Try
    End Sub

    Private Sub BrowserTypeForm_Closing(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        Try
            ' Set before the event is raised so BrowserRenameFinished handlers already see
            ' IsClosing as True.
            m_IsClosing = True
            RaiseEvent BrowserRenameFinished()

            'save the form location
            Dim lXPos As Integer = Me.Location.X
            Dim lYPos As Integer = Me.Location.Y
            SaveSetting(ApplicationName, RegSection, _
                        BrowserRenameFormXPos, CStr(lXPos))
            SaveSetting(ApplicationName, RegSection, _
                        BrowserRenameFormYPos, CStr(lYPos))

        Catch
        End Try
    End Sub
End Class
