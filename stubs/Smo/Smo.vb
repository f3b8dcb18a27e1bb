' Stand-in for SQL Server Management Objects (SMO), which need Windows and a real SQL Server.
' It finds the SQL Server stand-ins (stubs/SqlServerStandIn) running on this machine: each keeps
' a file in <temp>/sqlserver-standin, named as a client names the server ("localhost" or
' "localhost,PORT"), holding the full path of the data folder whose *.xml files are its databases.

Namespace Microsoft.SqlServer.Management.Smo

    Public NotInheritable Class SmoApplication

        Friend Shared ReadOnly RunningServersFolder As String = Path.Combine(Path.GetTempPath(), "sqlserver-standin")

        ''' <summary>
        ''' One row per running stand-in server, with the columns Name and IsLocal. All of them run
        ''' on this machine, so localOnly changes nothing.
        ''' </summary>
        Public Shared Function EnumAvailableSqlServers(ByVal localOnly As Boolean) As DataTable
            Dim servers As New DataTable("SqlServers")
            servers.Columns.Add("Name", GetType(String))
            servers.Columns.Add("IsLocal", GetType(Boolean))
            If Directory.Exists(RunningServersFolder) Then
                For Each serverFile As String In Directory.GetFiles(RunningServersFolder)
                    servers.Rows.Add(Path.GetFileName(serverFile), True)
                Next
            End If
            Return servers
        End Function

    End Class

    Public Class Server

        Private ReadOnly _databases As New List(Of Database)

        Public Sub New(ByVal connection As Microsoft.SqlServer.Management.Common.ServerConnection)
            Dim serverName As String = New SqlClient.SqlConnectionStringBuilder(connection.ConnectionString).DataSource
            Dim serverFile As String = Path.Combine(SmoApplication.RunningServersFolder, serverName)
            If Not File.Exists(serverFile) Then
                Throw New InvalidOperationException("Failed to connect to server " & serverName & ".")
            End If
            Dim dataFolder As String = File.ReadAllText(serverFile).Trim()
            For Each databaseFile As String In Directory.GetFiles(dataFolder, "*.xml")
                _databases.Add(New Database(Path.GetFileNameWithoutExtension(databaseFile), dataFolder))
            Next
        End Sub

        Public ReadOnly Property Databases() As List(Of Database)
            Get
                Return _databases
            End Get
        End Property

    End Class

    Public Class Database

        Private ReadOnly _name As String
        Private ReadOnly _primaryFilePath As String

        Friend Sub New(ByVal name As String, ByVal primaryFilePath As String)
            _name = name
            _primaryFilePath = primaryFilePath
        End Sub

        Public ReadOnly Property Name() As String
            Get
                Return _name
            End Get
        End Property

        Public ReadOnly Property PrimaryFilePath() As String
            Get
                Return _primaryFilePath
            End Get
        End Property

    End Class

End Namespace

Namespace Microsoft.SqlServer.Management.Common

    Public Class ServerConnection

        Public Property ConnectionString() As String

    End Class

End Namespace
