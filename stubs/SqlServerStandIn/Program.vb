' SqlServerStandIn - a stand-in for Microsoft SQL Server, used because no SQL Server exists on
' these machines. It speaks just enough TDS (the SQL Server wire protocol) on 127.0.0.1 for
' Mono's System.Data.SqlClient to log in and run what AuditViewer sends:
'   * SELECT [TOP n] * | col,... FROM WinCC_Audit_Trails [WHERE col op value [AND ...]]
'     [ORDER BY col [ASC|DESC], ...]                                             (Engine.vb)
'   * the stored procedure QueryAudits (RPC by name, or EXEC QueryAudits @p = '...' in a batch)
'   * the RestoreReadOnlyUser batches (IF EXISTS ... DROP SCHEMA/USER, CREATE USER, CREATE SCHEMA,
'     EXEC sys.sp_addrolemember), SET and USE statements
' Anything else gets a SQL Server style error (102, 207, 208, 2812, ...).
'
' Command line: mono SqlServerStandIn.exe [port] [datafolder]
'   port default 1433; datafolder default: the "data" folder beside SqlServerStandIn.exe.
' The data folder holds <DatabaseName>.xml (ADO persisted recordset, served as table
' WinCC_Audit_Trails) and optionally <DatabaseName>.users (one database user per line; read at
' start, then kept in memory only).
' Logins: any password; "sa" opens any database; any other login opens its Initial Catalog only if
' that database has a user of that name (else error 4060 + 18456). Integrated security is refused.
'
' QueryAudits(@WinCCExplorer, @Alarms, @TagLogging, @UAcs, @CustomActions, @UArt, @CheckIN,
' @CheckOUT, @Rollback, @Restore, @bDate, @FromDate, @ToDate) returns every row matching ANY flag
' that is "True" (FilterCriteria.xml category in brackets):
'   @WinCCExplorer (1) AuditType CS and ApplicationName not 'Alarm Logging'/'Tag Logging'/'User Administrator'
'   @Alarms        (2) AuditType CS and ApplicationName = 'Alarm Logging'
'   @TagLogging    (3) AuditType CS and ApplicationName = 'Tag Logging'
'   @UAcs          (4) AuditType CS and ApplicationName = 'User Administrator'
'   @CustomActions (5) AuditType RT or OA and ApplicationName <> 'User Administrator'
'   @UArt          (6) AuditType RT or OA and ApplicationName = 'User Administrator'
'   @CheckIN/@CheckOUT/@Rollback (7/8/9) AuditType DC and EventType = 'Check In'/'Check Out'/'Rollback'
'   @Restore       (10) AuditType AU
' and, when @bDate = "True", only rows with @FromDate <= DateTime <= @ToDate; ordered by DateTime DESC.
'
' While running, the file <temp>/sqlserver-standin/localhost (port 1433) or localhost,PORT holds the
' full path of the data folder (for the SMO stand-in); it is deleted when the server stops.
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading

Public Module Program
    Private regFile As String

    Public Function Main(args As String()) As Integer
        Dim port As Integer = 1433
        If args.Length > 0 AndAlso Not Integer.TryParse(args(0), port) Then
            Console.Error.WriteLine("usage: mono SqlServerStandIn.exe [port] [datafolder]")
            Return 2
        End If
        Dim dataDir = If(args.Length > 1, args(1), Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "data"))
        dataDir = Path.GetFullPath(dataDir)
        If Not Directory.Exists(dataDir) Then
            Console.Error.WriteLine("data folder not found: " & dataDir)
            Return 2
        End If
        Server.Load(dataDir)

        Dim listener As New TcpListener(IPAddress.Loopback, port)
        Try
            listener.Start()
        Catch ex As SocketException
            Console.Error.WriteLine("cannot listen on 127.0.0.1:" & port & ": " & ex.Message)
            Return 1
        End Try

        Dim regDir = Path.Combine(Path.GetTempPath(), "sqlserver-standin")
        Directory.CreateDirectory(regDir)
        regFile = Path.Combine(regDir, If(port = 1433, "localhost", "localhost," & port))
        If File.Exists(regFile) Then File.Delete(regFile)
        File.WriteAllText(regFile, dataDir & Environment.NewLine)
        AddHandler AppDomain.CurrentDomain.ProcessExit, Sub(s, e) Unregister()
        AddHandler Console.CancelKeyPress, Sub(s, e) Unregister()
        WatchSignals()

        Console.WriteLine("SqlServerStandIn listening on 127.0.0.1:{0}, data {1}, databases: {2}",
                          port, dataDir, String.Join(", ", Server.Databases.Keys))
        Dim spid As Integer = 50
        Do
            Dim client = listener.AcceptTcpClient()
            spid += 1
            Dim s As New Session(client, spid)
            Dim t As New Thread(AddressOf s.Run) With {.IsBackground = True}
            t.Start()
        Loop
    End Function

    Private Sub Unregister()
        Try
            If regFile IsNot Nothing AndAlso File.Exists(regFile) Then File.Delete(regFile)
        Catch
        End Try
    End Sub

    ' Mono ends the process on SIGTERM (and on SIGINT when not on a terminal) without running
    ' ProcessExit or CancelKeyPress; Mono.Posix's UnixSignal catches them (loaded by reflection so the
    ' build needs no Mono reference).
    Private Sub WatchSignals()
        Try
            Dim asm = Reflection.Assembly.Load("Mono.Posix, Version=4.0.0.0, Culture=neutral, PublicKeyToken=0738eb9f132ed756")
            Dim sigType = asm.GetType("Mono.Unix.UnixSignal", True)
            Dim signum = asm.GetType("Mono.Unix.Native.Signum", True)
            Dim sigs = Array.CreateInstance(sigType, 3)
            sigs.SetValue(Activator.CreateInstance(sigType, [Enum].Parse(signum, "SIGTERM")), 0)
            sigs.SetValue(Activator.CreateInstance(sigType, [Enum].Parse(signum, "SIGHUP")), 1)
            sigs.SetValue(Activator.CreateInstance(sigType, [Enum].Parse(signum, "SIGINT")), 2)
            Dim waitAny = sigType.GetMethod("WaitAny", New Type() {sigs.GetType()})
            Dim t As New Thread(Sub()
                                    waitAny.Invoke(Nothing, New Object() {sigs})
                                    Unregister()
                                    Environment.Exit(0)
                                End Sub) With {.IsBackground = True}
            t.Start()
        Catch ex As Exception
            Console.Error.WriteLine("note: SIGTERM handling unavailable (" & ex.Message & ")")
        End Try
    End Sub
End Module
