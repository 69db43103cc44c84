' Replacement for Griffin.WebServer's HttpServer: listens on one address and port (HttpListener),
' runs every registered worker module for each request on a pool thread and sends back the
' status, content type and body that the modules set.
Imports System.IO
Imports System.Net
Imports System.Threading
Imports Griffin.Networking.Protocol.Http.Protocol
Imports Griffin.WebServer.Modules

Namespace Griffin.WebServer

    Public Interface IHttpContext
        ReadOnly Property Request As IRequest
        ReadOnly Property Response As IResponse
    End Interface

    Friend Class HttpContext
        Implements IHttpContext
        Public Sub New(request As IRequest, response As IResponse)
            Me.Request = request
            Me.Response = response
        End Sub
        Public ReadOnly Property Request As IRequest Implements IHttpContext.Request
        Public ReadOnly Property Response As IResponse Implements IHttpContext.Response
    End Class

    ''' <summary>The worker modules, asked in the order they were added.</summary>
    Public Class ModuleManager
        Private ReadOnly _modules As New List(Of IWorkerModule)

        Public Sub Add(workerModule As IWorkerModule)
            _modules.Add(workerModule)
        End Sub

        ''' <summary>BeginRequest on all, HandleRequest until one says Stop, then EndRequest on all.
        ''' A request that no module stops is answered 404.</summary>
        Friend Sub Invoke(context As IHttpContext)
            For Each m In _modules
                m.BeginRequest(context)
            Next
            Dim handled As Boolean = False
            For Each m In _modules
                If m.HandleRequest(context) = ModuleResult.Stop Then
                    handled = True
                    Exit For
                End If
            Next
            For Each m In _modules
                m.EndRequest(context)
            Next
            If Not handled Then context.Response.StatusCode = 404
        End Sub
    End Class

    Public Class HttpServer
        Private ReadOnly _manager As ModuleManager
        Private _listener As HttpListener

        Public Sub New(moduleManager As ModuleManager)
            _manager = moduleManager
        End Sub

        Public Sub Start(address As IPAddress, port As Integer)
            _listener = New HttpListener()
            _listener.Prefixes.Add(String.Format("http://{0}:{1}/", address, port))
            _listener.Start()
            Dim t As New Thread(AddressOf AcceptLoop) With {.IsBackground = True, .Name = "HttpServer"}
            t.Start()
        End Sub

        Public Sub [Stop]()
            _listener.Close()
        End Sub

        Private Sub AcceptLoop()
            While _listener.IsListening
                Dim lc As HttpListenerContext
                Try
                    lc = _listener.GetContext()
                Catch ex As Exception
                    Return
                End Try
                ThreadPool.QueueUserWorkItem(Sub() Serve(lc))
            End While
        End Sub

        Private Sub Serve(lc As HttpListenerContext)
            Dim response As New HttpResponse()
            Try
                ' Only the URL, query string and headers reach the modules in this stub; the
                ' request's method and body are not passed on, unlike Griffin's server, which
                ' parses them into the request the modules see.
                Dim request As New HttpRequest(lc.Request.Url, lc.Request.QueryString, lc.Request.Headers)
                _manager.Invoke(New HttpContext(request, response))
            Catch ex As Exception
                response.StatusCode = 500
                response.Body = Nothing
            End Try
            Try
                lc.Response.StatusCode = response.StatusCode
                If response.ContentType IsNot Nothing Then lc.Response.ContentType = response.ContentType
                Dim body As Stream = response.Body
                If body Is Nothing Then
                    lc.Response.ContentLength64 = 0
                Else
                    Using body
                        If TypeOf body Is MemoryStream Then body.Position = 0
                        If body.CanSeek Then lc.Response.ContentLength64 = body.Length - body.Position
                        body.CopyTo(lc.Response.OutputStream)
                    End Using
                End If
                lc.Response.Close()
            Catch ex As Exception
                lc.Response.Abort()
            End Try
        End Sub
    End Class

End Namespace
