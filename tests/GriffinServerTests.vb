Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports Griffin.WebServer
Imports Griffin.WebServer.Modules
Imports Xunit

' The Griffin replacement serves what a worker module answers: the body and status it sets reach
' the client, and a status other than 200 is passed through.
Public Class GriffinServerTests

    ' Answers "hello <name>" for ?name=..., and 404 when the query has no name.
    Private Class GreetModule
        Implements IWorkerModule
        ''' <summary>
        ''' BeginRequest and EndRequest do nothing; the answer comes only from HandleRequest.
        ''' </summary>
        Public Sub BeginRequest(context As IHttpContext) Implements IWorkerModule.BeginRequest
        End Sub
        Public Sub EndRequest(context As IHttpContext) Implements IWorkerModule.EndRequest
        End Sub
        Public Sub HandleRequestAsync(context As IHttpContext, callback As Action(Of IAsyncModuleResult)) Implements IWorkerModule.HandleRequestAsync
            ' The async entry wraps HandleRequest's result in an AsyncModuleResult and invokes the
            ' callback at once, so both entries answer the same way.
            callback.Invoke(New AsyncModuleResult(context, HandleRequest(context)))
        End Sub
        Public Function HandleRequest(context As IHttpContext) As ModuleResult Implements IWorkerModule.HandleRequest
            ' Without a name, the module sets 404 and stops with no body; the test expects that
            ' status to reach the client.
            If Not context.Request.QueryString.Exists("name") Then
                context.Response.StatusCode = 404
                Return ModuleResult.Stop
            End If
            Dim body = New MemoryStream()
            ' The query value arrives decoded, so "a%20b" becomes "a b" and the answer reads
            ' "hello a b".
            Dim data = Text.Encoding.UTF8.GetBytes("hello " & context.Request.QueryString.Get("name").Value)
            body.Write(data, 0, data.Length)
            context.Response.StatusCode = 200
            context.Response.ContentType = "text/plain"
            context.Response.Body = body
            Return ModuleResult.Stop
        End Function
    End Class

    <Fact>
    Public Sub ServesTheModuleAnswerAndPassesStatusThrough()
        ' Binding port 0 lets the OS pick a free loopback port. The port is read and the listener
        ' released before the server binds it.
        Dim probe As New TcpListener(IPAddress.Loopback, 0)
        probe.Start()
        Dim port = DirectCast(probe.LocalEndpoint, IPEndPoint).Port
        probe.Stop()

        Dim manager As New ModuleManager()
        manager.Add(New GreetModule())
        Dim server As New HttpServer(manager)
        server.Start(IPAddress.Parse("127.0.0.1"), port)
        Try
            Dim prefix = "http://127.0.0.1:" & port
            Using client As New WebClient()
                Assert.Equal("hello a b", client.DownloadString(prefix & "/book/page.html?name=a%20b"))
                ' The ContentType set by the module should reach the client unchanged.
                Assert.Equal("text/plain", client.ResponseHeaders("Content-Type"))
            End Using

            Dim request = WebRequest.CreateHttp(prefix & "/book/page.html")
            ' HttpWebRequest throws WebException on a 404. The status is read from the exception's
            ' response.
            Dim ex = Assert.Throws(Of WebException)(Function() request.GetResponse())
            Assert.Equal(HttpStatusCode.NotFound, DirectCast(ex.Response, HttpWebResponse).StatusCode)
        Finally
            ' Stops the server even when an assertion fails.
            server.Stop()
        End Try
    End Sub

End Class
