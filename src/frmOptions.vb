''' <summary>
''' Chooses the toolbar icon size. OK stores the choice in Main.ToolbarIconSize, which frmMain
''' applies after the dialog closes.
''' </summary>
Public Class frmOptions

    Private Sub frmOptions_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        cboToolbarIconSize.SelectedItem = ToolbarIconSize
        If cboToolbarIconSize.SelectedIndex < 0 Then cboToolbarIconSize.SelectedIndex = 0
    End Sub

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOK.Click
        ToolbarIconSize = CStr(cboToolbarIconSize.SelectedItem)
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

End Class
