' Acts as the MDI parent window of the audit viewer. It restores and saves window layout and
' language through My.Settings, opens a frmWinCCAuditChild for each data source picked in the
' Explorer1 dialog, and routes menu and toolbar commands to the active child. Most command methods
' read ActiveMdiChild, do nothing when it is Nothing, otherwise DirectCast it and call the
' matching child method, reporting exceptions in a message box. Child activation drives control
' state: LockControls runs when no child is active, while UnlockControls plus per-source panel and
' date-format choices run when one is.
Imports System.Windows.Forms
Imports System.Data.SqlClient
Imports System.IO
Imports System.Globalization
Imports System.Threading
Imports Microsoft.Win32
Public Class frmMain

    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Looks up frmMain's resource strings using the thread's CurrentUICulture, so every GetString
    ''' call in ChangeLanguage, LockControls and the status-bar handlers follows the language last
    ''' set there.
    ''' </summary>
    Private m_ResourceManager As New System.Resources.ResourceManager(GetType(frmMain))
    Dim userInvoke As TreeNode
    ''' <summary>
    ''' Persists window placement, toolbar size and the language chosen in the language menu
    ''' handlers with one Save call, then removes the temporary AuditViewer folder under the user's
    ''' temp path.
    ''' </summary>
    Private Sub frmMain_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        Try
            My.Settings.Default.MainFormWindowState = Me.WindowState
            ' Size and position are stored only for a Normal window, so closing while maximized or
            ' minimized keeps the last restored bounds rather than the screen-sized or iconic
            ' ones.
            If (Me.WindowState = FormWindowState.Normal) Then
                My.Settings.Default.MainFormHeight = Me.Height
                My.Settings.Default.MainFormWidth = Me.Width
                My.Settings.Default.MainFormTop = Me.Top
                My.Settings.Default.MainFormLeft = Me.Left
            End If
            ' ToolbarIconSize is the shared string read in frmMain_Load and re-applied after the
            ' options dialog; it is written back here so the next start uses it.
            My.Settings.Default.MainToolbarIconSize = ToolbarIconSize
            My.Settings.Default.Save()

            ' Deleted only when present, because DeleteDirectory throws for a missing folder;
            ' DeleteAllContents also removes any files left inside it.
            If My.Computer.FileSystem.DirectoryExists(tmpAuditPath) Then
                My.Computer.FileSystem.DeleteDirectory(tmpAuditPath, FileIO.DeleteDirectoryOption.DeleteAllContents)
            End If

            ' Writes to HKEY_LOCAL_MACHINE, which depends on the process's rights. It is last in
            ' the Try, so if it throws, the window settings are saved and the temp folder is
            ' deleted all the same.
            SaveSettingString(Registry.LocalMachine, "SOFTWARE\Microsoft\Jet\4.0\Engines\Text", "Format", "CSVDelimited")

        Catch ex As Exception
            ' A failure here is only reported; the form still closes because the event's Cancel
            ' flag is never set.
            MessageBox.Show(ex.Message, "Error in frmMain_FormClosing", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' F1 anywhere on the form opens the help file whose path ChangeLanguage chose for the current
    ''' language.
    ''' </summary>
    Private Sub frmMain_HelpRequested(ByVal sender As Object, ByVal hlpevent As System.Windows.Forms.HelpEventArgs) Handles Me.HelpRequested
        System.Windows.Forms.Help.ShowHelp(Me, helpfile)
    End Sub

    ''' <summary>
    ''' Sets up shared state before anything can read it: tmpAuditPath and the empty filter
    ''' dictionary come first, then the saved window bounds, toolbar size, locked controls,
    ''' language, filter tree and side panels.
    ''' </summary>
    Private Sub frmMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try

            ' The same path is deleted in frmMain_FormClosing; Path.Combine handles whether the
            ' temp path already ends in a separator.
            tmpAuditPath = Path.Combine(Path.GetTempPath(), "AuditViewer")
            ' Starts empty rather than Nothing, so IsFilterSelected returns False before the
            ' filter tree raises its first FilterSelectionChanged.
            _selectedFilterList = New Dictionary(Of String, String)
            Dim tmpValueStr As String

            tmpValueStr = My.Settings.Default.MainWindowLayout
            tmpValueStr = My.Settings.Default.MainMenuLayout

            Me.Height = My.Settings.Default.MainFormHeight
            Me.Width = My.Settings.Default.MainFormWidth
            Me.Top = My.Settings.Default.MainFormTop
            Me.Left = My.Settings.Default.MainFormLeft
            ' Only the top and left edges are clamped: a saved negative coordinate, for example
            ' Top = -8 from a window dragged above the screen, becomes 0 so the title bar stays
            ' reachable.
            If (Me.Top < 0) Then Me.Top = 0
            If (Me.Left < 0) Then Me.Left = 0


            ToolbarIconSize = My.Settings.Default.MainToolbarIconSize
            ' An empty setting falls back to the small size; any other value is passed to
            ' ChangeToolbarIconSize unchanged.
            If ToolbarIconSize = "" Then
                ToolbarIconSize = "16 X 16"
            End If

            ChangeToolbarIconSize(ToolbarIconSize)
            ' No child exists yet, so everything except the database browse button starts
            ' disabled.
            LockControls()

            ' The menu check marks start from the current visibility of the panel and status
            ' strip, so the later toggles agree with what is shown.
            mnuViewSidetools.Checked = pnToolbox.Visible
            mnuViewStatusbar.Checked = StatusStrip1.Visible

            ' English default; ChangeLanguage below replaces it with the file for the saved
            ' language.
            helpfile = Application.StartupPath & "\WinCCAuditViewerHelp_Eng.chm"

            ChangeLanguage(My.Settings.Default.CurrentLanguage)

            FilterCriteriaTreeViewUserControl1.InitTreeView()

            ' Both panels go into column 0, row 1 of pnToolbox; only one is visible at a time, and
            ' frmMain_MdiChildActivate swaps them according to the active child's source type.
            pnToolbox.Controls.Add(pnFilterCriteria, 0, 1)
            pnToolbox.Controls.Add(pnDataValidityIndicator, 0, 1)
            pnFilterCriteria.Visible = True
            pnDataValidityIndicator.Visible = False
            pnToolbox.Invalidate()

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error in frmMain_Load", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Asks the active child to export its data, and does nothing when no child is open.
    ''' PrintPreview, Print, AUTOSIZECOLUMN, QueryData and ClearData follow the same shape.
    ''' </summary>
    Private Function ExportToExcel() As Boolean
        Try
            Dim tmpChild As Form
            tmpChild = Me.ActiveMdiChild
            If Not tmpChild Is Nothing Then
                ' DirectCast throws InvalidCastException if the active child is any other form
                ' type; the Catch below turns that into a message box.
                DirectCast(tmpChild, frmWinCCAuditChild).ExportToExcel()
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error in ExportToExcel", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Function

    ''' <summary>
    ''' Switches the UI language at run time by setting the thread's UI culture, then re-reading
    ''' each menu caption, toolbar tooltip and panel caption from the resources. It is called at
    ''' load with the saved language and by each language menu handler, and does not store the
    ''' choice itself.
    ''' </summary>
    Function ChangeLanguage(ByVal lngID As String) As Boolean
        Try
            ' An empty saved setting means English, so both the help file and the culture get a
            ' valid value on first run.
            If lngID = "" Then lngID = "en"
            ' A code outside these five keeps the previous help file while still changing the
            ' culture below.
            Select Case lngID
                Case "en"
                    helpfile = Application.StartupPath & "\WinCCAuditViewerHelp_Eng.chm"
                Case "de"
                    helpfile = Application.StartupPath & "\WinCCAuditViewerHelp_Ger.chm"
                Case "fr"
                    helpfile = Application.StartupPath & "\WinCCAuditViewerHelp_Fre.chm"
                Case "it"
                    helpfile = Application.StartupPath & "\WinCCAuditViewerHelp_Ita.chm"
                Case "es"
                    helpfile = Application.StartupPath & "\WinCCAuditViewerHelp_Spa.chm"
            End Select

            ' Must come before the GetString calls, because ResourceManager picks its culture from
            ' CurrentUICulture; an invalid code throws here, which skips all relabelling and
            ' leaves the old texts in place.
            System.Threading.Thread.CurrentThread.CurrentUICulture = New System.Globalization.CultureInfo(lngID)

            ' Resource Key: mnuFile
            Me.mnuFile.Text = m_ResourceManager.GetString("mnuFile.Text")

            ' Resource Key: mnuFileSelectDatabase
            Me.mnuFileSelectDatabase.Text = m_ResourceManager.GetString("mnuFileSelectDatabase.Text")
            ' Menu Tags are also filled from resources. Toolbar buttons are dispatched by their
            ' own Tag values ("SELECT", "QUERY" and so on), which this method never touches, so
            ' the language does not affect toolbar command routing.
            Me.mnuFileSelectDatabase.Tag = m_ResourceManager.GetString("mnuFileSelectDatabase.Tag")

            ' Resource Key: mnuFilePrintPreview
            Me.mnuFilePrintPreview.Text = m_ResourceManager.GetString("mnuFilePrintPreview.Text")
            Me.mnuFilePrintPreview.Tag = m_ResourceManager.GetString("mnuFilePrintPreview.Tag")


            ' Resource Key: mnuFilePageSetup
            Me.mnuFilePageSetup.Text = m_ResourceManager.GetString("mnuFilePageSetup.Text")
            Me.mnuFilePageSetup.Tag = m_ResourceManager.GetString("mnuFilePageSetup.Tag")

            ' Resource Key: mnuFilePrint
            Me.mnuFilePrint.Text = m_ResourceManager.GetString("mnuFilePrint.Text")
            Me.mnuFilePrint.Tag = m_ResourceManager.GetString("mnuFilePrint.Tag")


            ' Resource Key: mnuFileExit
            Me.mnuFileExit.Text = m_ResourceManager.GetString("mnuFileExit.Text")
            Me.mnuFileExit.Tag = m_ResourceManager.GetString("mnuFileExit.Tag")


            ' Resource Key: mnuTools
            Me.mnuTools.Text = m_ResourceManager.GetString("mnuTools.Text")


            ' Resource Key: mnuToolsQuery
            Me.mnuToolsQuery.Text = m_ResourceManager.GetString("mnuToolsQuery.Text")
            Me.mnuToolsQuery.Tag = m_ResourceManager.GetString("mnuToolsQuery.Tag")

            ' Resource Key: mnuToolsClear
            Me.mnuToolsClear.Text = m_ResourceManager.GetString("mnuToolsClear.Text")
            Me.mnuToolsClear.Tag = m_ResourceManager.GetString("mnuToolsClear.Tag")

            'Resource Key: mnuToolsExportExcel
            Me.mnuToolsExportExcel.Text = m_ResourceManager.GetString("mnuToolsExportExcel.Text")
            Me.mnuToolsExportExcel.Tag = m_ResourceManager.GetString("mnuToolsExportExcel.Tag")

            ' Resource Key: mnuToolsChangeFont
            Me.mnuToolsChangeFont.Text = m_ResourceManager.GetString("mnuToolsChangeFont.Text")
            Me.mnuToolsChangeFont.Tag = m_ResourceManager.GetString("mnuToolsChangeFont.Tag")

            ' Resource Key: mnuView
            Me.mnuView.Text = m_ResourceManager.GetString("mnuView.Text")

            ' Resource Key: mnuViewStatusbar
            Me.mnuViewStatusbar.Text = m_ResourceManager.GetString("mnuViewStatusbar.Text")
            Me.mnuViewStatusbar.Tag = m_ResourceManager.GetString("mnuViewStatusbar.Tag")

            ' Resource Key: mnuViewSidetools
            Me.mnuViewSidetools.Text = m_ResourceManager.GetString("mnuViewSidetools.Text")
            Me.mnuViewSidetools.Tag = m_ResourceManager.GetString("mnuViewSidetools.Tag")

            ' Resource Key: mnuViewOptions
            Me.mnuViewOptions.Text = m_ResourceManager.GetString("mnuViewOptions.Text")
            Me.mnuViewOptions.Tag = m_ResourceManager.GetString("mnuViewOptions.Tag")

            ' Resource Key: mnuLanguage
            Me.mnuLanguage.Text = m_ResourceManager.GetString("mnuLanguage.Text")

            ' Resource Key: mnuLanguageLanguage
            Me.mnuLanguageLanguage.Text = m_ResourceManager.GetString("mnuLanguageLanguage.Text")
            Me.mnuLanguageLanguage.Tag = m_ResourceManager.GetString("mnuLanguageLanguage.Tag")

            ' Resource Key: mnuLanguageEnglish
            Me.mnuLanguageEnglish.Text = m_ResourceManager.GetString("mnuLanguageEnglish.Text")
            Me.mnuLanguageEnglish.Tag = m_ResourceManager.GetString("mnuLanguageEnglish.Text")

            ' Resource Key: mnuLanguageGerman
            Me.mnuLanguageGerman.Text = m_ResourceManager.GetString("mnuLanguageGerman.Text")
            Me.mnuLanguageGerman.Tag = m_ResourceManager.GetString("mnuLanguageGerman.Text")

            ' Resource Key: mnuLanguageFrench
            Me.mnuLanguageFrench.Text = m_ResourceManager.GetString("mnuLanguageFrench.Text")
            Me.mnuLanguageFrench.Tag = m_ResourceManager.GetString("mnuLanguageFrench.Text")

            ' Resource Key: mnuLanguageSpanish
            Me.mnuLanguageSpanish.Text = m_ResourceManager.GetString("mnuLanguageSpanish.Text")
            Me.mnuLanguageSpanish.Tag = m_ResourceManager.GetString("mnuLanguageSpanish.Text")

            ' Resource Key: mnuLanguageItalian
            Me.mnuLanguageItalian.Text = m_ResourceManager.GetString("mnuLanguageItalian.Text")
            Me.mnuLanguageItalian.Tag = m_ResourceManager.GetString("mnuLanguageItalian.Text")

            ' Resource Key: mnuWindow
            Me.mnuWindow.Text = m_ResourceManager.GetString("mnuWindow.Text")

            ' Resource Key: mnuWindowTileHorizontal
            Me.mnuWindowTileHorizontal.Text = m_ResourceManager.GetString("mnuWindowTileHorizontal.Text")
            Me.mnuWindowTileHorizontal.Tag = m_ResourceManager.GetString("mnuWindowTileHorizontal.Text")

            ' Resource Key: mnuWindowTileVertical
            Me.mnuWindowTileVertical.Text = m_ResourceManager.GetString("mnuWindowTileVertical.Text")
            Me.mnuWindowTileVertical.Tag = m_ResourceManager.GetString("mnuWindowTileVertical.Text")

            ' Resource Key: mnuWindowCascade
            Me.mnuWindowCascade.Text = m_ResourceManager.GetString("mnuWindowCascade.Text")
            Me.mnuWindowCascade.Tag = m_ResourceManager.GetString("mnuWindowCascade.Text")


            ' Resource Key: mnuHelp
            Me.mnuHelp.Text = m_ResourceManager.GetString("mnuHelp.Text")

            ' Resource Key: mnuHelpContents
            Me.mnuHelpContents.Text = m_ResourceManager.GetString("mnuHelpContents.Text")
            Me.mnuHelpContents.Tag = m_ResourceManager.GetString("mnuHelpContents.Tag")

            ' Resource Key: mnuHelpSearch
            Me.mnuHelpSearch.Text = m_ResourceManager.GetString("mnuHelpSearch.Text")
            Me.mnuHelpSearch.Tag = m_ResourceManager.GetString("mnuHelpSearch.Tag")

            ' Resource Key: mnuHelpAbout
            Me.mnuHelpAbout.Text = m_ResourceManager.GetString("mnuHelpAbout.Text")
            Me.mnuHelpAbout.Tag = m_ResourceManager.GetString("mnuHelpAbout.Tag")

            ' Resource Key: tbDBBrowse.ToolTip
            Me.tbDBBrowse.ToolTipText = m_ResourceManager.GetString("tbDBBrowse.ToolTipText")

            ' Resource Key: tbQuery.ToolTip
            Me.tbQuery.ToolTipText = m_ResourceManager.GetString("tbQuery.ToolTipText")

            ' Resource Key: tbClear.ToolTip
            Me.tbClear.ToolTipText = m_ResourceManager.GetString("tbClear.ToolTipText")

            ' Resource Key: tbExportExcel.ToolTip
            Me.tbExportExcel.ToolTipText = m_ResourceManager.GetString("tbExportExcel.ToolTipText")

            ' Resource Key: tbToolbox.ToolTip
            Me.tbToolbox.ToolTipText = m_ResourceManager.GetString("tbToolbox.ToolTipText")

            ' Resource Key: tbPrintPreview.ToolTip
            Me.tbPrintPreview.ToolTipText = m_ResourceManager.GetString("tbPrintPreview.ToolTipText")

            ' Resource Key: tbPrint.ToolTip
            Me.tbPrint.ToolTipText = m_ResourceManager.GetString("tbPrint.ToolTipText")

            ' Resource Key: tbColumnAutosize.ToolTip
            Me.tbColumnAutosize.ToolTipText = m_ResourceManager.GetString("tbColumnAutosize.ToolTipText")


            ' The checkbox caption depends on its state, so the string for whichever state is
            ' current is read.
            If cboxDateTimeFilter.CheckState = CheckState.Checked Then
                Me.cboxDateTimeFilter.Text = m_ResourceManager.GetString("cboxDateTimeFilter_on.Text")
            Else
                Me.cboxDateTimeFilter.Text = m_ResourceManager.GetString("cboxDateTimeFilter_off.Text")
            End If

            ' These resource keys differ from the control names (GroupBox1, hcDateTime,
            ' DockControl1, HeaderControl2); the keys are what must exist in the resource files.
            Me.gbFromDate.Text = m_ResourceManager.GetString("GroupBox1.Text")

            Me.gbToDate.Text = m_ResourceManager.GetString("GroupBox2.Text")

            Me.StatusLabelDateTime.Text = m_ResourceManager.GetString("hcDateTime.Text")

            Me.ToolStripStatusLabel5.Text = m_ResourceManager.GetString("DockControl1.Text")

            Me.ToolStripStatusLabelQueries.Text = m_ResourceManager.GetString("HeaderControl2.Text")

            ' The same PressF1 text is restored by MenuStrip1_MenuDeactivate after a menu closes.
            Me.ToolStripStatusLabel1.Text = m_ResourceManager.GetString("PressF1")
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error in ChangeLanguage", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Function


    ''' <summary>
    ''' Shows the data source dialog, which reports its result through shared fields (connstring,
    ''' customconnstring, FlexSelected, ArchiveSelected, IntegrityCheckStatus, the delimiter and the
    ''' file names) rather than a return value. Those values are then copied into a new child
    ''' window.
    ''' </summary>
    Private Function SelectDB() As Boolean
        Try
            Dim fExplorer1 As New Explorer1
            fExplorer1.ShowDialog()

            ' Cancelling is detected by all three markers being empty or False; an archive or flex
            ' source may carry no connection string, so either flag alone is enough to continue.
            If connstring = "" And ArchiveSelected = False And FlexSelected = False Then Exit Function

            ' A child is created only when the integrity status is True; otherwise nothing opens
            ' and no message is shown.
            If Main.IntegrityCheckStatus = True Then
                Dim fAuditChild As New frmWinCCAuditChild
                fAuditChild.MdiParent = Me
                fAuditChild.ConnectionString = connstring
                fAuditChild.CustomConnectionString = customconnstring
                fAuditChild.IsFlex = FlexSelected
                fAuditChild.IsArchive = ArchiveSelected
                fAuditChild.IntegrityCheck = IntegrityCheckStatus
                fAuditChild.Delimiter = sDelimiter
                fAuditChild.FlexRecipe = FlexRecipe
                fAuditChild.ConnectionFileName = sDatabaseLocation
                fAuditChild.ConnectionFilePathName = sFilePathName
                ' Show activates the new child and raises MdiChildActivate, so controls are
                ' unlocked and panels chosen before QueryData runs against ActiveMdiChild, which
                ' is now this child.
                fAuditChild.Show()
                QueryData()
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error in SelectDB", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Function


    ''' <summary>
    ''' Print(True) gives a preview; Print below passes False to print directly.
    ''' </summary>
    Private Function PrintPreview() As Boolean
        Try
            Dim tmpChild As Form
            tmpChild = Me.ActiveMdiChild
            If Not tmpChild Is Nothing Then
                DirectCast(tmpChild, frmWinCCAuditChild).Print(True)
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error in PrintPreview", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Function

    Private Function Print() As Boolean

        Try
            Dim tmpChild As Form
            tmpChild = Me.ActiveMdiChild
            If Not tmpChild Is Nothing Then
                DirectCast(tmpChild, frmWinCCAuditChild).Print(False)
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error in Print", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Function

    ''' <summary>
    ''' Asks the active child to fit its column widths; it is reached only through the toolbar Tag
    ''' AUTOSIZECOLUMN.
    ''' </summary>
    Private Function AUTOSIZECOLUMN() As Boolean
        Try
            Dim tmpChild As Form
            tmpChild = Me.ActiveMdiChild
            If Not tmpChild Is Nothing Then
                DirectCast(tmpChild, frmWinCCAuditChild).AutosizeColumns()
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error in AUTOSIZECOLUMN", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Function

    Private Function QueryData() As Boolean
        Try
            Dim tmpChild As Form
            tmpChild = Me.ActiveMdiChild
            If Not tmpChild Is Nothing Then
                DirectCast(tmpChild, frmWinCCAuditChild).QueryData()
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error in QueryData", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Function

    Private Function ClearData() As Boolean
        Try
            Dim tmpChild As Form
            tmpChild = Me.ActiveMdiChild
            If Not tmpChild Is Nothing Then
                DirectCast(tmpChild, frmWinCCAuditChild).ClearData()
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error in ClearData", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Function

    ''' <summary>
    ''' Enables controls that need an open child. Only items whose exact type name is
    ''' ToolStripButton are turned on, so other strip items keep the state LockControls gave them.
    ''' </summary>
    Private Function UnlockControls() As Boolean
        Try

            Dim tmpItem As ToolStripItem
            For Each tmpItem In ToolStrip1.Items
                If tmpItem.GetType().ToString = "System.Windows.Forms.ToolStripButton" Then
                    tmpItem.Enabled = True
                End If
            Next

            ' Print entries are enabled unconditionally here; frmMain_MdiChildActivate may disable
            ' them again straight afterwards through IntegrityCheckIndicator.
            mnuFilePrintPreview.Enabled = True
            mnuFilePageSetup.Enabled = True
            mnuFilePrint.Enabled = True
            mnuToolsQuery.Enabled = True
            mnuToolsClear.Enabled = True
            mnuToolsExportExcel.Enabled = True
            mnuToolsChangeFont.Enabled = True
            ' The date pickers are not enabled here; cboxDateTimeFilter_CheckedChanged enables
            ' them only once the filter is checked.
            cboxDateTimeFilter.Enabled = True

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error in UnlockControls", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Function

    ''' <summary>
    ''' Puts the form in its no-child state: every toolbar item off except database browse, the
    ''' child-dependent menu items off, the validity panel hidden, and the date filter reset to
    ''' unchecked and disabled.
    ''' </summary>
    Private Function LockControls() As Boolean
        Try
            Dim tmpItem As ToolStripItem
            For Each tmpItem In ToolStrip1.Items
                tmpItem.Enabled = False
            Next
            ' Re-enabled after the blanket loop so a data source can always be opened.
            tbDBBrowse.Enabled = True

            mnuFilePrintPreview.Enabled = False
            mnuFilePageSetup.Enabled = False
            mnuFilePrint.Enabled = False
            mnuToolsQuery.Enabled = False
            mnuToolsClear.Enabled = False
            mnuToolsExportExcel.Enabled = False
            mnuToolsChangeFont.Enabled = False
            pnDataValidityIndicator.Visible = False

            ' Changing the state raises cboxDateTimeFilter_CheckedChanged; with no active child
            ' that handler only relabels and disables the pickers. The caption is also set
            ' explicitly so it is right even when the box was already unchecked and no event
            ' fires.
            cboxDateTimeFilter.CheckState = CheckState.Unchecked
            cboxDateTimeFilter.Text = m_ResourceManager.GetString("cboxDateTimeFilter_off.Text")

            cboxDateTimeFilter.Enabled = False
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error in LockControls", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Function

    ''' <summary>
    ''' Raised when a child gains focus and when the last one closes, which leaves ActiveMdiChild
    ''' Nothing. Sets control state and side-panel layout for the active child's source type, and
    ''' loads that child's own date filter into the shared pickers.
    ''' </summary>
    Private Sub frmMain_MdiChildActivate(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.MdiChildActivate
        Try
            Dim tmpChild As Form
            tmpChild = Me.ActiveMdiChild
            If (tmpChild Is Nothing) Then
                LockControls()
            Else
                UnlockControls()
                ' There are three source types: flex shows the validity panel alone with no date
                ' filter; archive shows the validity panel and the date filter; anything else
                ' shows the filter tree and date filter, with printing always enabled.
                If DirectCast(tmpChild, frmWinCCAuditChild).IsFlex Then
                    pnDataValidityIndicator.Visible = True
                    pnFilterCriteria.Visible = False
                    pnDateTimeFilter.Visible = False
                    ' For flex and archive sources printing follows the integrity result, so a
                    ' failed check disables every print entry.
                    IntegrityCheckIndicator(DirectCast(tmpChild, frmWinCCAuditChild).IntegrityCheck)
                    ' Flex data uses a month/day/year 12-hour picker format; the other sources use
                    ' year-month-day 24-hour.
                    dtpFromDate.CustomFormat = "M/d/yyyy h:mm:ss tt"
                    dtpToDate.CustomFormat = "M/d/yyyy h:mm:ss tt"
                Else
                    If DirectCast(tmpChild, frmWinCCAuditChild).IsArchive Then
                        IntegrityCheckIndicator(DirectCast(tmpChild, frmWinCCAuditChild).IntegrityCheck)
                        pnDataValidityIndicator.Visible = True
                        ' BringToFront keeps it above pnFilterCriteria, which occupies the same
                        ' pnToolbox cell.
                        pnDataValidityIndicator.BringToFront()
                        pnFilterCriteria.Visible = False
                        pnDateTimeFilter.Visible = True
                    Else
                        pnDataValidityIndicator.Visible = False

                        pnFilterCriteria.Visible = True
                    End If
                    pnDateTimeFilter.Visible = True
                    EnableDisablePrinting(True)
                    dtpFromDate.CustomFormat = "yyyy-MM-dd HH:mm:ss"
                    dtpToDate.CustomFormat = "yyyy-MM-dd HH:mm:ss"
                End If

                If DirectCast(tmpChild, frmWinCCAuditChild).DateFilter = True Then
                    ' Setting CheckState raises cboxDateTimeFilter_CheckedChanged, which copies
                    ' the pickers' current values (possibly left over from the previously active
                    ' child) into this child. The two date assignments must stay before that line
                    ' so the child's own stored range is what it copies.
                    dtpFromDate.Value = DirectCast(tmpChild, frmWinCCAuditChild).FromDate
                    dtpToDate.Value = DirectCast(tmpChild, frmWinCCAuditChild).ToDate
                    cboxDateTimeFilter.CheckState = CheckState.Checked
                    cboxDateTimeFilter.Text = m_ResourceManager.GetString("cboxDateTimeFilter_on.Text")
                Else
                    ' When the previous child had the filter on, this raises CheckedChanged, which
                    ' sets this child's DateFilter to False and clears its FromDate; the pickers'
                    ' leftover values are not copied.
                    cboxDateTimeFilter.CheckState = CheckState.Unchecked
                End If

                DirectCast(tmpChild, frmWinCCAuditChild).DisplayRowCount()
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error in frmMain_MdiChildActivate", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub


    ''' <summary>
    ''' Each picker change is written straight into the active child, so the child holds the range
    ''' shown. This also runs when frmMain_MdiChildActivate loads the child's stored dates into the
    ''' pickers.
    ''' </summary>
    Private Sub dtpFromDate_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dtpFromDate.ValueChanged
        Try
            Dim tmpChild As Form
            tmpChild = Me.ActiveMdiChild
            If (Not tmpChild Is Nothing) Then
                DirectCast(tmpChild, frmWinCCAuditChild).FromDate = dtpFromDate.Value
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error in dtpFromDate_ValueChanged", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub dtpToDate_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dtpToDate.ValueChanged
        Try
            Dim tmpChild As Form
            tmpChild = Me.ActiveMdiChild
            If (Not tmpChild Is Nothing) Then
                DirectCast(tmpChild, frmWinCCAuditChild).ToDate = dtpToDate.Value
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error in dtpToDate_ValueChanged", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub mnuViewOptions_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuViewOptions.Click
        Try
            Dim fOptions As New frmOptions
            fOptions.ShowDialog()
            ' ToolbarIconSize is re-applied after the options dialog closes, whatever value it
            ' holds then, so a size picked there takes effect at once.
            ChangeToolbarIconSize(ToolbarIconSize)

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error in mnuViewOptions_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Only the exact string "16 X 16" gives the small layout (22-pixel strip, 16x16 buttons).
    ''' Every other value gives the large layout (34-pixel strip, 32x32 buttons). The strip is 6
    ''' pixels taller than its buttons in both cases, and only ToolStripButton items are resized.
    ''' </summary>
    Private Function ChangeToolbarIconSize(ByVal TBIcoSize As String) As Boolean
        Try
            Select Case TBIcoSize
                Case "16 X 16"
                    Me.ToolStrip1.Height = 22
                    Dim tmpItem As ToolStripItem
                    For Each tmpItem In ToolStrip1.Items
                        If tmpItem.GetType().ToString = "System.Windows.Forms.ToolStripButton" Then
                            tmpItem.Height = 16
                            tmpItem.Width = 16
                            tmpItem.ImageScaling = ToolStripItemImageScaling.SizeToFit
                        End If
                    Next

                Case Else
                    Me.ToolStrip1.Height = 34
                    Dim tmpItem As ToolStripItem
                    For Each tmpItem In ToolStrip1.Items
                        If tmpItem.GetType().ToString = "System.Windows.Forms.ToolStripButton" Then
                            tmpItem.Height = 32
                            tmpItem.Width = 32
                            tmpItem.ImageScaling = ToolStripItemImageScaling.SizeToFit
                        End If
                    Next
            End Select

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error in ChangeToolbarIconSize", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Function

    Private Sub mnuToolsChangeFont_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuToolsChangeFont.Click
        Try
            Dim tmpChild As Form
            tmpChild = Me.ActiveMdiChild
            If Not tmpChild Is Nothing Then
                ' The font dialog is offered only while a child is open; OK applies the chosen
                ' font to that child.
                If FontDialog.ShowDialog = Windows.Forms.DialogResult.OK Then
                    DirectCast(tmpChild, frmWinCCAuditChild).SetFont(FontDialog)
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error in mnuToolsChangeFont_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' The dialog's Apply button sets the font on the active child before OK is pressed; the sender
    ''' is the same FontDialog component.
    ''' </summary>
    Private Sub FontDialog_Apply(ByVal sender As Object, ByVal e As System.EventArgs) Handles FontDialog.Apply
        Try

            Dim tmpChild As Form
            tmpChild = Me.ActiveMdiChild
            If Not tmpChild Is Nothing Then
                DirectCast(tmpChild, frmWinCCAuditChild).SetFont(DirectCast(sender, System.Windows.Forms.FontDialog))
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error in FontDialog_Apply", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub mnuLanguageEnglish_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuLanguageEnglish.Click
        ChangeLanguage("en")
        ' The choice is stored in settings here and written to disk by the Save call in
        ' frmMain_FormClosing; the other language handlers do the same.
        My.Settings.Default.CurrentLanguage = "en"
    End Sub

    Private Sub mnuLanguageGerman_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuLanguageGerman.Click
        ChangeLanguage("de")
        My.Settings.Default.CurrentLanguage = "de"
    End Sub

    ''' <summary>
    ''' Shows image 0 of ImageList1 for a passed check and image 1 for a failed one, then enables or
    ''' disables printing to match the result.
    ''' </summary>
    Function IntegrityCheckIndicator(ByVal status As Boolean) As Boolean

        If status Then
            pboxIntgrityCheck.Image = ImageList1.Images(0)
        Else
            pboxIntgrityCheck.Image = ImageList1.Images(1)
        End If
        EnableDisablePrinting(status)
    End Function

    ''' <summary>
    ''' Sets the print-related menu items and toolbar buttons together so their enabled states
    ''' always agree.
    ''' </summary>
    Function EnableDisablePrinting(ByVal value As Boolean) As Boolean
        mnuFilePrintPreview.Enabled = value
        mnuFilePageSetup.Enabled = value
        mnuFilePrint.Enabled = value
        tbPrintPreview.Enabled = value
        tbPrint.Enabled = value
    End Function

    Private Sub mnuLanguageFrench_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuLanguageFrench.Click
        ChangeLanguage("fr")
        My.Settings.Default.CurrentLanguage = "fr"
    End Sub

    Private Sub mnuLanguageSpanish_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuLanguageSpanish.Click
        ChangeLanguage("es")
        My.Settings.Default.CurrentLanguage = "es"
    End Sub

    Private Sub mnuLanguageItalian_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuLanguageItalian.Click
        ChangeLanguage("it")
        My.Settings.Default.CurrentLanguage = "it"
    End Sub

    Private Sub lbQueries_ItemCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckEventArgs)

    End Sub

    Private Sub lbQueries_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs)

    End Sub

    ''' <summary>
    ''' Toolbar commands are dispatched by each clicked item's Tag; an item whose Tag matches none
    ''' of these strings does nothing.
    ''' </summary>
    Private Sub ToolStrip1_ItemClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles ToolStrip1.ItemClicked
        Try
            Select Case e.ClickedItem.Tag
                Case "SELECT"
                    SelectDB()
                Case "QUERY"
                    QueryData()
                Case "CLEAR"
                    ClearData()
                Case "AUTOSIZECOLUMN"
                    AUTOSIZECOLUMN()
                Case "EXPORTEXCEL"
                    ExportToExcel()
                Case "TOOLS"
                    ' Keeps mnuViewSidetools.Checked in step with the panel, the same toggle
                    ' mnuViewSidetools_Click performs from the menu.
                    If Me.pnToolbox.Visible Then
                        mnuViewSidetools.Checked = False
                        pnToolbox.Hide()
                    Else
                        mnuViewSidetools.Checked = True
                        pnToolbox.Show()
                    End If
                Case "PRINTPREVIEW"
                    PrintPreview()
                Case "PRINT"
                    Print()
            End Select
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error in ToolStrip1_ItemClicked", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    Private Sub mnuFileSelectDatabase_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFileSelectDatabase.Click
        SelectDB()
    End Sub

    Private Sub mnuFilePrintPreview_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFilePrintPreview.Click
        PrintPreview()
    End Sub

    Private Sub mnuToolsQuery_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuToolsQuery.Click
        QueryData()
    End Sub

    Private Sub mnuFileExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFileExit.Click
        Me.Close()
    End Sub

    Private Sub mnuToolsClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuToolsClear.Click
        ClearData()
    End Sub

    Private Sub mnuFilePrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFilePrint.Click
        Print()
    End Sub

    Private Sub mnuFilePageSetup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFilePageSetup.Click
        Try

            Dim tmpChild As Form
            tmpChild = Me.ActiveMdiChild
            If Not tmpChild Is Nothing Then
                ' Opens the active child's printer setup; nothing happens when no child is open.
                DirectCast(tmpChild, frmWinCCAuditChild).PrinterSetup()
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error in mnuFilePageSetup_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub mnuViewSidetools_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuViewSidetools.Click
        Try
            ' Toggles from the menu's own check mark rather than pnToolbox.Visible; the toolbar
            ' TOOLS case keeps the two in step.
            If mnuViewSidetools.Checked Then
                mnuViewSidetools.Checked = False
                pnToolbox.Hide()
            Else
                mnuViewSidetools.Checked = True
                pnToolbox.Show()
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error in mnuViewSidetools_Activate", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub mnuWindowTileHorizontal_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuWindowTileHorizontal.Click
        Me.LayoutMdi(MdiLayout.TileHorizontal)
    End Sub

    Private Sub mnuWindowTileVertical_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuWindowTileVertical.Click
        Me.LayoutMdi(MdiLayout.TileVertical)
    End Sub

    Private Sub mnuWindowCascade_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuWindowCascade.Click
        Me.LayoutMdi(MdiLayout.Cascade)
    End Sub

    Private Sub mnuToolsExportExcel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuToolsExportExcel.Click

        ExportToExcel()

    End Sub

    Private Sub mnuHelpAbout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuHelpAbout.Click

        MessageBox.Show("Audit Viewer" + vbCrLf + Application.ProductVersion, _
                        Application.ProductName, _
                        MessageBoxButtons.OK, _
                        MessageBoxIcon.Information)

    End Sub

    Private Sub mnuHelpContents_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuHelpContents.Click
        System.Windows.Forms.Help.ShowHelp(Me, helpfile)
    End Sub

    Private Sub mnuHelpSearch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuHelpSearch.Click
        ' Opens the help file's search view with an empty keyword.
        System.Windows.Forms.Help.ShowHelp(Me, helpfile, HelpNavigator.Find, "")
    End Sub

    ''' <summary>
    ''' Keeps the active child's date filter in line with the checkbox. Checking enables the pickers
    ''' and copies both picker values into the child. Unchecking disables the pickers, sets
    ''' DateFilter to False and clears only FromDate. With no child open, only the caption and the
    ''' pickers change.
    ''' </summary>
    Private Sub cboxDateTimeFilter_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboxDateTimeFilter.CheckedChanged
        Try
            Dim tmpChild As Form
            tmpChild = Me.ActiveMdiChild

            With CType(sender, CheckBox)
                If .CheckState = CheckState.Checked Then
                    cboxDateTimeFilter.Text = Me.m_ResourceManager.GetString("cboxDateTimeFilter_on.Text")
                    dtpFromDate.Enabled = True
                    dtpToDate.Enabled = True
                    If Not tmpChild Is Nothing Then
                        DirectCast(tmpChild, frmWinCCAuditChild).DateFilter = True
                        DirectCast(tmpChild, frmWinCCAuditChild).FromDate = dtpFromDate.Value
                        DirectCast(tmpChild, frmWinCCAuditChild).ToDate = dtpToDate.Value
                    End If
                Else
                    cboxDateTimeFilter.Text = Me.m_ResourceManager.GetString("cboxDateTimeFilter_off.Text")
                    dtpFromDate.Enabled = False
                    dtpToDate.Enabled = False
                    If Not tmpChild Is Nothing Then
                        DirectCast(tmpChild, frmWinCCAuditChild).DateFilter = False
                        DirectCast(tmpChild, frmWinCCAuditChild).FromDate = Nothing
                    End If
                End If
            End With
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error in cboxDateTimeFilter_CheckedChanged", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Holds the dictionary object last passed by FilterSelectionChanged; the assignment keeps that
    ''' same object rather than a copy.
    ''' </summary>
    Private _selectedFilterList As Dictionary(Of String, String)

    Private Sub FilterCriteriaTreeViewUserControl1_FilterSelectionChanged(ByVal filterList As Dictionary(Of String, String)) Handles FilterCriteriaTreeViewUserControl1.FilterSelectionChanged
        Me._selectedFilterList = filterList
    End Sub

    ''' <summary>
    ''' Returns that same dictionary to callers; it stays empty until the first
    ''' FilterSelectionChanged.
    ''' </summary>
    Public ReadOnly Property SelectedFilterList() As Dictionary(Of String, String)
        Get
            Return _selectedFilterList
        End Get
    End Property

    Private _isFilterSelected As Boolean
    ''' <summary>
    ''' True when at least one filter value reads "TRUE" in any letter case. For example, values
    ''' "False" and "true" give True, while an empty dictionary or all "False" gives False. When the
    ''' dictionary is Nothing, the getter ends without a Return and yields the Boolean default,
    ''' False.
    ''' </summary>
    Public ReadOnly Property IsFilterSelected() As Boolean
        Get
            Dim tmpValue As String
            tmpValue = String.Empty
            If Not _selectedFilterList Is Nothing Then
                For Each tmpValue In Me._selectedFilterList.Values
                    If tmpValue.ToUpper.Equals("TRUE") Then
                        Return True
                    End If
                Next
                Return False
            End If
        End Get
    End Property

    Private Sub MenuStrip1_MenuActivate(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuStrip1.MenuActivate
        ' While a menu is open the status hint is cleared; MenuStrip1_MenuDeactivate restores the
        ' localized PressF1 text.
        ToolStripStatusLabel1.Text = ""
    End Sub

    Private Sub MenuStrip1_MenuDeactivate(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuStrip1.MenuDeactivate
        ToolStripStatusLabel1.Text = m_ResourceManager.GetString("PressF1")
    End Sub

    Private Sub mnuViewStatusbar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuViewStatusbar.Click
        Try
            ' Toggles from the menu check mark, like mnuViewSidetools_Click; the starting check
            ' state comes from StatusStrip1.Visible in frmMain_Load.
            If mnuViewStatusbar.Checked Then
                mnuViewStatusbar.Checked = False
                StatusStrip1.Hide()
            Else
                mnuViewStatusbar.Checked = True
                StatusStrip1.Show()
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error in mnuViewStatusbar_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
End Class
