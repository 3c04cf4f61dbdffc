''' <summary>
''' Acts as a shell that hands all its work to listeners through three events: DOFAnalysisRefresh on
''' load and on Refresh clicks, DOFAnalysisPerform whenever the list selection changes, and
''' DOFAnalysisFinished when the form closes. Exceptions thrown by handlers are caught and dropped,
''' so a failing listener cannot stop loading, selection or closing.
''' </summary>
Friend Class DOFAnalysisForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Starts False and is only ever set True, once the form begins closing.
    ''' </summary>
    Private m_IsClosing As Boolean
    Public ReadOnly Property IsClosing() As Boolean
        Get
            Return m_IsClosing
        End Get
    End Property

    Public Event DOFAnalysisPerform()
    Public Event DOFAnalysisFinished()
    Public Event DOFAnalysisRefresh()

    Private Sub DOFAnalysisForm_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Populate()
    End Sub

    Private Sub btnCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Private Sub RefreshButton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles RefreshButton.Click
        Populate()
    End Sub

    Private Sub Populate()
        Try
            RaiseEvent DOFAnalysisRefresh()
        Catch
            'if the raise event threw an error, then something is wrong
            'and we can't recover, so exit.
            Exit Sub
        End Try
    End Sub

    Private Sub lsvComponents_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lsvComponents.SelectedIndexChanged
        Try
            RaiseEvent DOFAnalysisPerform()
        Catch
            ' do nothing
        End Try
    End Sub

    Private Sub DOFAnalysisForm_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        Try
            ' Set before the event is raised so its handlers already see IsClosing as True.
            m_IsClosing = True
            RaiseEvent DOFAnalysisFinished()
        Catch
            ' do nothing
        End Try

    End Sub
End Class
