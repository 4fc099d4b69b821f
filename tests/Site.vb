Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading
Imports System.Xml.Linq
Imports Mono.Data.Sqlite
Imports Xunit

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

' The Auditing screen served by the start script from a web root of the test's own: the built
' site linked in, a web.config naming the test's database, and that database made from the
' shipped schema.
Public Class Site
    Implements IDisposable

    ''' <summary>
    ''' Walks up from the test output folder until it finds the folder that holds start.sh.
    ''' </summary>
    Public Shared ReadOnly Repository As String = FindRepository()
    ''' <summary>
    ''' A random folder name gives each Site a web root of its own.
    ''' </summary>
    Private ReadOnly _webRoot As String = Path.Combine(Path.GetTempPath(), "auditing-" & Path.GetRandomFileName())
    Private ReadOnly _start As Process

    ''' <summary>
    ''' xUnit's collection fixture needs this parameterless constructor. The Friend overload is what
    ''' lets a Site be configured as a passive node.
    ''' </summary>
    Public Sub New()
        Me.New(False)
    End Sub

    Friend Sub New(passiveNode As Boolean)
        Directory.CreateDirectory(_webRoot)
        ' Symbolic links serve the built site in place, without copying it.
        For Each entry As String In {"bin", "App_Data", "App_JScript", "error", "images"}
            Run("ln", "-s", Path.Combine(Repository, "src", entry), Path.Combine(_webRoot, entry))
        Next
        DatabasePath = Path.Combine(_webRoot, "test.db")
        Dim config As XDocument = XDocument.Load(Path.Combine(Repository, "src", "web.config"))
        ' This reads every add element inside any appSettings section. Only the DatabasePath and
        ' PassiveNode keys are rewritten, and PassiveNode becomes "True" or "False".
        For Each setting As XElement In config...<appSettings>.<add>
            If setting.@key = "DatabasePath" Then setting.@value = DatabasePath
            If setting.@key = "PassiveNode" Then setting.@value = passiveNode.ToString()
        Next
        config.Save(Path.Combine(_webRoot, "web.config"))
        ' The database must exist before the server starts reading it.
        Reset()

        ' Binding to port 0 lets the operating system pick a free port. The listener is then
        ' stopped so start.sh can bind that port.
        Dim listener As New TcpListener(IPAddress.Loopback, 0)
        listener.Start()
        Dim port As Integer = CType(listener.LocalEndpoint, IPEndPoint).Port
        listener.Stop()
        Url = "http://127.0.0.1:" & port & "/admin/auditing/default.aspx"
        Dim log As String = Path.Combine(_webRoot, "start.log")
        ' Because of exec, bash is replaced by start.sh, so _start.Id is the process Dispose
        ' signals. All output goes to start.log, which is shown if startup fails.
        _start = Process.Start(New ProcessStartInfo("bash", String.Format("-c ""exec ./start.sh {0} '{1}' > '{2}' 2>&1""", port, _webRoot, log)) With {.WorkingDirectory = Repository, .UseShellExecute = False})
        ' The loop polls a static image up to 600 times, 500 ms apart, about five minutes in all.
        ' It stops early if start.sh exits.
        For attempt As Integer = 1 To 600
            If _start.HasExited Then Throw New Exception("start.sh stopped: " & File.ReadAllText(log))
            Try
                Using New WebClient().OpenRead("http://127.0.0.1:" & port & "/images/spacer.gif")
                End Using
                Return
            Catch ex As WebException
                Thread.Sleep(500)
            End Try
        Next
        Throw New TimeoutException("The site did not start: " & File.ReadAllText(log))
    End Sub

    Public ReadOnly Property Url As String
    Public ReadOnly Property DatabasePath As String

    ' A new database from the shipped schema: only the seed rows, the signed-in auditor among them.
    Public Sub Reset()
        ' File.Delete does not fail on a missing file, so Reset also works for the first build.
        File.Delete(DatabasePath)
        Execute(File.ReadAllText(Path.Combine(Repository, "src", "App_Data", "schema.sql")))
    End Sub

    Public Sub Execute(sql As String, ParamArray values As Object())
        ' Each call opens its own connection. Values bind in order to @p0, @p1 and so on.
        Using connection As New SqliteConnection("Data Source=" & DatabasePath & ";Version=3;")
            connection.Open()
            Using command As New SqliteCommand(sql, connection)
                For i As Integer = 0 To values.Length - 1
                    command.Parameters.AddWithValue("@p" & i, values(i))
                Next
                command.ExecuteNonQuery()
            End Using
        End Using
    End Sub

    Public Sub AddAudit(auditDate As DateTime, Optional activity As String = "Password Viewed", Optional platform As Integer = 0,
                        Optional haInstance As Boolean = False, Optional siteID As Integer = 0, Optional passwordListID As Object = Nothing,
                        Optional passwordID As Object = Nothing, Optional description As String = "", Optional userID As String = "auditor")
        ' The IP address is fixed, and list or password IDs left as Nothing are stored as NULL.
        Execute("INSERT INTO Auditing (AuditDate, Platform, UserID, IPAddress, HAInstance, Activity, Description, PasswordListID, PasswordID, SiteID) VALUES (@p0, @p1, @p2, '10.0.0.1', @p3, @p4, @p5, @p6, @p7, @p8)",
                auditDate, platform, userID, haInstance, activity, description, If(passwordListID, DBNull.Value), If(passwordID, DBNull.Value), siteID)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The server gets TERM and up to 30 seconds to exit before its web root is removed. rm -rf
        ' removes the links themselves, not the built site they point to.
        Run("kill", "-TERM", _start.Id.ToString())
        _start.WaitForExit(30000)
        Run("rm", "-rf", _webRoot)
    End Sub

    Private Shared Sub Run(fileName As String, ParamArray arguments As String())
        ' Each argument is wrapped in single quotes, and the call blocks until the command exits.
        Process.Start(New ProcessStartInfo(fileName, String.Join(" ", arguments.Select(Function(argument) "'" & argument & "'"))) With {.UseShellExecute = False}).WaitForExit()
    End Sub

    Private Shared Function FindRepository() As String
        Dim folder As String = AppDomain.CurrentDomain.BaseDirectory
        While Not File.Exists(Path.Combine(folder, "start.sh"))
            folder = Path.GetDirectoryName(folder.TrimEnd(Path.DirectorySeparatorChar))
        End While
        Return folder
    End Function
End Class

''' <summary>
''' This binds the "Site" collection name to one shared Site. Because the assembly also turns off
''' parallel runs, tests use this server and its database one at a time.
''' </summary>
<CollectionDefinition("Site")>
Public Class SiteCollection
    Implements ICollectionFixture(Of Site)
End Class
