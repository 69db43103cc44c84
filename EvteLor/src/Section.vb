Option Explicit On
Imports System.Security.Cryptography
''' <summary>
''' 作品的章节的小节
''' </summary>
''' <remarks></remarks>
Public Class Section
    ''' <summary>
    ''' Fields start as "" and 0, so a new Section holds empty values until it is set or loaded.
    ''' </summary>
    Private pBookId As String = ""
    Private pChapterId As String = ""
    Private pSectionId As String = ""
    Private pTitle As String = ""
    Private pItemOrder As Integer = 0
    Private pFileUrl As String = ""


    Public Property BookId As String
        Get
            Return pBookId
        End Get
        Set(value As String)
            pBookId = value
        End Set
    End Property

    Public Property ChapterId As String
        Get
            Return pChapterId
        End Get
        Set(value As String)
            pChapterId = value
        End Set
    End Property

    Public Property SectionId As String
        Get
            Return pSectionId
        End Get
        Set(value As String)
            pSectionId = value
        End Set
    End Property

    Public Property Title As String
        Get
            Return pTitle
        End Get
        Set(value As String)
            pTitle = value
        End Set
    End Property

    Public Property ItemOrder As Integer
        Get
            Return pItemOrder
        End Get
        Set(value As Integer)
            pItemOrder = value
        End Set
    End Property

    Public Property FileUrl As String
        Get
            Return pFileUrl
        End Get
        Set(value As String)
            pFileUrl = value
        End Set
    End Property

    ''' <summary>
    ''' Upserts by SectionId. It reads the row first, then issues an INSERT when none exists, or an
    ''' UPDATE of every other column keyed on SECTION_ID. The read and the write are separate
    ''' database calls.
    ''' </summary>
    Public Sub Save()
        Dim dbSection As Section = GetById(SectionId)
        Dim sql = ""
        If dbSection Is Nothing Then
            ' 插入
            sql = "INSERT INTO T_SECTION(BOOK_ID, CHAPTER_ID, SECTION_ID, TITLE, FILE_URL, ITEM_ORDER) " _
                & " VALUES(:bookId, :chapterId, :sectionId, :title, :fileUrl, :itemOrder)"
        Else
            ' 更新
            sql = "UPDATE T_SECTION SET BOOK_ID = :bookId, CHAPTER_ID = :chapterId, TITLE = :title, FILE_URL = :fileUrl, " _
                & " ITEM_ORDER = :itemOrder WHERE SECTION_ID = :sectionId"
        End If

        ' Keys match the named placeholders in both statements, without their ":" prefix.
        Dim dicPara As Dictionary(Of String, Object) = New Dictionary(Of String, Object)
        dicPara.Add("bookId", BookId)
        dicPara.Add("chapterId", ChapterId)
        dicPara.Add("sectionId", SectionId)
        dicPara.Add("title", Title)
        dicPara.Add("fileUrl", FileUrl)
        dicPara.Add("itemOrder", ItemOrder)
        DBM.DBUpdate(DBM.GetConnection("DS_MBP"), sql, dicPara)
    End Sub

    ''' <summary>
    ''' Looks up one row by SECTION_ID through a positional "?" parameter. Returns Nothing when
    ''' DBQueryVForOneRow returns Nothing.
    ''' </summary>
    Public Shared Function GetById(sectionId As String) As Section
        Dim dictSection As IDictionary(Of String, Object) = Nothing
        Dim sql As String = "SELECT * FROM T_SECTION WHERE SECTION_ID = ?"
        dictSection = DBM.DBQueryVForOneRow(DBM.GetConnection("DS_MBP"), sql, New Object() {sectionId})
        Return CreateFromDictionary(dictSection)
    End Function

    ''' <summary>
    ''' Returns the SECTION_ID of the row matching both the chapter and the file URL, or Nothing
    ''' when no row is returned.
    ''' </summary>
    Public Shared Function GetSectionIdFromChapterIdAndFileUrl(chapterId As String, fileUrl As String) _
        As String
        Dim dictSection As IDictionary(Of String, Object) = Nothing
        Dim sql As String = "SELECT SECTION_ID FROM T_SECTION WHERE CHAPTER_ID = ? " _
                            & "AND FILE_URL = ?"
        dictSection = DBM.DBQueryVForOneRow(DBM.GetConnection("DS_MBP"), sql, New Object() {chapterId, fileUrl})
        If dictSection Is Nothing Then Return Nothing
        Return dictSection("SECTION_ID").ToString
    End Function

    ''' <summary>
    ''' Reads FILE_URL from T_FILE for the given FILE_ID and returns Nothing when no row comes back.
    ''' </summary>
    Public Shared Function GetByFileUrl(fileId As String) As String
        Dim dictSection As IDictionary(Of String, Object) = Nothing
        Dim sql As String = "SELECT FILE_URL FROM T_FILE WHERE FILE_ID = ?"
        dictSection = DBM.DBQueryVForOneRow(DBM.GetConnection("DS_MBP"), sql, New Object() {fileId})
        If dictSection Is Nothing Then Return Nothing
        Return dictSection("FILE_URL").ToString
    End Function

    ''' <summary>
    ''' Each property is passed ByRef to TryGetValue, so VB writes the out value back through the
    ''' setter. A missing key therefore stores Nothing, which leaves a string property as Nothing
    ''' and ItemOrder as 0. Keys are the column names exactly as written here.
    ''' </summary>
    Public Shared Function CreateFromDictionary(dict As IDictionary(Of String, Object)) As Section
        If dict Is Nothing Then Return Nothing
        Dim value As Section
        value = New Section
        dict.TryGetValue("BOOK_ID", value.BookId)
        dict.TryGetValue("CHAPTER_ID", value.ChapterId)
        dict.TryGetValue("SECTION_ID", value.SectionId)
        dict.TryGetValue("FILE_URL", value.FileUrl)
        dict.TryGetValue("ITEM_ORDER", value.ItemOrder)
        dict.TryGetValue("TITLE", value.Title)
        Return value
    End Function

    ''' <summary>
    ''' Hashes only SectionId, which matches Equals, so sections work as keys in hash-based
    ''' collections.
    ''' </summary>
    Public Overrides Function GetHashCode() As Integer
        Return SectionId.GetHashCode
    End Function

    ''' <summary>
    ''' For example: "SectionId = s1, Title = Intro, File Url = a.html".
    ''' </summary>
    Public Overrides Function ToString() As String
        Return String.Format("SectionId = {0}, Title = {1}, File Url = {2}",
                             SectionId, Title, FileUrl)
    End Function

    ''' <summary>
    ''' Two sections are equal when their SectionId strings match by ordinal, case-sensitive
    ''' comparison, whatever their other fields hold.
    ''' </summary>
    Public Overrides Function Equals(obj As Object) As Boolean
        If obj Is Nothing Then Return False
        If TypeOf obj Is Section Then
            If SectionId.Equals(CType(obj, Section).SectionId) Then Return True
            Return False
        End If
        Return False
    End Function
End Class
