Imports System.Globalization
Imports System.Text

''' <summary>
''' Flex audit files through the text driver and through ParseTextFile, and custom queries on them.
''' </summary>
<Collection("UI")>
Public Class FlexTests

    ''' <summary>
    ''' Five records, one a day from 1 December 2026 at 9:00, 12:00, ... in file order.
    ''' </summary>
    Private Shared ReadOnly Times As DateTime() = Enumerable.Range(0, 5).Select(Function(i) New DateTime(2026, 12, 1 + i, 9 + 3 * i, 0, 0)).ToArray()

    ''' <summary>
    ''' Stamp renders a time in invariant culture as month/day/year with a 12-hour clock, the form
    ''' the TimeStamp cells are compared in.
    ''' </summary>
    Private Shared Function Stamp(ByVal i As Integer) As String
        Return Times(i).ToString("M/d/yyyy h:mm:ss tt", CultureInfo.InvariantCulture)
    End Function

    <Fact>
    Public Sub SemicolonFileShowsTheNewestRowsWithinTheTopLimitWithoutChecksum()
        Dim file As String = TestData.WriteFlexFile("Audit.csv", ";", Encoding.UTF8, Times)
        Try
            ' QueryCount sets the TOP of the generated query. With 3 and ORDER BY TimeStamp DESC,
            ' only Times 4, 3 and 2 remain. Finally restores 1000, the value the custom query text
            ' elsewhere expects.
            AuditViewer.QueryCount = 3
            Ui.Run(Sub()
                       Dim main As frmMain = Ui.StartMain()
                       Dim c As frmWinCCAuditChild = TestData.OpenFlex(main, file, ";")
                       Assert.Empty(Ui.Messages)
                       Assert.Equal({Stamp(4), Stamp(3), Stamp(2)}, TestData.Cells(c.dgAllAudits, "TimeStamp"))
                       ' A flex file gets no checksum column shown and no filter criteria panel.
                       Assert.False(c.dgAllAudits.Columns("Checksum").Visible)
                       Assert.EndsWith("ORDER BY TimeStamp DESC", main.tslSQL.ToolTipText)
                       Assert.False(main.pnFilterCriteria.Visible)
                       ' The child has only the All and Custom tabs, in that order.
                       Assert.Equal({c.dcAllAudits, c.dcCustom}, c.Tabcontrol1.TabPages.Cast(Of TabPage)())
                   End Sub)
        Finally
            AuditViewer.QueryCount = 1000
        End Try
    End Sub

    <Fact>
    Public Sub CommaFileWithTheDateFilterOnShowsOnlyRowsInRange()
        Dim file As String = TestData.WriteFlexFile("Audit.csv", ",", Encoding.UTF8, Times)
        Ui.Run(Sub()
                   Dim main As frmMain = Ui.StartMain()
                   Dim c As frmWinCCAuditChild = TestData.OpenFlex(main, file, ",")
                   Assert.Equal(5, c.dgAllAudits.RowCount)
                   main.cboxDateTimeFilter.Checked = True
                   ' The range runs from Times(1) to Times(3) inclusive, so newest first it shows
                   ' Stamp 3, 2 and 1.
                   main.dtpFromDate.Value = Times(1)
                   main.dtpToDate.Value = Times(3)
                   main.mnuToolsQuery.PerformClick()
                   Assert.Equal({Stamp(3), Stamp(2), Stamp(1)}, TestData.Cells(c.dgAllAudits, "TimeStamp"))
               End Sub)
    End Sub

    <Fact>
    Public Sub FileNameWithADotIsQueriedThroughATempCopy()
        ' The extra dot in this file's name makes the query go against a copy named tmpAuditTrail_
        ' plus ChildNum with a .csv extension, as the SQL tooltip shows.
        Dim file As String = TestData.WriteFlexFile("Audit.v2.csv", ";", Encoding.UTF8, Times)
        Ui.Run(Sub()
                   Dim main As frmMain = Ui.StartMain()
                   Dim c As frmWinCCAuditChild = TestData.OpenFlex(main, file, ";")
                   Assert.Empty(Ui.Messages)
                   Assert.Contains("[tmpAuditTrail_" & AuditViewer.ChildNum & ".csv]", main.tslSQL.ToolTipText)
                   Assert.Equal({Stamp(4), Stamp(3), Stamp(2), Stamp(1), Stamp(0)}, TestData.Cells(c.dgAllAudits, "TimeStamp"))
                   c.Tabcontrol1.SelectedTab = c.dcCustom
                   ' The custom query on that copy also returns all five rows without any message.
                   c.ToolStripButton4.PerformClick()
                   Assert.Empty(Ui.Messages)
                   Assert.Equal(5, c.dgCustom.RowCount)
               End Sub)
    End Sub

    <Fact>
    Public Sub TabDelimitedUnicodeAndRecipeFilesAreParsed()
        Dim file As String = TestData.WriteFlexFile("Audit.txt", vbTab, Encoding.Unicode, Times)
        Dim recipe As String = Path.Combine(TestData.NewFolder(), "Recipe.txt")
        ' The recipe file is tab-separated UTF-16 with a header line and two data lines, each with
        ' a Checksum value last.
        IO.File.WriteAllLines(recipe, {"Name" & vbTab & "Value" & vbTab & "Unit" & vbTab & "Checksum", "Speed" & vbTab & "12" & vbTab & "rpm" & vbTab & "C1", "Heat" & vbTab & "80" & vbTab & "C" & vbTab & "C2"}, Encoding.Unicode)
        Ui.Run(Sub()
                   Dim main As frmMain = Ui.StartMain()
                   Dim c As frmWinCCAuditChild = TestData.OpenFlex(main, file, "Tab")
                   Assert.Equal({Stamp(4), Stamp(3), Stamp(2), Stamp(1), Stamp(0)}, TestData.Cells(c.dgAllAudits, "TimeStamp"))
                   ' This tab file has no Checksum column at all, and the Custom tab is left out.
                   Assert.False(c.dgAllAudits.Columns.Contains("Checksum"))
                   Assert.DoesNotContain(c.dcCustom, c.Tabcontrol1.TabPages.Cast(Of TabPage)())
                   ' With recipe:=True the headers are hidden and only the first three values of
                   ' each line appear. The first grid row is Heat, which is the second data line,
                   ' and the grid has two rows.
                   c = TestData.OpenFlex(main, recipe, "Tab", recipe:=True)
                   Assert.False(c.dgAllAudits.ColumnHeadersVisible)
                   Assert.Equal({"Heat", "80", "C"}, c.dgAllAudits.Rows(0).Cells.Cast(Of DataGridViewCell)().Select(Function(x) CStr(x.Value)).ToArray())
                   Assert.Equal(2, c.dgAllAudits.RowCount)
               End Sub)
    End Sub

    <Fact>
    Public Sub CustomQueriesRunThroughTheDriverAndItsErrorsLeaveTheWindowUsable()
        Dim file As String = TestData.WriteFlexFile("Audit.csv", ";", Encoding.UTF8, Times)
        Ui.Run(Sub()
                   Dim main As frmMain = Ui.StartMain()
                   Dim c As frmWinCCAuditChild = TestData.OpenFlex(main, file, ";")
                   c.Tabcontrol1.SelectedTab = c.dcCustom
                   ' Checksum is never offered among the WHERE columns.
                   Assert.DoesNotContain("Checksum", c.lvWhere.Items.Cast(Of ListViewItem)().Select(Function(i) i.Text))
                   ' BuildQuery picks the two columns and one condition. The generated text uses
                   ' TOP 1000 from the current QueryCount and quotes the value in single quotes.
                   TestData.BuildQuery(c, {"TimeStamp", "UserName"}, "UserName", "<>", "user0")
                   Assert.Equal("SELECT TOP 1000 TimeStamp,UserName FROM [Audit.csv] WHERE UserName <> 'user0'", c.txtUserQuery.Text)
                   c.ToolStripButton4.PerformClick()
                   Assert.Equal({"user1", "user2", "user3", "user4"}, TestData.Cells(c.dgCustom, "UserName"))
                   ' A statement other than SELECT is rejected with "Invalid query".
                   c.txtUserQuery.Text = "DROP TABLE [Audit.csv]"
                   c.ToolStripButton4.PerformClick()
                   Assert.Equal({"Invalid query"}, Ui.Messages)
                   ' An unknown column surfaces the driver's own error, and the window still runs
                   ' the next valid query.
                   c.txtUserQuery.Text = "SELECT TOP 5 Foo FROM [Audit.csv]"
                   c.ToolStripButton4.PerformClick()
                   Assert.Contains(Ui.Messages, Function(m) m.Contains("Unknown column 'Foo'"))
                   c.txtUserQuery.Text = "SELECT TOP 3 UserName FROM [Audit.csv] ORDER BY TimeStamp DESC"
                   c.ToolStripButton4.PerformClick()
                   Assert.Equal({"user4", "user3", "user2"}, TestData.Cells(c.dgCustom, "UserName"))
               End Sub)
    End Sub

End Class
