''' <summary>
''' Shows audit trail records in one MDI child window, read from a database through clsADO, from a
''' delimited text file ("flex" mode, read through ODBC or a text parser), or from an archive
''' through clsArchiveReader. Load sets up the tabs for the mode and fills the query-builder lists
''' with field names. QueryData then fills dsAllAudits and, for the database, four copies that each
''' tab filters by AuditType. The selected tab decides which grid the print, font, autosize and
''' Excel commands use. Column widths and visibility go to user settings, and some flex files are
''' queried through a per-window temp copy that is deleted on closing.
''' </summary>
Public Class frmWinCCAuditChild

    ''' <summary>
    ''' For flex windows an empty value means the file is read with ParseTextFile rather than ODBC,
    ''' and Load removes the Custom tab; for database windows it is handed to clsADO for the stored
    ''' procedure and the one-row column query.
    ''' </summary>
    Public ConnectionString As String
    ''' <summary>
    ''' Built in Load only when bFlexDirtyChars is True: the first 50 characters of
    ''' ConnectionString, then tmpUserFolderName and ";", so ODBC queries look in the temp folder
    ''' where the copy of the file lives.
    ''' </summary>
    Private tmpConnectionString As String

    ''' <summary>
    ''' Used by QueryCustomData for database windows only; flex windows run the Custom tab's query
    ''' through ConnectionString or tmpConnectionString.
    ''' </summary>
    Public CustomConnectionString As String
    Private tmpCustomConnectionString As String

    ''' <summary>
    ''' Set to True at the end of Load's list-building block, and set directly in archive mode,
    ''' where that block is skipped.
    ''' </summary>
    Private PopulateCustomData As Boolean
    Public IsFlex As Boolean
    ''' <summary>
    ''' True when the file name, less its last four characters, holds one of the characters
    ''' DetectDirtyChars looks for; every flex query then names tmpAuditTrail_&lt;myChildNum&gt;.csv
    ''' in tmpUserFolderName instead of the file itself.
    ''' </summary>
    Private bFlexDirtyChars As Boolean
    Public IsArchive As Boolean
    ''' <summary>
    ''' ConnectionFileName is the bare file name, used as the table in FROM [...] and as the temp
    ''' copy's source; ConnectionFilePathName is the full path handed to clsADO and opened to read
    ''' the header line.
    ''' </summary>
    Public ConnectionFileName As String
    Public ConnectionFilePathName As String

    ''' <summary>
    ''' The current user's application data folder, set in Load; temp copies are created and deleted
    ''' there.
    ''' </summary>
    Private tmpUserFolderName As String

    'DataSet objects for one data source
    Private dsAllAudits As DataSet
    ''' <summary>
    ''' dsAllAudits holds the query result for the All Audits tab. In database mode QueryData fills
    ''' the next four with copies of it, so each tab keeps its own DefaultView.RowFilter without
    ''' changing the others; dsCustom holds the Custom tab's result.
    ''' </summary>
    Private dsConfiguration As DataSet
    Private dsRuntime As DataSet
    Private dsDocumentControl As DataSet
    Private dsWinCCAudit As DataSet
    Private dsCustom As DataSet

    ''' <summary>
    ''' In database mode QueryData overwrites both with frmMain's date pickers before building the
    ''' filter; flex and archive queries use them as they were set.
    ''' </summary>
    Public FromDate As Date
    Public ToDate As Date
    Public DateFilter As Boolean
    Public IntegrityCheck As Boolean
    Public Delimiter As String 'like ; or ,
    ''' <summary>
    ''' Passed to ParseTextFile; when True, a flex query also hides dgCustom and the column headers
    ''' of dgAllAudits.
    ''' </summary>
    Public FlexRecipe As Boolean
    ''' <summary>
    ''' Set only by the archive branch of QueryData. While it is not Nothing, switching tabs rebinds
    ''' the selected grid to it with that tab's filter.
    ''' </summary>
    Private dtResults As DataTable

    ''' <summary>
    ''' The grid Print picked from the selected tab; BeginPrint, PrintPage and DrawFooter all read
    ''' it, so Print has to set it before the print document runs.
    ''' </summary>
    Private dg As DataGridView
    ''' <summary>
    ''' Copied from Main.ChildNum after Load increments it, and used in the window title and in the
    ''' temp file name tmpAuditTrail_&lt;n&gt;.csv, so each window has a file name of its own.
    ''' </summary>
    Private myChildNum As Integer
    ''' <summary>
    ''' Supplies the localized "records" word that DisplayRowCount appends to the count.
    ''' </summary>
    Private m_ResourceManager As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmWinCCAuditChild))

    'printer relevant parameters
    Dim oStringFormat As StringFormat
    ''' <summary>
    ''' Both are rebuilt in BeginPrint: the first places header and text cells at top left with an
    ''' ellipsis when cut; the second centres combo box text vertically on a single line.
    ''' </summary>
    Dim oStringFormatComboBox As StringFormat

    ''' <summary>
    ''' Off-screen controls reused for every button, check box and combo box cell: each is sized to
    ''' the cell and drawn to a bitmap, which is then drawn on the page.
    ''' </summary>
    Dim oButton As Button
    Dim oCheckbox As CheckBox
    Dim oComboBox As ComboBox

    ''' <summary>
    ''' Sum of the widths of the visible columns, taken in BeginPrint; page 1 uses it to scale each
    ''' column to the printable width.
    ''' </summary>
    Dim nTotalWidth As Short
    ''' <summary>
    ''' Index of the next grid row to print. It keeps its value between PrintPage calls, so a page
    ''' break resumes at the row that didn't fit; BeginPrint sets it back to 0.
    ''' </summary>
    Dim nRowPos As Short
    ''' <summary>
    ''' True at the start of each page until the header and column row are drawn, which then clears
    ''' it.
    ''' </summary>
    Dim NewPage As Boolean
    Dim nPageNo As Short
    Dim Header As String = ""
    Dim sUserName As String = ""
    Dim myPageSetUp As Boolean = False
    Dim oColumnLefts As New ArrayList()
    Dim oColumnWidths As New ArrayList()
    Dim oColumnTypes As New ArrayList()
    ''' <summary>
    ''' One height for the column row and every data row, set while page 1 measures the headers and
    ''' reused on later pages.
    ''' </summary>
    Dim nHeight As Short
    ''' <summary>
    ''' ClearData sets all five to False before each query.
    ''' </summary>
    Dim dgAllAuditsAutoSizeOneShot As Boolean
    Dim dgConfigurationAutoSizeOneShot As Boolean
    Dim dgRuntimeAutoSizeOneShot As Boolean
    Dim dgDocumentControlAutoSizeOneShot As Boolean
    Dim dgWinCCAuditAutoSizeOneShot As Boolean

    ''' <summary>
    ''' MdiChildren still counts this window while it closes, so a length of 1 means it is the last
    ''' child and the shared row count label is emptied. The temp copy is removed whatever the
    ''' count.
    ''' </summary>
    Private Sub frmWinCCAuditChild_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        If Me.ParentForm.MdiChildren.Length = 1 Then

            CType(Me.ParentForm, frmMain).ToolStripStatusLabel2.Text = ""

        End If

        DeleteTempCopy()

    End Sub

    ''' <summary>
    ''' Sets the window up before any query: numbers it, removes the tabs the mode doesn't use, sets
    ''' a default custom query and fills lvSelectFields and lvWhere with field names. Any error is
    ''' caught and shown with the full exception text.
    ''' </summary>
    Private Sub frmWinCCAuditChild_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim myCustomData As DataSet 'single Dataset
        Dim myColumn As DataColumn

        Try

            tmpUserFolderName = My.Computer.FileSystem.SpecialDirectories.CurrentUserApplicationData

            'determine ChildNum for custom queryfiles
            Main.ChildNum += 1
            ' Main.ChildNum is incremented once per window load here, so the first window gets 1
            ' and the second 2; the number keeps titles and temp file names apart.
            Me.myChildNum = Main.ChildNum
            Me.Text = "Audit View " & Me.myChildNum & " - " & Main.sDatabaseLocation

            If Me.IsArchive Then

                ' Archive windows have no Custom tab; the other five stay.
                Tabcontrol1.TabPages.Remove(Me.dcCustom)

                Dim oAr = New clsArchiveReader(Main.sDatabaseLocation)

                ' Items 0 to 19 of the archive reader become the field names in both lists. No
                ' operator or value controls are added to lvWhere in this branch.
                For i = 0 To 19

                    lvSelectFields.Items.Add(oAr.Item(i))
                    lvWhere.Items.Add(oAr.Item(i))

                Next

                dcAllAudits.Select()
                oAr = Nothing
                Me.PopulateCustomData = True

            Else

                If Me.IsFlex Then

                    ' The temp copy is only made when a connection string exists; windows without
                    ' one parse the file directly and never name it in a query.
                    If Len(Me.ConnectionString) > 0 Then

                        'check filename for dirty chars
                        Me.bFlexDirtyChars = DetectDirtyChars(Me.ConnectionFileName)

                        'create tempcopy
                        If Me.bFlexDirtyChars = True Then

                            ' sPath is ConnectionString from its 51st character up to, but not
                            ' including, its last one; joined with ConnectionFileName it names the
                            ' file to copy. A failed copy shows its message and Load goes on.
                            Dim sPath As String = Mid(Me.ConnectionString, 51, Len(Me.ConnectionString) - 51)
                            Try
                                CreateTempCopy(sPath & "\" & Me.ConnectionFileName)
                            Catch ex As Exception
                                MsgBox(ex.Message)
                            End Try
                            Me.tmpConnectionString = Microsoft.VisualBasic.Left(Me.ConnectionString, 50) & Me.tmpUserFolderName & ";"

                        End If

                    End If

                    ' Flex windows keep only All Audits and Custom, since QueryData binds the four
                    ' type-filtered grids in database mode only.
                    Tabcontrol1.TabPages.Remove(Me.dcConfiguration)
                    Tabcontrol1.TabPages.Remove(Me.dcRuntime)
                    Tabcontrol1.TabPages.Remove(Me.dcDocumentControl)
                    Tabcontrol1.TabPages.Remove(Me.dcWinCCAudit)

                    ' SetDelimiter writes the text format to the registry before the first ODBC
                    ' text query below reads the file.
                    SetDelimiter(Me.Delimiter)
                    ' The default custom query asks for one row more than Main.QueryCount: with a
                    ' count of 1000 it reads "SELECT TOP 1001 * FROM [name]".
                    Me.txtUserQuery.Text = "SELECT TOP " & Main.QueryCount + 1 & " * FROM [" & ConnectionFileName & "]"

                    ' With no connection string QueryCustomData has no ODBC source to run against,
                    ' so the Custom tab is removed.
                    If Me.ConnectionString = "" Then Tabcontrol1.TabPages.Remove(Me.dcCustom)

                Else

                    Me.txtUserQuery.Text = "SELECT TOP " & Main.QueryCount + 1 & " * FROM WinCC_Audit_Trails ORDER BY DateTime DESC"

                End If

                Dim db As New clsADO
                myColumn = New DataColumn()

                ' Only runs while PopulateCustomData is False. "[ALL Fields]" becomes item 0 of
                ' lvSelectFields, which RunQueryBuilder reads as "select every field"; the
                ' discovered column names follow it in both lists.
                If Me.PopulateCustomData = False Then

                    Me.lvSelectFields.Items.Add("[ALL Fields]")

                    If Me.IsFlex Then

                        ' SetDelimiter has a distinct registry format only for ";" and ","; a file
                        ' with any other delimiter is read with ParseTextFile.
                        If Delimiter <> ";" And Delimiter <> "," Then
                            myCustomData = db.ParseTextFile(Me.ConnectionFilePathName, Delimiter, Me.FlexRecipe)
                        Else
                            If bFlexDirtyChars = True Then
                                'create tempcopy
                                myCustomData = db.DataSetwithDataAdapterODBC(tmpConnectionString, "SELECT TOP " & Main.QueryCount + 1 & " * FROM [tmpAuditTrail_" & myChildNum & ".csv]", Me.ConnectionFilePathName)
                            Else
                                myCustomData = db.DataSetwithDataAdapterODBC(Me.ConnectionString, "SELECT TOP " & Main.QueryCount + 1 & " * FROM [" & ConnectionFileName & "]", Me.ConnectionFilePathName)
                            End If
                        End If

                    Else

                        ' One row is enough here: only the column names of the result are used.
                        myCustomData = db.DataSetwithDataAdapter(Me.ConnectionString, "SELECT TOP 1 * FROM WinCC_Audit_Trails")

                    End If

                    ' The discovery result is read from a table named "Results"; the Checksum
                    ' column is left out of both lists.
                    For Each myColumn In myCustomData.Tables("Results").Columns

                        If Not myColumn.Caption = "Checksum" Then

                            lvSelectFields.Items.Add(myColumn.Caption)
                            lvWhere.Items.Add(myColumn.Caption)

                        End If

                    Next

                    ' All operator panels are added to lvWhere.Controls before any value panel, in
                    ' item order. So Controls(k) holds item k's operator and Controls(k +
                    ' Items.Count) its value; with 5 items, item 2 uses Controls(2) and
                    ' Controls(7), which is how RunQueryBuilder finds them.
                    Dim lvItem As ListViewItem
                    For Each lvItem In Me.lvWhere.Items
                        Dim lvbp As New ListViewBoundPanel
                        Dim cmb As New ComboBox
                        cmb.DropDownStyle = ComboBoxStyle.DropDownList
                        ' Each item gets two empty subitems, at index 1 and 2, matching
                        ' CollumnNumber 1 here for the operator and 2 below for the value.
                        lvItem.SubItems.Add("")
                        cmb.Dock = DockStyle.Fill
                        ' DropDownList keeps the operator one of these six, or empty when none is
                        ' picked; RunQueryBuilder pastes that text straight into the WHERE clause.
                        cmb.Items.Add(">")
                        cmb.Items.Add("<")
                        cmb.Items.Add(">=")
                        cmb.Items.Add("<=")
                        cmb.Items.Add("=")
                        cmb.Items.Add("<>")
                        cmb.Name = "cb_" & lvItem.Text
                        lvWhere.Controls.Add(lvbp)
                        lvbp.Controls.Add(cmb)
                        lvbp.OwnerListItem = lvItem
                        lvbp.CollumnNumber = 1
                    Next

                    For Each lvItem In Me.lvWhere.Items
                        Dim lvbp As New ListViewBoundPanel
                        Dim txt As New TextBox
                        lvItem.SubItems.Add("")
                        txt.Dock = DockStyle.Fill
                        txt.Name = "txt_" & lvItem.Text
                        lvWhere.Controls.Add(lvbp)
                        lvbp.Controls.Add(txt)
                        lvbp.OwnerListItem = lvItem
                        lvbp.CollumnNumber = 2
                    Next

                    ' Columns are sized to their header text, not to the field names.
                    lvSelectFields.AutoResizeColumns(ColumnHeaderAutoResizeStyle.HeaderSize)
                    lvWhere.AutoResizeColumns(ColumnHeaderAutoResizeStyle.HeaderSize)
                    dcAllAudits.Select()

                    ' The lists keep the captions as strings, so the discovery data set is no
                    ' longer needed once they are filled.
                    myColumn.Dispose()
                    db = Nothing
                    myCustomData.Dispose()

                    Me.PopulateCustomData = True

                End If

            End If

        Catch ex As Exception

            MessageBox.Show("Failed in frmWinCCAuditChild_Load: " & ex.ToString())

        End Try

    End Sub

    ''' <summary>
    ''' Rebuilds the grids from this window's source: flex queries or parses the file, database
    ''' calls a stored procedure with frmMain's filter list, archive reads through clsArchiveReader.
    ''' The date filter, sort order and row limit come from this window's fields and
    ''' Main.QueryCount. Errors show a message box and leave the grids as ClearData left them.
    ''' </summary>
    Public Function QueryData() As Boolean

        Dim myFilterDatetimeTypeFrom As String = String.Empty
        Dim myFilterDatetimeTypeTo As String = String.Empty

        Dim db As clsADO
        Dim oAR As clsArchiveReader

        ' Only the object for this window's mode is created; each branch below uses just that one.
        If Me.IsArchive Then

            oAR = New clsArchiveReader(Me.ConnectionFileName)

        Else

            db = New clsADO

        End If

        'fill sqlcommand with desired query
        Dim sQueryString As String = ""
        Dim myFilterString As String = ""
        'datetime filter to sql query
        If Me.DateFilter Then

            ' Flex files compare TimeStamp against month/day/year text with a 12-hour clock and
            ' AM/PM; the database filter uses year-month-day with a 24-hour clock and
            ' milliseconds.
            If Me.IsFlex Then

                myFilterString = "TimeStamp >='" & Format(Me.FromDate, "M/d/yyyy h:mm:ss tt") & "' AND TimeStamp <='" & Format(Me.ToDate, "M/d/yyyy h:mm:ss tt") & "'"

            Else

                ' The pickers on frmMain win over whatever FromDate and ToDate held.
                Me.FromDate = My.Forms.frmMain.dtpFromDate.Value
                Me.ToDate = My.Forms.frmMain.dtpToDate.Value

                ' With To at 10:15:30 the upper bound becomes "10:15:30.999", so rows anywhere
                ' inside that last second still match; the lower bound starts at ".000".
                myFilterString = "DateTime >='" & Format(Me.FromDate, "yyyy-MM-dd HH:mm:ss") & ".000' AND DateTime <='" & Format(Me.ToDate, "yyyy-MM-dd HH:mm:ss") & ".999'"

                'used for stored procedures only
                myFilterDatetimeTypeFrom = Format(Me.FromDate, "yyyy-MM-dd HH:mm:ss") & ".000"
                ' The stored procedure gets the same bounds, .000 and .999.
                myFilterDatetimeTypeTo = Format(Me.ToDate, "yyyy-MM-dd HH:mm:ss") & ".999"

            End If

        Else

            ' The stored procedure receives the text "False" for both bounds when no date filter
            ' is set, along with the DateFilter flag itself.
            myFilterDatetimeTypeFrom = "False"
            myFilterDatetimeTypeTo = "False"

        End If

        ' Database queries always sort by DateTime descending; flex files sort by whichever time
        ' column their header line names.
        Dim sOrderBy As String = ""

        If Me.IsFlex Then

            Dim sHeaderLine As String = ""

            Dim tmpFileName As String = ""

            ' The header is read from the file the query will actually run on, the temp copy when
            ' the name has one of the flagged characters.
            If Me.bFlexDirtyChars = False Then
                tmpFileName = Me.ConnectionFilePathName
            Else
                tmpFileName = Me.tmpUserFolderName & "\" & "tmpAuditTrail_" & Me.myChildNum & ".csv"
            End If

            Try
                Dim sr As IO.StreamReader
                ' A .csv name is read with the default reader encoding, and anything else as
                ' UTF-16 (Encoding.Unicode). The header is read from the file the query runs on:
                ' the file itself or its temp copy. A failure is swallowed.
                If Microsoft.VisualBasic.Right(tmpFileName, 4) = ".csv" Then
                    sr = My.Computer.FileSystem.OpenTextFileReader(tmpFileName)
                Else
                    sr = My.Computer.FileSystem.OpenTextFileReader(tmpFileName, System.Text.Encoding.Unicode)
                End If
                sHeaderLine = sr.ReadLine
                sr.Close()
            Catch ex As Exception
            End Try

            ' TimeStamp is checked first, so a header with both columns sorts by it. A header with
            ' neither, or an unreadable file that leaves sHeaderLine empty, gives no ORDER BY.
            If sHeaderLine.Contains("TimeStamp") Then

                sOrderBy = " ORDER BY TimeStamp DESC"

            ElseIf sHeaderLine.Contains("TimeString") Then

                sOrderBy = " ORDER BY TimeString DESC"

            End If

        Else

            sOrderBy = " ORDER BY DateTime DESC"

        End If

        ' Unbinding first means a query that fails leaves empty grids instead of the previous
        ' result.
        Call ClearData()
        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor

        Try

            If Me.IsFlex Then

                SetDelimiter(Me.Delimiter)

                'Check filename for dirty chars an create temp copy
                If Me.bFlexDirtyChars = False Then
                    ' Built in order TOP, WHERE and ORDER BY; with a count of 1000 and a date
                    ' filter it reads "SELECT TOP 1001 * FROM [name] WHERE TimeStamp >= ... ORDER
                    ' BY TimeStamp DESC".
                    sQueryString = "SELECT TOP " & Main.QueryCount + 1 & " * FROM [" & Me.ConnectionFileName & "]"
                Else
                    sQueryString = "SELECT TOP " & Main.QueryCount + 1 & " * FROM [tmpAuditTrail_" & myChildNum & ".csv]"
                End If

                'datetime filter to sql query
                If Me.DateFilter Then

                    sQueryString = sQueryString & " WHERE " & myFilterString

                End If

                'order by 
                sQueryString = sQueryString & sOrderBy

                ' Without a connection string the file goes to ParseTextFile, which is not given
                ' sQueryString, so the TOP, date filter and ORDER BY built above don't apply to
                ' it.
                If Not Me.ConnectionString = "" Then

                    If Me.bFlexDirtyChars = False Then
                        Me.dsAllAudits = db.DataSetwithDataAdapterODBC(Me.ConnectionString, sQueryString, Me.ConnectionFilePathName)
                    Else
                        Me.dsAllAudits = db.DataSetwithDataAdapterODBC(Me.tmpConnectionString, sQueryString, Me.ConnectionFilePathName)
                    End If

                Else

                    Me.dsAllAudits = db.ParseTextFile(Me.ConnectionFilePathName, Me.Delimiter, Me.FlexRecipe)

                End If

                If Me.dsAllAudits IsNot Nothing Then

                    Me.dgAllAudits.DataSource = Me.dsAllAudits.Tables("Results")

                    'a loop to look for the checksum column that got automatically generated from clq
                    For Each myDgc As DataGridViewTextBoxColumn In Me.dgAllAudits.Columns
                        If myDgc.Name = "Checksum" Then
                            'gotcha
                            Me.dgAllAudits.Columns("Checksum").Visible = False
                            If Me.dgAllAudits.Columns.Count > myDgc.Index + 1 Then
                                Me.dgAllAudits.Columns(myDgc.Index + 1).Visible = False 'this is the column with the information on the checksum integrity test
                            End If

                        End If
                    Next

                    'no rebulidCustom needed
                    'Don't show custom tab
                    If Me.FlexRecipe = True Then
                        Me.dgCustom.Visible = False
                        Me.dgAllAudits.ColumnHeadersVisible = False
                    End If

                End If

            ElseIf Not Me.IsArchive Then

                ' With no SelectedFilterList on frmMain nothing is bound, and the grids stay as
                ' ClearData left them.
                dsAllAudits = New DataSet

                If My.Forms.frmMain.SelectedFilterList IsNot Nothing Then

                    If My.Forms.frmMain.IsFilterSelected = True Then

                        Dim myResultTable As DataTable = db.GetDataFromStoredProcedure(Me.ConnectionString, My.Forms.frmMain.SelectedFilterList, Me.DateFilter, myFilterDatetimeTypeFrom, myFilterDatetimeTypeTo)

                        ' Below 5000 the table is cut from the end down to QueryCount rows: 1200
                        ' rows with a count of 1000 lose the last 200. At 5000 or more every
                        ' returned row is kept. An error while cutting or adding is swallowed.
                        If Main.QueryCount >= 5000 Then

                            dsAllAudits.Tables.Add(myResultTable)

                        Else

                            Try

                                If myResultTable.Rows.Count > Main.QueryCount Then

                                    While myResultTable.Rows.Count > Main.QueryCount

                                        myResultTable.Rows.RemoveAt(myResultTable.Rows.Count - 1)

                                    End While

                                End If

                                dsAllAudits.Tables.Add(myResultTable)

                            Catch ex As Exception


                            End Try

                        End If

                        ' Copies are taken after the cut, so every tab sees the same rows; each
                        ' copy has its own table and DefaultView, so the filters below don't
                        ' affect each other.
                        Me.dsConfiguration = Me.dsAllAudits.Copy
                        Me.dsRuntime = Me.dsAllAudits.Copy
                        Me.dsDocumentControl = Me.dsAllAudits.Copy
                        Me.dsWinCCAudit = Me.dsAllAudits.Copy

                        If dsAllAudits IsNot Nothing Then
                            Me.dgAllAudits.DataSource = Me.dsAllAudits.Tables("Results")
                        End If

                        If Me.dsConfiguration IsNot Nothing Then
                            ' Configuration shows CS rows, Runtime shows RT and OA, Document
                            ' Control shows DC, and the audit tab shows AU; All Audits stays
                            ' unfiltered.
                            Me.dsConfiguration.Tables("Results").DefaultView.RowFilter = "AuditType = 'CS'"
                            Me.dgConfiguration.DataSource = Me.dsConfiguration.Tables("Results")
                        End If

                        If Me.dsRuntime IsNot Nothing Then
                            Me.dsRuntime.Tables("Results").DefaultView.RowFilter = "AuditType = 'RT' OR AuditType = 'OA'"
                            Me.dgRuntime.DataSource = Me.dsRuntime.Tables("Results")
                        End If

                        If Me.dsDocumentControl IsNot Nothing Then
                            Me.dsDocumentControl.Tables("Results").DefaultView.RowFilter = "AuditType = 'DC'"
                            Me.dgDocumentControl.DataSource = Me.dsDocumentControl.Tables("Results")
                        End If

                        If Me.dsWinCCAudit IsNot Nothing Then
                            Me.dsWinCCAudit.Tables("Results").DefaultView.RowFilter = "AuditType = 'AU'"
                            Me.dgWinCCAudit.DataSource = Me.dsWinCCAudit.Tables("Results")
                        End If

                    Else

                        ' A filter list exists but nothing in it is selected, so no stored
                        ' procedure is called.
                        MsgBox("Keine Suchkriterien gewählt")

                    End If

                End If

            Else

                ' Archive results are bound to dgAllAudits only; the other tabs get dtResults,
                ' with their filter, when selected.
                Me.dtResults = Nothing
                Me.dsAllAudits = New DataSet

                If Me.DateFilter Then

                    Me.dtResults = oAR.ReadData(True, Me.FromDate, Me.ToDate)

                Else

                    Me.dtResults = oAR.ReadData(False)

                End If

                If Me.dtResults IsNot Nothing Then

                    Me.dtResults.TableName = "results"
                    Me.dsAllAudits.Tables.Add(Me.dtResults) 'dtResults
                    Me.dgAllAudits.DataSource = Me.dsAllAudits.Tables("results")

                End If

            End If

            ' The tooltip shows sQueryString, which only the flex branch builds; in the other
            ' modes it is set to an empty string.
            Call DisplayRowCount()
            db = Nothing

            My.Forms.frmMain.tslSQL.ToolTipText = sQueryString

        Catch ex As Exception

            MessageBox.Show(ex.Message, "Error in QueryData", MessageBoxButtons.OK, MessageBoxIcon.Error)
            db = Nothing
            oAR = Nothing

        End Try

    End Function

    ''' <summary>
    ''' Unbinds all six grids and clears the one-shot flags. For the five handled grids, unbinding
    ''' raises DataSourceChanged, which refreshes the row count and, outside flex mode, reapplies
    ''' the saved column formats.
    ''' </summary>
    Public Function ClearData() As Boolean

        Me.dgAllAudits.DataSource = Nothing
        Me.dgConfiguration.DataSource = Nothing
        Me.dgRuntime.DataSource = Nothing
        Me.dgDocumentControl.DataSource = Nothing
        Me.dgWinCCAudit.DataSource = Nothing
        Me.dgCustom.DataSource = Nothing

        Me.dgAllAuditsAutoSizeOneShot = False
        Me.dgConfigurationAutoSizeOneShot = False
        Me.dgRuntimeAutoSizeOneShot = False
        Me.dgDocumentControlAutoSizeOneShot = False
        Me.dgWinCCAuditAutoSizeOneShot = False

    End Function

    ''' <summary>
    ''' Preview opens a 600 by 400 window centred on the primary screen: on a 1920 by 1080 screen
    ''' Left is 660 and Top 340. Printing runs only when the print dialog returns OK.
    ''' </summary>
    Public Function PrintOrPreviewReport(ByVal preview As Boolean) As Boolean

        If preview Then

            With Me.PrintPreviewDialog1

                .Document = Me.PrintDocument1
                .Size = New System.Drawing.Size(600, 400)
                .Top = (System.Windows.Forms.Screen.PrimaryScreen.Bounds.Height - 400) \ 2
                .Left = (System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width - 600) \ 2
                .ShowDialog()

            End With

        Else

            With Me.PrintDialog1

                .Document = Me.PrintDocument1
                If .ShowDialog() = DialogResult.OK Then
                    Me.PrintDocument1.Print()
                End If

            End With

        End If

    End Function

    ''' <summary>
    ''' Runs before every print or preview, so each starts on page 1 at row 0 with empty column
    ''' lists, filled again on page 1.
    ''' </summary>
    Private Sub PrintDocument1_BeginPrint(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintEventArgs) Handles PrintDocument1.BeginPrint

        oStringFormat = New StringFormat()
        oStringFormat.Alignment = StringAlignment.Near
        oStringFormat.LineAlignment = StringAlignment.Near
        oStringFormat.Trimming = StringTrimming.EllipsisCharacter

        oStringFormatComboBox = New StringFormat()
        oStringFormatComboBox.LineAlignment = StringAlignment.Center
        oStringFormatComboBox.FormatFlags = StringFormatFlags.NoWrap
        oStringFormatComboBox.Trimming = StringTrimming.EllipsisCharacter

        oButton = New Button()
        oCheckbox = New CheckBox()
        oComboBox = New ComboBox()

        oColumnLefts.Clear()
        oColumnWidths.Clear()
        oColumnTypes.Clear()
        nHeight = 0

        nTotalWidth = 0

        ' Hidden columns add nothing, so the scaling on page 1 spreads only the visible columns
        ' over the page.
        For Each oColumn As DataGridViewColumn In Me.dg.Columns

            If oColumn.Visible Then nTotalWidth += oColumn.Width

        Next

        nPageNo = 1
        NewPage = True
        nRowPos = 0

    End Sub

    ''' <summary>
    ''' Called once per page until HasMorePages is False. Page 1 works out each column's left edge,
    ''' width and type; every page then draws the header and column row and prints rows from nRowPos
    ''' until the next one would cross the bottom margin.
    ''' </summary>
    Private Sub PrintDocument1_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument1.PrintPage

        Dim oColumnDG As DataGridViewColumn
        Dim oRow As DataGridViewRow
        Dim oCell As DataGridViewCell
        Dim nWidth, i, nTopOffset, nLeftOffset, nRowsPerPage As Short
        Dim oButtonImage As Bitmap
        Dim oCheckBoxBitMap As Bitmap
        Dim oCheckBoxGraphic As Graphics
        Dim oComboBoxImage As Bitmap

        nTopOffset = e.MarginBounds.Top
        nLeftOffset = e.MarginBounds.Left

        If nPageNo = 1 Then

            For Each oColumnDG In Me.dg.Columns

                If oColumnDG.Visible Then

                    ' The expression reduces to the column width times the printable width divided
                    ' by nTotalWidth. With widths 100, 200 and 100 (total 400) and 800 printable
                    ' units the columns get 200, 400 and 200, so they fill the margins exactly.
                    nWidth = CType(Math.Floor(oColumnDG.Width / nTotalWidth * nTotalWidth * (e.MarginBounds.Width / nTotalWidth)), Short)
                    ' Overwritten for each visible column, so the row height ends as the last
                    ' visible header's measured height plus 18.
                    nHeight = e.Graphics.MeasureString(oColumnDG.HeaderText, oColumnDG.HeaderCell.InheritedStyle.Font, nWidth).Height + 18

                    oColumnLefts.Add(nLeftOffset)
                    oColumnWidths.Add(nWidth)
                    oColumnTypes.Add(oColumnDG.GetType)
                    nLeftOffset += nWidth

                End If

            Next

        End If

        While nRowPos < Me.dg.Rows.Count

            oRow = Me.dg.Rows(nRowPos)

            ' A row that would cross the bottom margin is not printed on this page. nRowPos is
            ' left unchanged, so the same row becomes the first row under the header on the next
            ' page. nTopOffset is still the top of the row above or of the header, so the row to
            ' draw ends two heights below it.
            If nTopOffset + 2 * nHeight > e.MarginBounds.Height + e.MarginBounds.Top Then

                Call DrawFooter(e, nRowsPerPage)
                NewPage = True
                nPageNo += 1
                e.HasMorePages = True
                Return

            Else

                ' The header text sits above the top margin with its bottom 13 units above it; the
                ' column row starts at the margin, and the first data row one nHeight lower.
                If NewPage Then

                    ' Draw Header
                    e.Graphics.DrawString(Me.Header, New Font(Me.dg.Font, FontStyle.Bold), Brushes.Black, e.MarginBounds.Left, e.MarginBounds.Top - e.Graphics.MeasureString(Me.Header, New Font(Me.dg.Font, FontStyle.Bold), e.MarginBounds.Width).Height - 13)

                    ' Draw Columns
                    nTopOffset = e.MarginBounds.Top
                    i = 0

                    For Each oColumnDG In Me.dg.Columns

                        If oColumnDG.Visible Then

                            ' i counts visible columns only, matching the order in which page 1
                            ' filled oColumnLefts, oColumnWidths and oColumnTypes.
                            e.Graphics.FillRectangle(New SolidBrush(Drawing.Color.LightGray), New Rectangle(oColumnLefts(i), nTopOffset, oColumnWidths(i), nHeight))
                            e.Graphics.DrawRectangle(Pens.Black, New Rectangle(oColumnLefts(i), nTopOffset, oColumnWidths(i), nHeight))
                            e.Graphics.DrawString(oColumnDG.HeaderText, oColumnDG.HeaderCell.InheritedStyle.Font, New SolidBrush(oColumnDG.HeaderCell.InheritedStyle.ForeColor), New RectangleF(oColumnLefts(i), nTopOffset, oColumnWidths(i), nHeight), oStringFormat)
                            i += 1

                        End If

                    Next

                    NewPage = False

                End If

                ' The row is drawn one height below the row or column row above it.
                nTopOffset += nHeight
                i = 0

                ' Cells of hidden columns are skipped, so i stays in step with the visible-column
                ' lists; a visible cell whose type matches none of the cases below gets only its
                ' border.
                For Each oCell In oRow.Cells

                    If oCell.Visible Then

                        ' Text and link cells print Value.ToString with the cell's inherited font
                        ' and colour, clipped to the cell with an ellipsis.
                        If oColumnTypes(i) Is GetType(DataGridViewTextBoxColumn) OrElse oColumnTypes(i) Is GetType(DataGridViewLinkColumn) Then

                            Using oBrush As New SolidBrush(oCell.InheritedStyle.ForeColor)
                                e.Graphics.DrawString(oCell.Value.ToString, oCell.InheritedStyle.Font, oBrush, New RectangleF(oColumnLefts(i), nTopOffset, oColumnWidths(i), nHeight), oStringFormat)
                            End Using

                        ElseIf oColumnTypes(i) Is GetType(DataGridViewButtonColumn) Then

                            ' The shared off-screen Button takes the cell's text and size, is
                            ' drawn to a bitmap, and the bitmap goes on the page.
                            oButton.Text = oCell.Value.ToString
                            oButton.Size = New Size(oColumnWidths(i), nHeight)
                            oButtonImage = New Bitmap(oButton.Width, oButton.Height)
                            oButton.DrawToBitmap(oButtonImage, New Rectangle(0, 0, oButtonImage.Width, oButtonImage.Height))
                            e.Graphics.DrawImage(oButtonImage, New Point(oColumnLefts(i), nTopOffset))

                        ElseIf oColumnTypes(i) Is GetType(DataGridViewCheckBoxColumn) Then

                            ' A 14 by 14 check box is centred in a white bitmap of the cell's
                            ' size: a 200 by 30 cell puts it at 93, 8.
                            oCheckbox.Size = New Size(14, 14)
                            oCheckbox.Checked = CType(oCell.Value, Boolean)
                            oCheckBoxBitMap = New Bitmap(oColumnWidths(i), nHeight)
                            oCheckBoxGraphic = Graphics.FromImage(oCheckBoxBitMap)
                            oCheckBoxGraphic.FillRectangle(Brushes.White, New Rectangle(0, 0, oCheckBoxBitMap.Width, oCheckBoxBitMap.Height))
                            oCheckbox.DrawToBitmap(oCheckBoxBitMap, New Rectangle(CType((oCheckBoxBitMap.Width - oCheckbox.Width) / 2, Int32), CType((oCheckBoxBitMap.Height - oCheckbox.Height) / 2, Int32), oCheckbox.Width, oCheckbox.Height))
                            e.Graphics.DrawImage(oCheckBoxBitMap, New Point(oColumnLefts(i), nTopOffset))

                        ElseIf oColumnTypes(i) Is GetType(DataGridViewComboBoxColumn) Then

                            ' The combo box is drawn empty; its text is then drawn over it,
                            ' starting 1 unit in and ending 16 units short of the right edge.
                            oComboBox.Size = New Size(oColumnWidths(i), nHeight)
                            oComboBoxImage = New Bitmap(oComboBox.Width, oComboBox.Height)
                            oComboBox.DrawToBitmap(oComboBoxImage, New Rectangle(0, 0, oComboBoxImage.Width, oComboBoxImage.Height))
                            e.Graphics.DrawImage(oComboBoxImage, New Point(oColumnLefts(i), nTopOffset))
                            e.Graphics.DrawString(oCell.Value.ToString, oCell.InheritedStyle.Font, New SolidBrush(oCell.InheritedStyle.ForeColor), New RectangleF(oColumnLefts(i) + 1, nTopOffset, oColumnWidths(i) - 16, nHeight), oStringFormatComboBox)

                        ElseIf oColumnTypes(i) Is GetType(DataGridViewImageColumn) Then

                            ' The image keeps its own size and is centred: a 16 by 16 image in a
                            ' 200 by 30 cell starts 92 units right and 7 down.
                            Dim oRect As Rectangle = New Rectangle(oColumnLefts(i), nTopOffset, oColumnWidths(i), nHeight)
                            Dim oCellSize As Size = CType(oCell.Value, Image).Size
                            e.Graphics.DrawImage(oCell.Value, New Rectangle(oColumnLefts(i) + CInt((oRect.Width - oCellSize.Width) / 2), nTopOffset + CInt((oRect.Height - oCellSize.Height) / 2), CType(oCell.Value, Image).Width, CType(oCell.Value, Image).Height))
                        End If

                        ' Every printed cell gets a black border, whatever its type.
                        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(oColumnLefts(i), nTopOffset, oColumnWidths(i), nHeight))
                        i += 1

                    End If

                Next

            End If

            ' Only drawn rows get here; the row that didn't fit left through Return above without
            ' moving nRowPos.
            nRowPos += 1
            nRowsPerPage += 1

        End While

        ' All rows are printed, so this is the last page.
        Call DrawFooter(e, nRowsPerPage)
        e.HasMorePages = False

    End Sub

    ''' <summary>
    ''' The date and time go at the left and the user name at the right, 7 units below the bottom
    ''' margin; the page number is centred 31 units below it.
    ''' </summary>
    Private Sub DrawFooter(ByVal e As System.Drawing.Printing.PrintPageEventArgs, ByVal RowsPerPage As Integer)

        Dim sPageNo As String = "Page " & Me.nPageNo.ToString

        ' Right Align - User Name
        e.Graphics.DrawString(Me.sUserName, Me.dg.Font, Brushes.Black, e.MarginBounds.Left + (e.MarginBounds.Width - e.Graphics.MeasureString(Me.sUserName, Me.dg.Font, e.MarginBounds.Width).Width), e.MarginBounds.Top + e.MarginBounds.Height + 7)

        ' Left Align - Date/Time
        e.Graphics.DrawString(Now.ToLongDateString & " " & Now.ToShortTimeString, Me.dg.Font, Brushes.Black, e.MarginBounds.Left, e.MarginBounds.Top + e.MarginBounds.Height + 7)

        ' Center  - Page No. Info
        e.Graphics.DrawString(sPageNo, Me.dg.Font, Brushes.Black, e.MarginBounds.Left + (e.MarginBounds.Width - e.Graphics.MeasureString(sPageNo, Me.dg.Font, e.MarginBounds.Width).Width) / 2, e.MarginBounds.Top + e.MarginBounds.Height + 31)

    End Sub

    ''' <summary>
    ''' Settings chosen here are kept on PrintDocument1, which both print and preview use, so later
    ''' pages get the new margins and MarginBounds.
    ''' </summary>
    Public Function PrinterSetup() As Boolean

        With Me.PageSetupDialog1

            .Document = Me.PrintDocument1
            .ShowDialog()

        End With

    End Function

    ''' <summary>
    ''' The grid to print follows the selected tab's Name; a tab name with no case leaves dg as it
    ''' was.
    ''' </summary>
    Public Function Print(ByVal preview As Boolean) As Boolean

        Try

            'retrieve DataGridView object on current ChildFrame
            Select Case Me.Tabcontrol1.SelectedTab.Name

                Case "dcAllAudits"

                    dg = Me.dgAllAudits

                Case "dcConfiguration"

                    dg = Me.dgConfiguration

                Case "dcRuntime"

                    dg = Me.dgRuntime

                Case "dcDocumentControl"

                    dg = Me.dgDocumentControl

                Case "dcWinCCAudit"

                    dg = Me.dgWinCCAudit

                Case "dcCustom"

                    dg = Me.dgCustom

            End Select

            Me.PrintOrPreviewReport(preview)

        Catch ex As Exception

            MessageBox.Show(ex.Message, "Error in Print", MessageBoxButtons.OK, MessageBoxIcon.Error)

        End Try

    End Function

    ''' <summary>
    ''' Only the grid on the selected tab changes. Printing reads fonts through InheritedStyle, so a
    ''' printout of this grid follows the new font too.
    ''' </summary>
    Public Function SetFont(ByVal newfont As FontDialog) As Boolean
        'apply selected font
        Try
            ' A copy, since Mono's FontDialog disposes the font it handed out once another is picked in it.
            Dim chosenFont As Font = New Font(newfont.Font, newfont.Font.Style)
            Select Case Me.Tabcontrol1.SelectedTab.Name

                Case "dcAllAudits"

                    Me.dgAllAudits.Font = chosenFont
                    Me.dgAllAudits.DefaultCellStyle.Font = chosenFont

                Case "dcConfiguration"

                    Me.dgConfiguration.Font = chosenFont
                    Me.dgConfiguration.DefaultCellStyle.Font = chosenFont

                Case "dcRuntime"

                    Me.dgRuntime.Font = chosenFont
                    Me.dgRuntime.DefaultCellStyle.Font = chosenFont

                Case "dcDocumentControl"

                    Me.dgDocumentControl.Font = chosenFont
                    Me.dgDocumentControl.DefaultCellStyle.Font = chosenFont

                Case "dcWinCCAudit"

                    Me.dgWinCCAudit.Font = chosenFont
                    Me.dgWinCCAudit.DefaultCellStyle.Font = chosenFont

                Case "dcCustom"

                    Me.dgCustom.Font = chosenFont
                    Me.dgCustom.DefaultCellStyle.Font = chosenFont

            End Select

        Catch ex As Exception

            MessageBox.Show(ex.Message, "Error in SetFont", MessageBoxButtons.OK, MessageBoxIcon.Error)

        End Try

    End Function

    ''' <summary>
    ''' AutoResizeColumns raises ColumnWidthChanged on each resized column, so in non-flex windows
    ''' the new widths are saved to settings straight away.
    ''' </summary>
    Public Function AutosizeColumns() As Boolean

        Try
            Select Case Me.Tabcontrol1.SelectedTab.Name

                Case "dcAllAudits"

                    AutosizeCol(Me.dgAllAudits)

                Case "dcConfiguration"

                    AutosizeCol(Me.dgConfiguration)

                Case "dcRuntime"

                    AutosizeCol(Me.dgRuntime)

                Case "dcDocumentControl"

                    AutosizeCol(Me.dgDocumentControl)

                Case "dcWinCCAudit"

                    AutosizeCol(Me.dgWinCCAudit)

                Case "dcCustom"

                    AutosizeCol(Me.dgCustom)

            End Select

        Catch ex As Exception

            MessageBox.Show(ex.Message, "Error in AutosizeColumns", MessageBoxButtons.OK, MessageBoxIcon.Error)

        End Try

    End Function

    ''' <summary>
    ''' All Audits exports the whole Results table; every other tab passes its data set through
    ''' SetDataTableRowFilter for a filtered copy. The Custom tab has no case there, so its rows are
    ''' exported unfiltered.
    ''' </summary>
    Public Function ExportToExcel() As Boolean

        Try

            If Not IsExcelInstalled() Then

                MessageBox.Show("Excel NOT Installed", Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                ' Leaves the Try block, so nothing is exported when the check fails.
                Exit Try

            End If

            Select Case Me.Tabcontrol1.SelectedTab.Name

                Case "dcAllAudits"

                    BuildWorksheet1(Me.dsAllAudits.Tables("Results"))

                Case "dcConfiguration"

                    BuildWorksheet1(SetDataTableRowFilter(Me.dsConfiguration))

                Case "dcRuntime"

                    BuildWorksheet1(SetDataTableRowFilter(Me.dsRuntime))

                Case "dcDocumentControl"

                    BuildWorksheet1(SetDataTableRowFilter(Me.dsDocumentControl))

                Case "dcWinCCAudit"

                    BuildWorksheet1(SetDataTableRowFilter(Me.dsWinCCAudit))

                Case "dcCustom"

                    BuildWorksheet1(SetDataTableRowFilter(Me.dsCustom))

            End Select

        Catch ex As Exception

            MessageBox.Show(ex.Message, "Error in ExportToExcel", MessageBoxButtons.OK, MessageBoxIcon.Error)

        End Try

    End Function

    ''' <summary>
    ''' Looks for the Excel.Application key under HKEY_CLASSES_ROOT; True when the key exists, and
    ''' the key is closed again after the check.
    ''' </summary>
    Public Function IsExcelInstalled() As Boolean

        Dim reg As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.ClassesRoot
        Dim subReg As Microsoft.Win32.RegistryKey
        subReg = reg.OpenSubKey("Excel.Application")

        If subReg Is Nothing Then

            IsExcelInstalled = False

        Else

            IsExcelInstalled = True

        End If

        If subReg IsNot Nothing Then subReg.Close()

    End Function

    ''' <summary>
    ''' Shared by AutosizeColumns for every tab; errors are shown, not thrown.
    ''' </summary>
    Public Function AutosizeCol(ByVal myDataGrid As DataGridView) As Boolean

        Try

            myDataGrid.AutoResizeColumns()

        Catch ex As Exception

            MessageBox.Show(ex.Message, "Error in AutosizeCol", MessageBoxButtons.OK, MessageBoxIcon.Error)

        End Try

    End Function

    ''' <summary>
    ''' Fills a new visible workbook from the Results table: headers in row 1, then one row per data
    ''' row starting at A2, with screen updates off while writing and an autofilter and simple
    ''' format added at the end.
    ''' </summary>
    Private Sub BuildWorksheet(ByVal ds As DataSet)

        Dim myDt As New DataTable
        Dim myDc As DataColumn
        Dim c As Integer, r As Integer

        Try

            Dim xlsApp As Microsoft.Office.Interop.Excel.Application = New Microsoft.Office.Interop.Excel.ApplicationClass

            'Create New WorkBook
            With xlsApp

                'add a workbook
                .Workbooks.Add()

                'set name for first sheet
                .ActiveSheet.Name = "Audit Export"

                'make visible
                .Visible = True

                'display message to user
                .Range("A1").Value = "Loading the DataSet...."

                'don't display autmatic row add cols values etc.
                'this prevents flashing the screen
                .ScreenUpdating = False

                'set reference to results table
                myDt = ds.Tables("Results")

                'add column headers
                For Each myDc In myDt.Columns

                    ' c counts the header cells, so after this loop it equals the column count
                    ' used by Resize below.
                    .Range("A1").Offset(0, c).Value = myDc.ColumnName
                    c = c + 1

                Next

                'add Data to Worksheet
                For r = 0 To myDt.Rows.Count - 1

                    ' Each row is written in one step: row r goes to the range starting r rows
                    ' below A2, c cells wide, from the row's ItemArray.
                    .Range("A2").Offset(r).Resize(1, c).Value = myDt.Rows(r).ItemArray

                Next

                'set screen updates back to on
                .ScreenUpdating = True

                'Format the first row as a filter
                .ActiveSheet.Range("A1").AutoFilter()

                'format the range of cells just used with outline colors etc
                .ActiveSheet.Range("A1").AutoFormat(Microsoft.Office.Interop.Excel.XlRangeAutoFormat.xlRangeAutoFormatSimple)

            End With

        Catch ex As Exception

            MessageBox.Show(ex.Message, "Error in BuildWorksheet", MessageBoxButtons.OK, MessageBoxIcon.Error)

        End Try

    End Sub

    ''' <summary>
    ''' Fills a new workbook cell by cell while Excel stays hidden and shows it only once all values
    ''' are written; an error shows a message box.
    ''' </summary>
    Private Sub BuildWorksheet1(ByVal dt As DataTable)

        Try

            Dim xlsApp As Microsoft.Office.Interop.Excel.Application = New Microsoft.Office.Interop.Excel.ApplicationClass
            Dim xlsWorkBook As Microsoft.Office.Interop.Excel.Workbook = xlsApp.Workbooks.Add

            Dim xlsSheet As Microsoft.Office.Interop.Excel.Worksheet = CType(xlsWorkBook.Worksheets(1), Microsoft.Office.Interop.Excel.Worksheet)

            ' Visible
            xlsApp.Visible = False

            With xlsSheet

                ' col starts at 65, so Chr(col) gives "A", then "B" and so on for each column; row
                ' 1 holds the bold column names.
                Dim col As Long = 65
                Dim row As Long

                'Columns 
                For Each myDc As System.Data.DataColumn In dt.Columns

                    .Range(Chr(col) & "1").Value = myDc.ColumnName
                    .Range(Chr(col) & "1").Font.Bold = True
                    col = col + 1

                Next

                'Rows
                row = 2

                For Each myDr As System.Data.DataRow In dt.Rows

                    col = 65

                    For Each myDc As System.Data.DataColumn In dt.Columns

                        ' Values are read by column name in the same order as the headers, so each
                        ' value lands under its own header.
                        .Range(Chr(col) & row.ToString).Value = myDr.Item(myDc.ColumnName)
                        col = col + 1

                    Next

                    row = row + 1

                Next

            End With

            'Visible
            xlsApp.Visible = True

        Catch ex As Exception

            MessageBox.Show(ex.Message, "Error in BuildWorksheet1", MessageBoxButtons.OK, MessageBoxIcon.Error)

        End Try

    End Sub

    ''' <summary>
    ''' A right-click on a column header gets a menu with one item per column except Checksum,
    ''' checked when that column is visible; a press anywhere else removes the menu, so the grid
    ''' shows none.
    ''' </summary>
    Private Sub dg_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles dgAllAudits.MouseDown, dgConfiguration.MouseDown, dgRuntime.MouseDown, dgDocumentControl.MouseDown, dgWinCCAudit.MouseDown

        Dim myItem As ToolStripMenuItem
        Dim myDataGridView As DataGridView
        Dim myColumn As DataGridViewColumn

        Try

            myDataGridView = CType(sender, DataGridView)

            'Click on Hit
            Dim myHitTestInfo = myDataGridView.HitTest(e.X, e.Y)

            If myHitTestInfo.Type = DataGridViewHitTestType.ColumnHeader And e.Button = Windows.Forms.MouseButtons.Right Then

                Me.ContextMenuColumns.Items.Clear()

                For Each myColumn In myDataGridView.Columns

                    If myColumn.Name <> "Checksum" Then

                        ' The item text is the column Name, which ContextMenuColumns_ItemClicked
                        ' uses to find the column again.
                        myItem = CType(Me.ContextMenuColumns.Items.Add(myColumn.Name), ToolStripMenuItem)

                        If myColumn.Visible = True Then
                            myItem.Checked = True
                        End If

                    End If

                Next

                myDataGridView.ContextMenuStrip = Me.ContextMenuColumns

            Else

                myDataGridView.ContextMenuStrip = Nothing

            End If

        Catch ex As Exception

            MessageBox.Show(ex.Message, "Error in dg_MouseDown", MessageBoxButtons.OK, MessageBoxIcon.Error)

        End Try

    End Sub

    ''' <summary>
    ''' Every child of lvWhere is cast to ListViewBoundPanel, so only such panels may be added to
    ''' it; Load adds nothing else.
    ''' </summary>
    Private Sub lvWhere_pPaint(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvWhere.pPaint

        Try

            For Each lvbp As ListViewBoundPanel In Me.lvWhere.Controls

                lvbp.Bound(Me.lvWhere)

            Next

        Catch ex As Exception

            MessageBox.Show(ex.Message, "Error in lvWhere_pPaint", MessageBoxButtons.OK, MessageBoxIcon.Error)

        End Try

    End Sub

    ''' <summary>
    ''' Runs for the five audit grids. Flex windows hide any Checksum column; other windows apply
    ''' the widths and visibility saved in user settings.
    ''' </summary>
    Private Sub DataSourceChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dgAllAudits.DataSourceChanged, dgConfiguration.DataSourceChanged, dgRuntime.DataSourceChanged, dgDocumentControl.DataSourceChanged, dgWinCCAudit.DataSourceChanged

        Try

            'report dataview changed and record count 
            DisplayRowCount()

            If Me.IsFlex Then

                Dim mydgc As DataGridViewColumn

                For Each mydgc In CType(sender, DataGridView).Columns

                    If mydgc.Name = "Checksum" Then

                        mydgc.Visible = False

                    End If

                Next

            Else

                RestoreDataGridViewFormat(sender)

            End If

        Catch ex As Exception

            MessageBox.Show(ex.Message, "Error in DataSourceChanged", MessageBoxButtons.OK, MessageBoxIcon.Error)

        End Try

    End Sub

    ''' <summary>
    ''' Builds a SELECT from the two lists. With fields A and B checked, and a WHERE entry on A with
    ''' "&gt;" and "5", it gives "SELECT TOP 1000 A,B FROM WinCC_Audit_Trails WHERE A &gt; 5" for a
    ''' count of 1000. TOP uses QueryCount itself, not one more.
    ''' </summary>
    Private Function RunQueryBuilder() As String

        Dim and_needed As Boolean
        Dim comma_needed As Boolean
        Dim myDB As New clsADO
        Dim SqlString As String

        Try

            ' Item 0 is "[ALL Fields]" in flex and database windows; when it is checked, the other
            ' field checkboxes are ignored.
            If lvSelectFields.Items.Item(0).Checked Then

                If Me.IsFlex Then

                    SetDelimiter(Me.Delimiter)

                    'Check filename for dirty chars an create temp copy
                    If Me.bFlexDirtyChars = False Then
                        SqlString = "SELECT TOP " & Main.QueryCount & " * FROM[" & Me.ConnectionFileName & "]"
                    Else
                        SqlString = "SELECT TOP " & Main.QueryCount & " * FROM [tmpAuditTrail_" & myChildNum & ".csv]"
                    End If

                Else

                    SqlString = "SELECT TOP " & Main.QueryCount & " * FROM WinCC_Audit_Trails"

                End If

            Else

                SqlString = "SELECT TOP " & Main.QueryCount & " "

                'build the fields in the select statement
                For Each li As ListViewItem In lvSelectFields.Items

                    If li.Checked Then

                        If comma_needed Then

                            SqlString &= ","

                        End If

                        SqlString &= li.Text
                        comma_needed = True

                    End If

                Next

                'Last minute check
                If SqlString = "SELECT TOP " & Main.QueryCount & " " Then

                    SqlString &= "*"

                End If

                If Me.IsFlex Then

                    'Check filename for dirty chars an create temp copy
                    If Me.bFlexDirtyChars = False Then
                        SqlString &= " FROM [" & Me.ConnectionFileName & "]"
                    Else
                        SqlString &= " FROM [tmpAuditTrail_" & myChildNum & ".csv]"
                    End If

                Else

                    SqlString &= " FROM WinCC_Audit_Trails"

                End If

            End If

            ' Each checked WHERE item adds its name, its operator and its value, joined by AND.
            ' The value goes in bare when IsNumeric accepts it; otherwise it is wrapped in single
            ' quotes with each quote doubled, so it's becomes 'it''s'.
            For Each li As ListViewItem In lvWhere.Items

                If li.Checked Then

                    If and_needed Then

                        SqlString &= " AND "

                    End If

                    'ADD SECTION TO WHERE CLAUSE
                    If Not and_needed Then

                        SqlString &= " WHERE "

                    End If

                    'ADD FIELD TO WHERE CLAUSE
                    SqlString &= li.Text & " "

                    'ADD HOW FIELD SHOULD BE COMPARED
                    SqlString &= Me.lvWhere.Controls(li.Index).Controls(0).Text & " "

                    'ADD VALUE TO COMPARE FIELD TO
                    SqlString &= IIf(IsNumeric(Me.lvWhere.Controls(li.Index + Me.lvWhere.Items.Count).Controls(0).Text), Me.lvWhere.Controls(li.Index + Me.lvWhere.Items.Count).Controls(0).Text, "'" & Replace(Me.lvWhere.Controls(li.Index + Me.lvWhere.Items.Count).Controls(0).Text, "'", "''") & "'")

                    and_needed = True

                End If

            Next

            Return SqlString

        Catch ex As Exception

            MessageBox.Show(ex.Message, "Error RunQueryBuilder", MessageBoxButtons.OK, MessageBoxIcon.Error)
            ' This text goes into txtUserQuery through tbTransferBelow_Activate.
            Return ("error")

        End Try

    End Function

    ''' <summary>
    ''' The query runs only when CheckUserQuery accepts the text; otherwise a message box is shown.
    ''' </summary>
    Private Sub tbQuery_Activate(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripButton4.Click

        Dim myCheckUserQuery As Boolean = Me.CheckUserQuery(Me.txtUserQuery.Text)

        If myCheckUserQuery Then

            Call QueryCustomData()

        Else

            MsgBox("Invalid query")

        End If

    End Sub

    ''' <summary>
    ''' Runs the text in txtUserQuery and binds the result to dgCustom. Flex windows go through
    ''' ODBC, on the temp copy when the name has one of the flagged characters; database windows use
    ''' CustomConnectionString.
    ''' </summary>
    Public Function QueryCustomData() As Boolean

        Dim db As New clsADO

        Try

            'show wait caret while doing stuff
            System.Windows.Forms.Cursor.Current = Cursors.WaitCursor

            'fill custom gridview from query on txtUser query
            If Me.IsFlex Then

                SetDelimiter(Me.Delimiter)

                'Check filename for dirty chars an use tempcopy
                If Me.bFlexDirtyChars = False Then
                    Me.dsCustom = db.DataSetwithDataAdapterODBC(Me.ConnectionString, Me.txtUserQuery.Text, Me.ConnectionFilePathName)
                Else
                    ' The file name is swapped for the temp copy's name both in the query text and
                    ' in the path, so a query typed with the real file name runs on the copy.
                    Me.dsCustom = db.DataSetwithDataAdapterODBC(Me.tmpConnectionString, Replace(Me.txtUserQuery.Text, Me.ConnectionFileName, "tmpAuditTrail_" & myChildNum & ".csv"), Replace(Me.ConnectionFilePathName, Me.ConnectionFileName, "\" & "tmpAuditTrail_" & myChildNum & ".csv"))
                End If

            Else

                Me.dsCustom = db.DataSetwithDataAdapter(Me.CustomConnectionString, Me.txtUserQuery.Text)

            End If

            'set datasource of gridview to custom
            If Me.dsCustom IsNot Nothing Then

                Me.dgCustom.DataSource = Me.dsCustom.Tables("Results")

                'code checksum header column if it is there
                Dim i As Integer = 0
                Dim strColHeader As String

                ' Hides every column whose header contains "Checksum" anywhere in its text, not
                ' just one named exactly that.
                For i = 0 To Me.dgCustom.ColumnCount - 1

                    strColHeader = Me.dgCustom.Columns(i).HeaderText

                    If strColHeader.Contains("Checksum") Then

                        Me.dgCustom.Columns(i).Visible = False

                    End If

                Next

                Call DisplayRowCount()

            End If

        Catch ex As Exception

            MessageBox.Show(ex.Message, "Error in QueryCustomData", MessageBoxButtons.OK, MessageBoxIcon.Error)

        End Try

    End Function

    ''' <summary>
    ''' Returns True only when the text starts with SELECT, in any case, and contains none of the
    ''' seven words in any case. A text shorter than six characters keeps bIsSafe at its default
    ''' False.
    ''' </summary>
    Private Function CheckUserQuery(ByVal sQueryString As String) As Boolean

        Dim aStrings(7) As String
        aStrings(0) = "DELETE"
        aStrings(1) = "UPDATE"
        aStrings(2) = "INSERT"
        aStrings(3) = "DROP"
        aStrings(4) = "ALTER"
        aStrings(5) = "GRANT"
        aStrings(6) = "CREATE"

        Dim bIsSafe As Boolean

        ' "select * from t" passes this test; "DELETE FROM t" fails it before any word is checked.
        If Len(sQueryString) >= 6 And UCase(Microsoft.VisualBasic.Left(sQueryString, 6)) = "SELECT" Then

            'set  flag to indicate all goes well
            bIsSafe = True

            'loop through array of strings to look for in the user query
            For Index As Integer = 0 To 6

                ' The words are matched anywhere in the upper-cased text, not only as whole words.
                If InStr(UCase(sQueryString), aStrings(Index)) > 0 Then

                    'found one of the banned strings
                    'set  flag to not run the queryu 
                    bIsSafe = False
                    Exit For

                End If

            Next

        End If

        Return bIsSafe

    End Function

    ''' <summary>
    ''' Replaces the custom query with the built one and empties the label naming the opened query
    ''' file.
    ''' </summary>
    Private Sub tbTransferBelow_Activate(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripButton3.Click

        txtUserQuery.Text = RunQueryBuilder()
        lblItemOpenedQuery.Text = ""

    End Sub

    ''' <summary>
    ''' Opens in a folder under the application's startup path, loads the whole file into
    ''' txtUserQuery with the caret at the start, and shows the file's name on the label.
    ''' </summary>
    Private Sub tbOpenQuery_Activate(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripButton1.Click

        Try

            dlgOpen.InitialDirectory = Application.StartupPath & "\" & "_WinCC_DB_Filter"

            If dlgOpen.ShowDialog = DialogResult.OK Then

                Dim sr As System.IO.StreamReader = IO.File.OpenText(dlgOpen.FileName)
                lblItemOpenedQuery.Text = System.IO.Path.GetFileName(dlgOpen.FileName)
                txtUserQuery.Text = sr.ReadToEnd
                txtUserQuery.Select(0, 0)
                sr.Close()

            End If

        Catch ex As Exception

            MessageBox.Show(ex.Message, "Error in tbOpenQuery_Activate", MessageBoxButtons.OK, MessageBoxIcon.Error)

        End Try

    End Sub

    ''' <summary>
    ''' CreateText replaces any existing file with the query text.
    ''' </summary>
    Private Sub tbSaveQuery_Activate(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripButton2.Click

        Try

            If dlgSave.ShowDialog = DialogResult.OK Then

                Dim sw As System.IO.StreamWriter = IO.File.CreateText(dlgSave.FileName)
                sw.Write(txtUserQuery.Text)
                sw.Close()

            End If

        Catch ex As Exception

            MessageBox.Show(ex.Message, "Error in tbSaveQuery_Activate", MessageBoxButtons.OK, MessageBoxIcon.Error)

        End Try

    End Sub

    ''' <summary>
    ''' Counts the rows of the grid on the selected tab and writes "&lt;count&gt; records" to the
    ''' parent's status label.
    ''' </summary>
    Public Function DisplayRowCount() As Boolean
        'report to user what query returned

        Dim myRowCount As Integer = 0

        ' Any failing line is skipped and the next runs, so an error here never reaches the user.
        On Error Resume Next

        ' With no tab selected the function ends and the status label keeps its old text.
        If Me.Tabcontrol1.SelectedTab Is Nothing Then Exit Function

        With Me.Tabcontrol1.SelectedTab

            Select Case .Name

                Case "dcAllAudits"

                    ' The count is taken unless both the tab's data set and dtResults are Nothing.
                    ' RowCount follows the grid's filtered view: 500 rows with 40 of type CS show
                    ' 40 on the Configuration tab.
                    If Not (Me.dsAllAudits Is Nothing And Me.dtResults Is Nothing) Then

                        myRowCount = Me.dgAllAudits.RowCount

                    End If

                Case "dcConfiguration"

                    If Not (Me.dsConfiguration Is Nothing And Me.dtResults Is Nothing) Then

                        myRowCount = Me.dgConfiguration.RowCount

                    End If

                Case "dcRuntime"

                    If Not (Me.dsRuntime Is Nothing And Me.dtResults Is Nothing) Then

                        myRowCount = Me.dgRuntime.RowCount

                    End If

                Case "dcDocumentControl"

                    If Not (Me.dsDocumentControl Is Nothing And Me.dtResults Is Nothing) Then

                        myRowCount = Me.dgDocumentControl.RowCount

                    End If

                Case "dcWinCCAudit"

                    If Not (Me.dsWinCCAudit Is Nothing And Me.dtResults Is Nothing) Then

                        myRowCount = Me.dgWinCCAudit.RowCount

                    End If

                Case "dcCustom"

                    If Not (Me.dsCustom Is Nothing And Me.dtResults Is Nothing) Then

                        myRowCount = Me.dgCustom.RowCount

                    End If

            End Select

        End With

        CType(Me.ParentForm, frmMain).ToolStripStatusLabel2.Text = myRowCount & " " & m_ResourceManager.GetString("records")

    End Function

    ''' <summary>
    ''' Writes the delimiter format for the text import engine under HKEY_LOCAL_MACHINE: "," and any
    ''' unknown value give CSVDelimited, ";" gives Delimited(;). ImportMixedTypes is set to Text
    ''' every time.
    ''' </summary>
    Public Function SetDelimiter(ByVal value As String) As Boolean
        'set registry key that controls delimiter char on text on text import
        'this key is read when the parsequery method is fired before the query

        Select Case value

            Case ","

                SaveSettingString(Microsoft.Win32.Registry.LocalMachine, "SOFTWARE\Microsoft\Jet\4.0\Engines\Text", "Format", "CSVDelimited")

            Case ";"

                SaveSettingString(Microsoft.Win32.Registry.LocalMachine, "SOFTWARE\Microsoft\Jet\4.0\Engines\Text", "Format", "Delimited(;)")

            Case Else

                SaveSettingString(Microsoft.Win32.Registry.LocalMachine, "SOFTWARE\Microsoft\Jet\4.0\Engines\Text", "Format", "CSVDelimited")

        End Select

        SaveSettingString(Microsoft.Win32.Registry.LocalMachine, "SOFTWARE\Microsoft\Jet\4.0\Engines\Text", "ImportMixedTypes", "Text")

    End Function

    ''' <summary>
    ''' Only the Custom grid is emptied; dsCustom keeps its data until the next custom query.
    ''' </summary>
    Private Sub tbClearResults_Activate(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripButton5.Click

        Me.dgCustom.DataSource = Nothing

    End Sub

    ''' <summary>
    ''' In archive mode every grid is bound to the same dtResults, so they share one DefaultView,
    ''' and setting RowFilter changes all of them. The filter for the newly selected tab is
    ''' therefore reapplied on every switch.
    ''' </summary>
    Private Sub Tabcontrol1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Tabcontrol1.SelectedIndexChanged

        ' dtResults is set only by an archive query, so in other modes a tab switch just updates
        ' the row count.
        If Me.dtResults IsNot Nothing Then

            Select Case Me.Tabcontrol1.SelectedTab.Name
                Case "dcAllAudits"
                    Me.dtResults.DefaultView.RowFilter = ""
                    Me.dgAllAudits.DataSource = Me.dtResults
                Case "dcConfiguration"
                    Me.dtResults.DefaultView.RowFilter = "AuditType = 'CS'"
                    Me.dgConfiguration.DataSource = Me.dtResults
                Case "dcRuntime"
                    Me.dtResults.DefaultView.RowFilter = "AuditType = 'RT' OR AuditType = 'OA'"
                    Me.dgRuntime.DataSource = Me.dtResults
                Case "dcDocumentControl"
                    Me.dtResults.DefaultView.RowFilter = "AuditType = 'DC'"
                    Me.dgDocumentControl.DataSource = Me.dtResults
                Case "dcWinCCAudit"
                    Me.dtResults.DefaultView.RowFilter = "AuditType = 'AU'"
                    Me.dgWinCCAudit.DataSource = Me.dtResults
            End Select

        End If

        DisplayRowCount()

    End Sub

    ''' <summary>
    ''' Checked means the column was visible when the menu was built, so a click hides a visible
    ''' column and shows a hidden one; the new layout is then saved for that grid.
    ''' </summary>
    Private Sub ContextMenuColumns_ItemClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles ContextMenuColumns.ItemClicked

        Dim myItem As ToolStripMenuItem

        Try

            myItem = CType(e.ClickedItem, ToolStripMenuItem)

            Select Case Me.Tabcontrol1.SelectedTab.Name
                Case "dcAllAudits"

                    If myItem.Checked = True Then

                        Me.dgAllAudits.Columns.Item(myItem.Text).Visible = False

                    Else

                        Me.dgAllAudits.Columns.Item(myItem.Text).Visible = True

                    End If

                    StoreDataGridViewFormat(Me.dgAllAudits.Name)

                Case "dcConfiguration"

                    If myItem.Checked = True Then

                        Me.dgConfiguration.Columns.Item(myItem.Text).Visible = False

                    Else

                        Me.dgConfiguration.Columns.Item(myItem.Text).Visible = True

                    End If

                    StoreDataGridViewFormat(Me.dgConfiguration.Name)

                Case "dcRuntime"

                    If myItem.Checked = True Then

                        Me.dgRuntime.Columns.Item(myItem.Text).Visible = False

                    Else

                        Me.dgRuntime.Columns.Item(myItem.Text).Visible = True

                    End If

                    StoreDataGridViewFormat(Me.dgRuntime.Name)

                Case "dcDocumentControl"

                    If myItem.Checked = True Then

                        Me.dgDocumentControl.Columns.Item(myItem.Text).Visible = False

                    Else

                        Me.dgDocumentControl.Columns.Item(myItem.Text).Visible = True

                    End If

                    StoreDataGridViewFormat(Me.dgDocumentControl.Name)

                Case "dcWinCCAudit"

                    If myItem.Checked = True Then

                        Me.dgWinCCAudit.Columns.Item(myItem.Text).Visible = False

                    Else

                        Me.dgWinCCAudit.Columns.Item(myItem.Text).Visible = True

                    End If

                    StoreDataGridViewFormat(Me.dgWinCCAudit.Name)

            End Select

        Catch ex As Exception

            MessageBox.Show(ex.Message, "Error in ContextMenuColumns_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)

        End Try

    End Sub

    ''' <summary>
    ''' The typed text goes between quotes as it stands and replaces the Configuration filter.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        Me.dsConfiguration.Tables("Results").DefaultView.RowFilter = "AuditType = '" + InputBox("select filter") + "'"

    End Sub

    Private Sub ColumnWidthsChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewColumnEventArgs) Handles dgAllAudits.ColumnWidthChanged, dgConfiguration.ColumnWidthChanged, dgRuntime.ColumnWidthChanged, dgDocumentControl.ColumnWidthChanged, dgWinCCAudit.ColumnWidthChanged

        ' sender is late-bound, so its name is the grid's Name, the key StoreDataGridViewFormat
        ' switches on.
        If Not Me.IsFlex Then

            Call StoreDataGridViewFormat(sender.name.tostring)

        End If

    End Sub

    ''' <summary>
    ''' Stores one "width,visible" string per column, in index order, such as "120,True", and saves
    ''' the settings at once. Flex windows store nothing. The former collection is replaced, not
    ''' cleared: RestoreDataGridViewFormat may still be reading it when a restored width raises
    ''' ColumnWidthChanged.
    ''' </summary>
    Private Function StoreDataGridViewFormat(ByVal DataGridViewName As String) As Boolean

        Try

            If Me.IsFlex Then

                'Do nothing here

            Else

                ' Each case writes the same format into the setting for its own grid; grid names
                ' with no case save nothing.
                Select Case DataGridViewName
                    Case "dgAllAudits"
                        Dim myWidths As New System.Collections.Specialized.StringCollection()
                        For Each myDGC As DataGridViewColumn In Me.dgAllAudits.Columns
                            myWidths.Add(String.Format("{0},{1}", myDGC.Width, myDGC.Visible))
                        Next
                        My.Settings.AllAuditsColumnFormat = myWidths
                        My.Settings.Save()
                    Case "dgConfiguration"
                        Dim myWidths As New System.Collections.Specialized.StringCollection()
                        For Each myDGC As DataGridViewColumn In Me.dgConfiguration.Columns
                            myWidths.Add(String.Format("{0},{1}", myDGC.Width, myDGC.Visible))
                        Next
                        My.Settings.ConfigurationColumnFormat = myWidths
                        My.Settings.Save()

                    Case "dgRuntime"
                        Dim myWidths As New System.Collections.Specialized.StringCollection()
                        For Each myDGC As DataGridViewColumn In Me.dgRuntime.Columns
                            myWidths.Add(String.Format("{0},{1}", myDGC.Width, myDGC.Visible))
                        Next
                        My.Settings.RuntimeColumnFormat = myWidths
                        My.Settings.Save()

                    Case "dgDocumentControl"
                        Dim myWidths As New System.Collections.Specialized.StringCollection()
                        For Each myDGC As DataGridViewColumn In Me.dgDocumentControl.Columns
                            myWidths.Add(String.Format("{0},{1}", myDGC.Width, myDGC.Visible))
                        Next
                        My.Settings.DocumentControlColumnFormat = myWidths
                        My.Settings.Save()

                    Case "dgWinCCAudit"
                        Dim myWidths As New System.Collections.Specialized.StringCollection()
                        For Each myDGC As DataGridViewColumn In Me.dgWinCCAudit.Columns
                            myWidths.Add(String.Format("{0},{1}", myDGC.Width, myDGC.Visible))
                        Next
                        My.Settings.WinCCAuditColumnFormat = myWidths
                        My.Settings.Save()


                End Select

            End If

        Catch ex As Exception

            MessageBox.Show(ex.Message, "Error in StoreDataGridViewFormat", MessageBoxButtons.OK, MessageBoxIcon.Error)

        End Try

    End Function

    ''' <summary>
    ''' Applies saved "width,visible" pairs by position: column 0 takes entry 0, column 1 entry 1,
    ''' and so on. Flex windows and empty or missing settings change nothing. A setting with fewer
    ''' entries than the grid has columns throws, and the catch shows the message.
    ''' </summary>
    Private Function RestoreDataGridViewFormat(ByVal sender As Object) As Boolean

        Dim i As Int16 = 0

        If Me.IsFlex Then

            'Do nothing here

        Else

            Try

                Dim aWidthVisible() As String
                Dim myDGC As DataGridViewColumn

                Select Case sender.name.tostring

                    Case "dgAllAudits"
                        If My.Settings.AllAuditsColumnFormat IsNot Nothing Then
                            Dim myCollection As System.Collections.Specialized.StringCollection = My.Settings.AllAuditsColumnFormat
                            If myCollection.Count > 0 Then
                                For Each myDGC In CType(sender, DataGridView).Columns
                                    ' An entry "120,True" splits into width 120 and Visible True.
                                    aWidthVisible = Microsoft.VisualBasic.Split(myCollection.Item(i), ",")
                                    myDGC.Width = CType(aWidthVisible(0), Integer)
                                    myDGC.Visible = CType(aWidthVisible(1), Boolean)
                                    i = i + 1
                                Next
                            End If
                        End If

                    Case "dgConfiguration"
                        If My.Settings.ConfigurationColumnFormat IsNot Nothing Then
                            Dim myCollection As System.Collections.Specialized.StringCollection = My.Settings.ConfigurationColumnFormat
                            If myCollection.Count > 0 Then
                                For Each myDGC In CType(sender, DataGridView).Columns
                                    aWidthVisible = Microsoft.VisualBasic.Split(myCollection.Item(i), ",")
                                    myDGC.Width = CType(aWidthVisible(0), Integer)
                                    myDGC.Visible = CType(aWidthVisible(1), Boolean)
                                    i = i + 1
                                Next
                            End If
                        End If

                    Case "dgRuntime"
                        If My.Settings.RuntimeColumnFormat IsNot Nothing Then
                            Dim myCollection As System.Collections.Specialized.StringCollection = My.Settings.RuntimeColumnFormat
                            If myCollection.Count > 0 Then
                                For Each myDGC In CType(sender, DataGridView).Columns
                                    aWidthVisible = Microsoft.VisualBasic.Split(myCollection.Item(i), ",")
                                    myDGC.Width = CType(aWidthVisible(0), Integer)
                                    myDGC.Visible = CType(aWidthVisible(1), Boolean)
                                    i = i + 1
                                Next
                            End If
                        End If

                    Case "dgDocumentControl"
                        If My.Settings.DocumentControlColumnFormat IsNot Nothing Then
                            Dim myCollection As System.Collections.Specialized.StringCollection = My.Settings.DocumentControlColumnFormat
                            If myCollection.Count > 0 Then
                                For Each myDGC In CType(sender, DataGridView).Columns
                                    aWidthVisible = Microsoft.VisualBasic.Split(myCollection.Item(i), ",")
                                    myDGC.Width = CType(aWidthVisible(0), Integer)
                                    myDGC.Visible = CType(aWidthVisible(1), Boolean)
                                    i = i + 1
                                Next
                            End If
                        End If

                    Case "dgWinCCAudit"
                        If My.Settings.WinCCAuditColumnFormat IsNot Nothing Then
                            Dim myCollection As System.Collections.Specialized.StringCollection = My.Settings.WinCCAuditColumnFormat
                            If myCollection.Count > 0 Then

                                For Each myDGC In CType(sender, DataGridView).Columns
                                    aWidthVisible = Microsoft.VisualBasic.Split(myCollection.Item(i), ",")
                                    myDGC.Width = CType(aWidthVisible(0), Integer)
                                    myDGC.Visible = CType(aWidthVisible(1), Boolean)
                                    i = i + 1
                                Next
                            End If
                        End If

                End Select

            Catch ex As Exception

                MessageBox.Show(ex.Message, "Error in RestoreDataGridViewFormat", MessageBoxButtons.OK, MessageBoxIcon.Error)

            End Try

        End If

    End Function

    ''' <summary>
    ''' Returns True when the file name without its last four characters holds any of the six
    ''' characters, and False otherwise through the function's default value: "a.b.csv" becomes
    ''' "a.b" and returns True, "audit.csv" becomes "audit" and returns False.
    ''' </summary>
    Public Function DetectDirtyChars(ByVal filename As String) As Boolean

        Dim aStrings(5) As String
        aStrings(0) = "."
        aStrings(1) = ";"
        aStrings(2) = "["
        aStrings(3) = "]"
        aStrings(4) = "!"
        aStrings(5) = "`"

        filename = Microsoft.VisualBasic.Left(filename, Len(filename) - 4)
        'loop through array of strings to look for in the file name
        For Index As Integer = 0 To 5

            If Not InStr(filename, aStrings(Index)) = 0 Then

                'found one of the banned strings
                Return True

            End If

        Next

    End Function

    ''' <summary>
    ''' Overwrites any earlier copy of the same name. Window 3 copies to tmpAuditTrail_3.csv in the
    ''' user's application data folder, the name every dirty-name query of that window uses.
    ''' </summary>
    Public Sub CreateTempCopy(ByVal PathAndFileName As String)

        My.Computer.FileSystem.CopyFile(PathAndFileName, Me.tmpUserFolderName & "\" & "tmpAuditTrail_" & myChildNum & ".csv", True)

    End Sub

    ''' <summary>
    ''' Runs on closing. A missing file is skipped; a delete that fails shows its message and the
    ''' window still closes.
    ''' </summary>
    Public Sub DeleteTempCopy()

        If My.Computer.FileSystem.FileExists(Me.tmpUserFolderName & "\" & "tmpAuditTrail_" & myChildNum & ".csv") = True Then

            Try

                My.Computer.FileSystem.DeleteFile(Me.tmpUserFolderName & "\" & "tmpAuditTrail_" & myChildNum & ".csv")

            Catch ex As Exception

                MsgBox(ex.Message)

            End Try

        End If

    End Sub

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    ''' <summary>
    ''' Uses a new DataView, so the grids' own RowFilters are untouched, and ToTable returns a copy
    ''' holding only the matching rows. The lookup of "results"
    ''' also finds "Results", because DataSet name lookups ignore case when a single table matches.
    ''' Archive windows keep their rows only in dsAllAudits, so a tab without its own data set
    ''' filters those.
    ''' </summary>
    Private Function SetDataTableRowFilter(ByRef ds As DataSet) As DataTable

        Dim dv As DataView = New DataView(If(ds, Me.dsAllAudits).Tables("results"))

        Select Case Me.Tabcontrol1.SelectedTab.Name
            Case "dcAllAudits"
                dv.RowFilter = ""
            Case "dcConfiguration"
                dv.RowFilter = "AuditType = 'CS'"
            Case "dcRuntime"
                dv.RowFilter = "AuditType = 'RT' OR AuditType = 'OA'"
            Case "dcDocumentControl"
                dv.RowFilter = "AuditType = 'DC'"
            Case "dcWinCCAudit"
                dv.RowFilter = "AuditType = 'AU'"
        End Select

        Return dv.ToTable()

    End Function

End Class
