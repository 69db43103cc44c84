' Stand-in for Awesomium.Core: the web core's settings, the resource interceptor contract and the
' value a script returns. No script engine stands behind it.
Namespace Awesomium.Core

    Public Enum LogLevel
        None
        Normal
        Verbose
    End Enum

    Public Enum WebViewType
        Window
        Offscreen
    End Enum

    Public Class WebConfig
        Public Property UserAgent As String
        Public Property PluginsPath As String
        Public Property LogLevel As LogLevel
    End Class

    ''' <summary>The process-wide core. Only the interceptor is used by the web controls.</summary>
    Public NotInheritable Class WebCore
        Public Shared ReadOnly Property IsInitialized As Boolean
            Get
                Return Config IsNot Nothing
            End Get
        End Property
        Friend Shared Property Config As WebConfig
        Public Shared Property ResourceInterceptor As IResourceInterceptor

        ''' <summary>
        ''' Initialize only stores the config here and starts nothing, unlike Awesomium, where it
        ''' starts the web core.
        ''' </summary>
        Public Shared Sub Initialize(config As WebConfig)
            WebCore.Config = config
        End Sub

        ''' <summary>
        ''' Shutdown only clears the stored config here, unlike Awesomium, where it shuts the web
        ''' core down.
        ''' </summary>
        Public Shared Sub Shutdown()
            Config = Nothing
        End Sub
    End Class

    ''' <summary>A script's result as text; "undefined" when there is none.</summary>
    Public Class JSValue
        Private ReadOnly _text As String

        Public Sub New(text As String)
            _text = text
        End Sub

        Public Shared ReadOnly Property Undefined As New JSValue("undefined")

        Public Overrides Function ToString() As String
            Return _text
        End Function

        Public Shared Widening Operator CType(value As JSValue) As String
            Return If(value Is Nothing, Nothing, value._text)
        End Operator

        Public Shared Operator =(a As JSValue, b As JSValue) As Boolean
            Return CType(a, String) = CType(b, String)
        End Operator

        Public Shared Operator <>(a As JSValue, b As JSValue) As Boolean
            Return Not a = b
        End Operator
    End Class

    Public Interface IResourceInterceptor
        Function OnFilterNavigation(request As NavigationRequest) As Boolean
        Function OnRequest(request As ResourceRequest) As ResourceResponse
    End Interface

    Public Class NavigationRequest
        Public Sub New(url As Uri)
            Me.Url = url
        End Sub
        Public ReadOnly Property Url As Uri
    End Class

    Public Class UploadElement
        Public Sub New(bytes As String)
            Me.Bytes = bytes
        End Sub
        Public ReadOnly Property Bytes As String
    End Class

    Public Class ResourceRequest
        Private ReadOnly _uploads As List(Of UploadElement)

        Public Sub New(url As Uri, method As String, uploads As List(Of UploadElement))
            Me.Url = url
            Me.Method = method
            _uploads = uploads
        End Sub
        Public ReadOnly Property Url As Uri
        Public ReadOnly Property Method As String
        Public ReadOnly Property Count As UInteger
            Get
                Return CUInt(_uploads.Count)
            End Get
        End Property
        Public Function GetUploadElements(index As UInteger) As UploadElement
            Return _uploads(CInt(index))
        End Function
    End Class

    ''' <summary>A response copied out of the caller's buffer, which the caller frees afterwards.</summary>
    Public Class ResourceResponse
        Public ReadOnly Property Data As Byte()
        Public ReadOnly Property MimeType As String

        Private Sub New(data As Byte(), mimeType As String)
            Me.Data = data
            Me.MimeType = mimeType
        End Sub

        Public Shared Function Create(numBytes As UInteger, buffer As IntPtr, mimeType As String) As ResourceResponse
            Dim data(CInt(numBytes) - 1) As Byte
            Runtime.InteropServices.Marshal.Copy(buffer, data, 0, data.Length)
            Return New ResourceResponse(data, mimeType)
        End Function
    End Class

    Public Class DocumentReadyEventArgs
        Inherits EventArgs
        Public Sub New(url As Uri)
            Me.Url = url
        End Sub
        Public ReadOnly Property Url As Uri
    End Class

    Public Class ConsoleMessageEventArgs
        Inherits EventArgs
        Public Property Message As String
    End Class

    Public Class ContextMenuEventArgs
        Inherits EventArgs
        Public Property Handled As Boolean
    End Class

End Namespace
