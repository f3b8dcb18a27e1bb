''' <summary>
''' Values shared by the main window, the source dialog and the child windows. Explorer1 sets the
''' source values and frmMain.SelectDB reads them after the dialog closes.
''' </summary>
Module Main

    Public connstring As String = ""
    Public customconnstring As String = ""
    Public tmpconnstring As String = ""
    Public ArchiveSelected As Boolean
    Public FlexSelected As Boolean
    Public IntegrityCheckStatus As Boolean
    Public sDelimiter As String = ""
    Public sDecimalSymbol As String = ""
    Public FlexRecipe As Boolean
    Public sDatabaseLocation As String = ""
    Public sFilePathName As String = ""
    Public tmpAuditPath As String = ""
    Public helpfile As String = ""
    Public ToolbarIconSize As String = ""
    Public QueryCount As Integer = 1000
    Public ChildNum As Integer

    Public Sub SaveSettingString(ByVal hKey As Microsoft.Win32.RegistryKey, ByVal strPath As String, ByVal strValue As String, ByVal strData As String)
        Using subKey As Microsoft.Win32.RegistryKey = hKey.CreateSubKey(strPath)
            subKey.SetValue(strValue, strData)
        End Using
    End Sub

End Module
