Partial Friend Class BrowserTypeForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents lblBrowserType As System.Windows.Forms.Label
    Friend WithEvents cmdApply As System.Windows.Forms.Button
    Friend WithEvents cmdClose As System.Windows.Forms.Button
    Friend WithEvents cboBrowserType As System.Windows.Forms.ComboBox
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.cboBrowserType = New System.Windows.Forms.ComboBox
        Me.lblBrowserType = New System.Windows.Forms.Label
        Me.cmdApply = New System.Windows.Forms.Button
        Me.cmdClose = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'cboBrowserType
        '
        Me.cboBrowserType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboBrowserType.Location = New System.Drawing.Point(112, 16)
        Me.cboBrowserType.Name = "cboBrowserType"
        Me.cboBrowserType.Size = New System.Drawing.Size(208, 21)
        Me.cboBrowserType.TabIndex = 0
        '
        'lblBrowserType
        '
        Me.lblBrowserType.Location = New System.Drawing.Point(40, 16)
        Me.lblBrowserType.Name = "lblBrowserType"
        Me.lblBrowserType.Size = New System.Drawing.Size(64, 16)
        Me.lblBrowserType.TabIndex = 1
        Me.lblBrowserType.Text = "New Name:"
        '
        'cmdApply
        '
        Me.cmdApply.Location = New System.Drawing.Point(128, 56)
        Me.cmdApply.Name = "cmdApply"
        Me.cmdApply.Size = New System.Drawing.Size(80, 24)
        Me.cmdApply.TabIndex = 2
        Me.cmdApply.Text = "Apply"
        '
        'cmdClose
        '
        Me.cmdClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdClose.Location = New System.Drawing.Point(240, 56)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.Size = New System.Drawing.Size(80, 24)
        Me.cmdClose.TabIndex = 3
        Me.cmdClose.Text = "Close"
        '
        'BrowserTypeForm
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.cmdClose
        Me.ClientSize = New System.Drawing.Size(336, 94)
        Me.Controls.Add(Me.cmdClose)
        Me.Controls.Add(Me.cmdApply)
        Me.Controls.Add(Me.lblBrowserType)
        Me.Controls.Add(Me.cboBrowserType)
        Me.MaximizeBox = False
        Me.Name = "BrowserTypeForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Rename Browser Nodes"
        Me.TopMost = True
        Me.ResumeLayout(False)

    End Sub

End Class
