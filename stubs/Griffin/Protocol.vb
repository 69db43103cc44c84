' Replacement for Griffin.Networking's HTTP request and response: the parts of a request that
' a worker module reads (URI, query string, headers) and the response it fills in.
Imports System.Collections.Specialized
Imports System.IO

Namespace Griffin.Networking.Protocol.Http.Protocol

    ''' <summary>One name/value pair of a query string or of the headers.</summary>
    Public Class Parameter
        Public Sub New(name As String, value As String)
            Me.Name = name
            Me.Value = value
        End Sub
        Public ReadOnly Property Name As String
        Public ReadOnly Property Value As String
    End Class

    ''' <summary>Query-string values or headers by name; a missing name gives Nothing.</summary>
    Public Class ParameterCollection
        Private ReadOnly _values As NameValueCollection

        Public Sub New(values As NameValueCollection)
            _values = values
        End Sub

        Public Function Exists(name As String) As Boolean
            Return _values(name) IsNot Nothing
        End Function

        Public Function [Get](name As String) As Parameter
            Dim value As String = _values(name)
            Return If(value Is Nothing, Nothing, New Parameter(name, value))
        End Function

        Default Public ReadOnly Property Item(name As String) As Parameter
            Get
                Return [Get](name)
            End Get
        End Property
    End Class

    Public Interface IRequest
        ReadOnly Property Uri As Uri
        ReadOnly Property QueryString As ParameterCollection
        ReadOnly Property Headers As ParameterCollection
    End Interface

    Public Interface IResponse
        Property ContentType As String
        Property ContentLength As Integer
        Property StatusCode As Integer
        Property Body As Stream
    End Interface

    Friend Class HttpRequest
        Implements IRequest
        Public Sub New(uri As Uri, query As NameValueCollection, headers As NameValueCollection)
            Me.Uri = uri
            QueryString = New ParameterCollection(query)
            Me.Headers = New ParameterCollection(headers)
        End Sub
        Public ReadOnly Property Uri As Uri Implements IRequest.Uri
        Public ReadOnly Property QueryString As ParameterCollection Implements IRequest.QueryString
        Public ReadOnly Property Headers As ParameterCollection Implements IRequest.Headers
    End Class

    Friend Class HttpResponse
        Implements IResponse
        Public Property ContentType As String Implements IResponse.ContentType
        Public Property ContentLength As Integer Implements IResponse.ContentLength
        Public Property StatusCode As Integer = 200 Implements IResponse.StatusCode
        Public Property Body As Stream Implements IResponse.Body
    End Class

End Namespace
