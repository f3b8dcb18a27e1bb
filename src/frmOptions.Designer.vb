<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmOptions
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.gbToolbarIconSize = New System.Windows.Forms.GroupBox
        Me.cboToolbarIconSize = New System.Windows.Forms.ComboBox
        Me.btnOK = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.gbToolbarIconSize.SuspendLayout()
        Me.SuspendLayout()
        '
        'gbToolbarIconSize
        '
        Me.gbToolbarIconSize.Controls.Add(Me.cboToolbarIconSize)
        Me.gbToolbarIconSize.Location = New System.Drawing.Point(12, 12)
        Me.gbToolbarIconSize.Name = "gbToolbarIconSize"
        Me.gbToolbarIconSize.Size = New System.Drawing.Size(260, 55)
        Me.gbToolbarIconSize.TabIndex = 0
        Me.gbToolbarIconSize.TabStop = False
        Me.gbToolbarIconSize.Text = "Toolbar Icon Size"
        '
        'cboToolbarIconSize
        '
        Me.cboToolbarIconSize.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboToolbarIconSize.Items.AddRange(New Object() {"16 X 16", "32 X 32"})
        Me.cboToolbarIconSize.Location = New System.Drawing.Point(10, 20)
        Me.cboToolbarIconSize.Name = "cboToolbarIconSize"
        Me.cboToolbarIconSize.Size = New System.Drawing.Size(240, 21)
        Me.cboToolbarIconSize.TabIndex = 0
        '
        'btnOK
        '
        Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOK.Location = New System.Drawing.Point(116, 78)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 1
        Me.btnOK.Text = "OK"
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(197, 78)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 2
        Me.btnCancel.Text = "Cancel"
        '
        'frmOptions
        '
        Me.AcceptButton = Me.btnOK
        Me.CancelButton = Me.btnCancel
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(284, 113)
        Me.Controls.Add(Me.gbToolbarIconSize)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.btnCancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmOptions"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Options"
        Me.gbToolbarIconSize.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents gbToolbarIconSize As System.Windows.Forms.GroupBox
    Friend WithEvents cboToolbarIconSize As System.Windows.Forms.ComboBox
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
End Class
