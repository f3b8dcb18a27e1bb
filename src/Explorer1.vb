Imports System.IO

''' <summary>
''' Chooses the audit source: a SQL Server audit database, an archive file or a flex audit file.
''' The choice is left in the Main module's values, which frmMain.SelectDB reads after the dialog
''' closes.
''' </summary>
Public Class Explorer1

    Private Const TextDriverConnection As String = "Driver={Microsoft Text Driver (*.txt; *.csv)};Dbq="

    ''' <summary>
    ''' Primary file paths of the databases in cboDatabase, in the same order.
    ''' </summary>
    Private _databasePaths As New List(Of String)

    Private Sub Explorer1_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' A former choice is cleared first, so Cancel leaves nothing for SelectDB to open.
        connstring = ""
        customconnstring = ""
        tmpconnstring = ""
        ArchiveSelected = False
        FlexSelected = False
        IntegrityCheckStatus = False
        FlexRecipe = False
        sDatabaseLocation = ""
        sFilePathName = ""
        cboDelimiter.SelectedIndex = 0
        cboDecimalSymbol.SelectedIndex = 0
        FillServerList()
    End Sub

    Private Sub FillServerList()
        Dim colServers As New Collection
        Dim smo As New clsSMO
        If chkLocalOnly.Checked Then
            smo.GetListOfLocalSQLServers(colServers)
        Else
            smo.GetListOfSQLServers(colServers)
        End If
        cboServer.Items.Clear()
        For Each server As Object In colServers
            cboServer.Items.Add(server.ToString)
        Next
        If cboServer.Items.Count > 0 Then cboServer.SelectedIndex = 0
    End Sub

    Private Sub chkLocalOnly_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkLocalOnly.CheckedChanged
        FillServerList()
    End Sub

    ''' <summary>
    ''' GetAuditDBInfo returns name and primary file path in pairs.
    ''' </summary>
    Private Sub cboServer_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboServer.SelectedIndexChanged
        Dim colDB As New Collection
        cboDatabase.Items.Clear()
        _databasePaths.Clear()
        lblDatabasePath.Text = ""
        Call New clsSMO().GetAuditDBInfo(colDB, cboServer.Text)
        For i As Integer = 1 To colDB.Count - 1 Step 2
            cboDatabase.Items.Add(colDB(i))
            _databasePaths.Add(colDB(i + 1))
        Next
        If cboDatabase.Items.Count > 0 Then cboDatabase.SelectedIndex = 0
    End Sub

    Private Sub cboDatabase_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboDatabase.SelectedIndexChanged
        lblDatabasePath.Text = _databasePaths(cboDatabase.SelectedIndex)
    End Sub

    Private Sub btnBrowseArchive_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnBrowseArchive.Click
        If dlgOpenArchive.ShowDialog = DialogResult.OK Then txtArchiveFile.Text = dlgOpenArchive.FileName
    End Sub

    Private Sub btnBrowseFlex_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnBrowseFlex.Click
        If dlgOpenFlex.ShowDialog = DialogResult.OK Then txtFlexFile.Text = dlgOpenFlex.FileName
    End Sub

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOK.Click
        If tcSource.SelectedTab Is tpSqlServer Then
            If cboDatabase.Text = "" Then
                MessageBox.Show("Select a server and an audit database.", Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Exit Sub
            End If
            Dim sSource As String = "Data Source=" & cboServer.Text & ";Initial Catalog=" & cboDatabase.Text & ";"
            ' An empty login means Windows authentication.
            If txtLogin.Text = "" Then
                connstring = sSource & "Integrated Security=SSPI;"
            Else
                connstring = sSource & "User ID=" & txtLogin.Text & ";Password=" & txtPassword.Text & ";"
            End If
            ' Custom queries run as the read-only login that clsADO.RestoreReadOnlyUser maps. Its
            ' connections are not pooled: a pool refuses new logins for a while after one failed,
            ' which would fail the retry that follows RestoreReadOnlyUser.
            customconnstring = sSource & "User ID=WinCCAuditViewer;Password=;Pooling=False;"
            sDatabaseLocation = cboDatabase.Text
            IntegrityCheckStatus = True
        Else
            Dim sFile As String = If(tcSource.SelectedTab Is tpArchive, txtArchiveFile.Text, txtFlexFile.Text)
            If Not File.Exists(sFile) Then
                MessageBox.Show("File not found: " & sFile, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Exit Sub
            End If
            sFile = Path.GetFullPath(sFile)
            If tcSource.SelectedTab Is tpArchive Then
                ArchiveSelected = True
                sDatabaseLocation = sFile
                Dim nFirstBadRecord As Long = New clsArchiveReader(sFile).CheckArchiveIntegrity()
                IntegrityCheckStatus = (nFirstBadRecord = 0)
                If nFirstBadRecord > 0 Then
                    MessageBox.Show("The archive has been changed: record " & nFirstBadRecord & " fails the integrity check.", Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Stop)
                End If
            Else
                FlexSelected = True
                sFilePathName = sFile
                sDatabaseLocation = Path.GetFileName(sFile)
                sDelimiter = If(cboDelimiter.Text = "Tab", vbTab, cboDelimiter.Text)
                sDecimalSymbol = cboDecimalSymbol.Text
                FlexRecipe = chkRecipe.Checked
                ' Only ';' and ',' files go through the text driver; the others are parsed.
                If sDelimiter = ";" Or sDelimiter = "," Then
                    connstring = TextDriverConnection & Path.GetDirectoryName(sFile) & ";"
                    tmpconnstring = TextDriverConnection & tmpAuditPath & ";"
                End If
                IntegrityCheckStatus = True
            End If
        End If
        Me.DialogResult = DialogResult.OK
    End Sub

End Class
