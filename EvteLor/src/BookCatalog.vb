' Turns a server JSON array of chapters into BookCatalog objects. Each one is tagged with the book
' id and name the caller passes in, not with values from the JSON. Each chapter's sections array
' is parsed into Section objects with id, title and item order. Sections starts as an empty list,
' so a chapter whose sections value is empty still has a list.
Imports System.Data.SQLite

Public Class BookCatalog

    Private pBookId As String = ""
    Private pBookName As String = ""
    Private pChapterId As String = ""
    Private pTitle As String = ""

    Private pSections As IList(Of Section) = New List(Of Section)

    Public Property BookId() As String
        Get
            Return pBookId
        End Get
        Set(ByVal value As String)
            pBookId = value
        End Set
    End Property

    Public Property BookName() As String
        Get
            Return pBookName
        End Get
        Set(ByVal value As String)
            pBookName = value
        End Set
    End Property

    Public Property ChapterId() As String
        Get
            Return pChapterId
        End Get
        Set(ByVal value As String)
            pChapterId = value
        End Set
    End Property

    Public Property Title() As String
        Get
            Return pTitle
        End Get
        Set(ByVal value As String)
            pTitle = value
        End Set
    End Property

    Public Property Sections() As IList(Of Section)
        Get
            Return pSections
        End Get
        Set(ByVal value As IList(Of Section))
            pSections = value
        End Set
    End Property

    ''' <summary>
    ''' Returns Nothing, not an empty list, for an empty array. Each element must be a JSON object,
    ''' because the loop casts it to JObject.
    ''' </summary>
    Public Shared Function CreateFromJSONArrayString(ByVal jstring As String, ByVal bookid As String, ByVal title As String) As IList(Of BookCatalog)
        Dim arr As Newtonsoft.Json.Linq.JArray = Newtonsoft.Json.Linq.JArray.Parse(jstring)
        Dim catalogList As IList(Of BookCatalog) = Nothing
        If arr IsNot Nothing AndAlso arr.Count > 0 Then
            catalogList = New List(Of BookCatalog)()
            For Each obj As Newtonsoft.Json.Linq.JObject In arr
                catalogList.Add(CreateFromJSONString(obj.ToString(), bookid, title))
            Next obj
        End If
        Return catalogList
    End Function

    Public Shared Function CreateFromJSONString(ByVal jstring As String, ByVal bookid As String, ByVal title As String) As BookCatalog
        Dim jb As Newtonsoft.Json.Linq.JObject = Newtonsoft.Json.Linq.JObject.Parse(jstring)

        Dim bookcatalog As New BookCatalog()
        bookcatalog.BookId = bookid
        bookcatalog.BookName = title


        bookcatalog.ChapterId = jb("chapter_id").ToString
        bookcatalog.Title = jb("title").ToString

        ' The sections key must exist, because ToString on a missing key throws. A JSON null or
        ' empty string gives "" and keeps the default empty list.
        If jb("sections").ToString <> "" Then
            Dim la As New List(Of Section)
            Dim arr As Newtonsoft.Json.Linq.JArray = Newtonsoft.Json.Linq.JArray.Parse(jb("sections").ToString())
            If arr IsNot Nothing AndAlso arr.Count > 0 Then
                For Each obj As Newtonsoft.Json.Linq.JObject In arr
                    Dim job As Newtonsoft.Json.Linq.JObject = Newtonsoft.Json.Linq.JObject.Parse(obj.ToString)
                    Dim sec As New Section
                    sec.SectionId = job("section_id").ToString
                    sec.Title = job("title").ToString
                    ' item_order must be numeric text. CInt rounds fractions to the nearest even
                    ' integer, so "2.5" becomes 2 and "3.5" becomes 4.
                    sec.ItemOrder = CInt(job("item_order").ToString)
                    la.Add(sec)
                Next
            End If
            bookcatalog.Sections = la
        End If

        Return bookcatalog
    End Function

End Class
