' Represents one book both as a row of the local T_BOOK table and as a folder of encrypted files
' under the user data path. Instances come from CreateFromDictionary, which GetById and ListLocal
' feed, or from CreateFromJSONString for server JSON. SaveBook writes the row back and chooses
' INSERT or UPDATE by whether GetById finds it. File access resolves names against
' GetBookDirectory, reads the bytes and decrypts them with Key, which is derived from EncryptKey
' through UM.RSADecrypt and cached. DeleteById clears the book's rows across several tables, and
' Equals and GetHashCode compare BookId alone.
Imports System.Data.SQLite

Public Class Book

    Public Enum BookImageCover
        BOOK_COVER_V1 = 1
        BOOK_COVER_V2 = 2
    End Enum

    ''' <summary>
    ''' String fields start as empty strings and the two flags as "N", so a fresh instance holds no
    ''' Nothing strings. CreateFromDictionary can still overwrite them with Nothing.
    ''' </summary>
    Private pSmallImageURL As String = ""
    Private pCoverImageURL As String = ""
    Private pBookId As String = ""
    Private pTitle As String = ""
    Private _newCoverImage As String = ""
    Private pAuthor As String = ""
    Private pPress As String = ""
    Private pSynchronizable As Boolean = False
    Private pPayFlag As String = "N"
    '免费阅读Flags.
    Private pFreeReadFlag As String = "N"
    ''' <summary>
    ''' Only the value "Y" lets GetLocalCoverImage and GetLocalNewCoverImage look for cover files on
    ''' disk.
    ''' </summary>
    Private pMetaFlag As String = ""
    Private pEncryptKey As String = ""
    Private _appMinVerPC As Integer
    Private _formatVersion As Integer

    ''' <summary>
    ''' Cache for the decrypted key. The Key property fills it on first use, and a change to
    ''' EncryptKey does not reset it.
    ''' </summary>
    Private pKey As String = ""
    Private _hasSync2Local As Boolean = False

    Private pSquareImageUrl As String = ""

    Private _metaFileLength As Long '图书文件大小
    Private _metaFileDownloadedLength As Long '已下载的图书文件大小

    Private _isDownloading As Boolean = False
    Private _isUnzipping As Boolean = False

    ''' <summary>
    ''' Writes the eleven persisted columns, inserting a missing row or updating an existing one. An
    ''' empty or Nothing BookId returns without any database call. SquareImageUrl, Synchronizable,
    ''' AppMinVerPC, FormatVersion and the download state are not stored here.
    ''' </summary>
    Public Sub SaveBook()
        If String.IsNullOrEmpty(BookId) Then
            Return
        End If
        Dim sql As String = ""
        ' The loaded Book only tests whether the row exists, and its values are discarded.
        Dim bk As Book = GetById(BookId)
        If bk Is Nothing Then
            sql = "INSERT INTO T_BOOK(BOOK_ID, TITLE, META_FLAG, PAY_FLAG, FREE_READ_FLAG, COVER_IMAGE_URL, SMALL_IMAGE_URL, ENCRYPT_KEY,BOOK_COVER_VERSION,PRESS,AUTHOR)  VALUES(:bookId, :title, :metaFlag, :payFlag, :freeReadFlag, :coverImageUrl, :smallImageUrl, :encryptKey, :bookcoverflag, :ppress, :pauthor)"
        Else
            sql = "UPDATE T_BOOK SET TITLE = :title,BOOK_COVER_VERSION= :bookcoverflag,FREE_READ_FLAG=:freeReadFlag, META_FLAG = :metaFlag, PAY_FLAG=:payFlag , COVER_IMAGE_URL = :coverImageUrl, SMALL_IMAGE_URL = :smallImageUrl, ENCRYPT_KEY = :encryptKey, PRESS=:ppress, AUTHOR=:pauthor WHERE BOOK_ID = :bookId"
        End If
        ' Both statements use exactly these eleven parameter names, so one dictionary serves
        ' either branch.
        Dim values As New Dictionary(Of String, Object)
        values.Item("bookId") = BookId
        values.Item("title") = Title
        values.Item("coverImageUrl") = CoverImageURL
        values.Item("smallImageUrl") = SmallImageURL
        values.Item("metaFlag") = MetaFlag
        values.Item("payFlag") = PayFlag
        values.Item("freeReadFlag") = FreeReadFlag
        values.Item("encryptKey") = EncryptKey
        ' NewCoverImage is stored in BOOK_COVER_VERSION, the same column CreateFromDictionary
        ' reads it back from.
        values.Item("bookcoverflag") = NewCoverImage
        values.Item("ppress") = Press
        values.Item("pauthor") = Author
        DBM.DBUpdate(DBM.GetConnection("DS_MBP"), sql, values)
    End Sub

    ''' <summary>
    ''' Marks a book and every one of its T_CHAPTER rows as paid by writing "Y" to PAY_FLAG in two
    ''' statements. Book instances that are already loaded keep their old PayFlag. An empty id
    ''' returns at once.
    ''' </summary>
    Public Shared Sub UpdateBookPayFlag(ByVal bookid As String)
        If String.IsNullOrEmpty(bookid) Then
            Return
        End If
        Dim sql As String = ""
        sql = "UPDATE T_BOOK SET  PAY_FLAG=:payFlag WHERE BOOK_ID = :bookId"
        Dim values As New Dictionary(Of String, Object)
        values.Item("bookId") = bookid
        values.Item("payFlag") = "Y"
        DBM.DBUpdate(DBM.GetConnection("DS_MBP"), sql, values)


        sql = "UPDATE T_CHAPTER  SET  PAY_FLAG=:payFlag WHERE BOOK_ID = :bookId"
        ' The chapter update reuses the dictionary, so it is cleared and both values are set
        ' again.
        values.Clear()
        values.Item("bookId") = bookid
        values.Item("payFlag") = "Y"
        DBM.DBUpdate(DBM.GetConnection("DS_MBP"), sql, values)


    End Sub
    ''' <summary>
    ''' Inserts a minimal five-column row only when none exists for BookId, and an existing row is
    ''' not modified. PAY_FLAG is not among the inserted columns, and ListLocal only returns rows
    ''' where PAY_FLAG is not null.
    ''' </summary>
    Public Sub SaveTempBook()
        If String.IsNullOrEmpty(BookId) Then
            Return
        End If
        Dim sql As String = ""
        Dim bk As Book = GetById(BookId)
        If bk Is Nothing Then
            sql = "INSERT INTO T_BOOK(BOOK_ID, TITLE,  COVER_IMAGE_URL, SMALL_IMAGE_URL, ENCRYPT_KEY)  VALUES(:bookId, :title,  :coverImageUrl, :smallImageUrl, :encryptKey)"
        End If

        Dim values As New Dictionary(Of String, Object)
        values.Item("bookId") = BookId
        values.Item("title") = Title
        values.Item("coverImageUrl") = CoverImageURL
        values.Item("smallImageUrl") = SmallImageURL
        values.Item("encryptKey") = EncryptKey
        DBM.DBUpdate(DBM.GetConnection("DS_MBP"), sql, values)
    End Sub

    ''' <summary>
    ''' Returns every T_BOOK row with a non-null PAY_FLAG, ordered by title. A Nothing query result
    ''' gives an empty list, so callers never receive Nothing.
    ''' </summary>
    Public Shared Function ListLocal() As IList(Of Book)
        Dim sql As String = "SELECT * FROM T_BOOK where Pay_flag is not null  ORDER BY TITLE"
        Dim books As New List(Of Book)
        Dim ds As IList(Of IDictionary(Of String, Object)) = DBM.DBQuery(DBM.GetConnection("DS_MBP"), sql, Nothing)
        If ds IsNot Nothing Then
            For Each dict As IDictionary(Of String, Object) In ds
                books.Add(CreateFromDictionary(dict))
            Next dict
        End If
        Return books
    End Function

    ''' <summary>
    ''' Looks up one row by id with a positional parameter. It returns Nothing for an empty id or
    ''' when no row matches.
    ''' </summary>
    Public Shared Function GetById(ByVal bookId As String) As Book
        If String.IsNullOrEmpty(bookId) Then
            Return Nothing
        End If
        Dim sql As String = "SELECT * FROM T_BOOK WHERE BOOK_ID = ?"
        Dim dict As Dictionary(Of String, Object) = DBM.DBQueryVForOneRow(DBM.GetConnection("DS_MBP"), sql, New Object() {bookId})
        If dict IsNot Nothing Then
            Return CreateFromDictionary(dict)
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Each TryGetValue passes a property ByRef, which VB handles by copying the value in and
    ''' writing the result back through the setter. A missing column therefore writes the default
    ''' back, which replaces the field initialisers: Nothing for the string properties and 0 for
    ''' AppMinVerPC and FormatVersion.
    ''' </summary>
    Public Shared Function CreateFromDictionary(ByVal dict As IDictionary(Of String, Object)) As Book
        If dict Is Nothing Then
            Return Nothing
        End If

        Dim book As New Book()
        dict.TryGetValue("BOOK_ID", book.BookId)
        dict.TryGetValue("TITLE", book.Title)
        dict.TryGetValue("META_FLAG", book.MetaFlag)
        dict.TryGetValue("PAY_FLAG", book.PayFlag)
        dict.TryGetValue("FREE_READ_FLAG", book.FreeReadFlag)
        dict.TryGetValue("COVER_IMAGE_URL", book.CoverImageURL)
        dict.TryGetValue("SMALL_IMAGE_URL", book.SmallImageURL)
        dict.TryGetValue("ENCRYPT_KEY", book.EncryptKey)
        ' SaveBook never writes these two columns.
        dict.TryGetValue("APP_MIN_VER_PC", book.AppMinVerPC)
        dict.TryGetValue("FORMAT_VERSION", book.FormatVersion)
        dict.TryGetValue("BOOK_COVER_VERSION", book.NewCoverImage)
        dict.TryGetValue("PRESS", book.Press)
        dict.TryGetValue("AUTHOR", book.Author)

        Return book

    End Function

    ''' <summary>
    ''' Builds a Book from one server JSON object. The eight keys read directly must be present,
    ''' because indexing a missing key yields Nothing and ToString on it throws. Only synchronizable
    ''' and authors are checked first. MetaFlag, EncryptKey and NewCoverImage are not set from JSON.
    ''' </summary>
    Public Shared Function CreateFromJSONString(ByVal jstring As String) As Book

        Dim jb As Newtonsoft.Json.Linq.JObject = Newtonsoft.Json.Linq.JObject.Parse(jstring)
        Dim book As New Book()
        book.BookId = jb("book_id").ToString
        book.Title = jb("title").ToString
        book.Press = jb("publishers").ToString()
        book.SquareImageUrl = jb("square_image_url").ToString()
        book.SmallImageURL = jb("small_image_url").ToString()
        book.CoverImageURL = jb("cover_image_url").ToString()
        book.PayFlag = jb("pay_flag").ToString()
        book.FreeReadFlag = jb("free_read_flag").ToString()

        ' Any casing of true counts. A JSON true gives the text "True", which upper-cases to
        ' "TRUE". A missing key or any other value leaves False.
        book.Synchronizable = False
        If jb("synchronizable") IsNot Nothing Then
            Dim bl As String = jb("synchronizable").ToString()
            If ("TRUE".Equals(bl.ToUpper)) Then
                book.Synchronizable = True
            End If


        End If

        ' Each author's full_name is appended with two trailing spaces, so authors A and B give "A
        ' B  ". An absent or empty authors array keeps the empty default.
        Dim strAuthor As Newtonsoft.Json.Linq.JToken = jb("authors")
        If strAuthor IsNot Nothing AndAlso strAuthor.ToString() <> "[]" Then
            Dim arr As Newtonsoft.Json.Linq.JArray = Newtonsoft.Json.Linq.JArray.Parse(strAuthor.ToString())
            For i As Integer = 0 To arr.Count - 1
                ' jb is reused for each author element. The outer object's fields were already
                ' copied, and nothing later reads it.
                jb = Newtonsoft.Json.Linq.JObject.Parse(arr(i).ToString())
                book.Author = book.Author & jb("full_name").ToString() & "  "
            Next i
        End If

        Return book
    End Function

    ''' <summary>
    ''' Parses a JSON array of book objects, and an empty array returns Nothing rather than an empty
    ''' list. Every element must be a JSON object, because the loop casts each one to JObject. Each
    ''' element is then serialized and parsed again by CreateFromJSONString.
    ''' </summary>
    Public Shared Function CreateFromJSONArrayString(ByVal jstring As String) As IList(Of Book)
        Dim arr As Newtonsoft.Json.Linq.JArray = Newtonsoft.Json.Linq.JArray.Parse(jstring)
        Dim books As IList(Of Book) = Nothing
        If arr IsNot Nothing AndAlso arr.Count > 0 Then
            books = New List(Of Book)()
            For Each obj As Newtonsoft.Json.Linq.JObject In arr
                books.Add(CreateFromJSONString(obj.ToString()))
            Next obj
        End If
        Return books
    End Function

    ''' <summary>
    ''' Removes a book's local data: its sections, book row, file rows, note attachments, notes and
    ''' search rows are deleted. Its chapters are kept, with STATUS set to '0'. Notes are matched by
    ''' BOOK_UUID, and the other tables by BOOK_ID.
    ''' </summary>
    Public Shared Sub DeleteById(ByVal bookId As String)
        Dim sql As String = "DELETE FROM T_SECTION WHERE BOOK_ID = ?"
        DBM.DBUpdateV(DBM.GetConnection("DS_MBP"), sql, New Object() {bookId})

        sql = "update T_CHAPTER set STATUS='0' WHERE BOOK_ID = ?"
        DBM.DBUpdateV(DBM.GetConnection("DS_MBP"), sql, New Object() {bookId})

        sql = "DELETE FROM T_BOOK WHERE BOOK_ID = ?"
        DBM.DBUpdateV(DBM.GetConnection("DS_MBP"), sql, New Object() {bookId})

        sql = "DELETE FROM T_FILE WHERE BOOK_ID = ?"
        DBM.DBUpdateV(DBM.GetConnection("DS_MBP"), sql, New Object() {bookId})

        Dim marks As IList(Of IDictionary(Of String, Object)) = Nothing
        ' The mark ids must be read before the notes are deleted below, because the attachment
        ' rows are found through the notes' MARK_ID values.
        sql = "SELECT MARK_ID FROM T_NOTE WHERE BOOK_UUID = ?"
        marks = DBM.DBQueryV(DBM.GetConnection("DS_MBP"), sql, New Object() {bookId})

        If marks IsNot Nothing AndAlso marks.Count > 0 Then

            For i As Integer = 0 To marks.Count - 1
                sql = "DELETE FROM T_MARK_ATTACHMENT WHERE MARK_ID = ?"
                DBM.DBUpdateV(DBM.GetConnection("DS_MBP"), sql, New Object() {marks(i)("MARK_ID")})
            Next

        End If

        sql = "DELETE FROM T_NOTE WHERE BOOK_UUID = ?"
        DBM.DBUpdateV(DBM.GetConnection("DS_MBP"), sql, New Object() {bookId})

        sql = "DELETE FROM T_SEARCH WHERE BOOK_ID = ?"
        DBM.DBUpdateV(DBM.GetConnection("DS_MBP"), sql, New Object() {bookId})

    End Sub

    ''' <summary>
    ''' Returns the decrypted cover.jpg from the book folder. It returns Nothing when MetaFlag is
    ''' not "Y", when the file is absent, or when reading, decrypting or decoding throws. The
    ''' MemoryStream is left open because Image.FromStream needs its stream for as long as the image
    ''' is used.
    ''' </summary>
    Public Function GetLocalCoverImage() As Image
        If (Not MetaFlag = "Y") Then
            Return Nothing
        End If
        Dim path As String = System.IO.Path.Combine(GetBookDirectory(), "META-INF/images/cover.jpg")
        If (System.IO.File.Exists(path)) Then
            Try
                ' GetFileAsByte receives a full path inside the book directory here, which it
                ' keeps, so the book directory is not prefixed twice.
                Dim bytes As Byte() = GetFileAsByte(path)
                If bytes IsNot Nothing Then
                    Return Image.FromStream(New System.IO.MemoryStream(bytes))
                Else
                    Return Nothing
                End If

            Catch ex As Exception
                Return Nothing
            End Try
        Else
            Return Nothing
        End If

    End Function

    ''' <summary>
    ''' Same as GetLocalCoverImage but for cover-1.jpg, with Nothing returned for each of the same
    ''' failures.
    ''' </summary>
    Public Function GetLocalNewCoverImage() As Image
        If (Not MetaFlag = "Y") Then
            Return Nothing
        End If
        Dim path As String = System.IO.Path.Combine(GetBookDirectory(), "META-INF/images/cover-1.jpg")
        If (System.IO.File.Exists(path)) Then
            Try
                Dim bytes As Byte() = GetFileAsByte(path)
                If bytes IsNot Nothing Then
                    Return Image.FromStream(New System.IO.MemoryStream(bytes))
                Else
                    Return Nothing
                End If
            Catch ex As Exception
                Return Nothing
            End Try
        Else
            Return Nothing
        End If

    End Function

    ''' <summary>
    ''' Two books are equal when their BookId strings match by case-sensitive ordinal comparison,
    ''' and no other field is compared.
    ''' </summary>
    Public Overrides Function Equals(ByVal obj As Object) As Boolean
        If obj Is Nothing Then
            Return False
        End If

        If TypeOf obj Is Book Then
            Return BookId.Equals(CType(obj, Book).BookId)
        End If

        Return False
    End Function

    ''' <summary>
    ''' Consistent with Equals. BookId should not change while the instance sits in a hashed
    ''' collection, or the instance will no longer be found there.
    ''' </summary>
    Public Overrides Function GetHashCode() As Integer
        Return BookId.GetHashCode()
    End Function

    ''' <summary>
    ''' Each book lives in a folder named by BookId under GM.userDataPath. With an empty BookId,
    ''' Path.Combine returns the data path itself.
    ''' </summary>
    Public Function GetBookDirectory() As String
        Return System.IO.Path.Combine(GM.userDataPath, BookId)
    End Function

    ''' <summary>
    ''' Resolves a book-relative or full name to a path in the book folder and returns it only if a
    ''' file exists there, otherwise Nothing. An empty name resolves to the folder itself, which
    ''' File.Exists rejects, so it also yields Nothing.
    ''' </summary>
    Public Function CheckFilePath(ByVal fileName As String) As String
        Dim tempFileName As String = fileName
        If Not String.IsNullOrEmpty(fileName) AndAlso Not fileName.StartsWith(GetBookDirectory()) Then
            ' Using backslashes and dropping one leading separator stop Path.Combine from
            ' treating the name as rooted. For example, "/OEBPS/a.html" becomes "<book
            ' dir>\OEBPS\a.html". A name starting with "//" is still rooted after the single
            ' strip. A full path already inside the book directory is kept as it is.
            tempFileName = fileName.Replace("/"c, "\"c)
            If tempFileName(0) = "\"c Then
                tempFileName = tempFileName.Substring(1)
            End If
        End If
        Dim path As String = System.IO.Path.Combine(GetBookDirectory(), tempFileName)
        If Not System.IO.File.Exists(path) OrElse (System.IO.File.GetAttributes(path) And CType(0, System.IO.FileAttributes)) <> 0 Then
            Return Nothing
        End If
        Return path
    End Function

    ''' <summary>
    ''' Decodes the decrypted file contents as UTF-8 and returns Nothing when the file is missing. A
    ''' leading byte-order mark is kept as a U+FEFF character, because GetString does not strip it.
    ''' </summary>
    Public Function GetFileAsString(ByVal fileName As String) As String
        Dim bytes As Byte() = GetFileAsByte(fileName)
        If bytes Is Nothing Then
            Return Nothing
        End If
        Return System.Text.Encoding.UTF8.GetString(bytes)
    End Function

    ''' <summary>
    ''' Resolves the name the same way as CheckFilePath, then reads the whole file into memory and
    ''' decrypts it with Key. The first call may trigger the RSA decryption of EncryptKey. Returns
    ''' Nothing when no file exists at the resolved path.
    ''' </summary>
    Public Function GetFileAsByte(ByVal fileName As String) As Byte()
        Dim tempFileName As String = fileName
        If Not String.IsNullOrEmpty(fileName) AndAlso Not fileName.StartsWith(GetBookDirectory()) Then
            tempFileName = fileName.Replace("/"c, "\"c)
            If tempFileName(0) = "\"c Then
                tempFileName = tempFileName.Substring(1)
            End If
        End If
        Dim path As String = System.IO.Path.Combine(GetBookDirectory(), tempFileName)
        If Not System.IO.File.Exists(path) OrElse (System.IO.File.GetAttributes(path) And CType(0, System.IO.FileAttributes)) <> 0 Then
            Return Nothing
        End If
        Dim bytes As Byte() = System.IO.File.ReadAllBytes(path)
        Dim encryptBytes As Byte() = UM.AESDecrypt(bytes, Key)
        Return encryptBytes
    End Function

    ''' <summary>
    ''' Uses the same name resolution without the existence check or decryption. The path is
    ''' returned even when no file is there, and the file at it holds the bytes that GetFileAsByte
    ''' decrypts.
    ''' </summary>
    Public Function GetLocalFilePath(ByVal fileName As String) As String
        Dim tempFileName As String = fileName
        If Not String.IsNullOrEmpty(fileName) AndAlso Not fileName.StartsWith(GetBookDirectory()) Then
            tempFileName = fileName.Replace("/"c, "\"c)
            If tempFileName(0) = "\"c Then
                tempFileName = tempFileName.Substring(1)
            End If
        End If
        Dim path As String = System.IO.Path.Combine(GetBookDirectory(), tempFileName)
        Return path
    End Function

    Public Property SmallImageURL() As String
        Get
            Return pSmallImageURL
        End Get
        Set(ByVal value As String)
            pSmallImageURL = value
        End Set
    End Property

    Public Property CoverImageURL() As String
        Get
            Return pCoverImageURL
        End Get
        Set(ByVal value As String)
            pCoverImageURL = value
        End Set
    End Property

    Public Property BookId() As String
        Get
            Return pBookId
        End Get
        Set(ByVal value As String)
            pBookId = value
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

    Public Property NewCoverImage() As String
        Get
            Return _newCoverImage
        End Get
        Set(ByVal value As String)
            _newCoverImage = value
        End Set
    End Property

    Public Property Author() As String
        Get
            Return pAuthor
        End Get
        Set(ByVal value As String)
            pAuthor = value
        End Set
    End Property

    Public Property Press() As String
        Get
            Return pPress
        End Get
        Set(ByVal value As String)
            pPress = value
        End Set
    End Property

    ''' <summary>
    ''' Set only by CreateFromJSONString and not saved by SaveBook.
    ''' </summary>
    Public Property Synchronizable() As Boolean
        Get
            Return pSynchronizable
        End Get
        Set(ByVal value As Boolean)
            pSynchronizable = value
        End Set
    End Property

    ''' <summary>
    ''' Defaults to "N". UpdateBookPayFlag writes "Y" to the row but does not update this property.
    ''' </summary>
    Public Property PayFlag() As String
        Get
            Return pPayFlag
        End Get
        Set(ByVal value As String)
            pPayFlag = value
        End Set
    End Property

    Public Property FreeReadFlag() As String
        Get
            Return pFreeReadFlag
        End Get
        Set(ByVal value As String)
            pFreeReadFlag = value
        End Set
    End Property

    Public Property MetaFlag() As String
        Get
            Return pMetaFlag
        End Get
        Set(ByVal value As String)
            pMetaFlag = value
        End Set
    End Property


    Public Property EncryptKey() As String
        Get
            Return pEncryptKey
        End Get
        Set(ByVal value As String)
            pEncryptKey = value
        End Set
    End Property

    Public Property AppMinVerPC() As Integer
        Get
            Return _appMinVerPC
        End Get
        Set(ByVal value As Integer)
            _appMinVerPC = value
        End Set
    End Property

    Public Property FormatVersion() As Integer
        Get
            Return _formatVersion
        End Get
        Set(ByVal value As Integer)
            _formatVersion = value
        End Set
    End Property


    ''' <summary>
    ''' Decrypts EncryptKey with UM.RSADecrypt on first read and caches the result in pKey. An empty
    ''' result is recomputed on every read, and a later change to EncryptKey is not picked up once a
    ''' key is cached.
    ''' </summary>
    Public ReadOnly Property Key() As String
        Get
            If String.IsNullOrEmpty(pKey) Then
                pKey = UM.RSADecrypt(EncryptKey)
            End If
            Return pKey
        End Get
    End Property

    Public Property HasSyncedToLocal() As Boolean
        Get
            Return _hasSync2Local
        End Get
        Set(ByVal value As Boolean)
            _hasSync2Local = value
        End Set
    End Property

    Public Property SquareImageUrl() As String
        Get
            Return pSquareImageUrl
        End Get
        Set(ByVal value As String)
            pSquareImageUrl = value
        End Set
    End Property

    ''' <summary>
    ''' This value and the download and unzip state below are kept only in memory, and no method
    ''' here reads them from or writes them to the database.
    ''' </summary>
    Public Property MetaFileLength() As Long
        Get
            Return _metaFileLength
        End Get
        Set(ByVal value As Long)
            _metaFileLength = value
        End Set
    End Property

    Public Property MetaFileDownloadedLength() As Long
        Get
            Return _metaFileDownloadedLength
        End Get
        Set(ByVal value As Long)
            _metaFileDownloadedLength = value
        End Set
    End Property

    Public Property IsDownloading() As Boolean
        Get
            Return _isDownloading
        End Get
        Set(ByVal value As Boolean)
            _isDownloading = value
        End Set
    End Property

    Public Property IsUnzipping() As Boolean
        Get
            Return _isUnzipping
        End Get
        Set(ByVal value As Boolean)
            _isUnzipping = value
        End Set
    End Property

End Class
