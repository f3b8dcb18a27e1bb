Imports System.Reflection

''' <summary>
''' Archive files, the date filter, clear, autosize, the column menu, export, print, change font
''' and the window layout.
''' </summary>
<Collection("UI")>
Public Class ArchiveTests

    <Fact>
    Public Sub SoundArchiveOpensWithGreenLightAndTabsFilterByAuditType()
        ' TestData.AuditRows supplies the rows. The first row's column 16 is edited before
        ' WriteArchive runs, so the archive is written from the edited row.
        Dim rows As List(Of String()) = TestData.AuditRows()
        ' A character of two bytes, which the checksum is made over.
        rows(0)(16) = "Prüfung"
        Dim archive As String = TestData.WriteArchive(rows)
        Ui.Run(Sub()
                   Dim main As frmMain = Ui.StartMain()
                   TestData.OpenArchive(main, archive)
                   Dim c As frmWinCCAuditChild = TestData.Child(main)
                   ' Opening raised no dialog message, so the integrity check accepted the archive
                   ' even with the two-byte character in it.
                   Assert.Empty(Ui.Messages)
                   ' All ten records land on the All tab, and the status bar counts the same ten.
                   Assert.Equal(10, c.dgAllAudits.RowCount)
                   Assert.Equal("10 records", main.ToolStripStatusLabel2.Text)
                   ' An archive shows the validity panel and hides the filter criteria panel.
                   Assert.True(main.pnDataValidityIndicator.Visible)
                   Assert.False(main.pnFilterCriteria.Visible)
                   ' The indicator picture is matched against ImageList1's first image by the
                   ' colour of a single sample pixel at (8,8), not by object identity.
                   Assert.Equal(CType(main.ImageList1.Images(0), Drawing.Bitmap).GetPixel(8, 8), CType(main.pboxIntgrityCheck.Image, Drawing.Bitmap).GetPixel(8, 8))
                   Assert.True(main.mnuFilePrint.Enabled)
                   Assert.True(main.tbPrintPreview.Enabled)
                   ' Each tab's grid keeps only its own audit types: Configuration gets the three
                   ' CS rows, and Runtime takes both the RT and the OA rows.
                   c.Tabcontrol1.SelectedTab = c.dcConfiguration
                   Assert.Equal({"CS", "CS", "CS"}, TestData.Cells(c.dgConfiguration, "AuditType"))
                   c.Tabcontrol1.SelectedTab = c.dcRuntime
                   Assert.Equal({"RT", "RT", "OA", "OA"}, TestData.Cells(c.dgRuntime, "AuditType"))
                   c.Tabcontrol1.SelectedTab = c.dcDocumentControl
                   Assert.Equal({"DC", "DC"}, TestData.Cells(c.dgDocumentControl, "AuditType"))
                   ' The status label follows the selected tab and counts only that tab's rows.
                   ' Going back to All shows the ten rows again.
                   Assert.Equal("2 records", main.ToolStripStatusLabel2.Text)
                   c.Tabcontrol1.SelectedTab = c.dcAllAudits
                   Assert.Equal(10, c.dgAllAudits.RowCount)
               End Sub)
    End Sub

    <Fact>
    Public Sub TamperedArchiveIsRefusedNamingItsFirstBadRecord()
        ' tamperedRecord:=3 makes WriteArchive spoil record 3 while the other records keep their
        ' written form.
        Dim archive As String = TestData.WriteArchive(TestData.AuditRows(), tamperedRecord:=3)
        Ui.Run(Sub()
                   Dim main As frmMain = Ui.StartMain()
                   TestData.OpenArchive(main, archive)
                   ' A refused archive opens no child window and raises exactly one message.
                   Assert.Empty(main.MdiChildren)
                   Assert.Single(Ui.Messages)
                   ' The space after the number keeps this check from also matching a message
                   ' about record 30 or 31.
                   Assert.Contains("record 3 ", Ui.Messages(0))
               End Sub)
    End Sub

    <Fact>
    Public Sub DatesPickedAfterSwitchingTheFilterOnLimitTheQuery()
        Dim archive As String = TestData.WriteArchive(TestData.AuditRows())
        Ui.Run(Sub()
                   Dim main As frmMain = Ui.StartMain()
                   TestData.OpenArchive(main, archive)
                   ' Checking the filter box enables the pickers and switches the box text to the
                   ' resource string cboxDateTimeFilter_on.Text.
                   main.cboxDateTimeFilter.Checked = True
                   Assert.True(main.dtpFromDate.Enabled)
                   Assert.Equal(New Resources.ResourceManager(GetType(frmMain)).GetString("cboxDateTimeFilter_on.Text"), main.cboxDateTimeFilter.Text)
                   main.dtpFromDate.Value = New DateTime(2026, 12, 3)
                   main.dtpToDate.Value = New DateTime(2026, 12, 6, 23, 0, 0)
                   ' Querying with the picked range keeps exactly the records numbered 3 to 6 of
                   ' the ten.
                   main.mnuToolsQuery.PerformClick()
                   Assert.Equal({"3", "4", "5", "6"}, TestData.Cells(TestData.Child(main).dgAllAudits, "Nr"))
                   ' Another window picks other dates and switches its filter off again: the first
                   ' keeps its own range when it is active again.
                   Dim first As frmWinCCAuditChild = TestData.Child(main)
                   ' A second child opens from the same archive. The main form's filter controls
                   ' are changed while it is active, and then the box is switched off again.
                   TestData.OpenArchive(main, archive)
                   main.cboxDateTimeFilter.Checked = True
                   main.dtpFromDate.Value = New DateTime(2026, 12, 8)
                   main.cboxDateTimeFilter.Checked = False
                   ' Activating the first child must restore the range stored for it, so the query
                   ' again gives records 3 to 6 despite the box having just been unchecked for the
                   ' other window.
                   first.Activate()
                   main.mnuToolsQuery.PerformClick()
                   Assert.Equal({"3", "4", "5", "6"}, TestData.Cells(first.dgAllAudits, "Nr"))
                   ' Switching the filter off while the first child is active and querying again
                   ' brings back all ten records.
                   main.cboxDateTimeFilter.Checked = False
                   main.mnuToolsQuery.PerformClick()
                   Assert.Equal(10, TestData.Child(main).dgAllAudits.RowCount)
               End Sub)
    End Sub

    <Fact>
    Public Sub ClearEmptiesTheGridsAndAutosizeFitsTheColumns()
        Dim archive As String = TestData.WriteArchive(TestData.AuditRows())
        Ui.Run(Sub()
                   Dim main As frmMain = Ui.StartMain()
                   TestData.OpenArchive(main, archive)
                   Dim c As frmWinCCAuditChild = TestData.Child(main)
                   ' Shrinking the column to 5 pixels first means a width above 30 afterwards can
                   ' only come from the autosize button.
                   c.dgAllAudits.Columns("UserName").Width = 5
                   Ui.Click(main.tbColumnAutosize)
                   Assert.True(c.dgAllAudits.Columns("UserName").Width > 30)
                   ' Clear does not just hide rows. The grid ends up with no rows and no
                   ' DataSource bound.
                   main.mnuToolsClear.PerformClick()
                   Assert.Equal(0, c.dgAllAudits.RowCount)
                   Assert.Null(c.dgAllAudits.DataSource)
               End Sub)
    End Sub

    <Fact>
    Public Sub ColumnMenuHidesAColumnAndTheFormatComesBackWithTheData()
        Dim archive As String = TestData.WriteArchive(TestData.AuditRows())
        Try
            Ui.Run(Sub()
                       Dim main As frmMain = Ui.StartMain()
                       TestData.OpenArchive(main, archive)
                       Dim c As frmWinCCAuditChild = TestData.Child(main)
                       ' OnMouseDown is protected, so reflection delivers a right click at a point
                       ' in the column header row, just past the row headers. That click is what
                       ' fills and attaches the column menu.
                       GetType(DataGridView).GetMethod("OnMouseDown", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(c.dgAllAudits, {New MouseEventArgs(MouseButtons.Right, 1, c.dgAllAudits.RowHeadersWidth + 10, c.dgAllAudits.ColumnHeadersHeight \ 2, 0)})
                       Dim items As List(Of ToolStripMenuItem) = c.ContextMenuColumns.Items.Cast(Of ToolStripMenuItem)().ToList()
                       ' The menu holds one entry for each of the 20 columns, and every entry
                       ' starts checked while all columns are visible.
                       Assert.Equal(20, items.Count)
                       Assert.All(items, Sub(i) Assert.True(i.Checked))
                       Assert.Same(c.ContextMenuColumns, c.dgAllAudits.ContextMenuStrip)
                       ' Clicking the PCName entry unchecks it and hides that column.
                       Ui.Click(items.First(Function(i) i.Text = "PCName"))
                       Assert.False(c.dgAllAudits.Columns("PCName").Visible)
                       c.dgAllAudits.Columns("UserName").Width = 77
                       ' The query rebinds the data. The hidden PCName column and the width of 77
                       ' set before it must both survive, so the stored format is applied again
                       ' after binding.
                       main.mnuToolsQuery.PerformClick()
                       Assert.False(c.dgAllAudits.Columns("PCName").Visible)
                       Assert.Equal(77, c.dgAllAudits.Columns("UserName").Width)
                       Assert.Empty(Ui.Messages)
                   End Sub)
        Finally
            ' The column format persists in AllAuditsColumnFormat. Clearing it in Finally stops
            ' later tests from starting with PCName hidden or a width of 77.
            AuditViewer.My.Settings.AllAuditsColumnFormat = Nothing
        End Try
    End Sub

    <Fact>
    Public Sub ExportWritesTheCurrentTabsRowsToAWorkbook()
        Dim archive As String = TestData.WriteArchive(TestData.AuditRows())
        ' The export is checked through this Book1.csv. Deleting it first keeps a file from an
        ' earlier run from passing the assertions below.
        Dim book As String = Path.Combine(Path.GetTempPath(), "excel-standin", "Book1.csv")
        File.Delete(book)
        Ui.Run(Sub()
                   Dim main As frmMain = Ui.StartMain()
                   TestData.OpenArchive(main, archive)
                   TestData.Child(main).Tabcontrol1.SelectedTab = TestData.Child(main).dcRuntime
                   ' Without the Excel.Application key under HKEY_CLASSES_ROOT, the export only
                   ' reports "Excel NOT Installed". Finally recreates the key so the second click
                   ' can export.
                   Microsoft.Win32.Registry.ClassesRoot.DeleteSubKeyTree("Excel.Application")
                   Try
                       Ui.Click(main.tbExportExcel)
                       Assert.Equal({"Excel NOT Installed"}, Ui.Messages)
                   Finally
                       Microsoft.Win32.Registry.ClassesRoot.CreateSubKey("Excel.Application").Close()
                   End Try
                   ' The messages are cleared so the following check sees only what the second
                   ' export raised.
                   Ui.Messages.Clear()
                   Ui.Click(main.tbExportExcel)
                   Assert.Empty(Ui.Messages)
               End Sub)
        ' Read after Ui.Run returns, the file holds a header starting with Nr,DateTime and only
        ' the Runtime tab's records 4 to 7, since Runtime was the selected tab.
        Dim lines As String() = File.ReadAllLines(book)
        Assert.StartsWith("Nr,DateTime,", lines(0))
        Assert.Equal({"4", "5", "6", "7"}, lines.Skip(1).Select(Function(l) l.Split(","c)(0)).ToArray())
    End Sub

    <Fact>
    Public Sub PrintAndPreviewPutTheTabOnSeveralPages()
        ' 120 rows are more than one page holds, so both print and preview must produce several
        ' pages.
        Dim archive As String = TestData.WriteArchive(TestData.AuditRows(120))
        ' cups-pdf writes the job into ~/PDF of the user who printed, named by the job's title.
        Dim pdfFolder As String = "/root/PDF"
        ' The reference time is set one second back, so a PDF stamped in the same second the test
        ' starts still counts as newer.
        Dim started As DateTime = DateTime.Now.AddSeconds(-1)
        Ui.Run(Sub()
                   Dim main As frmMain = Ui.StartMain()
                   TestData.OpenArchive(main, archive)
                   Dim c As frmWinCCAuditChild = TestData.Child(main)
                   Dim pages, rowsBefore As Integer
                   Dim overruns As New List(Of Integer)
                   ' Runs after the window's own PrintPage: the header and the rows it drew on
                   ' this page, one row height each, must end within the bottom margin.
                   AddHandler c.PrintDocument1.PrintPage, Sub(s, e)
                                                              pages += 1
                                                              ' The rows drawn on this page are rowPos minus
                                                              ' rowsBefore, plus one row for the header. For
                                                              ' example, with a top margin of 100, a row height of
                                                              ' 20 and 40 rows, 100 + 41 × 20 = 920 against a
                                                              ' bottom of 1000 gives an overrun of −80, which is
                                                              ' inside the margin.
                                                              Dim rowPos As Integer = CInt(PrintState(c, "nRowPos"))
                                                              overruns.Add(e.MarginBounds.Top + (rowPos - rowsBefore + 1) * CInt(PrintState(c, "nHeight")) - e.MarginBounds.Bottom)
                                                              ' rowsBefore carries the row position over to the
                                                              ' next page. It resets to 0 after the last page, so
                                                              ' the preview run counts from scratch.
                                                              rowsBefore = If(e.HasMorePages, rowPos, 0)
                                                          End Sub
                   ' Closing the print dialog without accepting must draw no page at all.
                   Ui.AnswerCommonDialog(Sub(d) d.Close())
                   main.mnuFilePrint.PerformClick()
                   Assert.Equal(0, pages)
                   ' Accepting the dialog prints, and the handler counts more than one page.
                   Ui.AnswerCommonDialog(Sub(d) d.AcceptButton.PerformClick())
                   main.mnuFilePrint.PerformClick()
                   Assert.True(pages > 1)
                   pages = 0
                   ' The preview dialog draws its pages while it is open. The answer therefore
                   ' waits until more than one page was counted before closing it.
                   Ui.Answer(Of PrintPreviewDialog)(Sub(d)
                                                        Ui.WaitFor(Function() pages > 1)
                                                        d.Close()
                                                    End Sub)
                   Ui.Click(main.tbPrintPreview)
                   Assert.True(pages > 1)
                   ' The overruns list gathers pages from both the printed and the previewed runs,
                   ' and each must end within the bottom margin.
                   Assert.All(overruns, Sub(o) Assert.True(o <= 0))
                   Assert.Empty(Ui.Messages)
               End Sub)
        ' The PDF appears only after the job is passed on, so WaitFor polls for a file in the
        ' output folder written after the test started.
        Assert.True(Ui.WaitFor(Function() Directory.Exists(pdfFolder) AndAlso Directory.GetFiles(pdfFolder, "*.pdf").Any(Function(f) File.GetLastWriteTime(f) > started)))
    End Sub

    ''' <summary>
    ''' PrintState reads a private instance field of the child by name through reflection. A name
    ''' that does not exist makes GetField return Nothing, and the GetValue call then throws.
    ''' </summary>
    Private Shared Function PrintState(ByVal c As frmWinCCAuditChild, ByVal name As String) As Object
        Return GetType(frmWinCCAuditChild).GetField(name, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(c)
    End Function

    <Fact>
    Public Sub ChangeFontAppliesTheChosenFontToTheCurrentGrid()
        Dim archive As String = TestData.WriteArchive(TestData.AuditRows())
        Ui.Run(Sub()
                   Dim main As frmMain = Ui.StartMain()
                   TestData.OpenArchive(main, archive)
                   ' The dialog is preset to 14-point monospace, so accepting it unchanged applies
                   ' that font.
                   main.FontDialog.Font = New Drawing.Font(Drawing.FontFamily.GenericMonospace, 14)
                   Ui.AnswerCommonDialog(Sub(d) d.AcceptButton.PerformClick())
                   main.mnuToolsChangeFont.PerformClick()
                   Dim c As frmWinCCAuditChild = TestData.Child(main)
                   ' The size is read from a cell's InheritedStyle, which is what the cell draws
                   ' with. The Configuration grid keeps its size, so only the current tab's grid
                   ' changes.
                   Assert.Equal(14, c.dgAllAudits.Rows(0).Cells(0).InheritedStyle.Font.Size)
                   Assert.NotEqual(14, c.dgConfiguration.Font.Size)
                   ' Another pick in the dialog must leave the first grid's font usable.
                   Ui.AnswerCommonDialog(Sub(d)
                                             ' underlinedCheckBox is a private field of
                                             ' FontDialog, reached by reflection to tick Underline
                                             ' in the shown dialog before accepting.
                                             CType(GetType(FontDialog).GetField("underlinedCheckBox", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(main.FontDialog), CheckBox).Checked = True
                                             d.AcceptButton.PerformClick()
                                         End Sub)
                   c.Tabcontrol1.SelectedTab = c.dcConfiguration
                   main.mnuToolsChangeFont.PerformClick()
                   ' The second change goes to the Configuration grid because that tab is now
                   ' selected.
                   Assert.True(c.dgConfiguration.Rows(0).Cells(0).InheritedStyle.Font.Underline)
                   ' A positive width from MeasureText shows the All grid's earlier font still
                   ' renders after the dialog produced another font.
                   Assert.True(TextRenderer.MeasureText("x", c.dgAllAudits.Rows(0).Cells(0).InheritedStyle.Font).Width > 0)
               End Sub)
    End Sub

    <Fact>
    Public Sub WindowMenuArrangesTheChildrenAndSidePanelsFollowTheActiveOne()
        Dim archive As String = TestData.WriteArchive(TestData.AuditRows())
        ' A tab-delimited UTF-16 flex file with two timestamps gives the two-row second window.
        Dim flex As String = TestData.WriteFlexFile("Audit.txt", vbTab, Text.Encoding.Unicode, {New DateTime(2026, 12, 1, 9, 0, 0), New DateTime(2026, 12, 2, 14, 5, 9)})
        Ui.Run(Sub()
                   Dim main As frmMain = Ui.StartMain()
                   TestData.OpenArchive(main, archive)
                   Dim archiveChild As frmWinCCAuditChild = TestData.Child(main)
                   Dim flexChild As frmWinCCAuditChild = TestData.OpenFlex(main, flex, "Tab")
                   Assert.Equal(2, flexChild.dgAllAudits.RowCount)
                   ' The side panels follow the active child: the flex window hides the date
                   ' filter panel, while the archive window shows it and the validity panel.
                   Assert.False(main.pnDateTimeFilter.Visible)
                   archiveChild.Activate()
                   Assert.True(main.pnDateTimeFilter.Visible)
                   Assert.True(main.pnDataValidityIndicator.Visible)
                   ' Tile vertical places the windows side by side with the same Top. Tile
                   ' horizontal stacks them with the same Left. Cascade offsets both coordinates.
                   main.mnuWindowTileVertical.PerformClick()
                   Assert.Equal(archiveChild.Top, flexChild.Top)
                   Assert.NotEqual(archiveChild.Left, flexChild.Left)
                   main.mnuWindowTileHorizontal.PerformClick()
                   Assert.Equal(archiveChild.Left, flexChild.Left)
                   Assert.NotEqual(archiveChild.Top, flexChild.Top)
                   main.mnuWindowCascade.PerformClick()
                   Assert.NotEqual(archiveChild.Left, flexChild.Left)
                   Assert.NotEqual(archiveChild.Top, flexChild.Top)
               End Sub)
    End Sub

End Class
