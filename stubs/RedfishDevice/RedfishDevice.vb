''' <summary>
''' Stand-in for a Redfish device (a server's management controller), not a real one: it answers
''' GET requests on 127.0.0.1 from a folder of Redfish JSON resources, so that the console has a
''' device to talk to. Start: RedfishDevice &lt;port&gt; &lt;http|https&gt; &lt;username&gt; &lt;password&gt; [folder]
''' </summary>
Public Module RedfishDevice

    Sub Main(args As String())
        Start(CInt(args(0)), args(1), args(2), args(3), If(args.Length > 4, args(4), Nothing)).WaitForShutdown()
    End Sub

    ''' <summary>
    ''' Starts the device on 127.0.0.1:port (0 takes a free port) and returns it running. The answer
    ''' to GET path is the file folder/path/index.json; without folder the shipped mockup is served.
    ''' </summary>
    Public Function Start(port As Integer, protocol As String, username As String, password As String, Optional folder As String = Nothing) As WebApplication
        If folder Is Nothing Then folder = Path.Combine(AppContext.BaseDirectory, "mockup")
        Dim builder As WebApplicationBuilder = WebApplication.CreateBuilder()
        builder.Logging.ClearProviders()
        builder.WebHost.ConfigureKestrel(Sub(k) k.Listen(IPAddress.Loopback, port, Sub(l) If protocol = "https" Then l.UseHttps(MakeCertificate())))
        Dim app As WebApplication = builder.Build()
        app.Run(Function(ctx) Answer(ctx, folder, "Basic " & Convert.ToBase64String(Encoding.UTF8.GetBytes(username & ":" & password))))
        app.StartAsync().Wait()
        Console.WriteLine("Redfish device stand-in listening on " & app.Urls.First() & ", serving " & folder)
        Return app
    End Function

    ''' <summary>
    ''' The service root answers without credentials, as on a real device; every other path wants
    ''' HTTP Basic with the device's username and password.
    ''' </summary>
    Private Function Answer(ctx As HttpContext, folder As String, authorization As String) As Task
        Dim file As String = folder & ctx.Request.Path.Value & "/index.json"
        If ctx.Request.Path.Value <> "/redfish/v1" AndAlso ctx.Request.Headers.Authorization.ToString() <> authorization Then
            ctx.Response.StatusCode = 401
        ElseIf Not IO.File.Exists(file) Then
            ctx.Response.StatusCode = 404
        Else
            ctx.Response.ContentType = "application/json"
            Return ctx.Response.SendFileAsync(file)
        End If
        Return Task.CompletedTask
    End Function

    Private Function MakeCertificate() As X509Certificate2
        Dim request As New CertificateRequest("CN=localhost", RSA.Create(2048), HashAlgorithmName.SHA256, RSASignaturePadding.Pkcs1)
        Return request.CreateSelfSigned(DateTimeOffset.Now.AddDays(-1), DateTimeOffset.Now.AddYears(1))
    End Function

End Module
