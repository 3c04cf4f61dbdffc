<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DOFAnalysisForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lsvComponents = New System.Windows.Forms.ListView()
        Me.clmComponents = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.clmTranslation = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.clmRotation = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.Animate = New System.Windows.Forms.CheckBox()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.RefreshButton = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(10, 23)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(103, 13)
        Me.Label1.TabIndex = 14
        Me.Label1.Text = "Degrees of Freedom"
        '
        'lsvComponents
        '
        Me.lsvComponents.AutoArrange = False
        Me.lsvComponents.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.clmComponents, Me.clmTranslation, Me.clmRotation})
        Me.lsvComponents.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lsvComponents.FullRowSelect = True
        Me.lsvComponents.GridLines = True
        Me.lsvComponents.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.lsvComponents.HideSelection = False
        Me.lsvComponents.LabelWrap = False
        Me.lsvComponents.Location = New System.Drawing.Point(10, 38)
        Me.lsvComponents.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.lsvComponents.Name = "lsvComponents"
        Me.lsvComponents.Size = New System.Drawing.Size(372, 211)
        Me.lsvComponents.TabIndex = 13
        Me.lsvComponents.UseCompatibleStateImageBehavior = False
        Me.lsvComponents.View = System.Windows.Forms.View.Details
        '
        'clmComponents
        '
        Me.clmComponents.Text = "Components"
        Me.clmComponents.Width = 184
        '
        'clmTranslation
        '
        Me.clmTranslation.Text = "Translation"
        Me.clmTranslation.Width = 96
        '
        'clmRotation
        '
        Me.clmRotation.Text = "Rotation"
        Me.clmRotation.Width = 87
        '
        'Animate
        '
        Me.Animate.AutoSize = True
        Me.Animate.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Animate.Location = New System.Drawing.Point(13, 276)
        Me.Animate.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.Animate.Name = "Animate"
        Me.Animate.Size = New System.Drawing.Size(108, 17)
        Me.Animate.TabIndex = 12
        Me.Animate.Text = "Animate Freedom"
        Me.Animate.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.BackColor = System.Drawing.SystemColors.Control
        Me.btnCancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnCancel.Location = New System.Drawing.Point(309, 269)
        Me.btnCancel.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.btnCancel.Size = New System.Drawing.Size(73, 24)
        Me.btnCancel.TabIndex = 11
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = False
        '
        'RefreshButton
        '
        Me.RefreshButton.BackColor = System.Drawing.SystemColors.Control
        Me.RefreshButton.Cursor = System.Windows.Forms.Cursors.Default
        Me.RefreshButton.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RefreshButton.ForeColor = System.Drawing.SystemColors.ControlText
        Me.RefreshButton.Location = New System.Drawing.Point(297, 10)
        Me.RefreshButton.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.RefreshButton.Name = "RefreshButton"
        Me.RefreshButton.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.RefreshButton.Size = New System.Drawing.Size(85, 24)
        Me.RefreshButton.TabIndex = 10
        Me.RefreshButton.Text = "Refresh List"
        Me.RefreshButton.UseVisualStyleBackColor = False
        '
        'DOFAnalysisForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(394, 304)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.lsvComponents)
        Me.Controls.Add(Me.Animate)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.RefreshButton)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.Name = "DOFAnalysisForm"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Degree of Freedom Analysis"
        Me.TopMost = True
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lsvComponents As System.Windows.Forms.ListView
    Friend WithEvents clmComponents As System.Windows.Forms.ColumnHeader
    Friend WithEvents clmTranslation As System.Windows.Forms.ColumnHeader
    Friend WithEvents clmRotation As System.Windows.Forms.ColumnHeader
    Friend WithEvents Animate As System.Windows.Forms.CheckBox
    Public WithEvents btnCancel As System.Windows.Forms.Button
    Public WithEvents RefreshButton As System.Windows.Forms.Button
End Class
