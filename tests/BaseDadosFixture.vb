Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Web
Imports System.Web.SessionState
Imports Microsoft.Win32

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

' Starts the SQL Server stand-in on a new database (schema and seed) on a free loopback port, and points
' ConnectionHelper at it through its registry setting, kept in a folder of its own (MONO_REGISTRY_PATH).
Public Class BaseDadosFixture
    Implements IDisposable

    Private ReadOnly servidor As Process
    Private ReadOnly pasta As String = Path.Combine(Path.GetTempPath(), "backoffice-tests-" & Process.GetCurrentProcess().Id)

    Public Sub New()
        Directory.CreateDirectory(pasta)
        Environment.SetEnvironmentVariable("MONO_REGISTRY_PATH", Path.Combine(pasta, "registry"))
        Dim raiz = AppDomain.CurrentDomain.BaseDirectory
        While Not Directory.Exists(Path.Combine(raiz, "stubs"))
            raiz = Path.GetDirectoryName(raiz.TrimEnd("/"c))
        End While
        Dim escuta As New TcpListener(IPAddress.Loopback, 0)
        escuta.Start()
        Dim porta = CType(escuta.LocalEndpoint, IPEndPoint).Port
        escuta.Stop()
        servidor = Process.Start(New ProcessStartInfo("dotnet", String.Format("""{0}/stubs/SqlServer/bin/SqlServerStandIn.dll"" ""{1}/dados.db"" {2} ""{0}/src/App_Data/schema.sql"" ""{0}/stubs/seed.sql""", raiz, pasta, porta)) With {.UseShellExecute = False, .RedirectStandardOutput = True})
        servidor.StandardOutput.ReadLine()
        Using chave = Registry.LocalMachine.CreateSubKey("SOFTWARE\BackofficeValdevioVending")
            chave.SetValue("DataSource", "127.0.0.1," & porta)
        End Using
        Directory.CreateDirectory("C:\IMG_EPI")
    End Sub

    ' A request of the site's own, with a session, as HttpContext.Current and as the controller's context.
    Public Shared Function Pedido(controlador As Controller, Optional cabecalhos As String = "") As HttpContext
        Dim contexto As New HttpContext(New HttpRequest("", "http://127.0.0.1/", ""), New HttpResponse(New StringWriter()))
        SessionStateUtility.AddHttpSessionStateToContext(contexto, New HttpSessionStateContainer("teste", New SessionStateItemCollection(), New HttpStaticObjectsCollection(), 20, True, HttpCookieMode.UseCookies, SessionStateMode.InProc, False))
        HttpContext.Current = contexto
        controlador.ControllerContext = New ControllerContext(New HttpContextWrapper(contexto), New Routing.RouteData(), controlador)
        Return contexto
    End Function

    Public Shared Function Formulario(ParamArray pares As String()) As FormCollection
        Dim f As New FormCollection()
        For i = 0 To pares.Length - 1 Step 2
            f.Add(pares(i), pares(i + 1))
        Next
        Return f
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        servidor.Kill()
        servidor.WaitForExit()
        Directory.Delete(pasta, True)
    End Sub
End Class

<CollectionDefinition("BaseDados")>
Public Class BaseDadosColecao
    Implements ICollectionFixture(Of BaseDadosFixture)
End Class
