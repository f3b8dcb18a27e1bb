Imports System.Security.Cryptography
Imports System.Text

''' <summary>
''' Audit files made for the tests, in temp folders: archives in the ADO XML format with the
''' checksum chain that clsArchiveReader.CheckArchiveIntegrity verifies, and flex audit files.
''' </summary>
Public Module TestData

    Private ReadOnly Columns As String() = {"Nr", "DateTime", "ProjectGUID", "DatabaseName", "ApplicationName", "TableName", "FieldName", "EventType", "EventItem", "OldValue", "NewValue", "PCName", "OSUser", "AppUser", "UserName", "AuditType", "Comments", "T1", "T2", "T3"}

    ''' <summary>
    ''' Ten records on 1 to 10 December 2026: CS, CS, CS, RT, RT, OA, OA, DC, DC, AU.
    ''' </summary>
    Public Function AuditRows(Optional ByVal count As Integer = 10) As List(Of String())
        Dim types As String() = {"CS", "CS", "CS", "RT", "RT", "OA", "OA", "DC", "DC", "AU"}
        Dim applications As String() = {"WinCC Explorer", "Alarm Logging", "Tag Logging", "Runtime", "User Administrator", "Runtime", "Runtime", "Document Control", "Document Control", "WinCC Audit"}
        Dim rows As New List(Of String())
        For i As Integer = 0 To count - 1
            rows.Add({CStr(i + 1), New DateTime(2026, 12, 1 + i Mod 10, 10, i Mod 60, 0).ToString("yyyy-MM-ddTHH:mm:ss"), "{0A1B}", "Plant", applications(i Mod 10), "Tags", "Value", If(types(i Mod 10) = "DC", "Check In", "Change"), "Item" & i, CStr(i), CStr(i + 1), "PC1", "os", "app", "user" & i, types(i Mod 10), "", "", "", ""})
        Next
        Return rows
    End Function

    Public Function NewFolder() As String
        Return Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())).FullName
    End Function

    ''' <summary>
    ''' Record n's checksum is the MD5 of the former checksum, the record's values joined by commas
    ''' and, for the last record, its number, each ended by a zero byte. A tampered record gets
    ''' another user name after its checksum was made.
    ''' </summary>
    Public Function WriteArchive(ByVal rows As List(Of String()), Optional ByVal tamperedRecord As Integer = 0) As String
        Dim file As String = Path.Combine(NewFolder(), "Archive.xml")
        Dim xml As New StringBuilder("<xml xmlns:s='uuid:BDC6E3F0-6DA3-11d1-A2A3-00AA00C14882' xmlns:dt='uuid:C2F41010-65B3-11d1-A29F-00AA00C14882' xmlns:rs='urn:schemas-microsoft-com:rowset' xmlns:z='#RowsetSchema'>" & vbLf)
        xml.Append("<s:Schema id='RowsetSchema'><s:ElementType name='row' content='eltOnly'>")
        For Each column As String In Columns.Concat({"checksum"})
            xml.Append("<s:AttributeType name='" & column & "'/>")
        Next
        xml.Append("</s:ElementType></s:Schema>" & vbLf & "<rs:data>" & vbLf)
        Dim checksum As String = ""
        For n As Integer = 1 To rows.Count
            Dim bytes As New List(Of Byte)
            If n > 1 Then
                bytes.AddRange(Encoding.Default.GetBytes(checksum))
                bytes.Add(0)
            End If
            bytes.AddRange(Encoding.Default.GetBytes(String.Join(",", rows(n - 1))))
            If n = rows.Count Then
                bytes.Add(0)
                bytes.AddRange(Encoding.Default.GetBytes(CStr(n)))
            End If
            bytes.Add(0)
            checksum = Convert.ToBase64String(MD5.Create().ComputeHash(bytes.ToArray()))
            If n = tamperedRecord Then rows(n - 1)(14) = "intruder"
            xml.Append("<z:row")
            For i As Integer = 0 To Columns.Length - 1
                xml.Append(" " & Columns(i) & "='" & Security.SecurityElement.Escape(rows(n - 1)(i)) & "'")
            Next
            xml.Append(" checksum='" & checksum & "'/>" & vbLf)
        Next
        xml.Append("</rs:data>" & vbLf & "</xml>" & vbLf)
        IO.File.WriteAllText(file, xml.ToString())
        Return file
    End Function

    ''' <summary>
    ''' A flex audit file: a header line ending in Checksum, one line per record, and the closing
    ''' $RT_COUNT$ line.
    ''' </summary>
    Public Function WriteFlexFile(ByVal name As String, ByVal delimiter As String, ByVal encoding As Encoding, ByVal times As DateTime()) As String
        Dim file As String = Path.Combine(NewFolder(), name)
        Dim lines As New List(Of String) From {String.Join(delimiter, {"TimeStamp", "UserName", "Object", "Description", "OldValue", "NewValue", "Checksum"})}
        For i As Integer = 0 To times.Length - 1
            lines.Add(String.Join(delimiter, {times(i).ToString("M/d/yyyy h:mm:ss tt", Globalization.CultureInfo.InvariantCulture), "user" & i, "Tag" & i, "Value changed", CStr(i), CStr(i + 1), "C" & i}))
        Next
        lines.Add("$RT_COUNT$" & delimiter & times.Length)
        IO.File.WriteAllLines(file, lines, encoding)
        Return file
    End Function

    ''' <summary>
    ''' Opens an archive through File > Select Database, the archive page of the source dialog.
    ''' </summary>
    Public Sub OpenArchive(ByVal main As frmMain, ByVal file As String)
        Ui.Answer(Of Explorer1)(Sub(d)
                                    d.tcSource.SelectedTab = d.tpArchive
                                    d.txtArchiveFile.Text = file
                                    d.btnOK.PerformClick()
                                End Sub)
        main.mnuFileSelectDatabase.PerformClick()
    End Sub

    ''' <summary>
    ''' Opens a flex file through File > Select Database, the flex page of the source dialog, and
    ''' returns its window.
    ''' </summary>
    Public Function OpenFlex(ByVal main As frmMain, ByVal file As String, ByVal delimiter As String, Optional ByVal recipe As Boolean = False) As frmWinCCAuditChild
        Ui.Answer(Of Explorer1)(Sub(d)
                                    d.tcSource.SelectedTab = d.tpFlex
                                    d.txtFlexFile.Text = file
                                    d.cboDelimiter.SelectedItem = delimiter
                                    d.chkRecipe.Checked = recipe
                                    d.btnOK.PerformClick()
                                End Sub)
        main.mnuFileSelectDatabase.PerformClick()
        Return Child(main)
    End Function

    ''' <summary>
    ''' Every node of the tree, parents before their children.
    ''' </summary>
    Public Function Nodes(ByVal tree As TreeView) As List(Of TreeNode)
        Dim all As New List(Of TreeNode)
        Dim collect As Action(Of TreeNodeCollection) = Sub(c)
                                                           For Each n As TreeNode In c
                                                               all.Add(n)
                                                               collect(n.Nodes)
                                                           Next
                                                       End Sub
        collect(tree.Nodes)
        Return all
    End Function

    Public Function Child(ByVal main As frmMain) As frmWinCCAuditChild
        Return CType(main.ActiveMdiChild, frmWinCCAuditChild)
    End Function

    ''' <summary>
    ''' Fills the Custom tab's query builder: the fields to select and one where row with its
    ''' operator and value, then moves the query below into the text box.
    ''' </summary>
    Public Sub BuildQuery(ByVal c As frmWinCCAuditChild, ByVal fields As String(), ByVal whereField As String, ByVal op As String, ByVal value As String)
        For Each field As String In fields
            c.lvSelectFields.Items.Cast(Of ListViewItem)().First(Function(i) i.Text = field).Checked = True
        Next
        Dim where As ListViewItem = c.lvWhere.Items.Cast(Of ListViewItem)().First(Function(i) i.Text = whereField)
        where.Checked = True
        CType(c.lvWhere.Controls(where.Index).Controls(0), ComboBox).SelectedItem = op
        c.lvWhere.Controls(where.Index + c.lvWhere.Items.Count).Controls(0).Text = value
        c.ToolStripButton3.PerformClick()
    End Sub

    Public Function Cells(ByVal grid As DataGridView, ByVal column As String) As String()
        Return grid.Rows.Cast(Of DataGridViewRow)().Select(Function(r) CStr(r.Cells(column).Value)).ToArray()
    End Function

End Module
