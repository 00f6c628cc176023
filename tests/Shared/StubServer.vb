' Test support for the company-server stand-in (stubs/CompanyServer): starts the built server on a
' free loopback port with a store of its own in a temporary folder, and stops it on Dispose.
' A test project links this file with <Compile Include="../Shared/StubServer.vb"/> and has the
' server built with
' <ProjectReference Include="../../stubs/CompanyServer/CompanyServer.vbproj" ReferenceOutputAssembly="false"/>.
Imports System.Diagnostics
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading.Tasks

Public NotInheritable Class StubServer
    Implements IDisposable

    Private ReadOnly _process As Process

    ''' <summary>
    ''' The server's address, e.g. http://127.0.0.1:40123/; it answers on any path under it.
    ''' </summary>
    Public ReadOnly Property Url As String

    ''' <summary>
    ''' The server's SQLite store, for a test to look into.
    ''' </summary>
    Public ReadOnly Property StoreFile As String

    ''' <summary>
    ''' Starts the server; seedSql, if given, is run against its store before it answers.
    ''' </summary>
    Public Sub New(Optional seedSql As String = Nothing)
        Dim folder As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Directory.CreateDirectory(folder)
        StoreFile = Path.Combine(folder, "CompanyServer.sqlite")

        Dim free As New TcpListener(IPAddress.Loopback, 0)
        free.Start()
        Dim port As Integer = DirectCast(free.LocalEndpoint, IPEndPoint).Port
        free.Stop()
        Url = String.Format("http://127.0.0.1:{0}/", port)

        Dim arguments As String = String.Format("--port {0} --data ""{1}""", port, folder)
        If seedSql IsNot Nothing Then
            File.WriteAllText(Path.Combine(folder, "seed.sql"), seedSql)
            arguments &= String.Format(" --seed ""{0}""", Path.Combine(folder, "seed.sql"))
        End If

        ' The server is built beside this test, under stubs/CompanyServer/bin/<same configuration>.
        Dim output As New DirectoryInfo(AppDomain.CurrentDomain.BaseDirectory)
        Dim root As DirectoryInfo = output
        Do Until Directory.Exists(Path.Combine(root.FullName, "stubs", "CompanyServer"))
            root = root.Parent
        Loop
        Dim exe As String = Path.Combine(root.FullName, "stubs", "CompanyServer", "bin", output.Name, "CompanyServer.exe")

        Dim start As New ProcessStartInfo With {.UseShellExecute = False, .RedirectStandardOutput = True}
        If Type.GetType("Mono.Runtime") IsNot Nothing Then
            start.FileName = "mono"
            start.Arguments = """" & exe & """ " & arguments
        Else
            start.FileName = exe
            start.Arguments = arguments
        End If
        _process = Process.Start(start)

        ' The server writes one line once it listens.
        Dim listening As Task(Of String) = _process.StandardOutput.ReadLineAsync()
        If Not listening.Wait(TimeSpan.FromSeconds(30)) OrElse listening.Result Is Nothing Then
            Dispose()
            Throw New InvalidOperationException("The company server did not start: " & exe)
        End If
    End Sub

    ''' <summary>
    ''' Points one web-service setting of the data utilities (their My.Settings, which a client
    ''' built without an address reads) at servicePath on this server.
    ''' </summary>
    Public Sub Serve(settingName As String, servicePath As String)
        Dim settingsType As Type = Type.GetType("My.MySettings, DalraBex.DataUtilities", True)
        Dim settings = DirectCast(settingsType.GetProperty("Default").GetValue(Nothing), System.Configuration.ApplicationSettingsBase)
        settings(settingName) = Url & servicePath
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If Not _process.HasExited Then _process.Kill()
        _process.WaitForExit()
        _process.Dispose()
        Directory.Delete(Path.GetDirectoryName(StoreFile), True)
    End Sub

End Class
