Imports System.Reflection

''' <summary>
''' Selecting and querying a SQL Server audit database, the filter tree, custom queries.
''' </summary>
<Collection("UI")>
Public Class SqlTests
    Implements IClassFixture(Of SqlServerFixture)

    ''' <summary>
    ''' Comes from the class fixture, which xUnit makes once for this class and shares with every
    ''' test in it, so all tests talk to the same server at "localhost,port".
    ''' </summary>
    Private ReadOnly _server As String

    Public Sub New(ByVal fixture As SqlServerFixture)
        _server = fixture.Server
    End Sub

    ''' <summary>
    ''' The answer is registered before the menu click because the click opens Explorer1 modally and
    ''' does not return until that dialog closes; Ui's timer then hands the open dialog to this
    ''' answer. The password is always "secret", and the login defaults to "sa".
    ''' </summary>
    Private Sub OpenDatabase(ByVal main As frmMain, ByVal database As String, Optional ByVal login As String = "sa")
        Ui.Answer(Of Explorer1)(Sub(d)
                                    d.cboServer.SelectedItem = _server
                                    d.cboDatabase.SelectedItem = database
                                    d.txtLogin.Text = login
                                    d.txtPassword.Text = "secret"
                                    d.btnOK.PerformClick()
                                End Sub)
        main.mnuFileSelectDatabase.PerformClick()
    End Sub

    ''' <summary>
    ''' A click on the image left of the node's label, where the tree shows its mark.
    ''' </summary>
    Private Shared Sub ClickMark(ByVal main As frmMain, ByVal text As String)
        ' Finds the first node with that text anywhere in the tree, parents before children, so a
        ' duplicate label deeper down is never reached.
        Dim tree As TreeView = main.FilterCriteriaTreeViewUserControl1.treXml
        Dim node As TreeNode = TestData.Nodes(tree).First(Function(n) n.Text = text)
        node.EnsureVisible()
        Dim bounds As Drawing.Rectangle = node.Bounds
        ' OnMouseDown is protected, so it is invoked by reflection; for node bounds (40, 20, 80,
        ' 16) the click lands at (31, 28), 9 pixels left of the label at its vertical middle.
        GetType(TreeView).GetMethod("OnMouseDown", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(tree, {New MouseEventArgs(MouseButtons.Left, 1, bounds.X - 9, bounds.Y + bounds.Height \ 2, 0)})
    End Sub

    <Fact>
    Public Sub DatabaseChosenInTheDialogOpensAWindowWithEveryTabsRows()
        Ui.Run(Sub()
                   Dim main As frmMain = Ui.StartMain()
                   OpenDatabase(main, "WinCC_Audit_Test")
                   Dim c As frmWinCCAuditChild = TestData.Child(main)
                   Assert.Empty(Ui.Messages)
                   ' The window number is read from AuditViewer.ChildNum rather than fixed, since
                   ' earlier tests may already have opened windows.
                   Assert.Equal("Audit View " & AuditViewer.ChildNum & " - WinCC_Audit_Test", c.Text)
                   Assert.True(main.pnFilterCriteria.Visible)
                   Assert.Equal(10, c.dgAllAudits.RowCount)
                   Assert.Equal("10 records", main.ToolStripStatusLabel2.Text)
                   Assert.Equal({"CS", "CS", "CS"}, TestData.Cells(c.dgConfiguration, "AuditType"))
                   ' The Runtime grid holds both RT and OA records, and their order is not fixed,
                   ' so they are sorted before comparing.
                   Assert.Equal({"OA", "OA", "RT", "RT"}, TestData.Cells(c.dgRuntime, "AuditType").OrderBy(Function(t) t).ToArray())
                   Assert.Equal({"DC", "DC"}, TestData.Cells(c.dgDocumentControl, "AuditType"))
                   Assert.Equal({"AU"}, TestData.Cells(c.dgWinCCAudit, "AuditType"))
                   c.Tabcontrol1.SelectedTab = c.dcRuntime
                   ' The status label follows the selected tab: 10 records for all audits, then 4
                   ' for Runtime.
                   Assert.Equal("4 records", main.ToolStripStatusLabel2.Text)
               End Sub)
    End Sub

    <Fact>
    Public Sub MarksInTheFilterTreeChooseTheCategoriesQueried()
        Ui.Run(Sub()
                   Dim main As frmMain = Ui.StartMain()
                   OpenDatabase(main, "WinCC_Audit_Test")
                   Dim tree As TreeView = main.FilterCriteriaTreeViewUserControl1.treXml
                   ClickMark(main, "Configuration")
                   Dim configuration As TreeNode = tree.Nodes(0).Nodes(0)
                   ' Image indices are checked as raw values; clicking one node changes its
                   ' children and its parent as well.
                   Assert.Equal(0, configuration.ImageIndex)
                   Assert.All(configuration.Nodes.Cast(Of TreeNode)(), Sub(n) Assert.Equal(0, n.ImageIndex))
                   Assert.Equal(2, tree.Nodes(0).ImageIndex)
                   ClickMark(main, "Alarm Logging")
                   Assert.Equal(2, configuration.ImageIndex)
                   Assert.Equal("True", main.SelectedFilterList("2"))
                   Assert.Equal("False", main.SelectedFilterList("1"))
                   ' Of the three CS records, only record 2, from Alarm Logging, is expected back,
                   ' not records 1 (WinCC Explorer) or 3 (Tag Logging); the numbers are sorted as
                   ' strings, so "10" comes first.
                   main.mnuToolsQuery.PerformClick()
                   ' One call per marked category, merged in the order of the categories.
                   Assert.Equal({"10", "2", "4", "5", "6", "7", "8", "9"}, TestData.Cells(TestData.Child(main).dgAllAudits, "Nr").OrderBy(Function(n) n).ToArray())
                   ClickMark(main, "Filter Criteria")
                   Assert.Equal(1, tree.Nodes(0).ImageIndex)
                   ' A second click on the root leaves no filter at all, and the query then only
                   ' shows a message.
                   ClickMark(main, "Filter Criteria")
                   Assert.False(main.IsFilterSelected)
                   main.mnuToolsQuery.PerformClick()
                   Assert.Equal({"Keine Suchkriterien gewählt"}, Ui.Messages)
               End Sub)
    End Sub

    <Fact>
    Public Sub DateRangeLimitsTheRowsOfTheStoredProcedure()
        Ui.Run(Sub()
                   Dim main As frmMain = Ui.StartMain()
                   OpenDatabase(main, "WinCC_Audit_Test")
                   main.cboxDateTimeFilter.Checked = True
                   main.dtpFromDate.Value = New DateTime(2026, 12, 3)
                   ' Record 6 is stamped half a second into the To time's second.
                   main.dtpToDate.Value = New DateTime(2026, 12, 6, 10, 5, 0)
                   main.mnuToolsQuery.PerformClick()
                   ' Record n is stamped on December n at 10:(n-1), so record 3 is the first after
                   ' the From date and record 7 falls outside; results come newest first, and
                   ' record 6 is still included.
                   Assert.Equal({"6", "5", "4", "3"}, TestData.Cells(TestData.Child(main).dgAllAudits, "Nr"))
               End Sub)
    End Sub

    <Fact>
    Public Sub QueryBuilderTextRunsAsCustomQueryAndIsSavedAndOpenedAgain()
        ' Made outside Run, so the same path serves both the save step and the later open step.
        Dim queryFile As String = Path.Combine(TestData.NewFolder(), "cs.vqf")
        Ui.Run(Sub()
                   Dim main As frmMain = Ui.StartMain()
                   OpenDatabase(main, "WinCC_Audit_Test")
                   Dim c As frmWinCCAuditChild = TestData.Child(main)
                   c.Tabcontrol1.SelectedTab = c.dcCustom
                   TestData.BuildQuery(c, {}, "AuditType", "=", "CS")
                   ' With no fields checked the builder selects *; with fields, they are joined by
                   ' commas without spaces.
                   Assert.Equal("SELECT TOP 1000 * FROM WinCC_Audit_Trails WHERE AuditType = 'CS'", c.txtUserQuery.Text)
                   TestData.BuildQuery(c, {"Nr", "UserName"}, "AuditType", "=", "CS")
                   Assert.Equal("SELECT TOP 1000 Nr,UserName FROM WinCC_Audit_Trails WHERE AuditType = 'CS'", c.txtUserQuery.Text)
                   ' Scrolled to the right, the value box stays over its row's Value cell.
                   Dim scroll As ScrollBar = CType(GetType(ListView).GetField("h_scroll", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(c.lvWhere), ScrollBar)
                   scroll.Value = scroll.Maximum \ 2
                   c.lvWhere.Refresh()
                   Dim row As ListViewItem = c.lvWhere.Items(0)
                   Assert.True(row.Bounds.Left < 0)
                   ' lvWhere.Controls holds one operator box per row and then one value box per
                   ' row, so index Items.Count is the first row's value box, the same layout
                   ' BuildQuery relies on.
                   Assert.Equal(row.SubItems(2).Bounds.Left, c.lvWhere.Controls(c.lvWhere.Items.Count).Left)
                   c.ToolStripButton4.PerformClick()
                   ' Only records 1 to 3 are CS, and only the two chosen columns come back.
                   Assert.Equal({"1", "2", "3"}, TestData.Cells(c.dgCustom, "Nr"))
                   Assert.Equal(2, c.dgCustom.ColumnCount)
                   Ui.AnswerFileDialog(c.dlgSave, queryFile)
                   ' The save dialog's answer was registered just before, because this click opens
                   ' it modally.
                   c.ToolStripButton2.PerformClick()
                   c.ToolStripButton5.PerformClick()
                   ' ToolStripButton5 clears the grid, so the reopened query below cannot be
                   ' mistaken for the earlier result.
                   Assert.Null(c.dgCustom.DataSource)
                   c.txtUserQuery.Text = "UPDATE WinCC_Audit_Trails SET UserName = 'x'"
                   c.ToolStripButton4.PerformClick()
                   ' Messages was cleared when Run began, so this is the only message box shown in
                   ' the test.
                   Assert.Equal({"Invalid query"}, Ui.Messages)
                   Ui.AnswerFileDialog(c.dlgOpen, queryFile)
                   c.ToolStripButton1.PerformClick()
                   Assert.Equal("SELECT TOP 1000 Nr,UserName FROM WinCC_Audit_Trails WHERE AuditType = 'CS'", c.txtUserQuery.Text)
                   ' Only the file name is shown, without its folder.
                   Assert.Equal("cs.vqf", c.lblItemOpenedQuery.Text)
               End Sub)
    End Sub

    <Fact>
    Public Sub MissingReadOnlyUserIsMadeAgainForTheCustomQuery()
        Ui.Run(Sub()
                   Dim main As frmMain = Ui.StartMain()
                   OpenDatabase(main, "WinCC_Audit_NoUser")
                   Dim c As frmWinCCAuditChild = TestData.Child(main)
                   c.Tabcontrol1.SelectedTab = c.dcCustom
                   ' The NoUser database lacks the read-only user, yet no message is expected, and
                   ' the five newest records come back in descending order.
                   c.txtUserQuery.Text = "SELECT TOP 5 * FROM WinCC_Audit_Trails ORDER BY DateTime DESC"
                   c.ToolStripButton4.PerformClick()
                   Assert.Empty(Ui.Messages)
                   Assert.Equal({"10", "9", "8", "7", "6"}, TestData.Cells(c.dgCustom, "Nr"))
               End Sub)
    End Sub

    <Fact>
    Public Sub FailedLoginShowsTheServersMessage()
        Ui.Run(Sub()
                   Dim main As frmMain = Ui.StartMain()
                   OpenDatabase(main, "WinCC_Audit_Test", "nobody")
                   ' The server's own error text is passed through; the test still expects a
                   ' window, empty, after the failed login.
                   Assert.Contains(Ui.Messages, Function(m) m.Contains("Login failed for user 'nobody'."))
                   Assert.Equal(0, TestData.Child(main).dgAllAudits.RowCount)
               End Sub)
    End Sub

End Class
