' Stand-in for Awesomium.Windows.Forms.WebControl: a plain renderer. It asks the interceptor
' about each navigation, fetches the page (http or file) or takes the given HTML, paints the
' page's text without its tags and raises DocumentReady. It runs no script.
Imports System.ComponentModel
Imports System.Net
Imports System.Text.RegularExpressions
Imports System.Windows.Forms
Imports Awesomium.Core

Namespace Awesomium.Windows.Forms

    Public Class Selection
        Public Property Text As String = ""
    End Class

    Public Class WebControl
        Inherits Control

        Private _source As Uri
        Private _text As String = ""
        Private _zoomSteps As Integer

        Public Event DocumentReady(sender As Object, e As DocumentReadyEventArgs)
        Public Event ConsoleMessage(sender As Object, e As ConsoleMessageEventArgs)
        Public Event ShowContextMenu(sender As Object, e As ContextMenuEventArgs)

        Public Sub New()
        End Sub

        Public Sub New(container As IContainer)
            container?.Add(Me)
        End Sub

        Public Property ViewType As WebViewType
        Public ReadOnly Property Selection As New Selection()

        ''' <summary>Each step scales by 1.2 from 100: 100, 120, 144, 173, 207.</summary>
        Public ReadOnly Property Zoom As Integer
            Get
                Return CInt(Math.Round(100 * Math.Pow(1.2, _zoomSteps)))
            End Get
        End Property

        Public Sub ZoomIn()
            _zoomSteps += 1
            Invalidate()
        End Sub

        Public Sub ZoomOut()
            _zoomSteps -= 1
            Invalidate()
        End Sub

        ''' <summary>Setting it navigates, unless the interceptor filters the navigation out.</summary>
        Public Property Source As Uri
            Get
                Return _source
            End Get
            Set(value As Uri)
                If value Is Nothing Then
                    _source = Nothing
                    Display("")
                    Return
                End If
                Dim interceptor = WebCore.ResourceInterceptor
                If interceptor IsNot Nothing AndAlso interceptor.OnFilterNavigation(New NavigationRequest(value)) Then Return
                _source = value
                Dim ui = If(Threading.SynchronizationContext.Current IsNot Nothing, TaskScheduler.FromCurrentSynchronizationContext(), TaskScheduler.Default)
                Task.Run(Function() Fetch(value)).ContinueWith(Sub(t) If _source Is value AndAlso Not IsDisposed Then Display(If(t.IsFaulted, "", t.Result)), ui)
            End Set
        End Property

        Public Sub LoadHTML(html As String)
            _source = Nothing
            Display(html)
        End Sub

        Public Sub ExecuteJavascript(script As String)
        End Sub

        Public Function ExecuteJavascriptWithResult(script As String) As JSValue
            ' Every script gives Undefined here, whereas Awesomium returns the value the script
            ' produced.
            Return JSValue.Undefined
        End Function

        Private Shared Function Fetch(url As Uri) As String
            If url.IsFile Then Return IO.File.ReadAllText(url.LocalPath)
            Using client As New WebClient() With {.Encoding = System.Text.Encoding.UTF8}
                Return client.DownloadString(url)
            End Using
        End Function

        Private Sub Display(html As String)
            Dim text = Regex.Replace(html, "<(script|style)[^>]*>.*?</\1>", "", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
            text = WebUtility.HtmlDecode(Regex.Replace(text, "<[^>]*>", " "))
            _text = Regex.Replace(text, "\s+", " ").Trim()
            Invalidate()
            RaiseEvent DocumentReady(Me, New DocumentReadyEventArgs(_source))
        End Sub

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            MyBase.OnPaint(e)
            e.Graphics.Clear(Color.White)
            Using font As New Font(Me.Font.FontFamily, Me.Font.Size * Zoom / 100.0F)
                e.Graphics.DrawString(_text, font, Brushes.Black, ClientRectangle)
            End Using
        End Sub
    End Class

End Namespace
