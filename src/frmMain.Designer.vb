<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMain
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
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
        Me.FontDialog = New System.Windows.Forms.FontDialog
        Me.PrintDialog1 = New System.Windows.Forms.PrintDialog
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip
        Me.tbDBBrowse = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.tbQuery = New System.Windows.Forms.ToolStripButton
        Me.tbClear = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator
        Me.tbColumnAutosize = New System.Windows.Forms.ToolStripButton
        Me.tbExportExcel = New System.Windows.Forms.ToolStripButton
        Me.tbToolbox = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator
        Me.tbPrintPreview = New System.Windows.Forms.ToolStripButton
        Me.tbPrint = New System.Windows.Forms.ToolStripButton
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip
        Me.mnuFile = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuFileSelectDatabase = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuFilePrintPreview = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuFilePageSetup = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuFilePrint = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuFileExit = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuTools = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuToolsQuery = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuToolsClear = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuToolsExportExcel = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuToolsChangeFont = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuView = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuViewStatusbar = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuViewSidetools = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuViewOptions = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuLanguage = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuLanguageLanguage = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuLanguageEnglish = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuLanguageGerman = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuLanguageFrench = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuLanguageSpanish = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuLanguageItalian = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuWindow = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuWindowTileHorizontal = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuWindowTileVertical = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuWindowCascade = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuHelp = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuHelpContents = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuHelpSearch = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuHelpAbout = New System.Windows.Forms.ToolStripMenuItem
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip
        Me.ToolStripStatusLabel1 = New System.Windows.Forms.ToolStripStatusLabel
        Me.ToolStripStatusLabel2 = New System.Windows.Forms.ToolStripStatusLabel
        Me.tslSQL = New System.Windows.Forms.ToolStripStatusLabel
        Me.pnDataValidityIndicator = New System.Windows.Forms.Panel
        Me.StatusStrip3 = New System.Windows.Forms.StatusStrip
        Me.ToolStripStatusLabel4 = New System.Windows.Forms.ToolStripStatusLabel
        Me.pboxIntgrityCheck = New System.Windows.Forms.PictureBox
        Me.pnToolbox = New System.Windows.Forms.TableLayoutPanel
        Me.pnFilterCriteria = New System.Windows.Forms.TableLayoutPanel
        Me.FilterCriteriaTreeViewUserControl1 = New AuditViewer.FilterCriteriaTreeViewUserControl
        Me.StatusStripQueries = New System.Windows.Forms.StatusStrip
        Me.ToolStripStatusLabelQueries = New System.Windows.Forms.ToolStripStatusLabel
        Me.StatusStrip2 = New System.Windows.Forms.StatusStrip
        Me.ToolStripStatusLabel5 = New System.Windows.Forms.ToolStripStatusLabel
        Me.pnDateTimeFilter = New System.Windows.Forms.Panel
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.cboxDateTimeFilter = New System.Windows.Forms.CheckBox
        Me.gbToDate = New System.Windows.Forms.GroupBox
        Me.dtpToDate = New System.Windows.Forms.DateTimePicker
        Me.gbFromDate = New System.Windows.Forms.GroupBox
        Me.dtpFromDate = New System.Windows.Forms.DateTimePicker
        Me.StatusStripDateTime = New System.Windows.Forms.StatusStrip
        Me.StatusLabelDateTime = New System.Windows.Forms.ToolStripStatusLabel
        Me.ToolStripStatusLabel3 = New System.Windows.Forms.ToolStripStatusLabel
        Me.ToolStripStatusLabelDateTime = New System.Windows.Forms.ToolStripStatusLabel
        Me.ImageList2 = New System.Windows.Forms.ImageList(Me.components)
        Me.ToolStrip1.SuspendLayout()
        Me.MenuStrip1.SuspendLayout()
        Me.StatusStrip1.SuspendLayout()
        Me.pnDataValidityIndicator.SuspendLayout()
        Me.StatusStrip3.SuspendLayout()
        CType(Me.pboxIntgrityCheck, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnToolbox.SuspendLayout()
        Me.pnFilterCriteria.SuspendLayout()
        Me.StatusStripQueries.SuspendLayout()
        Me.StatusStrip2.SuspendLayout()
        Me.pnDateTimeFilter.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.gbToDate.SuspendLayout()
        Me.gbFromDate.SuspendLayout()
        Me.StatusStripDateTime.SuspendLayout()
        Me.SuspendLayout()
        '
        'PrintDialog1
        '
        Me.PrintDialog1.UseEXDialog = True
        '
        'ToolStrip1
        '
        Me.ToolStrip1.AutoSize = False
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tbDBBrowse, Me.ToolStripSeparator1, Me.tbQuery, Me.tbClear, Me.ToolStripSeparator2, Me.tbColumnAutosize, Me.tbExportExcel, Me.tbToolbox, Me.ToolStripSeparator3, Me.tbPrintPreview, Me.tbPrint})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 24)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(821, 25)
        Me.ToolStrip1.Stretch = True
        Me.ToolStrip1.TabIndex = 16
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'tbDBBrowse
        '
        Me.tbDBBrowse.AutoSize = False
        Me.tbDBBrowse.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tbDBBrowse.Image = CType(resources.GetObject("tbDBBrowse.Image"), System.Drawing.Image)
        Me.tbDBBrowse.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbDBBrowse.Name = "tbDBBrowse"
        Me.tbDBBrowse.Size = New System.Drawing.Size(23, 22)
        Me.tbDBBrowse.Tag = "SELECT"
        Me.tbDBBrowse.Text = "ToolStripButton1"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 25)
        '
        'tbQuery
        '
        Me.tbQuery.AutoSize = False
        Me.tbQuery.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tbQuery.Image = CType(resources.GetObject("tbQuery.Image"), System.Drawing.Image)
        Me.tbQuery.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbQuery.Name = "tbQuery"
        Me.tbQuery.Size = New System.Drawing.Size(23, 22)
        Me.tbQuery.Tag = "QUERY"
        Me.tbQuery.Text = "ToolStripButton2"
        '
        'tbClear
        '
        Me.tbClear.AutoSize = False
        Me.tbClear.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tbClear.Image = CType(resources.GetObject("tbClear.Image"), System.Drawing.Image)
        Me.tbClear.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbClear.Name = "tbClear"
        Me.tbClear.Size = New System.Drawing.Size(23, 22)
        Me.tbClear.Tag = "CLEAR"
        Me.tbClear.Text = "ToolStripButton3"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(6, 25)
        '
        'tbColumnAutosize
        '
        Me.tbColumnAutosize.AutoSize = False
        Me.tbColumnAutosize.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tbColumnAutosize.Image = CType(resources.GetObject("tbColumnAutosize.Image"), System.Drawing.Image)
        Me.tbColumnAutosize.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbColumnAutosize.Name = "tbColumnAutosize"
        Me.tbColumnAutosize.Size = New System.Drawing.Size(23, 22)
        Me.tbColumnAutosize.Tag = "AUTOSIZECOLUMN"
        Me.tbColumnAutosize.Text = "ToolStripButton4"
        '
        'tbExportExcel
        '
        Me.tbExportExcel.AutoSize = False
        Me.tbExportExcel.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tbExportExcel.Image = CType(resources.GetObject("tbExportExcel.Image"), System.Drawing.Image)
        Me.tbExportExcel.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbExportExcel.Name = "tbExportExcel"
        Me.tbExportExcel.Size = New System.Drawing.Size(23, 22)
        Me.tbExportExcel.Tag = "EXPORTEXCEL"
        Me.tbExportExcel.Text = "ToolStripButton5"
        '
        'tbToolbox
        '
        Me.tbToolbox.AutoSize = False
        Me.tbToolbox.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tbToolbox.Image = CType(resources.GetObject("tbToolbox.Image"), System.Drawing.Image)
        Me.tbToolbox.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbToolbox.Name = "tbToolbox"
        Me.tbToolbox.Size = New System.Drawing.Size(23, 22)
        Me.tbToolbox.Tag = "TOOLS"
        Me.tbToolbox.Text = "ToolStripButton6"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(6, 25)
        '
        'tbPrintPreview
        '
        Me.tbPrintPreview.AutoSize = False
        Me.tbPrintPreview.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tbPrintPreview.Image = CType(resources.GetObject("tbPrintPreview.Image"), System.Drawing.Image)
        Me.tbPrintPreview.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbPrintPreview.Name = "tbPrintPreview"
        Me.tbPrintPreview.Size = New System.Drawing.Size(23, 22)
        Me.tbPrintPreview.Tag = "PRINTPREVIEW"
        Me.tbPrintPreview.Text = "ToolStripButton7"
        '
        'tbPrint
        '
        Me.tbPrint.AutoSize = False
        Me.tbPrint.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tbPrint.Image = CType(resources.GetObject("tbPrint.Image"), System.Drawing.Image)
        Me.tbPrint.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbPrint.Name = "tbPrint"
        Me.tbPrint.Size = New System.Drawing.Size(23, 22)
        Me.tbPrint.Tag = "PRINT"
        Me.tbPrint.Text = "ToolStripButton8"
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuFile, Me.mnuTools, Me.mnuView, Me.mnuLanguage, Me.mnuWindow, Me.mnuHelp})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(821, 24)
        Me.MenuStrip1.TabIndex = 17
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'mnuFile
        '
        Me.mnuFile.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuFileSelectDatabase, Me.mnuFilePrintPreview, Me.mnuFilePageSetup, Me.mnuFilePrint, Me.mnuFileExit})
        Me.mnuFile.Name = "mnuFile"
        Me.mnuFile.Size = New System.Drawing.Size(115, 20)
        Me.mnuFile.Text = "ToolStripMenuItem1"
        '
        'mnuFileSelectDatabase
        '
        Me.mnuFileSelectDatabase.Name = "mnuFileSelectDatabase"
        Me.mnuFileSelectDatabase.Size = New System.Drawing.Size(181, 22)
        Me.mnuFileSelectDatabase.Text = "ToolStripMenuItem1"
        '
        'mnuFilePrintPreview
        '
        Me.mnuFilePrintPreview.Name = "mnuFilePrintPreview"
        Me.mnuFilePrintPreview.Size = New System.Drawing.Size(181, 22)
        Me.mnuFilePrintPreview.Text = "ToolStripMenuItem1"
        '
        'mnuFilePageSetup
        '
        Me.mnuFilePageSetup.Name = "mnuFilePageSetup"
        Me.mnuFilePageSetup.Size = New System.Drawing.Size(181, 22)
        Me.mnuFilePageSetup.Text = "ToolStripMenuItem2"
        '
        'mnuFilePrint
        '
        Me.mnuFilePrint.Name = "mnuFilePrint"
        Me.mnuFilePrint.Size = New System.Drawing.Size(181, 22)
        Me.mnuFilePrint.Text = "ToolStripMenuItem3"
        '
        'mnuFileExit
        '
        Me.mnuFileExit.Name = "mnuFileExit"
        Me.mnuFileExit.Size = New System.Drawing.Size(181, 22)
        Me.mnuFileExit.Text = "ToolStripMenuItem4"
        '
        'mnuTools
        '
        Me.mnuTools.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuToolsQuery, Me.mnuToolsClear, Me.mnuToolsExportExcel, Me.mnuToolsChangeFont})
        Me.mnuTools.Name = "mnuTools"
        Me.mnuTools.Size = New System.Drawing.Size(115, 20)
        Me.mnuTools.Text = "ToolStripMenuItem2"
        '
        'mnuToolsQuery
        '
        Me.mnuToolsQuery.Name = "mnuToolsQuery"
        Me.mnuToolsQuery.Size = New System.Drawing.Size(181, 22)
        Me.mnuToolsQuery.Text = "ToolStripMenuItem1"
        '
        'mnuToolsClear
        '
        Me.mnuToolsClear.Name = "mnuToolsClear"
        Me.mnuToolsClear.Size = New System.Drawing.Size(181, 22)
        Me.mnuToolsClear.Text = "ToolStripMenuItem2"
        '
        'mnuToolsExportExcel
        '
        Me.mnuToolsExportExcel.Name = "mnuToolsExportExcel"
        Me.mnuToolsExportExcel.Size = New System.Drawing.Size(181, 22)
        Me.mnuToolsExportExcel.Text = "ToolStripMenuItem3"
        '
        'mnuToolsChangeFont
        '
        Me.mnuToolsChangeFont.Name = "mnuToolsChangeFont"
        Me.mnuToolsChangeFont.Size = New System.Drawing.Size(181, 22)
        Me.mnuToolsChangeFont.Text = "ToolStripMenuItem4"
        '
        'mnuView
        '
        Me.mnuView.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuViewStatusbar, Me.mnuViewSidetools, Me.mnuViewOptions})
        Me.mnuView.Name = "mnuView"
        Me.mnuView.Size = New System.Drawing.Size(115, 20)
        Me.mnuView.Text = "ToolStripMenuItem3"
        '
        'mnuViewStatusbar
        '
        Me.mnuViewStatusbar.Name = "mnuViewStatusbar"
        Me.mnuViewStatusbar.Size = New System.Drawing.Size(181, 22)
        Me.mnuViewStatusbar.Text = "ToolStripMenuItem1"
        '
        'mnuViewSidetools
        '
        Me.mnuViewSidetools.Name = "mnuViewSidetools"
        Me.mnuViewSidetools.Size = New System.Drawing.Size(181, 22)
        Me.mnuViewSidetools.Text = "ToolStripMenuItem2"
        '
        'mnuViewOptions
        '
        Me.mnuViewOptions.Name = "mnuViewOptions"
        Me.mnuViewOptions.Size = New System.Drawing.Size(181, 22)
        Me.mnuViewOptions.Text = "ToolStripMenuItem3"
        '
        'mnuLanguage
        '
        Me.mnuLanguage.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuLanguageLanguage})
        Me.mnuLanguage.Name = "mnuLanguage"
        Me.mnuLanguage.Size = New System.Drawing.Size(115, 20)
        Me.mnuLanguage.Text = "ToolStripMenuItem4"
        '
        'mnuLanguageLanguage
        '
        Me.mnuLanguageLanguage.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuLanguageEnglish, Me.mnuLanguageGerman, Me.mnuLanguageFrench, Me.mnuLanguageSpanish, Me.mnuLanguageItalian})
        Me.mnuLanguageLanguage.Name = "mnuLanguageLanguage"
        Me.mnuLanguageLanguage.Size = New System.Drawing.Size(199, 22)
        Me.mnuLanguageLanguage.Text = "mnuLanguageLanguage"
        '
        'mnuLanguageEnglish
        '
        Me.mnuLanguageEnglish.Name = "mnuLanguageEnglish"
        Me.mnuLanguageEnglish.Size = New System.Drawing.Size(189, 22)
        Me.mnuLanguageEnglish.Text = "mnuLanguageEnglish"
        '
        'mnuLanguageGerman
        '
        Me.mnuLanguageGerman.Name = "mnuLanguageGerman"
        Me.mnuLanguageGerman.Size = New System.Drawing.Size(189, 22)
        Me.mnuLanguageGerman.Text = "mnuLanguageGerman"
        '
        'mnuLanguageFrench
        '
        Me.mnuLanguageFrench.Name = "mnuLanguageFrench"
        Me.mnuLanguageFrench.Size = New System.Drawing.Size(189, 22)
        Me.mnuLanguageFrench.Text = "mnuLanguageFrench"
        '
        'mnuLanguageSpanish
        '
        Me.mnuLanguageSpanish.Name = "mnuLanguageSpanish"
        Me.mnuLanguageSpanish.Size = New System.Drawing.Size(189, 22)
        Me.mnuLanguageSpanish.Text = "mnuLanguageSpanish"
        '
        'mnuLanguageItalian
        '
        Me.mnuLanguageItalian.Name = "mnuLanguageItalian"
        Me.mnuLanguageItalian.Size = New System.Drawing.Size(189, 22)
        Me.mnuLanguageItalian.Text = "mnuLanguageItalian"
        '
        'mnuWindow
        '
        Me.mnuWindow.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuWindowTileHorizontal, Me.mnuWindowTileVertical, Me.mnuWindowCascade})
        Me.mnuWindow.Name = "mnuWindow"
        Me.mnuWindow.Size = New System.Drawing.Size(115, 20)
        Me.mnuWindow.Text = "ToolStripMenuItem5"
        '
        'mnuWindowTileHorizontal
        '
        Me.mnuWindowTileHorizontal.Name = "mnuWindowTileHorizontal"
        Me.mnuWindowTileHorizontal.Size = New System.Drawing.Size(207, 22)
        Me.mnuWindowTileHorizontal.Text = "mnuWindowTileHorizontal"
        '
        'mnuWindowTileVertical
        '
        Me.mnuWindowTileVertical.Name = "mnuWindowTileVertical"
        Me.mnuWindowTileVertical.Size = New System.Drawing.Size(207, 22)
        Me.mnuWindowTileVertical.Text = "mnuWindowTileVertical"
        '
        'mnuWindowCascade
        '
        Me.mnuWindowCascade.Name = "mnuWindowCascade"
        Me.mnuWindowCascade.Size = New System.Drawing.Size(207, 22)
        Me.mnuWindowCascade.Text = "mnuWindowCascade"
        '
        'mnuHelp
        '
        Me.mnuHelp.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuHelpContents, Me.mnuHelpSearch, Me.mnuHelpAbout})
        Me.mnuHelp.Name = "mnuHelp"
        Me.mnuHelp.Size = New System.Drawing.Size(115, 20)
        Me.mnuHelp.Text = "ToolStripMenuItem6"
        '
        'mnuHelpContents
        '
        Me.mnuHelpContents.Name = "mnuHelpContents"
        Me.mnuHelpContents.Size = New System.Drawing.Size(170, 22)
        Me.mnuHelpContents.Text = "mnuHelpContents"
        '
        'mnuHelpSearch
        '
        Me.mnuHelpSearch.Name = "mnuHelpSearch"
        Me.mnuHelpSearch.Size = New System.Drawing.Size(170, 22)
        Me.mnuHelpSearch.Text = "mnuHelpSearch"
        '
        'mnuHelpAbout
        '
        Me.mnuHelpAbout.Name = "mnuHelpAbout"
        Me.mnuHelpAbout.Size = New System.Drawing.Size(170, 22)
        Me.mnuHelpAbout.Text = "mnuHelpAbout"
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "greenlight.gif")
        Me.ImageList1.Images.SetKeyName(1, "redlight.gif")
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripStatusLabel1, Me.ToolStripStatusLabel2, Me.tslSQL})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 628)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(821, 23)
        Me.StatusStrip1.TabIndex = 15
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'ToolStripStatusLabel1
        '
        Me.ToolStripStatusLabel1.Name = "ToolStripStatusLabel1"
        Me.ToolStripStatusLabel1.Padding = New System.Windows.Forms.Padding(0, 3, 0, 2)
        Me.ToolStripStatusLabel1.Size = New System.Drawing.Size(780, 18)
        Me.ToolStripStatusLabel1.Spring = True
        Me.ToolStripStatusLabel1.Text = "Press F1 for Help"
        Me.ToolStripStatusLabel1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ToolStripStatusLabel2
        '
        Me.ToolStripStatusLabel2.Name = "ToolStripStatusLabel2"
        Me.ToolStripStatusLabel2.Size = New System.Drawing.Size(0, 18)
        '
        'tslSQL
        '
        Me.tslSQL.Name = "tslSQL"
        Me.tslSQL.Size = New System.Drawing.Size(26, 18)
        Me.tslSQL.Text = "SQL"
        '
        'pnDataValidityIndicator
        '
        Me.pnDataValidityIndicator.Controls.Add(Me.StatusStrip3)
        Me.pnDataValidityIndicator.Controls.Add(Me.pboxIntgrityCheck)
        Me.pnDataValidityIndicator.Location = New System.Drawing.Point(406, 311)
        Me.pnDataValidityIndicator.Name = "pnDataValidityIndicator"
        Me.pnDataValidityIndicator.Size = New System.Drawing.Size(198, 192)
        Me.pnDataValidityIndicator.TabIndex = 23
        '
        'StatusStrip3
        '
        Me.StatusStrip3.BackColor = System.Drawing.SystemColors.GradientActiveCaption
        Me.StatusStrip3.Dock = System.Windows.Forms.DockStyle.Top
        Me.StatusStrip3.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripStatusLabel4})
        Me.StatusStrip3.Location = New System.Drawing.Point(0, 0)
        Me.StatusStrip3.Name = "StatusStrip3"
        Me.StatusStrip3.Size = New System.Drawing.Size(198, 22)
        Me.StatusStrip3.TabIndex = 2
        Me.StatusStrip3.Text = "Data Validity Indicator"
        '
        'ToolStripStatusLabel4
        '
        Me.ToolStripStatusLabel4.Name = "ToolStripStatusLabel4"
        Me.ToolStripStatusLabel4.Size = New System.Drawing.Size(113, 17)
        Me.ToolStripStatusLabel4.Text = "Data Validity Indicator"
        '
        'pboxIntgrityCheck
        '
        Me.pboxIntgrityCheck.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.pboxIntgrityCheck.Image = CType(resources.GetObject("pboxIntgrityCheck.Image"), System.Drawing.Image)
        Me.pboxIntgrityCheck.Location = New System.Drawing.Point(75, 72)
        Me.pboxIntgrityCheck.Name = "pboxIntgrityCheck"
        Me.pboxIntgrityCheck.Size = New System.Drawing.Size(48, 48)
        Me.pboxIntgrityCheck.TabIndex = 1
        Me.pboxIntgrityCheck.TabStop = False
        '
        'pnToolbox
        '
        Me.pnToolbox.ColumnCount = 1
        Me.pnToolbox.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.pnToolbox.Controls.Add(Me.pnFilterCriteria, 0, 1)
        Me.pnToolbox.Controls.Add(Me.StatusStrip2, 0, 0)
        Me.pnToolbox.Controls.Add(Me.pnDateTimeFilter, 0, 2)
        Me.pnToolbox.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnToolbox.Location = New System.Drawing.Point(0, 49)
        Me.pnToolbox.Name = "pnToolbox"
        Me.pnToolbox.RowCount = 3
        Me.pnToolbox.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.pnToolbox.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.pnToolbox.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.pnToolbox.Size = New System.Drawing.Size(231, 579)
        Me.pnToolbox.TabIndex = 36
        '
        'pnFilterCriteria
        '
        Me.pnFilterCriteria.ColumnCount = 1
        Me.pnFilterCriteria.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.pnFilterCriteria.Controls.Add(Me.FilterCriteriaTreeViewUserControl1, 0, 1)
        Me.pnFilterCriteria.Controls.Add(Me.StatusStripQueries, 0, 0)
        Me.pnFilterCriteria.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnFilterCriteria.Location = New System.Drawing.Point(3, 23)
        Me.pnFilterCriteria.Name = "pnFilterCriteria"
        Me.pnFilterCriteria.RowCount = 2
        Me.pnFilterCriteria.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.pnFilterCriteria.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.pnFilterCriteria.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.pnFilterCriteria.Size = New System.Drawing.Size(225, 273)
        Me.pnFilterCriteria.TabIndex = 38
        '
        'FilterCriteriaTreeViewUserControl1
        '
        Me.FilterCriteriaTreeViewUserControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FilterCriteriaTreeViewUserControl1.Location = New System.Drawing.Point(3, 23)
        Me.FilterCriteriaTreeViewUserControl1.Name = "FilterCriteriaTreeViewUserControl1"
        Me.FilterCriteriaTreeViewUserControl1.Size = New System.Drawing.Size(219, 247)
        Me.FilterCriteriaTreeViewUserControl1.TabIndex = 34
        '
        'StatusStripQueries
        '
        Me.StatusStripQueries.BackColor = System.Drawing.SystemColors.GradientActiveCaption
        Me.StatusStripQueries.Dock = System.Windows.Forms.DockStyle.Top
        Me.StatusStripQueries.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripStatusLabelQueries})
        Me.StatusStripQueries.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.HorizontalStackWithOverflow
        Me.StatusStripQueries.Location = New System.Drawing.Point(0, 0)
        Me.StatusStripQueries.Name = "StatusStripQueries"
        Me.StatusStripQueries.Size = New System.Drawing.Size(225, 20)
        Me.StatusStripQueries.TabIndex = 30
        Me.StatusStripQueries.Text = "StatusStrip2"
        '
        'ToolStripStatusLabelQueries
        '
        Me.ToolStripStatusLabelQueries.Name = "ToolStripStatusLabelQueries"
        Me.ToolStripStatusLabelQueries.Size = New System.Drawing.Size(0, 15)
        '
        'StatusStrip2
        '
        Me.StatusStrip2.Dock = System.Windows.Forms.DockStyle.Top
        Me.StatusStrip2.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripStatusLabel5})
        Me.StatusStrip2.Location = New System.Drawing.Point(0, 0)
        Me.StatusStrip2.Name = "StatusStrip2"
        Me.StatusStrip2.Size = New System.Drawing.Size(231, 20)
        Me.StatusStrip2.TabIndex = 39
        Me.StatusStrip2.Text = "StatusStrip2"
        '
        'ToolStripStatusLabel5
        '
        Me.ToolStripStatusLabel5.Name = "ToolStripStatusLabel5"
        Me.ToolStripStatusLabel5.Size = New System.Drawing.Size(0, 15)
        '
        'pnDateTimeFilter
        '
        Me.pnDateTimeFilter.Controls.Add(Me.GroupBox1)
        Me.pnDateTimeFilter.Controls.Add(Me.StatusStripDateTime)
        Me.pnDateTimeFilter.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnDateTimeFilter.Location = New System.Drawing.Point(3, 302)
        Me.pnDateTimeFilter.Name = "pnDateTimeFilter"
        Me.pnDateTimeFilter.Size = New System.Drawing.Size(225, 274)
        Me.pnDateTimeFilter.TabIndex = 38
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.cboxDateTimeFilter)
        Me.GroupBox1.Controls.Add(Me.gbToDate)
        Me.GroupBox1.Controls.Add(Me.gbFromDate)
        Me.GroupBox1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox1.Location = New System.Drawing.Point(0, 22)
        Me.GroupBox1.Margin = New System.Windows.Forms.Padding(2)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Padding = New System.Windows.Forms.Padding(2)
        Me.GroupBox1.Size = New System.Drawing.Size(225, 252)
        Me.GroupBox1.TabIndex = 1
        Me.GroupBox1.TabStop = False
        '
        'cboxDateTimeFilter
        '
        Me.cboxDateTimeFilter.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboxDateTimeFilter.Appearance = System.Windows.Forms.Appearance.Button
        Me.cboxDateTimeFilter.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cboxDateTimeFilter.Location = New System.Drawing.Point(9, 134)
        Me.cboxDateTimeFilter.Name = "cboxDateTimeFilter"
        Me.cboxDateTimeFilter.Size = New System.Drawing.Size(206, 41)
        Me.cboxDateTimeFilter.TabIndex = 2
        Me.cboxDateTimeFilter.Text = "Date Time Filter OFF"
        Me.cboxDateTimeFilter.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.cboxDateTimeFilter.UseVisualStyleBackColor = True
        '
        'gbToDate
        '
        Me.gbToDate.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.gbToDate.Controls.Add(Me.dtpToDate)
        Me.gbToDate.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.gbToDate.Location = New System.Drawing.Point(9, 66)
        Me.gbToDate.Name = "gbToDate"
        Me.gbToDate.Size = New System.Drawing.Size(215, 51)
        Me.gbToDate.TabIndex = 1
        Me.gbToDate.TabStop = False
        Me.gbToDate.Text = "To Date"
        '
        'dtpToDate
        '
        Me.dtpToDate.CustomFormat = "yyyy-MM-dd-HH:mm:ss"
        Me.dtpToDate.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dtpToDate.Enabled = False
        Me.dtpToDate.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtpToDate.Location = New System.Drawing.Point(3, 17)
        Me.dtpToDate.Name = "dtpToDate"
        Me.dtpToDate.ShowUpDown = True
        Me.dtpToDate.Size = New System.Drawing.Size(209, 21)
        Me.dtpToDate.TabIndex = 0
        '
        'gbFromDate
        '
        Me.gbFromDate.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.gbFromDate.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.gbFromDate.Controls.Add(Me.dtpFromDate)
        Me.gbFromDate.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.gbFromDate.Location = New System.Drawing.Point(5, 18)
        Me.gbFromDate.Name = "gbFromDate"
        Me.gbFromDate.Size = New System.Drawing.Size(215, 42)
        Me.gbFromDate.TabIndex = 0
        Me.gbFromDate.TabStop = False
        Me.gbFromDate.Text = "From Date"
        '
        'dtpFromDate
        '
        Me.dtpFromDate.CustomFormat = "yyyy-MM-dd-HH:mm:ss"
        Me.dtpFromDate.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dtpFromDate.Enabled = False
        Me.dtpFromDate.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtpFromDate.Location = New System.Drawing.Point(3, 17)
        Me.dtpFromDate.Name = "dtpFromDate"
        Me.dtpFromDate.ShowUpDown = True
        Me.dtpFromDate.Size = New System.Drawing.Size(209, 21)
        Me.dtpFromDate.TabIndex = 0
        '
        'StatusStripDateTime
        '
        Me.StatusStripDateTime.BackColor = System.Drawing.SystemColors.GradientActiveCaption
        Me.StatusStripDateTime.Dock = System.Windows.Forms.DockStyle.Top
        Me.StatusStripDateTime.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.StatusLabelDateTime, Me.ToolStripStatusLabel3, Me.ToolStripStatusLabelDateTime})
        Me.StatusStripDateTime.Location = New System.Drawing.Point(0, 0)
        Me.StatusStripDateTime.Name = "StatusStripDateTime"
        Me.StatusStripDateTime.Size = New System.Drawing.Size(225, 22)
        Me.StatusStripDateTime.TabIndex = 1
        Me.StatusStripDateTime.Text = "StatusStrip4"
        '
        'StatusLabelDateTime
        '
        Me.StatusLabelDateTime.BackColor = System.Drawing.SystemColors.GradientActiveCaption
        Me.StatusLabelDateTime.Name = "StatusLabelDateTime"
        Me.StatusLabelDateTime.Size = New System.Drawing.Size(0, 17)
        '
        'ToolStripStatusLabel3
        '
        Me.ToolStripStatusLabel3.Name = "ToolStripStatusLabel3"
        Me.ToolStripStatusLabel3.Size = New System.Drawing.Size(0, 17)
        '
        'ToolStripStatusLabelDateTime
        '
        Me.ToolStripStatusLabelDateTime.Name = "ToolStripStatusLabelDateTime"
        Me.ToolStripStatusLabelDateTime.Size = New System.Drawing.Size(0, 17)
        '
        'ImageList2
        '
        Me.ImageList2.ImageStream = CType(resources.GetObject("ImageList2.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList2.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList2.Images.SetKeyName(0, "notSelected.ico")
        Me.ImageList2.Images.SetKeyName(1, "allSelected.ico")
        Me.ImageList2.Images.SetKeyName(2, "partSelected.ico")
        '
        'frmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(821, 651)
        Me.Controls.Add(Me.pnDataValidityIndicator)
        Me.Controls.Add(Me.pnToolbox)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.IsMdiContainer = True
        Me.Name = "frmMain"
        Me.Text = "SIMATIC WinCC Audit Viewer"
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.pnDataValidityIndicator.ResumeLayout(False)
        Me.pnDataValidityIndicator.PerformLayout()
        Me.StatusStrip3.ResumeLayout(False)
        Me.StatusStrip3.PerformLayout()
        CType(Me.pboxIntgrityCheck, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnToolbox.ResumeLayout(False)
        Me.pnToolbox.PerformLayout()
        Me.pnFilterCriteria.ResumeLayout(False)
        Me.pnFilterCriteria.PerformLayout()
        Me.StatusStripQueries.ResumeLayout(False)
        Me.StatusStripQueries.PerformLayout()
        Me.StatusStrip2.ResumeLayout(False)
        Me.StatusStrip2.PerformLayout()
        Me.pnDateTimeFilter.ResumeLayout(False)
        Me.pnDateTimeFilter.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.gbToDate.ResumeLayout(False)
        Me.gbFromDate.ResumeLayout(False)
        Me.StatusStripDateTime.ResumeLayout(False)
        Me.StatusStripDateTime.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents FontDialog As System.Windows.Forms.FontDialog
    Friend WithEvents PrintDialog1 As System.Windows.Forms.PrintDialog
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents tbDBBrowse As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tbQuery As System.Windows.Forms.ToolStripButton
    Friend WithEvents tbClear As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tbColumnAutosize As System.Windows.Forms.ToolStripButton
    Friend WithEvents tbExportExcel As System.Windows.Forms.ToolStripButton
    Friend WithEvents tbToolbox As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tbPrintPreview As System.Windows.Forms.ToolStripButton
    Friend WithEvents tbPrint As System.Windows.Forms.ToolStripButton
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents mnuFile As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFileSelectDatabase As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFilePrintPreview As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFilePageSetup As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFilePrint As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFileExit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuTools As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuToolsQuery As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuToolsClear As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuToolsExportExcel As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuToolsChangeFont As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuView As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuViewStatusbar As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuViewSidetools As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuViewOptions As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuLanguage As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuLanguageLanguage As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuLanguageEnglish As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuLanguageGerman As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuLanguageFrench As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuLanguageSpanish As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuLanguageItalian As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuWindow As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuWindowTileHorizontal As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuWindowTileVertical As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuWindowCascade As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuHelp As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuHelpContents As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuHelpSearch As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuHelpAbout As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents ToolStripStatusLabel1 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents pnDataValidityIndicator As System.Windows.Forms.Panel
    Friend WithEvents pboxIntgrityCheck As System.Windows.Forms.PictureBox
    Friend WithEvents ToolStripStatusLabel2 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents tslSQL As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents StatusStrip3 As System.Windows.Forms.StatusStrip
    Friend WithEvents ToolStripStatusLabel4 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents pnToolbox As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents pnDateTimeFilter As System.Windows.Forms.Panel
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents cboxDateTimeFilter As System.Windows.Forms.CheckBox
    Friend WithEvents gbToDate As System.Windows.Forms.GroupBox
    Friend WithEvents dtpToDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents gbFromDate As System.Windows.Forms.GroupBox
    Friend WithEvents dtpFromDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents StatusStripDateTime As System.Windows.Forms.StatusStrip
    Friend WithEvents StatusLabelDateTime As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ToolStripStatusLabel3 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ToolStripStatusLabelDateTime As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents StatusStrip2 As System.Windows.Forms.StatusStrip
    Friend WithEvents ToolStripStatusLabel5 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents pnFilterCriteria As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents StatusStripQueries As System.Windows.Forms.StatusStrip
    Friend WithEvents ToolStripStatusLabelQueries As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents FilterCriteriaTreeViewUserControl1 As FilterCriteriaTreeViewUserControl
    Friend WithEvents ImageList2 As System.Windows.Forms.ImageList
End Class
