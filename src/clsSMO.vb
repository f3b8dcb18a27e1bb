' Wraps SQL Server Management Objects calls that append results to a caller-supplied VB
' Collection: server names seen on the network, local server names, and name/file-path pairs for
' matching databases on one server. No function clears the collection first. On any error a
' stop-icon message box shows the text and the function returns False, since the result is set to
' True only after its loop ends.
Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports Microsoft.SqlServer.Management.Smo
Imports Microsoft.SqlServer.Management.Common

Public Class clsSMO
    Public Sub New()

    End Sub

    ''' <summary>
    ''' Get a list of SQL-Servers which are available in the network.
    ''' </summary>
    ''' <param name="colSQLServers">Collection to store the list of servers.</param>
    ''' <returns>'true' if successful, otherwise returns 'false'.</returns>
    Public Function GetListOfSQLServers(ByRef colSQLServers As Collection) As Boolean

        Dim myServerTable As DataTable
        Dim myDataRow As DataRow
        Try
            ' Passing False lets SMO browse the network, not just this machine; each returned row
            ' is one instance, read by its Name column.
            myServerTable = SmoApplication.EnumAvailableSqlServers(False)
            For Each myDataRow In myServerTable.Rows
                colSQLServers.Add(myDataRow.Item("Name").ToString, , , )
            Next
            GetListOfSQLServers = True
        Catch ex As Exception
            System.Windows.Forms.MessageBox.Show(ex.Message, "Error in GetListOfSQLServers", Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Stop)
        End Try
    End Function

    '''<summary>
    ''' Get a list of SQL-Servers which are only local.
    ''' </summary>
    ''' <param name="colSQLServers">Collection to store the list of servers.</param>
    ''' <returns>'true' if successful, otherwise returns 'false'.</returns>
    Public Function GetListOfLocalSQLServers(ByRef colSQLServers As Collection) As Boolean

        Dim myServerTable As DataTable
        Dim myDataRow As DataRow
        Try
            myServerTable = SmoApplication.EnumAvailableSqlServers(True)
            For Each myDataRow In myServerTable.Rows
                ' The IsLocal column is still checked, and the raw cell object is added rather
                ' than a string.
                If myDataRow.Item("IsLocal") = True Then
                    colSQLServers.Add(myDataRow.Item("Name"), , , )
                End If
            Next
            GetListOfLocalSQLServers = True
        Catch ex As Exception
            System.Windows.Forms.MessageBox.Show(ex.Message, "Error in GetListOfLocalSQLServers", Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Stop)
        End Try
    End Function

    Public Function GetAuditDBInfo(ByRef colDB As Collection, ByVal dbName As String) As Boolean

        Dim sc As ServerConnection, local_DB As Database, server As Server

        Try
            sc = New ServerConnection()
            With sc
                ' dbName is used as the server instance, with Windows integrated authentication,
                ' so the current account needs access.
                .ConnectionString = "SERVER=" & dbName & "; Integrated Security=SSPI"
            End With
            server = New Server(sc)
            For Each local_DB In server.Databases
                If InStr(1, local_DB.Name, "WinCC_Audit", CompareMethod.Text) Then
                    ' Each match adds two consecutive entries, name then primary file path, so
                    ' callers read the collection in pairs; InStr with text comparison matches
                    ' anywhere in the name, ignoring case.
                    colDB.Add(local_DB.Name)
                    colDB.Add(local_DB.PrimaryFilePath)
                End If
            Next
            GetAuditDBInfo = True
        Catch ex As Exception
            System.Windows.Forms.MessageBox.Show(ex.Message, "Error in GetAuditDBInfo", Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Stop)
        End Try
    End Function

End Class
