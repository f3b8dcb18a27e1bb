<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FilterCriteriaTreeViewUserControl
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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
        Me.treXml = New System.Windows.Forms.TreeView()
        Me.SuspendLayout()
        '
        'treXml
        '
        Me.treXml.Dock = System.Windows.Forms.DockStyle.Fill
        Me.treXml.Location = New System.Drawing.Point(0, 0)
        Me.treXml.Name = "treXml"
        Me.treXml.Size = New System.Drawing.Size(150, 150)
        Me.treXml.TabIndex = 4
        '
        'FilterCriteriaTreeViewUserControl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.treXml)
        Me.Name = "FilterCriteriaTreeViewUserControl"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents treXml As System.Windows.Forms.TreeView

End Class
