<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Explorer1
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
        Me.dlgOpenArchive = New System.Windows.Forms.OpenFileDialog
        Me.dlgOpenFlex = New System.Windows.Forms.OpenFileDialog
        Me.tcSource = New System.Windows.Forms.TabControl
        Me.tpSqlServer = New System.Windows.Forms.TabPage
        Me.tpArchive = New System.Windows.Forms.TabPage
        Me.tpFlex = New System.Windows.Forms.TabPage
        Me.lblServer = New System.Windows.Forms.Label
        Me.cboServer = New System.Windows.Forms.ComboBox
        Me.chkLocalOnly = New System.Windows.Forms.CheckBox
        Me.lblDatabase = New System.Windows.Forms.Label
        Me.cboDatabase = New System.Windows.Forms.ComboBox
        Me.lblDatabasePath = New System.Windows.Forms.Label
        Me.lblLogin = New System.Windows.Forms.Label
        Me.txtLogin = New System.Windows.Forms.TextBox
        Me.lblPassword = New System.Windows.Forms.Label
        Me.txtPassword = New System.Windows.Forms.TextBox
        Me.lblArchiveFile = New System.Windows.Forms.Label
        Me.txtArchiveFile = New System.Windows.Forms.TextBox
        Me.btnBrowseArchive = New System.Windows.Forms.Button
        Me.lblFlexFile = New System.Windows.Forms.Label
        Me.txtFlexFile = New System.Windows.Forms.TextBox
        Me.btnBrowseFlex = New System.Windows.Forms.Button
        Me.lblDelimiter = New System.Windows.Forms.Label
        Me.cboDelimiter = New System.Windows.Forms.ComboBox
        Me.lblDecimalSymbol = New System.Windows.Forms.Label
        Me.cboDecimalSymbol = New System.Windows.Forms.ComboBox
        Me.chkRecipe = New System.Windows.Forms.CheckBox
        Me.btnOK = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.tcSource.SuspendLayout()
        Me.tpSqlServer.SuspendLayout()
        Me.tpArchive.SuspendLayout()
        Me.tpFlex.SuspendLayout()
        Me.SuspendLayout()
        '
        'dlgOpenArchive
        '
        Me.dlgOpenArchive.Filter = "Archive Files (*.xml)|*.xml"
        '
        'dlgOpenFlex
        '
        Me.dlgOpenFlex.Filter = "Flex Audit Files (*.csv;*.txt)|*.csv;*.txt"
        '
        'tcSource
        '
        Me.tcSource.TabPages.Add(Me.tpSqlServer)
        Me.tcSource.TabPages.Add(Me.tpArchive)
        Me.tcSource.TabPages.Add(Me.tpFlex)
        Me.tcSource.Location = New System.Drawing.Point(12, 12)
        Me.tcSource.SelectedIndex = 0
        Me.tcSource.Size = New System.Drawing.Size(420, 210)
        Me.tcSource.TabIndex = 0
        Me.tcSource.Name = "tcSource"
        '
        'tpSqlServer
        '
        Me.tpSqlServer.Controls.Add(Me.lblServer)
        Me.tpSqlServer.Controls.Add(Me.cboServer)
        Me.tpSqlServer.Controls.Add(Me.chkLocalOnly)
        Me.tpSqlServer.Controls.Add(Me.lblDatabase)
        Me.tpSqlServer.Controls.Add(Me.cboDatabase)
        Me.tpSqlServer.Controls.Add(Me.lblDatabasePath)
        Me.tpSqlServer.Controls.Add(Me.lblLogin)
        Me.tpSqlServer.Controls.Add(Me.txtLogin)
        Me.tpSqlServer.Controls.Add(Me.lblPassword)
        Me.tpSqlServer.Controls.Add(Me.txtPassword)
        Me.tpSqlServer.Text = "SQL Server Database"
        Me.tpSqlServer.UseVisualStyleBackColor = True
        Me.tpSqlServer.Name = "tpSqlServer"
        '
        'tpArchive
        '
        Me.tpArchive.Controls.Add(Me.lblArchiveFile)
        Me.tpArchive.Controls.Add(Me.txtArchiveFile)
        Me.tpArchive.Controls.Add(Me.btnBrowseArchive)
        Me.tpArchive.Text = "Archive File"
        Me.tpArchive.UseVisualStyleBackColor = True
        Me.tpArchive.Name = "tpArchive"
        '
        'tpFlex
        '
        Me.tpFlex.Controls.Add(Me.lblFlexFile)
        Me.tpFlex.Controls.Add(Me.txtFlexFile)
        Me.tpFlex.Controls.Add(Me.btnBrowseFlex)
        Me.tpFlex.Controls.Add(Me.lblDelimiter)
        Me.tpFlex.Controls.Add(Me.cboDelimiter)
        Me.tpFlex.Controls.Add(Me.lblDecimalSymbol)
        Me.tpFlex.Controls.Add(Me.cboDecimalSymbol)
        Me.tpFlex.Controls.Add(Me.chkRecipe)
        Me.tpFlex.Text = "Flex Audit File"
        Me.tpFlex.UseVisualStyleBackColor = True
        Me.tpFlex.Name = "tpFlex"
        '
        'lblServer
        '
        Me.lblServer.AutoSize = True
        Me.lblServer.Location = New System.Drawing.Point(10, 15)
        Me.lblServer.Text = "Server:"
        Me.lblServer.Name = "lblServer"
        '
        'cboServer
        '
        Me.cboServer.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboServer.Location = New System.Drawing.Point(100, 12)
        Me.cboServer.Size = New System.Drawing.Size(200, 21)
        Me.cboServer.TabIndex = 0
        Me.cboServer.Name = "cboServer"
        '
        'chkLocalOnly
        '
        Me.chkLocalOnly.AutoSize = True
        Me.chkLocalOnly.Location = New System.Drawing.Point(310, 14)
        Me.chkLocalOnly.Text = "Local only"
        Me.chkLocalOnly.TabIndex = 1
        Me.chkLocalOnly.Name = "chkLocalOnly"
        '
        'lblDatabase
        '
        Me.lblDatabase.AutoSize = True
        Me.lblDatabase.Location = New System.Drawing.Point(10, 45)
        Me.lblDatabase.Text = "Audit database:"
        Me.lblDatabase.Name = "lblDatabase"
        '
        'cboDatabase
        '
        Me.cboDatabase.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboDatabase.Location = New System.Drawing.Point(100, 42)
        Me.cboDatabase.Size = New System.Drawing.Size(300, 21)
        Me.cboDatabase.TabIndex = 2
        Me.cboDatabase.Name = "cboDatabase"
        '
        'lblDatabasePath
        '
        Me.lblDatabasePath.AutoEllipsis = True
        Me.lblDatabasePath.Location = New System.Drawing.Point(100, 68)
        Me.lblDatabasePath.Size = New System.Drawing.Size(300, 16)
        Me.lblDatabasePath.Name = "lblDatabasePath"
        '
        'lblLogin
        '
        Me.lblLogin.AutoSize = True
        Me.lblLogin.Location = New System.Drawing.Point(10, 98)
        Me.lblLogin.Text = "Login:"
        Me.lblLogin.Name = "lblLogin"
        '
        'txtLogin
        '
        Me.txtLogin.Location = New System.Drawing.Point(100, 95)
        Me.txtLogin.Size = New System.Drawing.Size(200, 20)
        Me.txtLogin.TabIndex = 3
        Me.txtLogin.Name = "txtLogin"
        '
        'lblPassword
        '
        Me.lblPassword.AutoSize = True
        Me.lblPassword.Location = New System.Drawing.Point(10, 128)
        Me.lblPassword.Text = "Password:"
        Me.lblPassword.Name = "lblPassword"
        '
        'txtPassword
        '
        Me.txtPassword.Location = New System.Drawing.Point(100, 125)
        Me.txtPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtPassword.Size = New System.Drawing.Size(200, 20)
        Me.txtPassword.TabIndex = 4
        Me.txtPassword.Name = "txtPassword"
        '
        'lblArchiveFile
        '
        Me.lblArchiveFile.AutoSize = True
        Me.lblArchiveFile.Location = New System.Drawing.Point(10, 15)
        Me.lblArchiveFile.Text = "Archive file:"
        Me.lblArchiveFile.Name = "lblArchiveFile"
        '
        'txtArchiveFile
        '
        Me.txtArchiveFile.Location = New System.Drawing.Point(100, 12)
        Me.txtArchiveFile.Size = New System.Drawing.Size(220, 20)
        Me.txtArchiveFile.TabIndex = 0
        Me.txtArchiveFile.Name = "txtArchiveFile"
        '
        'btnBrowseArchive
        '
        Me.btnBrowseArchive.Location = New System.Drawing.Point(326, 10)
        Me.btnBrowseArchive.Size = New System.Drawing.Size(75, 23)
        Me.btnBrowseArchive.TabIndex = 1
        Me.btnBrowseArchive.Text = "Browse..."
        Me.btnBrowseArchive.Name = "btnBrowseArchive"
        '
        'lblFlexFile
        '
        Me.lblFlexFile.AutoSize = True
        Me.lblFlexFile.Location = New System.Drawing.Point(10, 15)
        Me.lblFlexFile.Text = "Audit file:"
        Me.lblFlexFile.Name = "lblFlexFile"
        '
        'txtFlexFile
        '
        Me.txtFlexFile.Location = New System.Drawing.Point(100, 12)
        Me.txtFlexFile.Size = New System.Drawing.Size(220, 20)
        Me.txtFlexFile.TabIndex = 0
        Me.txtFlexFile.Name = "txtFlexFile"
        '
        'btnBrowseFlex
        '
        Me.btnBrowseFlex.Location = New System.Drawing.Point(326, 10)
        Me.btnBrowseFlex.Size = New System.Drawing.Size(75, 23)
        Me.btnBrowseFlex.TabIndex = 1
        Me.btnBrowseFlex.Text = "Browse..."
        Me.btnBrowseFlex.Name = "btnBrowseFlex"
        '
        'lblDelimiter
        '
        Me.lblDelimiter.AutoSize = True
        Me.lblDelimiter.Location = New System.Drawing.Point(10, 45)
        Me.lblDelimiter.Text = "Delimiter:"
        Me.lblDelimiter.Name = "lblDelimiter"
        '
        'cboDelimiter
        '
        Me.cboDelimiter.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboDelimiter.Items.AddRange(New Object() {";", ",", "Tab"})
        Me.cboDelimiter.Location = New System.Drawing.Point(100, 42)
        Me.cboDelimiter.Size = New System.Drawing.Size(80, 21)
        Me.cboDelimiter.TabIndex = 2
        Me.cboDelimiter.Name = "cboDelimiter"
        '
        'lblDecimalSymbol
        '
        Me.lblDecimalSymbol.AutoSize = True
        Me.lblDecimalSymbol.Location = New System.Drawing.Point(10, 75)
        Me.lblDecimalSymbol.Text = "Decimal symbol:"
        Me.lblDecimalSymbol.Name = "lblDecimalSymbol"
        '
        'cboDecimalSymbol
        '
        Me.cboDecimalSymbol.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboDecimalSymbol.Items.AddRange(New Object() {".", ","})
        Me.cboDecimalSymbol.Location = New System.Drawing.Point(100, 72)
        Me.cboDecimalSymbol.Size = New System.Drawing.Size(80, 21)
        Me.cboDecimalSymbol.TabIndex = 3
        Me.cboDecimalSymbol.Name = "cboDecimalSymbol"
        '
        'chkRecipe
        '
        Me.chkRecipe.AutoSize = True
        Me.chkRecipe.Location = New System.Drawing.Point(100, 105)
        Me.chkRecipe.Text = "Recipe file"
        Me.chkRecipe.TabIndex = 4
        Me.chkRecipe.Name = "chkRecipe"
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(276, 232)
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 1
        Me.btnOK.Text = "OK"
        Me.btnOK.Name = "btnOK"
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(357, 232)
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 2
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.Name = "btnCancel"
        '
        'Explorer1
        '
        Me.AcceptButton = Me.btnOK
        Me.CancelButton = Me.btnCancel
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(444, 267)
        Me.Controls.Add(Me.tcSource)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.btnCancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Explorer1"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Select Audit Source"
        Me.tpFlex.ResumeLayout(False)
        Me.tpFlex.PerformLayout()
        Me.tpArchive.ResumeLayout(False)
        Me.tpArchive.PerformLayout()
        Me.tpSqlServer.ResumeLayout(False)
        Me.tpSqlServer.PerformLayout()
        Me.tcSource.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents dlgOpenArchive As System.Windows.Forms.OpenFileDialog
    Friend WithEvents dlgOpenFlex As System.Windows.Forms.OpenFileDialog
    Friend WithEvents tcSource As System.Windows.Forms.TabControl
    Friend WithEvents tpSqlServer As System.Windows.Forms.TabPage
    Friend WithEvents tpArchive As System.Windows.Forms.TabPage
    Friend WithEvents tpFlex As System.Windows.Forms.TabPage
    Friend WithEvents lblServer As System.Windows.Forms.Label
    Friend WithEvents cboServer As System.Windows.Forms.ComboBox
    Friend WithEvents chkLocalOnly As System.Windows.Forms.CheckBox
    Friend WithEvents lblDatabase As System.Windows.Forms.Label
    Friend WithEvents cboDatabase As System.Windows.Forms.ComboBox
    Friend WithEvents lblDatabasePath As System.Windows.Forms.Label
    Friend WithEvents lblLogin As System.Windows.Forms.Label
    Friend WithEvents txtLogin As System.Windows.Forms.TextBox
    Friend WithEvents lblPassword As System.Windows.Forms.Label
    Friend WithEvents txtPassword As System.Windows.Forms.TextBox
    Friend WithEvents lblArchiveFile As System.Windows.Forms.Label
    Friend WithEvents txtArchiveFile As System.Windows.Forms.TextBox
    Friend WithEvents btnBrowseArchive As System.Windows.Forms.Button
    Friend WithEvents lblFlexFile As System.Windows.Forms.Label
    Friend WithEvents txtFlexFile As System.Windows.Forms.TextBox
    Friend WithEvents btnBrowseFlex As System.Windows.Forms.Button
    Friend WithEvents lblDelimiter As System.Windows.Forms.Label
    Friend WithEvents cboDelimiter As System.Windows.Forms.ComboBox
    Friend WithEvents lblDecimalSymbol As System.Windows.Forms.Label
    Friend WithEvents cboDecimalSymbol As System.Windows.Forms.ComboBox
    Friend WithEvents chkRecipe As System.Windows.Forms.CheckBox
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
End Class
