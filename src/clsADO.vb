Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports System.Data.Odbc
Imports System.IO
Imports Microsoft.SqlServer.Management.Common
Imports Microsoft.SqlServer.Management.Smo

''' <summary>
''' Bundles the program's data access: SQL Server queries into a DataSet or DataTable, a delimited
''' text file queried over ODBC with a generated schema.ini, a direct text-file parser, a
''' stored-procedure query merged across filter categories, and a routine that rebuilds a database
''' user.
''' </summary>
Public Class clsADO

    ''' <summary>
    ''' Writes one key into a section of an INI-format file. Here it builds schema.ini, and the call
    ''' creates the file and section when they do not yet exist. The W alias together with Declare
    ''' Unicode passes the strings as UTF-16.
    ''' </summary>
    Private Declare Unicode Function WritePrivateProfileString Lib "kernel32" Alias "WritePrivateProfileStringW" (ByVal lpApplicationName As String, ByVal lpKeyName As String, ByVal lpString As String, ByVal lpFileName As String) As Integer
    Private Declare Unicode Function GetPrivateProfileString Lib "kernel32" Alias "GetPrivateProfileStringW" (ByVal lpApplicationName As String, ByVal lpKeyName As String, ByVal lpDefault As String, ByVal lpReturnedString As String, ByVal nSize As Integer, ByVal lpFileName As String) As Integer

    ''' <summary>
    ''' Runs sQuery against SQL Server and returns its rows in a table named "Results". If Fill
    ''' fails, the message is shown and the DataSet comes back without rows. Nothing is returned
    ''' only when opening the connection fails and the repair below does not give -1.
    ''' </summary>
    Public Function DataSetwithDataAdapter(ByVal sConnString As String, ByVal sQuery As String) As DataSet
        Dim dbConnection As New SqlConnection(sConnString)
        Dim dbDataSet As New DataSet
        Dim dbCommand As New SqlCommand(sQuery)
        Dim dbDataAdapter As New SqlDataAdapter(dbCommand)

        Try
            dbConnection.Open()
        Catch ex As Exception
            ' When the open fails, RestoreReadOnlyUser rebuilds the database user. Any result
            ' other than -1 ends with a message and Nothing, while -1 lets the query go ahead. An
            ' exception thrown by the repair itself leaves this method unhandled.
            If dbConnection.State <> ConnectionState.Open Then
                Dim iRet As Integer = RestoreReadOnlyUser()
                If iRet <> -1 Then
                    MessageBox.Show(ex.Message, "Error in DataSetwithDataAdapter", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Return Nothing
                End If
            End If
        End Try

        Try

            'Möglicherweise wird für die Abfrage eine höhere Timeout-Zeit für den SQL Befehl benötigt
            dbCommand.CommandTimeout = 200

            ' If the repair path was taken, the connection is still closed at this point; Fill
            ' opens a closed connection itself and closes it again afterwards. The timeout set
            ' above is in seconds.
            dbDataAdapter.SelectCommand.Connection = dbConnection
            dbDataAdapter.Fill(dbDataSet, "Results")

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error in DataSetwithDataAdapter", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        ' Reached on every path past the open, including after a failed Fill, so the connection is
        ' released before the possibly empty DataSet is returned.
        dbConnection.Close()
        Return dbDataSet

    End Function

    ''' <summary>
    ''' Same query path without the user repair and with a 200-second timeout. Any open or fill
    ''' error shows a message and returns the table as filled so far, which may have no columns at
    ''' all.
    ''' </summary>
    Public Function GetDataTable(ByVal sConnString As String, ByVal sQuery As String) As DataTable
        Dim SQLConn As New SqlConnection(sConnString)
        Dim dataAdapater As SqlDataAdapter
        Dim selectCMD As New SqlCommand(sQuery)
        dataAdapater = New SqlDataAdapter(selectCMD)
        Dim DataTable As New DataTable

        Try
            SQLConn.Open()
            selectCMD.CommandTimeout = 200
            dataAdapater.SelectCommand.Connection = SQLConn
            dataAdapater.Fill(DataTable)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error in DataSetwithDataAdapter", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        SQLConn.Close()

        Return DataTable

    End Function

    ''' <summary>
    ''' Copies sFilePathName into tmpAuditPath, writes a schema.ini section describing it for the
    ''' ODBC text driver, then runs sQuery and strips the summary row. The copy is needed because
    ''' the text driver reads schema.ini from the same directory as the file it describes.
    ''' </summary>
    Public Function DataSetwithDataAdapterODBC(ByVal sConnString As String, ByVal sQuery As String, ByVal sFilePathName As String) As DataSet

        Dim dbDataSet As New DataSet
        Dim dbConnection As New OdbcConnection
        Dim dataAdapater As OdbcDataAdapter
        Dim SchemaFilePath As String
        Dim sDecimalSeparator As String
        Dim fAtrrib As FileAttributes
        Dim tmpfilepathname As String
        Dim tmpconnstr As String = sConnString

        ' The culture's decimal separator is only compared with sDecimalSymbol in the condition
        ' below; the value written to schema.ini is sDecimalSymbol.
        sDecimalSeparator = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator

        If (sDelimiter <> ";" Or sDecimalSeparator <> sDecimalSymbol Or 1) Then
            Try
                '------------------------------------------------------------------------------------
                ' Preparing SCHEMA.INI handling
                '------------------------------------------------------------------------------------
                'If not already exists, create a file called "schema.ini" in the temporary audit path.

                'https://msdn.microsoft.com/de-de/library/ms709353(v=vs.85).aspx

                SchemaFilePath = Path.Combine(tmpAuditPath, "schema.ini")

                ' CreateDirectory does nothing when the folder already exists, so repeated calls
                ' reuse it.
                Directory.CreateDirectory(tmpAuditPath)
                'Preparing the File to give it write access later
                tmpfilepathname = Path.Combine(tmpAuditPath, Path.GetFileName(sFilePathName))
                ' A read-only copy left by an earlier call would make the overwriting CopyFile
                ' below fail, so the flag is cleared first.
                If File.Exists(tmpfilepathname) Then
                    fAtrrib = File.GetAttributes(tmpfilepathname)
                    If (fAtrrib And FileAttributes.ReadOnly) = FileAttributes.ReadOnly Then
                        fAtrrib = fAtrrib And Not FileAttributes.ReadOnly
                        File.SetAttributes(tmpfilepathname, fAtrrib)
                    End If
                End If


                ' schema.ini must be writable for WritePrivateProfileString to update its keys.
                If File.Exists(SchemaFilePath) Then
                    fAtrrib = File.GetAttributes(SchemaFilePath)
                    If (fAtrrib And FileAttributes.ReadOnly) = FileAttributes.ReadOnly Then
                        fAtrrib = fAtrrib And Not FileAttributes.ReadOnly
                        File.SetAttributes(SchemaFilePath, fAtrrib)
                    End If
                End If


                ' The overwrite flag replaces the earlier copy. The copy carries the source's
                ' attributes, so the read-only flag is cleared once more afterwards.
                My.Computer.FileSystem.CopyFile(sFilePathName, tmpfilepathname, True)
                If File.Exists(tmpfilepathname) Then
                    fAtrrib = File.GetAttributes(tmpfilepathname)
                    If (fAtrrib And FileAttributes.ReadOnly) = FileAttributes.ReadOnly Then
                        fAtrrib = fAtrrib And Not FileAttributes.ReadOnly
                        File.SetAttributes(tmpfilepathname, fAtrrib)
                    End If
                End If


                'The File has a Headline
                WritePrivateProfileString(Path.GetFileName(sFilePathName), "ColNameHeader", "true", SchemaFilePath)
                'Asked for the maximum scan lines that OLEDB should check for the correct data type
                WritePrivateProfileString(Path.GetFileName(sFilePathName), "MaxScanRows", "0", SchemaFilePath)
                ' Every key goes into a section named after the bare file name, which is how the
                ' driver ties the section to the queried file. A tab needs the TabDelimited
                ' keyword; any other delimiter, for example ";", gives Format=Delimited(;).
                If sDelimiter = vbTab Then
                    WritePrivateProfileString(Path.GetFileName(sFilePathName), "Format", "TabDelimited", SchemaFilePath)
                Else
                    WritePrivateProfileString(Path.GetFileName(sFilePathName), "Format", "Delimited(" & sDelimiter & ")", SchemaFilePath)
                End If

                ' Fields are taken as enclosed in double quotes, and the decimal symbol comes from
                ' sDecimalSymbol rather than from the current culture.
                WritePrivateProfileString(Path.GetFileName(sFilePathName), "TextDelimiter", """", SchemaFilePath)
                WritePrivateProfileString(Path.GetFileName(sFilePathName), "DecimalSymbol", sDecimalSymbol, SchemaFilePath)


                ' The connection string is switched only after every schema.ini step above has
                ' succeeded. Any exception in this block is swallowed, and the query then runs
                ' with the caller's sConnString.
                tmpconnstr = tmpconnstring

                '------------------------------------------------------------------------------------------
                ' End of preparing SCHEMA.INI
                'https://msdn.microsoft.com/de-de/library/ms709353(v=vs.85).aspx
                '------------------------------------------------------------------------------------------

            Catch ex As Exception

            End Try

        End If

        ' Open sits outside any Try, so a failed open throws to the caller.
        dbConnection.ConnectionString = tmpconnstr
        dbConnection.Open()
        dataAdapater = New OdbcDataAdapter(sQuery, dbConnection)

        Try
            ' The summary row carries "$RT_COUNT$" in its first cell and may come first or last.
            ' Example: with QueryCount 100 and 101 rows returned, the last row is removed even if
            ' it is unmarked; with 50 unmarked rows, nothing is removed. "Or" evaluates both
            ' sides, which works here because the table has at least one row.
            dataAdapater.Fill(dbDataSet, "Results")

            ' Check if the Summary count is available to be removed. Else the last row goes only
            ' when it is the summary or the one row past QueryCount that TOP QueryCount + 1 gives.
            If dbDataSet.Tables("Results").Rows.Count = 0 Then
            ElseIf dbDataSet.Tables("Results").Rows(0).Item(0).Equals("$RT_COUNT$") Then
                dbDataSet.Tables("Results").Rows.RemoveAt(0)
            ElseIf dbDataSet.Tables("Results").Rows.Count = QueryCount + 1 Or dbDataSet.Tables("Results").Rows(dbDataSet.Tables("Results").Rows.Count - 1).Item(0).Equals("$RT_COUNT$") Then
                dbDataSet.Tables("Results").Rows.RemoveAt(dbDataSet.Tables("Results").Rows.Count - 1)
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error in DataSetwithDataAdapterODBC", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

        dbConnection.Close()
        Return dbDataSet

    End Function
    ''' <summary>
    ''' Parses a delimited UTF-16 text file into a "Results" table without any database. The first
    ''' line is the header, a trailing "$RT_COUNT$" line is skipped, and rows end up in reverse file
    ''' order.
    ''' </summary>
    Public Function ParseTextFile(ByVal sFilePathName As String, ByVal Delimiter As String, ByVal Recipe As Boolean) As DataSet

        Dim dbDataSet As New DataSet
        Dim item As String
        Dim currentRow As String()
        Dim itemCount As Integer
        Dim i As Integer
        Dim currentDatarow As DataRow

        Dim MyReader As New Microsoft.VisualBasic.FileIO.TextFieldParser(sFilePathName, System.Text.Encoding.Unicode)
        Using MyReader
            MyReader.TextFieldType = FileIO.FieldType.Delimited
            MyReader.SetDelimiters(Delimiter)

            Try
                currentRow = MyReader.ReadFields()

                dbDataSet.Tables.Add("Results")

                ' itemCount is the number of fields copied from each data row. Without Recipe,
                ' header names become column names until "Checksum" is met; for example, the
                ' header Nr,Value,Checksum gives columns Nr and Value and an itemCount of 2.
                itemCount = currentRow.Length
                If Recipe = False Then
                        For Each item In currentRow
                            If item <> "Checksum" Then
                                dbDataSet.Tables("Results").Columns.Add(item)
                            Else
                                ' Reducing Columncount so Checksum value will not be added to data
                                itemCount -= 1
                                Exit For
                            End If
                        Next
                Else
                    ' Changing the Max Columns if the File contains Recipe Data 
                    ' Just checking the number of "Checksum" Occurences and adjusting the columncount

                    If (currentRow.ToString.Length > 10 And currentRow(currentRow.Length - 1) = "Checksum") Then
                        itemCount -= 2
                    Else
                        itemCount -= 1
                    End If
                    For i = 0 To itemCount
                        dbDataSet.Tables("Results").Columns.Add()
                    Next
                End If

                Do While Not MyReader.EndOfData
                    Try
                        currentRow = MyReader.ReadFields()

                        ' Continue only if summary count is available
                        If MyReader.EndOfData Then
                            If currentRow(0).StartsWith("$RT_COUNT$") Then
                                Exit Do
                            End If
                        End If

                        currentDatarow = dbDataSet.Tables("Results").NewRow()
                        i = 0
                        ' Fields 0 to itemCount-1 fill the columns with the same index. In recipe
                        ' mode the next field goes into the extra column at index itemCount and
                        ' the rest are dropped; otherwise every field past itemCount is dropped.
                        ' With four recipe columns and itemCount 3, fields 0 to 3 are kept and a
                        ' trailing checksum field is ignored.
                        For Each item In currentRow
                            If i < itemCount Then
                                currentDatarow(i) = item
                                i = i + 1
                            Else
                                If Recipe = True Then
                                    currentDatarow(i) = item
                                    Exit For
                                End If
                            End If
                        Next

                        ' Inserting at index 0 puts each new row on top, so the table lists the
                        ' file's lines last first.
                        dbDataSet.Tables("Results").Rows.InsertAt(currentDatarow, 0)

                    Catch ex As Microsoft.VisualBasic.FileIO.MalformedLineException
                        ' A malformed data line is reported and skipped, and reading continues
                        ' with the next line.
                        MsgBox("Line " & ex.Message & "is not valid and will be skipped.")
                    End Try
                Loop

            Catch ex As Microsoft.VisualBasic.FileIO.MalformedLineException
                ' A malformed header stops the whole parse before the table is added. Both outer
                ' handlers return the DataSet as built so far, which may have no "Results" table;
                ' an empty file fails on currentRow.Length and lands in the general handler.
                MsgBox("Line " & ex.Message & "is not valid and will be skipped.")
            Catch ex As Exception
                MsgBox(ex.Message)
            End Try

        End Using


        Return dbDataSet
    End Function

    ''' <summary>
    ''' Calls the stored procedure QueryAudits with ten category flags, a date-filter flag and the
    ''' date range, all passed as strings. filterList maps a 1-based category number, held as text,
    ''' to "True" or "False". The open happens before the Try, so a failed open throws directly;
    ''' later errors are rethrown after Finally closes the connection.
    ''' </summary>
    Public Function GetDataFromStoredProcedure(ByVal sConnString As String, _
                                               ByVal filterList As Dictionary(Of String, String), _
                                               ByVal isDateFilter As Boolean, _
                                               ByVal fromDate As String, _
                                               ByVal toDate As String) As DataTable
        Dim dbAdapter As SqlDataAdapter
        Dim dbConnection As New SqlConnection(sConnString)
        Dim tmpValue As String = String.Empty
        Dim tmpKey As String = String.Empty

        'Opening dbConnection
        dbConnection.Open()

        'Define DataTables
        Dim dtResults = New DataTable("Results")
        ' Holds one category call's rows before they are merged into dtResults.
        Dim dtTemp = New DataTable("tmpResults")

        Try
            'Define Querycommand
            Dim dbCommand As New SqlCommand("QueryAudits", dbConnection)
            dbCommand.CommandType = CommandType.StoredProcedure
            Dim selFilterIdx As Integer
            Dim counter As Integer
            ' Eleven slots are declared but only indices 0 to 9 are used; index n belongs to
            ' filter key n+1.
            Dim filterstring(10) As String
            filterstring(0) = "@WinCCExplorer"
            filterstring(1) = "@Alarms"
            filterstring(2) = "@TagLogging"
            filterstring(3) = "@UAcs"
            filterstring(4) = "@CustomActions"
            filterstring(5) = "@UArt"
            filterstring(6) = "@CheckIN"
            filterstring(7) = "@CheckOUT"
            filterstring(8) = "@Rollback"
            filterstring(9) = "@Restore"
            Dim isDefaultFilter As Boolean = True

            ' When no value is "False", including for an empty dictionary, the default branch sets
            ' every category to "True" in a single call.
            For Each tmpValue In filterList.Values
                If tmpValue = "False" Then
                    isDefaultFilter = False
                End If
            Next

            If isDefaultFilter Then
                For counter = 0 To 9
                    dbCommand.Parameters.AddWithValue(filterstring(counter), "True")
                Next
                If isDateFilter Then
                    dbCommand.Parameters.AddWithValue("@bDate", "True")
                Else
                    dbCommand.Parameters.AddWithValue("@bDate", "False")
                End If

                dbCommand.Parameters.AddWithValue("@FromDate", fromDate)
                dbCommand.Parameters.AddWithValue("@ToDate", toDate)


                dbAdapter = New SqlDataAdapter(dbCommand)
                dbAdapter.Fill(dtResults)
                dbAdapter = Nothing
            Else
                'Defining Primary Key of our results table
                Dim primaryKeyColumn(1) As DataColumn
                primaryKeyColumn(0) = dtResults.Columns("Nr")
                dtResults.PrimaryKey = primaryKeyColumn
                'Enumerating through all the filtervalues
                For Each tmpKey In filterList.Keys
                    ' Each key whose value is "True" gets its own call, and the key is converted
                    ' implicitly to Integer. For example, key "3" sets @UAcs to "True" and the
                    ' other nine to "False". A non-numeric key throws, and the exception is
                    ' rethrown.
                    If filterList(tmpKey) = "True" Then
                        'Filling parameter
                        selFilterIdx = tmpKey
                        For counter = 0 To 9
                            If (counter + 1 = selFilterIdx) Then
                                dbCommand.Parameters.AddWithValue(filterstring(counter), "True")
                            Else
                                dbCommand.Parameters.AddWithValue(filterstring(counter), "False")
                            End If
                        Next
                        If isDateFilter Then
                            dbCommand.Parameters.AddWithValue("@bDate", "True")
                        Else
                            dbCommand.Parameters.AddWithValue("@bDate", "False")
                        End If

                        dbCommand.Parameters.AddWithValue("@FromDate", fromDate)
                        dbCommand.Parameters.AddWithValue("@ToDate", toDate)
                        'Filling tmpResults
                        dbAdapter = New SqlDataAdapter(dbCommand)
                        dbAdapter.Fill(dtTemp)
                        'Merging Tables
                        dtResults.Merge(dtTemp, True)
                        ' The key needs the columns, which the first merge brings.
                        If dtResults.PrimaryKey.Length = 0 Then dtResults.PrimaryKey = New DataColumn() {dtResults.Columns("Nr")}
                    End If
                    ' These steps run for every key, selected or not. Clearing dtTemp keeps its
                    ' columns but stops earlier rows from being merged again. Clearing the
                    ' parameters is required because adding the same names on the next call would
                    ' send each parameter twice.
                    dbAdapter = Nothing
                    dtTemp.Clear()
                    dbCommand.Parameters.Clear()
                Next
            End If

            'Closing dbConnection
            dbConnection.Close()
            'Returning Table
            Return dtResults
        Catch ex As Exception
            Throw
        Finally
            ' Runs on every path, including after the explicit close above; closing an already
            ' closed SqlConnection has no effect.
            dbConnection.Close()
        End Try

    End Function

    ''' <summary>
    ''' Uses connstring to drop and recreate the database user WinCCAuditViewer for the login of the
    ''' same name. It gives the user a schema it owns and adds it to db_datareader. Any SQL failure
    ''' throws to the caller. The return value is ExecuteNonQuery's result for the last statement,
    ''' which DataSetwithDataAdapter compares with -1.
    ''' </summary>
    Private Function RestoreReadOnlyUser() As Integer
        Dim connstr As String = connstring
        Dim dbConnection As New SqlConnection(connstr)
        dbConnection.Open()

        ' The schema is dropped before the user because SQL Server will not drop a user that owns
        ' a schema. On rebuild, the user is created before the schema because the schema's
        ' AUTHORIZATION names it.
        Dim cmdstr As String = "IF  EXISTS (SELECT * FROM sys.schemas WHERE name = N'WinCCAuditViewer') " & _
                                "DROP SCHEMA [WinCCAuditViewer] " & vbCrLf & _
                                "IF  EXISTS (SELECT * FROM sys.database_principals WHERE name = N'WinCCAuditViewer') " & _
                                "DROP USER [WinCCAuditViewer] "
        Dim RestoreCMD As New SqlCommand(cmdstr, dbConnection)
        RestoreCMD.CommandType = CommandType.Text
        Dim iRet As Integer = RestoreCMD.ExecuteNonQuery()

        cmdstr = "CREATE USER [WinCCAuditViewer] FOR LOGIN [WinCCAuditViewer] " & _
                 "WITH DEFAULT_SCHEMA=[dbo] "
        RestoreCMD.CommandText = cmdstr
        iRet = RestoreCMD.ExecuteNonQuery()

        cmdstr = "CREATE SCHEMA [WinCCAuditViewer] AUTHORIZATION [WinCCAuditViewer]"
        RestoreCMD.CommandText = cmdstr
        iRet = RestoreCMD.ExecuteNonQuery()

        RestoreCMD.CommandText = "EXEC sys.sp_addrolemember " & _
                                 "@membername = N'WinCCAuditViewer', " & _
                                 "@rolename = N'db_datareader'"
        iRet = RestoreCMD.ExecuteNonQuery()


        dbConnection.Close()

        Return iRet
    End Function

End Class
