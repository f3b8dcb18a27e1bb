Imports System.Net
Imports System.Net.Sockets

''' <summary>
''' Starts the SQL Server stand-in on a free port, serving two databases made from the test
''' records: WinCC_Audit_Test with the read-only user WinCCAuditViewer, and WinCC_Audit_NoUser
''' without it.
''' </summary>
Public Class SqlServerFixture
    Implements IDisposable

    Public ReadOnly Server As String
    Private ReadOnly _process As Process

    Public Sub New()
        Dim data As String = TestData.NewFolder()
        Dim rows As List(Of String()) = TestData.AuditRows()
        rows(5)(1) &= ".500"
        File.Copy(TestData.WriteArchive(rows), Path.Combine(data, "WinCC_Audit_Test.xml"))
        File.WriteAllText(Path.Combine(data, "WinCC_Audit_Test.users"), "WinCCAuditViewer")
        File.Copy(TestData.WriteArchive(TestData.AuditRows()), Path.Combine(data, "WinCC_Audit_NoUser.xml"))
        Dim listener As New TcpListener(IPAddress.Loopback, 0)
        listener.Start()
        Dim port As Integer = CType(listener.LocalEndpoint, IPEndPoint).Port
        listener.Stop()
        Server = "localhost," & port
        Dim exe As String = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "..", "stubs", "SqlServerStandIn", "bin", "Debug", "SqlServerStandIn.exe"))
        _process = Process.Start(New ProcessStartInfo("mono", """" & exe & """ " & port & " """ & data & """") With {.UseShellExecute = False})
        Dim until As DateTime = DateTime.Now.AddSeconds(20)
        Do
            Try
                Using client As New TcpClient("127.0.0.1", port)
                    Exit Do
                End Using
            Catch ex As SocketException
                If DateTime.Now > until Then Throw
                Threading.Thread.Sleep(100)
            End Try
        Loop
    End Sub

    ''' <summary>
    ''' Stopped with SIGTERM, so that it removes its entry from the running servers' folder.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Process.Start("kill", CStr(_process.Id)).WaitForExit()
        _process.WaitForExit(5000)
    End Sub

End Class
