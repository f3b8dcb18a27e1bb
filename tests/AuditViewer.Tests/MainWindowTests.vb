Imports System.Globalization
Imports System.Resources

''' <summary>
''' Start, the source dialog, view, language, help and about, exit.
''' </summary>
<Collection("UI")>
Public Class MainWindowTests

    ''' <summary>
    ''' Resource reads a string from frmMain's resources for a given culture, so expected texts
    ''' follow the resource files rather than literals.
    ''' </summary>
    Private Shared Function Resource(ByVal key As String, ByVal language As String) As String
        Return New ResourceManager(GetType(frmMain)).GetString(key, New CultureInfo(language))
    End Function

    <Fact>
    Public Sub StartShowsTheWindowFromSettingsWithOnlySelectDatabaseEnabled()
        Ui.Run(Sub()
                   ' These settings are written before StartMain so the new window takes its
                   ' bounds, icon size and language from them.
                   AuditViewer.My.Settings.MainFormLeft = 40
                   AuditViewer.My.Settings.MainFormTop = 30
                   AuditViewer.My.Settings.MainFormWidth = 900
                   AuditViewer.My.Settings.MainFormHeight = 650
                   AuditViewer.My.Settings.MainToolbarIconSize = "32 X 32"
                   AuditViewer.My.Settings.CurrentLanguage = "en"
                   Dim main As frmMain = Ui.StartMain()
                   Assert.Equal(New Drawing.Rectangle(40, 30, 900, 650), main.Bounds)
                   ' The "32 X 32" setting gives toolbar buttons 32 pixels high.
                   Assert.Equal(32, main.tbQuery.Height)
                   Assert.NotNull(main.Icon)
                   Assert.Equal(Resource("mnuFile.Text", "en"), main.mnuFile.Text)
                   Assert.Equal(6, main.MenuStrip1.Items.Count)
                   ' The filter tree comes from FilterCriteria.xml with every node marked.
                   Dim nodes As List(Of TreeNode) = TestData.Nodes(main.FilterCriteriaTreeViewUserControl1.treXml)
                   ' The tree has 15 nodes, all with image index 1, and 10 of them end up in
                   ' SelectedFilterList.
                   Assert.Equal(15, nodes.Count)
                   Assert.All(nodes, Sub(n) Assert.Equal(1, n.ImageIndex))
                   Assert.Equal(10, main.SelectedFilterList.Count)
                   Assert.True(main.IsFilterSelected)
                   ' With no source open, tbDBBrowse is the only enabled toolbar item. In the
                   ' menus, Select Database is enabled while Query and Print are not.
                   Assert.Equal({"tbDBBrowse"}, main.ToolStrip1.Items.Cast(Of ToolStripItem)().Where(Function(i) i.Enabled).Select(Function(i) i.Name).ToArray())
                   Assert.True(main.mnuFileSelectDatabase.Enabled)
                   Assert.False(main.mnuToolsQuery.Enabled)
                   Assert.False(main.mnuFilePrint.Enabled)
                   Assert.True(main.pnDateTimeFilter.Visible)
                   ' The date filter panel shows, but its box stays disabled with the off text.
                   Assert.False(main.cboxDateTimeFilter.Enabled)
                   Assert.Equal(Resource("cboxDateTimeFilter_off.Text", "en"), main.cboxDateTimeFilter.Text)
                   Ui.CloseMain()
               End Sub)
    End Sub

    <Fact>
    Public Sub SelectDatabaseOpensTheDialogWhichListsTheRunningServersAndCancelOpensNothing()
        ' The random data folder holds one xml file starting WinCC_Audit_ and one other, and only
        ' the first is expected as a database without its extension.
        Dim dataFolder As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())).FullName
        File.WriteAllText(Path.Combine(dataFolder, "WinCC_Audit_Plant.xml"), "<xml/>")
        File.WriteAllText(Path.Combine(dataFolder, "Other.xml"), "<xml/>")
        Dim serversFolder As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "sqlserver-standin")).FullName
        Dim serverFile As String = Path.Combine(serversFolder, "localhost,14999")
        ' The server file is named localhost,14999 and holds the data folder's path. The dialog is
        ' expected to list that server and, once it is selected, that database.
        File.WriteAllText(serverFile, dataFolder)
        Try
            Ui.Run(Sub()
                       Dim main As frmMain = Ui.StartMain()
                       Dim servers As String() = Nothing
                       Dim databases As String() = Nothing
                       ' Ui.Answer registers the dialog's handler before the click that shows it,
                       ' and the handler cancels after reading both lists.
                       Ui.Answer(Of Explorer1)(Sub(d)
                                                   servers = d.cboServer.Items.Cast(Of String)().ToArray()
                                                   d.cboServer.SelectedItem = "localhost,14999"
                                                   databases = d.cboDatabase.Items.Cast(Of String)().ToArray()
                                                   d.btnCancel.PerformClick()
                                               End Sub)
                       main.mnuFileSelectDatabase.PerformClick()
                       Assert.Contains("localhost,14999", servers)
                       Assert.Equal({"WinCC_Audit_Plant"}, databases)
                       Assert.True(New clsSMO().GetAuditDBInfo(New Collection(), "localhost,14999"))
                       Dim opened As Boolean
                       Ui.Answer(Of Explorer1)(Sub(d)
                                                   opened = True
                                                   d.btnCancel.PerformClick()
                                               End Sub)
                       ' The toolbar button opens the same dialog, and cancelling it leaves no
                       ' child window.
                       Ui.Click(main.tbDBBrowse)
                       Assert.True(opened)
                       Assert.Empty(main.MdiChildren)
                           Ui.CloseMain()
                   End Sub)
        Finally
            ' The server file lies in a folder reused by name across runs, so Finally removes it.
            File.Delete(serverFile)
        End Try
    End Sub

    <Fact>
    Public Sub ViewMenuTogglesBarsAndOptionsChangeTheIconSize()
        Ui.Run(Sub()
                   AuditViewer.My.Settings.MainToolbarIconSize = "16 X 16"
                   Dim main As frmMain = Ui.StartMain()
                   main.mnuViewStatusbar.PerformClick()
                   Assert.False(main.StatusStrip1.Visible)
                   Assert.False(main.mnuViewStatusbar.Checked)
                   main.mnuViewStatusbar.PerformClick()
                   Assert.True(main.StatusStrip1.Visible)
                   main.mnuViewSidetools.PerformClick()
                   Assert.False(main.pnToolbox.Visible)
                   Assert.False(main.mnuViewSidetools.Checked)
                   main.mnuViewSidetools.PerformClick()
                   Assert.True(main.pnToolbox.Visible)
                   ' The 16 X 16 setting gives 16-pixel buttons. Choosing 32 X 32 in Options and
                   ' pressing OK gives 32-pixel buttons on a 34-pixel strip.
                   Assert.Equal(16, main.tbQuery.Height)
                   Ui.Answer(Of frmOptions)(Sub(d)
                                                d.cboToolbarIconSize.SelectedItem = "32 X 32"
                                                d.btnOK.PerformClick()
                                            End Sub)
                   main.mnuViewOptions.PerformClick()
                   Assert.Equal(32, main.tbQuery.Height)
                   Assert.Equal(34, main.ToolStrip1.Height)
                   Ui.CloseMain()
               End Sub)
    End Sub

    <Fact>
    Public Sub EachLanguageTranslatesTheWindowAndPicksItsHelpFile()
        Ui.Run(Sub()
                   Dim main As frmMain = Ui.StartMain()
                   Dim english As String = Resource("mnuTools.Text", "en")
                   ' Each click sets CurrentLanguage, picks the help file ending with its suffix
                   ' and translates the texts to that culture. English comes last so the window
                   ' ends in English.
                   For Each language In {New With {.Code = "de", .Item = main.mnuLanguageGerman, .Help = "_Ger.chm"},
                                         New With {.Code = "fr", .Item = main.mnuLanguageFrench, .Help = "_Fre.chm"},
                                         New With {.Code = "es", .Item = main.mnuLanguageSpanish, .Help = "_Spa.chm"},
                                         New With {.Code = "it", .Item = main.mnuLanguageItalian, .Help = "_Ita.chm"},
                                         New With {.Code = "en", .Item = main.mnuLanguageEnglish, .Help = "_Eng.chm"}}
                       language.Item.PerformClick()
                       Assert.Equal(language.Code, AuditViewer.My.Settings.CurrentLanguage)
                       Assert.EndsWith(language.Help, AuditViewer.helpfile)
                       Assert.Equal(Resource("mnuFile.Text", language.Code), main.mnuFile.Text)
                       Assert.Equal(Resource("tbQuery.ToolTipText", language.Code), main.tbQuery.ToolTipText)
                       Assert.Equal(Resource("GroupBox1.Text", language.Code), main.gbFromDate.Text)
                       ' Every language other than English must change the Tools text away from
                       ' the English one.
                       If language.Code <> "en" Then Assert.NotEqual(english, main.mnuTools.Text)
                   Next
                   Ui.CloseMain()
               End Sub)
    End Sub

    <Fact>
    Public Sub HelpHandsTheHelpFileToTheViewerAndAboutShowsTheVersion()
        Dim handedOver As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Dim viewer As String = handedOver & ".sh"
        ' The script writes the arguments it receives into handedOver, and MONO_HELP_VIEWER points
        ' the help call at it.
        File.WriteAllText(viewer, "#!/bin/sh" & vbLf & "echo ""$@"" > '" & handedOver & "'" & vbLf)
        Process.Start("chmod", "+x " & viewer).WaitForExit()
        Environment.SetEnvironmentVariable("MONO_HELP_VIEWER", viewer)
        Ui.Run(Sub()
                   Dim main As frmMain = Ui.StartMain()
                   main.mnuLanguageGerman.PerformClick()
                   main.mnuHelpContents.PerformClick()
                   Assert.True(Ui.WaitFor(Function() File.Exists(handedOver)))
                   main.mnuHelpAbout.PerformClick()
                   ' About shows one message: the product name, CRLF, then
                   ' Application.ProductVersion.
                   Assert.Equal({"Audit Viewer" & vbCrLf & Application.ProductVersion}, Ui.Messages)
                   main.mnuLanguageEnglish.PerformClick()
                   Ui.CloseMain()
               End Sub)
        ' German was chosen before Help, so the German help file name is what was handed to the
        ' viewer.
        Assert.Contains("WinCCAuditViewerHelp_Ger.chm", File.ReadAllText(handedOver))
    End Sub

    <Fact>
    Public Sub ExitSavesTheSettingsForTheNextStartAndCleansUp()
        Ui.Run(Sub()
                   Dim main As frmMain = Ui.StartMain()
                   main.Bounds = New Drawing.Rectangle(60, 50, 820, 610)
                   main.mnuLanguageFrench.PerformClick()
                   ' A leftover file in the temp folder must not stop exit from removing the
                   ' folder.
                   Directory.CreateDirectory(AuditViewer.tmpAuditPath)
                   File.WriteAllText(Path.Combine(AuditViewer.tmpAuditPath, "left.csv"), "x")
                   main.mnuFileExit.PerformClick()
                   ' Clearing My.Forms.frmMain makes the next StartMain build a new window.
                   AuditViewer.My.Forms.frmMain = Nothing
                   Assert.False(Directory.Exists(AuditViewer.tmpAuditPath))
                   ' Exit writes Format = CSVDelimited under the Jet text engine key.
                   Using jet As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("SOFTWARE\Microsoft\Jet\4.0\Engines\Text")
                       Assert.Equal("CSVDelimited", jet.GetValue("Format"))
                   End Using
                   ' Reload reads the stored settings, so the restored bounds and French texts
                   ' prove exit saved them.
                   AuditViewer.My.Settings.Reload()
                   main = Ui.StartMain()
                   Assert.Equal(New Drawing.Rectangle(60, 50, 820, 610), main.Bounds)
                   Assert.Equal(Resource("mnuFile.Text", "fr"), main.mnuFile.Text)
                   ' When the Jet key cannot be written, the settings and the temp folder are seen to first.
                   Dim values As String = "/etc/mono/registry/LocalMachine/software/microsoft/jet/4.0/engines/text/values.xml"
                   ' Replacing values.xml with a directory makes writing the Jet key fail. The
                   ' message must name values.xml, while the bounds are still saved and the temp
                   ' folder still removed.
                   File.Delete(values)
                   Directory.CreateDirectory(values)
                   Try
                       main.Bounds = New Drawing.Rectangle(70, 60, 830, 620)
                       Directory.CreateDirectory(AuditViewer.tmpAuditPath)
                       main.mnuFileExit.PerformClick()
                       AuditViewer.My.Forms.frmMain = Nothing
                   Finally
                       ' Removing the directory in Finally frees that path again whether or not
                       ' exit succeeded.
                       Directory.Delete(values)
                   End Try
                   Assert.Contains(Ui.Messages, Function(m) m.Contains("values.xml"))
                   Assert.False(Directory.Exists(AuditViewer.tmpAuditPath))
                   AuditViewer.My.Settings.Reload()
                   main = Ui.StartMain()
                   Assert.Equal(New Drawing.Rectangle(70, 60, 830, 620), main.Bounds)
                   ' Switching back to English stops later tests from starting in French.
                   main.mnuLanguageEnglish.PerformClick()
                   Ui.CloseMain()
               End Sub)
    End Sub

End Class
