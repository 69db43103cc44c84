Imports System.Net
Imports System.Text
Imports System.IO
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq

Partial Public Class MssvcClient
#Region "books"
    ''' <summary>The reply's "data" as text, or Nothing when the call failed or code is not "0".</summary>
    Private Shared Function PostData(ByVal service As String, ByVal body As JObject) As String
        ' PostJson's reply is collapsed to one value for every caller: a Nothing reply, a missing
        ' "code" or any code other than "0" all give Nothing.
        Dim reply = PostJson(service, body)
        If reply Is Nothing OrElse reply("code") Is Nothing OrElse reply("code").ToString <> "0" Then Return Nothing
        ' A string "data" comes back without JSON quotes; any other token is written compactly, so
        ' callers can feed it to JObject.Parse or JsonConvert.
        If reply("data").Type = JTokenType.String Then Return reply("data").ToString()
        Return reply("data").ToString(Formatting.None)
    End Function

    ''' <summary>
    ''' Most book requests send the same two fields: the current user's id and the given book id.
    ''' </summary>
    Private Shared Function BookBody(ByVal bookId As String) As JObject
        Return New JObject From {{"user_id", CurrentUserId()}, {"book_id", bookId}}
    End Function

    Public Shared Function ListMyBooks() As List(Of Book)
        ' Exceptions, including a failed parse in CreateFromJSONArrayString, are swallowed, so
        ' callers get Nothing for every kind of failure.
        Try
            Dim data = PostData("/books", New JObject From {{"user_id", CurrentUserId()}})
            If data IsNot Nothing Then Return Book.CreateFromJSONArrayString(data)
        Catch ex As Exception
        End Try
        Return Nothing
    End Function

    ''' <summary>The book's details ("PACKAGING_NAME", ...), or Nothing.</summary>
    Public Shared Function GetBookInfo(ByVal bookId As String) As Task(Of JObject)
        ' The blocking post runs in a thread-pool task so callers can Await it; a failed call
        ' yields Nothing instead of an object.
        Return Task.Run(Function()
                            Dim data = PostData("/book_info", BookBody(bookId))
                            If data Is Nothing Then Return Nothing
                            Return JObject.Parse(data)
                        End Function)
    End Function

    Public Shared Function GetMetaInfoUrl(ByVal bookId As String) As Task(Of String)
        Return Task.Run(Function() PostData("/book_meta_url", BookBody(bookId)))
    End Function

    Public Shared Function RequestBookKey(ByVal bookId As String) As Task(Of String)
        Dim body = BookBody(bookId)
        ' The body is built before Task.Run, so CurrentUserId and the settings key are read on the
        ' calling thread and the request also carries the client's public key.
        body("public_key") = My.Settings.PublicKey
        Return Task.Run(Function() PostData("/book_key", body))
    End Function

    ''' <summary>Two lists: [0] free chapter ids, [1] paid chapter ids.</summary>
    Public Shared Function CheckBookPayStatus(ByVal bookId As String) As Task(Of List(Of List(Of String)))
        ' A reply like [["c1"],["c2","c3"]] becomes two lists. DownloadFreeChapters reads only
        ' index 1, the paid ids.
        Return Task.Run(Function()
                            Dim data = PostData("/book_pay_status", BookBody(bookId))
                            If data Is Nothing Then Return Nothing
                            Return JsonConvert.DeserializeObject(Of List(Of List(Of String)))(data)
                        End Function)
    End Function

    Public Shared Function GetChapterInfo(ByVal chapterId As String) As Task(Of Chapter)
        Return Task.Run(Function()
                            ' This request is keyed by chapter_id, so BookBody is not used here.
                            Dim data = PostData("/chapter_info", New JObject From {{"user_id", CurrentUserId()}, {"chapter_id", chapterId}})
                            If data Is Nothing Then Return Nothing
                            Dim jo = JObject.Parse(data)
                            ' Only the id, book id, zip file name and data URL are filled; all
                            ' other Chapter fields keep their defaults.
                            Dim info As New Chapter()
                            info.ChapterId = chapterId
                            info.BookId = jo("book_id").ToString
                            info.ZipFileName = jo("zip_file_name").ToString
                            info.DataFileUrl = jo("data_file_url").ToString
                            Return info
                        End Function)
    End Function

    Public Shared Function GetCompanyNameInfoFromPubid(ByVal pubId As String) As Task(Of JObject)
        Return Task.Run(Function()
                            Dim data = PostData("/company", New JObject From {{"pub_id", pubId}})
                            If data Is Nothing Then Return Nothing
                            Return JObject.Parse(data)
                        End Function)
    End Function

    Public Shared Function UnbindBook(ByVal bookId As String) As Task(Of Boolean)
        ' True only when the reply code is exactly "0"; a failed call or any other code gives
        ' False.
        Return Task.Run(Function() PostCode("/book_unbind", BookBody(bookId)) = "0")
    End Function

    ''' <summary>
    ''' Same request as UnbindBook, but it runs synchronously and blocks the caller until the reply
    ''' arrives.
    ''' </summary>
    Public Shared Function DeleteUnbindBook(ByVal bookId As String) As Boolean
        Return PostCode("/book_unbind", BookBody(bookId)) = "0"
    End Function
#End Region
End Class
