<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmWinCCAuditChild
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
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmWinCCAuditChild))
        Me.dlgOpen = New System.Windows.Forms.OpenFileDialog()
        Me.dlgSave = New System.Windows.Forms.SaveFileDialog()
        Me.ContextMenuColumns = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.PageSetupDialog1 = New System.Windows.Forms.PageSetupDialog()
        Me.PrintPreviewDialog1 = New System.Windows.Forms.PrintPreviewDialog()
        Me.PrintDocument1 = New System.Drawing.Printing.PrintDocument()
        Me.PrintDialog1 = New System.Windows.Forms.PrintDialog()
        Me.Tabcontrol1 = New System.Windows.Forms.TabControl()
        Me.dcAllAudits = New System.Windows.Forms.TabPage()
        Me.dgAllAudits = New System.Windows.Forms.DataGridView()
        Me.dcConfiguration = New System.Windows.Forms.TabPage()
        Me.dgConfiguration = New System.Windows.Forms.DataGridView()
        Me.dcRuntime = New System.Windows.Forms.TabPage()
        Me.dgRuntime = New System.Windows.Forms.DataGridView()
        Me.dcDocumentControl = New System.Windows.Forms.TabPage()
        Me.dgDocumentControl = New System.Windows.Forms.DataGridView()
        Me.dcWinCCAudit = New System.Windows.Forms.TabPage()
        Me.dgWinCCAudit = New System.Windows.Forms.DataGridView()
        Me.dcCustom = New System.Windows.Forms.TabPage()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.dgCustom = New System.Windows.Forms.DataGridView()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.StatusStrip4 = New System.Windows.Forms.StatusStrip()
        Me.ToolStripStatusLabel4 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.StatusStrip3 = New System.Windows.Forms.StatusStrip()
        Me.ToolStripStatusLabel3 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.StatusStrip2 = New System.Windows.Forms.StatusStrip()
        Me.ToolStripStatusLabel2 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.ToolStripButton1 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton2 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripButton3 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripButton4 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton5 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.lblItemOpenedQuery = New System.Windows.Forms.ToolStripLabel()
        Me.lvSelectFields = New System.Windows.Forms.ListView()
        Me.ColumnHeader4 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.lvWhere = New AuditViewer.myListView()
        Me.ColumnHeader1 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader2 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader3 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.txtUserQuery = New System.Windows.Forms.TextBox()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.ToolStripStatusLabel1 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Tabcontrol1.SuspendLayout()
        Me.dcAllAudits.SuspendLayout()
        CType(Me.dgAllAudits, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.dcConfiguration.SuspendLayout()
        CType(Me.dgConfiguration, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.dcRuntime.SuspendLayout()
        CType(Me.dgRuntime, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.dcDocumentControl.SuspendLayout()
        CType(Me.dgDocumentControl, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.dcWinCCAudit.SuspendLayout()
        CType(Me.dgWinCCAudit, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.dcCustom.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        CType(Me.dgCustom, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.StatusStrip4.SuspendLayout()
        Me.StatusStrip3.SuspendLayout()
        Me.StatusStrip2.SuspendLayout()
        Me.ToolStrip1.SuspendLayout()
        Me.StatusStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'dlgOpen
        '
        Me.dlgOpen.Filter = "Viewer Query Files (*.vqf)|*.vqf"
        '
        'dlgSave
        '
        Me.dlgSave.Filter = "Viewer Query Files (*.vqf)|*.vqf"
        '
        'ContextMenuColumns
        '
        Me.ContextMenuColumns.Name = "ContextMenuColumns"
        Me.ContextMenuColumns.Size = New System.Drawing.Size(61, 4)
        '
        'PrintPreviewDialog1
        '
        Me.PrintPreviewDialog1.AutoScrollMargin = New System.Drawing.Size(0, 0)
        Me.PrintPreviewDialog1.AutoScrollMinSize = New System.Drawing.Size(0, 0)
        Me.PrintPreviewDialog1.ClientSize = New System.Drawing.Size(400, 300)
        Me.PrintPreviewDialog1.Enabled = True
        Me.PrintPreviewDialog1.Icon = CType(resources.GetObject("PrintPreviewDialog1.Icon"), System.Drawing.Icon)
        Me.PrintPreviewDialog1.Name = "PrintPreviewDialog1"
        Me.PrintPreviewDialog1.Visible = False
        '
        'PrintDialog1
        '
        Me.PrintDialog1.UseEXDialog = True
        '
        'Tabcontrol1
        '
        Me.Tabcontrol1.Controls.Add(Me.dcAllAudits)
        Me.Tabcontrol1.Controls.Add(Me.dcConfiguration)
        Me.Tabcontrol1.Controls.Add(Me.dcRuntime)
        Me.Tabcontrol1.Controls.Add(Me.dcDocumentControl)
        Me.Tabcontrol1.Controls.Add(Me.dcWinCCAudit)
        Me.Tabcontrol1.Controls.Add(Me.dcCustom)
        Me.Tabcontrol1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Tabcontrol1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Tabcontrol1.Location = New System.Drawing.Point(0, 0)
        Me.Tabcontrol1.Name = "Tabcontrol1"
        Me.Tabcontrol1.SelectedIndex = 0
        Me.Tabcontrol1.Size = New System.Drawing.Size(799, 453)
        Me.Tabcontrol1.TabIndex = 1
        '
        'dcAllAudits
        '
        Me.dcAllAudits.Controls.Add(Me.dgAllAudits)
        Me.dcAllAudits.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dcAllAudits.Location = New System.Drawing.Point(4, 22)
        Me.dcAllAudits.Name = "dcAllAudits"
        Me.dcAllAudits.Padding = New System.Windows.Forms.Padding(3)
        Me.dcAllAudits.Size = New System.Drawing.Size(791, 427)
        Me.dcAllAudits.TabIndex = 0
        Me.dcAllAudits.Text = "ALL Audits"
        Me.dcAllAudits.UseVisualStyleBackColor = True
        '
        'dgAllAudits
        '
        Me.dgAllAudits.AllowUserToAddRows = False
        Me.dgAllAudits.AllowUserToDeleteRows = False
        Me.dgAllAudits.AllowUserToOrderColumns = True
        Me.dgAllAudits.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgAllAudits.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgAllAudits.Location = New System.Drawing.Point(3, 3)
        Me.dgAllAudits.Name = "dgAllAudits"
        Me.dgAllAudits.ReadOnly = True
        Me.dgAllAudits.Size = New System.Drawing.Size(785, 421)
        Me.dgAllAudits.TabIndex = 0
        '
        'dcConfiguration
        '
        Me.dcConfiguration.Controls.Add(Me.dgConfiguration)
        Me.dcConfiguration.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dcConfiguration.Location = New System.Drawing.Point(4, 22)
        Me.dcConfiguration.Name = "dcConfiguration"
        Me.dcConfiguration.Padding = New System.Windows.Forms.Padding(3)
        Me.dcConfiguration.Size = New System.Drawing.Size(791, 427)
        Me.dcConfiguration.TabIndex = 1
        Me.dcConfiguration.Text = "Configuration"
        Me.dcConfiguration.UseVisualStyleBackColor = True
        '
        'dgConfiguration
        '
        Me.dgConfiguration.AllowUserToAddRows = False
        Me.dgConfiguration.AllowUserToDeleteRows = False
        Me.dgConfiguration.AllowUserToOrderColumns = True
        Me.dgConfiguration.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgConfiguration.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgConfiguration.Location = New System.Drawing.Point(3, 3)
        Me.dgConfiguration.Name = "dgConfiguration"
        Me.dgConfiguration.ReadOnly = True
        Me.dgConfiguration.Size = New System.Drawing.Size(785, 421)
        Me.dgConfiguration.TabIndex = 1
        '
        'dcRuntime
        '
        Me.dcRuntime.Controls.Add(Me.dgRuntime)
        Me.dcRuntime.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dcRuntime.Location = New System.Drawing.Point(4, 22)
        Me.dcRuntime.Name = "dcRuntime"
        Me.dcRuntime.Padding = New System.Windows.Forms.Padding(3)
        Me.dcRuntime.Size = New System.Drawing.Size(791, 427)
        Me.dcRuntime.TabIndex = 2
        Me.dcRuntime.Text = "Runtime"
        Me.dcRuntime.UseVisualStyleBackColor = True
        '
        'dgRuntime
        '
        Me.dgRuntime.AllowUserToAddRows = False
        Me.dgRuntime.AllowUserToDeleteRows = False
        Me.dgRuntime.AllowUserToOrderColumns = True
        Me.dgRuntime.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgRuntime.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgRuntime.Location = New System.Drawing.Point(3, 3)
        Me.dgRuntime.Name = "dgRuntime"
        Me.dgRuntime.ReadOnly = True
        Me.dgRuntime.Size = New System.Drawing.Size(785, 421)
        Me.dgRuntime.TabIndex = 1
        '
        'dcDocumentControl
        '
        Me.dcDocumentControl.Controls.Add(Me.dgDocumentControl)
        Me.dcDocumentControl.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dcDocumentControl.Location = New System.Drawing.Point(4, 22)
        Me.dcDocumentControl.Name = "dcDocumentControl"
        Me.dcDocumentControl.Padding = New System.Windows.Forms.Padding(3)
        Me.dcDocumentControl.Size = New System.Drawing.Size(791, 427)
        Me.dcDocumentControl.TabIndex = 3
        Me.dcDocumentControl.Text = "Document Control"
        Me.dcDocumentControl.UseVisualStyleBackColor = True
        '
        'dgDocumentControl
        '
        Me.dgDocumentControl.AllowUserToAddRows = False
        Me.dgDocumentControl.AllowUserToDeleteRows = False
        Me.dgDocumentControl.AllowUserToOrderColumns = True
        Me.dgDocumentControl.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgDocumentControl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgDocumentControl.Location = New System.Drawing.Point(3, 3)
        Me.dgDocumentControl.Name = "dgDocumentControl"
        Me.dgDocumentControl.ReadOnly = True
        Me.dgDocumentControl.Size = New System.Drawing.Size(785, 421)
        Me.dgDocumentControl.TabIndex = 1
        '
        'dcWinCCAudit
        '
        Me.dcWinCCAudit.Controls.Add(Me.dgWinCCAudit)
        Me.dcWinCCAudit.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dcWinCCAudit.Location = New System.Drawing.Point(4, 22)
        Me.dcWinCCAudit.Name = "dcWinCCAudit"
        Me.dcWinCCAudit.Padding = New System.Windows.Forms.Padding(3)
        Me.dcWinCCAudit.Size = New System.Drawing.Size(791, 427)
        Me.dcWinCCAudit.TabIndex = 4
        Me.dcWinCCAudit.Text = "WinCCAudit"
        Me.dcWinCCAudit.UseVisualStyleBackColor = True
        '
        'dgWinCCAudit
        '
        Me.dgWinCCAudit.AllowUserToAddRows = False
        Me.dgWinCCAudit.AllowUserToDeleteRows = False
        Me.dgWinCCAudit.AllowUserToOrderColumns = True
        Me.dgWinCCAudit.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgWinCCAudit.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgWinCCAudit.Location = New System.Drawing.Point(3, 3)
        Me.dgWinCCAudit.Name = "dgWinCCAudit"
        Me.dgWinCCAudit.ReadOnly = True
        Me.dgWinCCAudit.Size = New System.Drawing.Size(785, 421)
        Me.dgWinCCAudit.TabIndex = 1
        '
        'dcCustom
        '
        Me.dcCustom.Controls.Add(Me.TableLayoutPanel1)
        Me.dcCustom.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dcCustom.Location = New System.Drawing.Point(4, 22)
        Me.dcCustom.Name = "dcCustom"
        Me.dcCustom.Padding = New System.Windows.Forms.Padding(3)
        Me.dcCustom.Size = New System.Drawing.Size(791, 427)
        Me.dcCustom.TabIndex = 5
        Me.dcCustom.Text = "Custom"
        Me.dcCustom.UseVisualStyleBackColor = True
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.TableLayoutPanel1.ColumnCount = 4
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 166.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 159.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 375.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.dgCustom, 0, 7)
        Me.TableLayoutPanel1.Controls.Add(Me.Label2, 2, 3)
        Me.TableLayoutPanel1.Controls.Add(Me.StatusStrip4, 0, 6)
        Me.TableLayoutPanel1.Controls.Add(Me.StatusStrip3, 0, 4)
        Me.TableLayoutPanel1.Controls.Add(Me.StatusStrip2, 0, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.ToolStrip1, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.lvSelectFields, 1, 3)
        Me.TableLayoutPanel1.Controls.Add(Me.lvWhere, 3, 3)
        Me.TableLayoutPanel1.Controls.Add(Me.txtUserQuery, 0, 5)
        Me.TableLayoutPanel1.Controls.Add(Me.StatusStrip1, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Label1, 0, 3)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(3, 3)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 8
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(785, 421)
        Me.TableLayoutPanel1.TabIndex = 8
        '
        'dgCustom
        '
        Me.dgCustom.AllowUserToAddRows = False
        Me.dgCustom.AllowUserToDeleteRows = False
        Me.dgCustom.AllowUserToOrderColumns = True
        Me.dgCustom.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.TableLayoutPanel1.SetColumnSpan(Me.dgCustom, 7)
        Me.dgCustom.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgCustom.Location = New System.Drawing.Point(3, 284)
        Me.dgCustom.Name = "dgCustom"
        Me.dgCustom.ReadOnly = True
        Me.dgCustom.Size = New System.Drawing.Size(779, 134)
        Me.dgCustom.TabIndex = 14
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(254, 75)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(153, 113)
        Me.Label2.TabIndex = 13
        Me.Label2.Text = "FROM Audits WHERE ->"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'StatusStrip4
        '
        Me.StatusStrip4.BackColor = System.Drawing.SystemColors.GradientActiveCaption
        Me.TableLayoutPanel1.SetColumnSpan(Me.StatusStrip4, 4)
        Me.StatusStrip4.Dock = System.Windows.Forms.DockStyle.Top
        Me.StatusStrip4.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripStatusLabel4})
        Me.StatusStrip4.Location = New System.Drawing.Point(0, 259)
        Me.StatusStrip4.Name = "StatusStrip4"
        Me.StatusStrip4.Size = New System.Drawing.Size(785, 22)
        Me.StatusStrip4.TabIndex = 11
        Me.StatusStrip4.Text = "Results"
        '
        'ToolStripStatusLabel4
        '
        Me.ToolStripStatusLabel4.Font = New System.Drawing.Font("Tahoma", 9.0!)
        Me.ToolStripStatusLabel4.ForeColor = System.Drawing.SystemColors.HotTrack
        Me.ToolStripStatusLabel4.Name = "ToolStripStatusLabel4"
        Me.ToolStripStatusLabel4.Size = New System.Drawing.Size(45, 17)
        Me.ToolStripStatusLabel4.Text = "Results"
        '
        'StatusStrip3
        '
        Me.StatusStrip3.BackColor = System.Drawing.SystemColors.GradientActiveCaption
        Me.TableLayoutPanel1.SetColumnSpan(Me.StatusStrip3, 4)
        Me.StatusStrip3.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripStatusLabel3})
        Me.StatusStrip3.Location = New System.Drawing.Point(0, 188)
        Me.StatusStrip3.Name = "StatusStrip3"
        Me.StatusStrip3.Size = New System.Drawing.Size(785, 22)
        Me.StatusStrip3.TabIndex = 10
        Me.StatusStrip3.Text = "Query Builder"
        '
        'ToolStripStatusLabel3
        '
        Me.ToolStripStatusLabel3.Font = New System.Drawing.Font("Tahoma", 9.0!)
        Me.ToolStripStatusLabel3.ForeColor = System.Drawing.SystemColors.HotTrack
        Me.ToolStripStatusLabel3.Name = "ToolStripStatusLabel3"
        Me.ToolStripStatusLabel3.Size = New System.Drawing.Size(110, 17)
        Me.ToolStripStatusLabel3.Text = "Query Builder Text"
        '
        'StatusStrip2
        '
        Me.StatusStrip2.BackColor = System.Drawing.SystemColors.GradientActiveCaption
        Me.TableLayoutPanel1.SetColumnSpan(Me.StatusStrip2, 4)
        Me.StatusStrip2.Dock = System.Windows.Forms.DockStyle.Top
        Me.StatusStrip2.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripStatusLabel2})
        Me.StatusStrip2.Location = New System.Drawing.Point(0, 53)
        Me.StatusStrip2.Name = "StatusStrip2"
        Me.StatusStrip2.Size = New System.Drawing.Size(785, 22)
        Me.StatusStrip2.TabIndex = 9
        Me.StatusStrip2.Text = "StatusStrip2"
        '
        'ToolStripStatusLabel2
        '
        Me.ToolStripStatusLabel2.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ToolStripStatusLabel2.ForeColor = System.Drawing.SystemColors.HotTrack
        Me.ToolStripStatusLabel2.Name = "ToolStripStatusLabel2"
        Me.ToolStripStatusLabel2.Size = New System.Drawing.Size(80, 17)
        Me.ToolStripStatusLabel2.Text = "Query Builder"
        '
        'ToolStrip1
        '
        Me.TableLayoutPanel1.SetColumnSpan(Me.ToolStrip1, 4)
        Me.ToolStrip1.Dock = System.Windows.Forms.DockStyle.None
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripButton1, Me.ToolStripButton2, Me.ToolStripSeparator1, Me.ToolStripButton3, Me.ToolStripSeparator2, Me.ToolStripButton4, Me.ToolStripButton5, Me.ToolStripSeparator3, Me.lblItemOpenedQuery})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 28)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(174, 25)
        Me.ToolStrip1.TabIndex = 5
        Me.ToolStrip1.Text = "Öffnen"
        '
        'ToolStripButton1
        '
        Me.ToolStripButton1.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton1.Image = CType(resources.GetObject("ToolStripButton1.Image"), System.Drawing.Image)
        Me.ToolStripButton1.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton1.Name = "ToolStripButton1"
        Me.ToolStripButton1.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButton1.Text = "Öffnen"
        '
        'ToolStripButton2
        '
        Me.ToolStripButton2.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton2.Image = CType(resources.GetObject("ToolStripButton2.Image"), System.Drawing.Image)
        Me.ToolStripButton2.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton2.Name = "ToolStripButton2"
        Me.ToolStripButton2.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButton2.Text = "Speichern"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 25)
        '
        'ToolStripButton3
        '
        Me.ToolStripButton3.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton3.Image = CType(resources.GetObject("ToolStripButton3.Image"), System.Drawing.Image)
        Me.ToolStripButton3.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton3.Name = "ToolStripButton3"
        Me.ToolStripButton3.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButton3.Text = "Übernehmen"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(6, 25)
        '
        'ToolStripButton4
        '
        Me.ToolStripButton4.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton4.Image = CType(resources.GetObject("ToolStripButton4.Image"), System.Drawing.Image)
        Me.ToolStripButton4.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton4.Name = "ToolStripButton4"
        Me.ToolStripButton4.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButton4.Text = "Ausführen"
        '
        'ToolStripButton5
        '
        Me.ToolStripButton5.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton5.Image = CType(resources.GetObject("ToolStripButton5.Image"), System.Drawing.Image)
        Me.ToolStripButton5.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton5.Name = "ToolStripButton5"
        Me.ToolStripButton5.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButton5.Text = "Zurücksetzen"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(6, 25)
        '
        'lblItemOpenedQuery
        '
        Me.lblItemOpenedQuery.Name = "lblItemOpenedQuery"
        Me.lblItemOpenedQuery.Size = New System.Drawing.Size(31, 22)
        Me.lblItemOpenedQuery.Text = "        "
        '
        'lvSelectFields
        '
        Me.lvSelectFields.CheckBoxes = True
        Me.lvSelectFields.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader4})
        Me.lvSelectFields.FullRowSelect = True
        Me.lvSelectFields.GridLines = True
        Me.lvSelectFields.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.lvSelectFields.LabelWrap = False
        Me.lvSelectFields.Location = New System.Drawing.Point(88, 78)
        Me.lvSelectFields.Name = "lvSelectFields"
        Me.lvSelectFields.Size = New System.Drawing.Size(159, 107)
        Me.lvSelectFields.TabIndex = 6
        Me.lvSelectFields.UseCompatibleStateImageBehavior = False
        Me.lvSelectFields.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader4
        '
        Me.ColumnHeader4.Text = "Fields"
        '
        'lvWhere
        '
        Me.lvWhere.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lvWhere.CheckBoxes = True
        Me.lvWhere.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader2, Me.ColumnHeader3})
        Me.lvWhere.GridLines = True
        Me.lvWhere.Location = New System.Drawing.Point(413, 78)
        Me.lvWhere.Name = "lvWhere"
        Me.lvWhere.Size = New System.Drawing.Size(350, 107)
        Me.lvWhere.TabIndex = 7
        Me.lvWhere.UseCompatibleStateImageBehavior = False
        Me.lvWhere.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "Fields"
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = "Operator"
        '
        'ColumnHeader3
        '
        Me.ColumnHeader3.Text = "Value"
        '
        'txtUserQuery
        '
        Me.TableLayoutPanel1.SetColumnSpan(Me.txtUserQuery, 4)
        Me.txtUserQuery.Location = New System.Drawing.Point(3, 213)
        Me.txtUserQuery.Multiline = True
        Me.txtUserQuery.Name = "txtUserQuery"
        Me.txtUserQuery.Size = New System.Drawing.Size(777, 43)
        Me.txtUserQuery.TabIndex = 4
        '
        'StatusStrip1
        '
        Me.StatusStrip1.BackColor = System.Drawing.SystemColors.GradientActiveCaption
        Me.TableLayoutPanel1.SetColumnSpan(Me.StatusStrip1, 4)
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripStatusLabel1})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 0)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(785, 28)
        Me.StatusStrip1.TabIndex = 8
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'ToolStripStatusLabel1
        '
        Me.ToolStripStatusLabel1.Font = New System.Drawing.Font("Tahoma", 14.0!)
        Me.ToolStripStatusLabel1.ForeColor = System.Drawing.SystemColors.HotTrack
        Me.ToolStripStatusLabel1.Name = "ToolStripStatusLabel1"
        Me.ToolStripStatusLabel1.Size = New System.Drawing.Size(193, 23)
        Me.ToolStripStatusLabel1.Text = "Custom Query Control"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(3, 75)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(79, 113)
        Me.Label1.TabIndex = 12
        Me.Label1.Text = "SELECT ->"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'frmWinCCAuditChild
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.AppWorkspace
        Me.ClientSize = New System.Drawing.Size(799, 453)
        Me.Controls.Add(Me.Tabcontrol1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmWinCCAuditChild"
        Me.Text = "frmWinCCAuditChild"
        Me.Tabcontrol1.ResumeLayout(False)
        Me.dcAllAudits.ResumeLayout(False)
        CType(Me.dgAllAudits, System.ComponentModel.ISupportInitialize).EndInit()
        Me.dcConfiguration.ResumeLayout(False)
        CType(Me.dgConfiguration, System.ComponentModel.ISupportInitialize).EndInit()
        Me.dcRuntime.ResumeLayout(False)
        CType(Me.dgRuntime, System.ComponentModel.ISupportInitialize).EndInit()
        Me.dcDocumentControl.ResumeLayout(False)
        CType(Me.dgDocumentControl, System.ComponentModel.ISupportInitialize).EndInit()
        Me.dcWinCCAudit.ResumeLayout(False)
        CType(Me.dgWinCCAudit, System.ComponentModel.ISupportInitialize).EndInit()
        Me.dcCustom.ResumeLayout(False)
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.PerformLayout()
        CType(Me.dgCustom, System.ComponentModel.ISupportInitialize).EndInit()
        Me.StatusStrip4.ResumeLayout(False)
        Me.StatusStrip4.PerformLayout()
        Me.StatusStrip3.ResumeLayout(False)
        Me.StatusStrip3.PerformLayout()
        Me.StatusStrip2.ResumeLayout(False)
        Me.StatusStrip2.PerformLayout()
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents dlgOpen As System.Windows.Forms.OpenFileDialog
    Friend WithEvents dlgSave As System.Windows.Forms.SaveFileDialog
    Friend WithEvents ContextMenuColumns As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents PageSetupDialog1 As System.Windows.Forms.PageSetupDialog
    Friend WithEvents PrintPreviewDialog1 As System.Windows.Forms.PrintPreviewDialog
    Friend WithEvents PrintDocument1 As System.Drawing.Printing.PrintDocument
    Friend WithEvents PrintDialog1 As System.Windows.Forms.PrintDialog
    Friend WithEvents Tabcontrol1 As System.Windows.Forms.TabControl
    Friend WithEvents dcAllAudits As System.Windows.Forms.TabPage
    Friend WithEvents dcConfiguration As System.Windows.Forms.TabPage
    Friend WithEvents dcRuntime As System.Windows.Forms.TabPage
    Friend WithEvents dcDocumentControl As System.Windows.Forms.TabPage
    Friend WithEvents dcWinCCAudit As System.Windows.Forms.TabPage
    Friend WithEvents dcCustom As System.Windows.Forms.TabPage
    Friend WithEvents dgAllAudits As System.Windows.Forms.DataGridView
    Friend WithEvents dgConfiguration As System.Windows.Forms.DataGridView
    Friend WithEvents dgRuntime As System.Windows.Forms.DataGridView
    Friend WithEvents dgDocumentControl As System.Windows.Forms.DataGridView
    Friend WithEvents dgWinCCAudit As System.Windows.Forms.DataGridView
    Friend WithEvents txtUserQuery As System.Windows.Forms.TextBox
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolStripButton1 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton2 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripButton3 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripButton4 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton5 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents lblItemOpenedQuery As System.Windows.Forms.ToolStripLabel
    Friend WithEvents lvSelectFields As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader3 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader4 As System.Windows.Forms.ColumnHeader
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents ToolStripStatusLabel1 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents StatusStrip4 As System.Windows.Forms.StatusStrip
    Friend WithEvents ToolStripStatusLabel4 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents StatusStrip3 As System.Windows.Forms.StatusStrip
    Friend WithEvents ToolStripStatusLabel3 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents StatusStrip2 As System.Windows.Forms.StatusStrip
    Friend WithEvents ToolStripStatusLabel2 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents lvWhere As AuditViewer.myListView
    Friend WithEvents dgCustom As System.Windows.Forms.DataGridView

End Class
