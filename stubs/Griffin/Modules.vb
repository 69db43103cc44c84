' Replacement for Griffin.WebServer's module contracts: a worker module answers a request and
' says whether the server should stop asking further modules.
Namespace Griffin.WebServer.Modules

    Public Enum ModuleResult
        [Continue]
        [Stop]
    End Enum

    Public Interface IAsyncModuleResult
        ReadOnly Property Context As IHttpContext
        ReadOnly Property Result As ModuleResult
    End Interface

    Public Class AsyncModuleResult
        Implements IAsyncModuleResult
        Public Sub New(context As IHttpContext, result As ModuleResult)
            Me.Context = context
            Me.Result = result
        End Sub
        Public ReadOnly Property Context As IHttpContext Implements IAsyncModuleResult.Context
        Public ReadOnly Property Result As ModuleResult Implements IAsyncModuleResult.Result
    End Class

    Public Interface IWorkerModule
        Sub BeginRequest(context As IHttpContext)
        Sub EndRequest(context As IHttpContext)
        Sub HandleRequestAsync(context As IHttpContext, callback As Action(Of IAsyncModuleResult))
        Function HandleRequest(context As IHttpContext) As ModuleResult
    End Interface

End Namespace
