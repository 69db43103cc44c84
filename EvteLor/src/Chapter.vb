' Models a chapter of a book and moves it between the T_CHAPTER table, an XML catalogue and the
' screen. CreateFromXMLContent builds unsaved Chapter and Section objects from catalogue XML. Save
' writes one chapter back, using GetById to choose between INSERT and UPDATE, and ListByBookId and
' GetById rebuild chapters through CreateFromDictionary. DrawTitle, AddRbText and
' AddRbTextForDiscuss share one hand-written scan of a small markup (sub, sup, font face, span
' style and five entities): the first draws a title onto a Graphics and the other two fill a
' RichTextBox. TagsPaired and ReplaceFont are helpers for that scan.
Imports System.Xml
Imports System.Data.SQLite

Public Class Chapter

    ''' <summary>
    ''' Save stores the numeric value of these members and CreateFromDictionary reads it back into
    ''' Status, so rows hold the numbers, not the order of declaration. Fail is 8 although it is
    ''' listed before Ready (6) and DownloadPreparing (7), and renumbering a member would change the
    ''' meaning of rows already stored.
    ''' </summary>
    Public Enum ChapterStatus
        DataInit = 0                    '初始化数据
        Downloading = 1                 '正在下载
        DownloadPaused = 2              '下载暂停
        DownloadCompleted = 3           '下载完成
        Unzipping = 4                   '正在解压
        UnzipCompleted = 5              '解压完成
        Fail = 8                        '失败
        Ready = 6                       '可以阅读
        DownloadPreparing = 7           '准备下载
    End Enum


    Private pBookId As String = ""
    Private pChapterId As String = ""
    Private pTitle As String = ""
    Private pImageUrl As String = ""
    Private pFileUrl As String = ""
    ''' <summary>
    ''' FreeFlag holds "Y" or "N"; CreateFromXMLContent sets "Y" for chapters listed under
    ''' freeChapters.
    ''' </summary>
    Private pFreeFlag As String = "N"
    Private pDownloadLength As Long = 0
    Private pTotalLength As Long = 0
    ''' <summary>
    ''' A new Chapter starts in DataInit, the same state CreateFromXMLContent assigns explicitly.
    ''' </summary>
    Private pStatus As ChapterStatus = Chapter.ChapterStatus.DataInit
    Private pItemOrder As Integer = 0
    Private pZipFileName As String
    Private pDataFileUrl As String
    ''' <summary>
    ''' Starts as a List(Of Section); ListByBookId relies on that concrete type when it DirectCasts
    ''' Sections to append the loaded sections.
    ''' </summary>
    Private pSections As IList(Of Section) = New List(Of Section)
    Private pPayFlag As String = "N"
    ''' <summary>
    ''' Type is "C" unless the catalogue marks a chapter with type="P".
    ''' </summary>
    Private pType As String = "C"
    ''' <summary>
    ''' pImage and each field after it are neither written by Save nor read by CreateFromDictionary,
    ''' so their values exist only in memory.
    ''' </summary>
    Private pImage As Image
    Private pDownloadPercent As Integer
    Private pDownloadInfo As String
    Private _isUnzipping As Boolean = False
    Private _isCopying As Boolean = False
    Private pSrcPath As String
    Private pAimPath As String

    ''' <summary>
    ''' Returns silently when ChapterId or BookId is empty. Otherwise it asks GetById whether a row
    ''' with this CHAPTER_ID exists and builds an INSERT or an UPDATE to match. Both statements use
    ''' the same named parameters, so one dictionary serves either. Sections, DataFileUrl and the
    ''' in-memory fields are not written.
    ''' </summary>
    Public Sub Save()
        Dim aData As New Dictionary(Of String, Object)
        If ChapterId = "" Then Return
        If BookId = "" Then Return

        Dim sql As String

        ' The existence check costs one extra query per call. A row found under this ChapterId is
        ' updated even if it belongs to another book, because the UPDATE matches on CHAPTER_ID
        ' alone and rewrites BOOK_ID.
        Dim stored As Chapter = Chapter.GetById(ChapterId)
        If stored Is Nothing Then
            sql = "INSERT INTO T_CHAPTER(BOOK_ID, CHAPTER_ID, ITEM_ORDER, TITLE, IMAGE_URL, FILE_URL, " & _
                " FREE_FLAG, DOWNLOAD_LENGTH, TOTAL_LENGTH, STATUS, ZIP_FILE_NAME, PAY_FLAG, TYPE) " & _
                "VALUES(:bookId, :chapterId, :itemOrder, :title, :imageUrl, :fileUrl, " & _
                " :freeFlag, :downloadLength, :totalLength, :status, :zipFileName, :payFlag, :type)"
        Else
            sql = "UPDATE T_CHAPTER SET BOOK_ID = :bookId, ITEM_ORDER = :itemOrder, TITLE = :title, " & _
                    "IMAGE_URL = :imageUrl, FILE_URL = :fileUrl, " & _
                    " FREE_FLAG = :freeFlag, DOWNLOAD_LENGTH = :downloadLength, TOTAL_LENGTH = :totalLength, " & _
                    " STATUS = :status, ZIP_FILE_NAME = :zipFileName, PAY_FLAG = :payFlag, TYPE = :type " & _
                    "WHERE CHAPTER_ID = :chapterId"
        End If
        ' Keys are the :name placeholders without the colon. Both SQL texts use all thirteen, so
        ' adding a column means adding it to both statements and here.
        aData.Add("bookId", BookId)
        aData.Add("chapterId", ChapterId)
        aData.Add("itemOrder", ItemOrder)
        aData.Add("title", Title)
        aData.Add("imageUrl", ImageUrl)
        aData.Add("fileUrl", FileUrl)
        aData.Add("freeFlag", FreeFlag)
        aData.Add("downloadLength", DownloadLength)
        aData.Add("totalLength", TotalLength)
        ' The enum is stored as its Int16 number; for example, DownloadPaused becomes 2.
        aData.Add("status", Convert.ToInt16(Status))
        aData.Add("zipFileName", ZipFileName)
        aData.Add("payFlag", PayFlag)
        aData.Add("type", Type)
        ' The connection name DS_MBP is used by every query in this class.
        DBM.DBUpdate(DBM.GetConnection("DS_MBP"), sql, aData)
    End Sub

    ''' <summary>
    ''' Loads a book's chapters ordered by ITEM_ORDER, then fills their Sections from a second query
    ''' that joins T_SECTION to T_CHAPTER for the same book, so two queries serve the whole book
    ''' instead of one per chapter. With no chapter rows the result is an empty list, not Nothing.
    ''' </summary>
    Public Shared Function ListByBookId(bookId As String) As IList(Of Chapter)
        Dim sql As String
        sql = "SELECT * FROM T_CHAPTER WHERE BOOK_ID = ? ORDER BY ITEM_ORDER"
        Dim m As IList(Of IDictionary(Of String, Object))
        m = DBM.DBQueryV(DBM.GetConnection("DS_MBP"), sql, bookId)
        Dim aRet As New List(Of Chapter)
        If Not m Is Nothing Then

            For Each aData In m
                Dim aChapter As Chapter = CreateFromDictionary(aData)
                aRet.Add(aChapter)
            Next
        End If
        '再把Chapter的Section一起查出来，避免N+1的问题
        sql = "SELECT S.* FROM T_CHAPTER C, T_SECTION S " & _
            "WHERE S.CHAPTER_ID = C.CHAPTER_ID AND C.BOOK_ID = ? ORDER BY C.ITEM_ORDER, S.ITEM_ORDER"
        ' Groups sections by ChapterId. The query orders by chapter ITEM_ORDER and then section
        ' ITEM_ORDER, and each list is appended in row order, so a chapter's sections keep their
        ' ITEM_ORDER order. For example, rows for chapters A, A, B give A two sections and B one.
        Dim sectionDict As New Dictionary(Of String, IList(Of Section))
        Dim sectionData As IList(Of IDictionary(Of String, Object))
        sectionData = DBM.DBQueryV(DBM.GetConnection("DS_MBP"), sql, bookId)
        If Not sectionData Is Nothing Then

            For Each aData In sectionData
                Dim aSection As Section = Section.CreateFromDictionary(aData)
                If Not sectionDict.ContainsKey(aSection.ChapterId) Then
                    sectionDict.Add(aSection.ChapterId, New List(Of Section))
                End If
                sectionDict(aSection.ChapterId).Add(aSection)
            Next
        End If
        ' Chapters with no key in sectionDict keep their empty Sections list.
        For Each chapterItem In aRet
            If sectionDict.ContainsKey(chapterItem.ChapterId) Then
                ' The cast holds because CreateFromDictionary builds a new Chapter whose Sections
                ' is still the List created by the field initialiser.
                DirectCast(chapterItem.Sections, List(Of Section)).AddRange(sectionDict(chapterItem.ChapterId))
            End If
        Next

        Return aRet
    End Function

    ''' <summary>
    ''' Returns the chapter with this CHAPTER_ID, or Nothing when no row comes back; Save relies on
    ''' that Nothing to choose INSERT. Sections are not loaded here, so the result has an empty
    ''' Sections list.
    ''' </summary>
    Public Shared Function GetById(chapterId As String) As Chapter
        Dim aRet As Chapter = Nothing
        Dim sql As String
        sql = "SELECT * FROM T_CHAPTER WHERE CHAPTER_ID = ?"

        Dim m As IDictionary(Of String, Object) = Nothing
        m = DBM.DBQueryVForOneRow(DBM.GetConnection("DS_MBP"), sql, chapterId)
        If Not m Is Nothing Then
            aRet = CreateFromDictionary(m)
        End If
        Return aRet
    End Function

    ''' <summary>
    ''' Copies T_CHAPTER columns into a new Chapter by upper-case column name; a key missing from
    ''' dict does not stop the other columns from being read. Returns Nothing for a Nothing dict.
    ''' DataFileUrl and Sections have no column here and keep their defaults.
    ''' </summary>
    Public Shared Function CreateFromDictionary(dict As IDictionary(Of String, Object)) As Chapter
        Dim aRet As New Chapter
        If dict Is Nothing Then Return Nothing
        dict.TryGetValue("BOOK_ID", aRet.BookId)
        dict.TryGetValue("CHAPTER_ID", aRet.ChapterId)
        dict.TryGetValue("TITLE", aRet.Title)
        dict.TryGetValue("IMAGE_URL", aRet.ImageUrl)
        dict.TryGetValue("FILE_URL", aRet.FileUrl)
        dict.TryGetValue("TOTAL_LENGTH", aRet.TotalLength)
        dict.TryGetValue("DOWNLOAD_LENGTH", aRet.DownloadLength)
        dict.TryGetValue("FREE_FLAG", aRet.FreeFlag)
        ' Save writes STATUS as an Int16, so this reads the numeric member value back into Status.
        dict.TryGetValue("STATUS", aRet.Status)
        dict.TryGetValue("ITEM_ORDER", aRet.ItemOrder)
        dict.TryGetValue("ZIP_FILE_NAME", aRet.ZipFileName)
        dict.TryGetValue("PAY_FLAG", aRet.PayFlag)
        dict.TryGetValue("TYPE", aRet.Type)
        Return aRet
    End Function

    ''' <summary>
    ''' Parses a book catalogue whose root must be &lt;book id=...&gt;; without that attribute it
    ''' returns Nothing before anything else happens. Optional appMinVerPC and formatVersion texts
    ''' are written straight into the T_BOOK row for that id. The elements under
    ''' /book/chapters/chapter then become new Chapter objects with their sections, in document
    ''' order. The chapters themselves are not saved; a caller must call Save on them.
    ''' </summary>
    Public Shared Function CreateFromXMLContent(xmlString As String) As IList(Of Chapter)
        Dim xmlDoc As XmlDocument = Nothing
        Dim idAttr As XmlNode = Nothing
        Dim chapters As XmlNodeList = Nothing
        Dim freeChapter As XmlNode = Nothing
        xmlDoc = New XmlDocument
        ' Malformed XML throws here, before either T_BOOK update runs.
        xmlDoc.LoadXml(xmlString)

        idAttr = xmlDoc.SelectSingleNode("/book/@id")
        If idAttr Is Nothing Then Return Nothing
        Dim xmlBookId As String = idAttr.Value

        '单本书最小支持APP版本信息,主要用于产品预售优先定制
        Dim appMinVerPC As XmlNode = xmlDoc.SelectSingleNode("/book/appMinVerPC/text()")
        ' This T_BOOK update runs as soon as the node is present and before chapter parsing, so it
        ' stays applied even if a later step throws.
        If appMinVerPC IsNot Nothing Then
            Dim strSql_update As String = "update T_BOOK set APP_MIN_VER_PC=:appMinVerPC where BOOK_ID=:bookId"
            Dim updateData As IDictionary(Of String, Object) = New Dictionary(Of String, Object)
            updateData.Add("appMinVerPC", appMinVerPC.Value)
            updateData.Add("bookId", xmlBookId)
            DBM.DBUpdate(DBM.GetConnection("DS_MBP"), strSql_update, updateData)
        End If

        '格式文件版本
        Dim formatVersion As XmlNode = xmlDoc.SelectSingleNode("/book/formatVersion/text()")
        If formatVersion IsNot Nothing Then
            Dim strSql_update As String = "update T_BOOK set FORMAT_VERSION=:formatVersion where BOOK_ID=:bookId"
            Dim updateData As IDictionary(Of String, Object) = New Dictionary(Of String, Object)
            updateData.Add("formatVersion", formatVersion.Value)
            updateData.Add("bookId", xmlBookId)
            DBM.DBUpdate(DBM.GetConnection("DS_MBP"), strSql_update, updateData)
        End If

        ' Set of free chapter ids taken from /book/freeChapters/chapter; only the keys are read. A
        ' chapter id listed twice makes Dictionary.Add throw ArgumentException, and an element
        ' without an id attribute throws NullReferenceException.
        Dim freeChapters As New Dictionary(Of String, Integer)
        chapters = xmlDoc.SelectNodes("/book/freeChapters/chapter")
        If Not chapters Is Nothing Then
            For Each freeChapter In chapters
                freeChapters.Add(freeChapter.Attributes("id").Value, 1)
            Next
        End If

        chapters = xmlDoc.SelectNodes("/book/chapters/chapter")
        If chapters Is Nothing Then Return Nothing
        Dim aRet As New List(Of Chapter)
        Dim aChapter As Chapter

        Dim aChapterNode As XmlNode
        ' ItemOrder is the position in the document, counted from 0; for example, the third
        ' chapter element gets 2.
        Dim chapterOrder As Integer = 0
        Dim xmlChapterId As String
        For Each aChapterNode In chapters
            ' A chapter element without an id attribute throws here and aborts the whole parse.
            xmlChapterId = aChapterNode.Attributes("id").Value

            ' Only the exact value "P" yields type P; a missing or different value leaves "C".
            Dim strType As String = "C"
            If Not aChapterNode.Attributes("type") Is Nothing Then
                If aChapterNode.Attributes("type").Value = "P" Then
                    strType = "P"
                End If
            End If

            ' Title, image and file come from child text nodes, and an absent or empty element
            ' leaves "". The variable aTitle is reused for all three lookups.
            Dim chapterTitle As String = ""
            Dim aTitle As XmlNode = aChapterNode.SelectSingleNode("./title/text()")
            If Not aTitle Is Nothing Then
                chapterTitle = aTitle.Value
            End If
            Dim chapterImage As String = ""
            aTitle = aChapterNode.SelectSingleNode("./image/text()")
            If Not aTitle Is Nothing Then
                chapterImage = aTitle.Value
            End If
            Dim chapterFile As String = ""
            aTitle = aChapterNode.SelectSingleNode("./file/text()")
            If Not aTitle Is Nothing Then
                chapterFile = aTitle.Value
            End If


            Dim strChapterType As String = ""
            Dim aChapterType As XmlNode = aChapterNode.SelectSingleNode("./type/text()")
            If Not aChapterType Is Nothing Then
                strChapterType = aChapterType.Value
            End If


            aChapter = New Chapter
            aChapter.BookId = xmlBookId
            aChapter.ChapterId = xmlChapterId
            aChapter.Title = chapterTitle
            aChapter.ImageUrl = chapterImage
            aChapter.FileUrl = chapterFile
            aChapter.ItemOrder = chapterOrder
            ' New chapters start in DataInit whatever status the database holds. Saving one over
            ' an existing row resets STATUS and DOWNLOAD_LENGTH, since the UPDATE writes every
            ' column.
            aChapter.Status = ChapterStatus.DataInit
            aChapter.Type = strType
            ' A chapter is free exactly when its id appeared under freeChapters, and the
            ' dictionary comparison is case-sensitive.
            If freeChapters.ContainsKey(xmlChapterId) Then
                aChapter.FreeFlag = "Y"
            Else
                aChapter.FreeFlag = "N"
            End If

            ' Each section takes BookId and ChapterId from the chapter, an ItemOrder counted from
            ' 0 within this chapter, and an optional title and file. A section without an id
            ' attribute throws.
            Dim sectionNodes As XmlNodeList = aChapterNode.SelectNodes("./sections/section")
            If Not sectionNodes Is Nothing Then
                Dim sectionNode As XmlNode
                Dim sectionOrder As Integer = 0
                For Each sectionNode In sectionNodes
                    Dim aSection As Section
                    aSection = New Section
                    aSection.BookId = xmlBookId
                    aSection.ChapterId = aChapter.ChapterId
                    aSection.SectionId = sectionNode.Attributes("id").Value
                    Dim sectionTitle As XmlNode = sectionNode.SelectSingleNode("./title/text()")
                    If Not sectionTitle Is Nothing Then
                        aSection.Title = sectionTitle.Value
                    End If
                    Dim sectionFile As XmlNode = sectionNode.SelectSingleNode("./file/text()")
                    If Not sectionFile Is Nothing Then
                        aSection.FileUrl = sectionFile.Value
                    End If
                    aSection.ItemOrder = sectionOrder
                    aChapter.Sections.Add(aSection)
                    sectionOrder += 1
                Next

            End If
            aRet.Add(aChapter)
            chapterOrder += 1
        Next
        Return aRet
    End Function


    Public Overrides Function ToString() As String
        ' Shows the two ids, the title and the free flag; status, order and lengths are left out.
        Return String.Format("BookId = {0}, ChapterId = {1}, Title = {2}, FreeFlag = {3}", _
        Me.BookId, Me.ChapterId, Me.Title, Me.FreeFlag)
    End Function

    ''' <summary>Puts value in target and disposes the font target held.</summary>
    Friend Shared Sub ReplaceFont(ByRef target As Font, value As Font)
        ' If value is the same object as target, the font just stored is disposed, so callers pass
        ' a newly created font, as DrawTitle does.
        Dim old As Font = target
        target = value
        ' target must not be Nothing, because Dispose is called on the old value with no check.
        old.Dispose()
    End Sub

    ''' <summary>True when text holds as many &lt;tag&gt; as &lt;/tag&gt;, for example tag "sub".</summary>
    Friend Shared Function TagsPaired(text As String, tag As String) As Boolean
        ' Compares piece counts after splitting on the opening tag and on the closing tag.
        ' "H<sub>2</sub>O" splits into 2 pieces either way, so the result is True; "<sub>2" gives
        ' 2 and 1, so it is False. Only counts matter, not order, so "</sub>x<sub>" is also True,
        ' and text with neither tag is True.
        Return text.Split(New String() {"<" & tag & ">"}, StringSplitOptions.None).Length = text.Split(New String() {"</" & tag & ">"}, StringSplitOptions.None).Length
    End Function


    ''' <summary>
    ''' Draws strtitle on one line from (x, y), one DrawString call per character, interpreting sub,
    ''' sup, font and span tags and five HTML entities. The pen advances by measured width. Once it
    ''' is 235 units or more right of x, a single "..." is drawn, and later characters are parsed
    ''' but not drawn. f14 is the default font, sf is the format for every call, and strColor is
    ''' both the default colour and the colour of the ellipsis.
    ''' </summary>
    Public Shared Sub DrawTitle(strtitle As String, _
                                strColor As Color, _
                                f14 As Font, _
                                sf As StringFormat, _
                                g As Graphics, _
                                x As Integer, _
                                y As Integer)
        Dim strS As String = strtitle, anysize As SizeF
        ' iOff stays at x while iLeft moves, so iLeft - iOff is the width used so far, and jj
        ' records that the ellipsis was drawn. isSub, isSup, isIns and changingFormat are the
        ' markup state that picks the drawing branch below.
        Dim iOff As Integer = x, iLeft As Integer = x, iTop As Integer = y, jj As Boolean = False, isSub As Boolean = False, isSup As Boolean = False
        Dim isIns As Boolean = False, fontface, fontSize As String, fontColor As Color
        Dim chr, strT As String
        '循环读取源字符串
        fontface = "微软雅黑"
        ' fontSize is kept as text and converted with CSng at each use. These three values are
        ' what </font> and </span> restore.
        fontSize = "14"
        fontColor = strColor
        Dim changingFormat As Boolean = False
        ' The body moves the loop index forward to skip tags and entities, and Next then adds 1,
        ' so moving i by n - 1 consumes n characters.
        For i = 0 To strS.Length - 1

            chr = strS.Substring(i, 1)
            Try
                ' StartsWith does not throw when a '<' sits within the last few characters, so a
                ' short tag there, such as "</b>", is handled by the general tag branch below.
                If chr = "<" AndAlso strS.Substring(i).StartsWith("<sub>", StringComparison.Ordinal) Then
                    '检查是否有两组<sub>标签
                    If TagsPaired(strS, "sub") Then
                        isSub = True
                        ' i += 4 plus the loop's own step skips the five characters of <sub>.
                        i += 4
                        Continue For
                    Else
                        ' With unbalanced sub tags the < is not treated as markup. The jump
                        ' bypasses the general tag branch, so <sub> is drawn as literal text.
                        GoTo not_sub
                    End If
                ElseIf chr = "<" AndAlso strS.Substring(i).StartsWith("</sub>", StringComparison.Ordinal) Then
                    isSub = False
                    ' i += 5 plus the step skips the six characters of </sub>; a closing tag is
                    ' accepted whether or not it was paired.
                    i += 5
                    Continue For
                ElseIf chr = "<" AndAlso strS.Substring(i).StartsWith("<sup>", StringComparison.Ordinal) Then
                    '检查是否有两组<sup>标签
                    If TagsPaired(strS, "sup") Then
                        isSup = True
                        i += 4
                        Continue For
                    Else
                        GoTo not_sub
                    End If
                ElseIf chr = "<" AndAlso strS.Substring(i).StartsWith("</sup>", StringComparison.Ordinal) Then
                    isSup = False
                    i += 5
                    Continue For
                End If

                '判断是否是标签，是标签没有分行
                If chr = "<" Then
                    ' A < with no later > is drawn as a literal character. Otherwise strT is the
                    ' whole tag in lower case, so face and style names below are matched in lower
                    ' case.
                    Dim rightPosition As Integer = strS.IndexOf(">", i)
                    If rightPosition > i AndAlso rightPosition - i > 0 Then
                        strT = strS.Substring(i, rightPosition - i + 1)
                        strT = strT.ToLower()
                        If strT.Length > 6 AndAlso strT.Substring(0, 7) = "</font>" Then
                            isIns = False
                            fontface = "微软雅黑"
                            i = i + 6
                            Continue For
                        ElseIf strT.Length > 6 AndAlso strT.Substring(0, 7) = "</span>" Then
                            changingFormat = False
                            fontColor = strColor
                            fontSize = "14"

                            i = i + 6
                            Continue For
                        End If
                        ' The style is read between the first two single quotes, so <span
                        ' style='font-size:20px;color:red'> gives font-size:20px;color:red. A tag
                        ' without such a pair of quotes falls through to the code after this
                        ' block. Any quote found sits after the leading <, so firstIndex > 0 holds
                        ' whenever a quote exists.
                        If strT.Length > 5 AndAlso strT.Contains("span") Then

                            'span格式:<span style="font-size:30px;color:red">
                            Dim firstIndex As Integer = strT.IndexOf("'")
                            Dim secondIndex As Integer = strT.IndexOf("'", firstIndex + 1)
                            Dim style As String = ""
                            If firstIndex > 0 AndAlso secondIndex > firstIndex Then
                                style = strT.Substring(firstIndex + 1, secondIndex - firstIndex - 1)
                                Dim propertys As String() = style.Split(";")
                                If propertys.Length > 0 Then
                                    ' Each key:value pair is applied separately. A pair without a
                                    ' colon, an empty pair after a trailing semicolon or an
                                    ' unknown colour name throws inside the Try and is skipped,
                                    ' and the pairs already applied stay in effect.
                                    For j = 0 To propertys.Length - 1
                                        Try
                                            Dim key As String = propertys(j).Split(":")(0)
                                            Dim value As String = propertys(j).Split(":")(1)
                                            Select Case key
                                                Case "font-size"
                                                    Dim sizeValue As Single
                                                    ' Continue For moves to the next style pair. A size
                                                    ' such as 20px becomes "20"; a non-numeric size
                                                    ' leaves fontSize unchanged, and that pair does not
                                                    ' set changingFormat.
                                                    If Not Single.TryParse(value.Replace("px", ""), sizeValue) Then Continue For
                                                    fontSize = value.Replace("px", "")
                                                    changingFormat = True
                                                Case "color"
                                                    fontColor = ColorTranslator.FromHtml(value)
                                                    changingFormat = True
                                            End Select
                                        Catch ex As Exception

                                        End Try
                                    Next
                                End If
                                ' A span with a quoted style, even one with no recognised pair, is
                                ' skipped whole and draws nothing.
                                i += strT.Length - 1
                                Continue For
                            End If
                        End If

                        ' face= is found in the lower-cased tag, and +6 skips face= and its
                        ' opening quote. For <font face='sjqy'>, posFace is 6, the name starts at
                        ' 12, the closing quote is at 16, and the length 16 - 6 - 6 = 4 gives
                        ' sjqy. A face without single quotes leaves fontface unchanged.
                        If strT.Length > 5 AndAlso strT.Contains("font") Then
                            Dim posFace As Integer = strT.IndexOf("face=")
                            If posFace > 0 Then
                                Dim rightFace As Integer = strT.IndexOf("'", posFace + 6)
                                If rightFace > posFace Then
                                    fontface = strT.Substring(posFace + 6, rightFace - posFace - 6)

                                End If
                            End If
                        End If
                        ' Other tags that get here, including a span without a quoted style or an
                        ' unknown tag such as <b>, set isIns and are skipped whole. For a
                        ' 20-character tag starting at 3, i becomes 22 and Next moves to 23, just
                        ' past the >.
                        isIns = True
                        i = i + strT.Length - 1
                        GoTo loopEnd
                    End If
                End If
' Unbalanced sub and sup tags jump here. The Catch below swallows any error raised while parsing a
' tag, and the current character is then drawn as ordinary text.
not_sub:
            Catch ex As Exception

            End Try
            ' Mid is 1-based, so Mid(strS, i + 1, n) reads n characters from the 0-based position
            ' i. A recognised entity becomes one character and i skips the rest of it; for
            ' example, &amp; moves i by 4 and Next adds 1. An unrecognised & is drawn as is.
            If chr = "&" Then
                If Mid(strS, i + 1, 4) = "&lt;" Then
                    chr = "<"
                    i = i + 3
                ElseIf Mid(strS, i + 1, 4) = "&gt;" Then
                    chr = ">"
                    i = i + 3
                ElseIf Mid(strS, i + 1, 5) = "&amp;" Then
                    chr = "&"
                    i = i + 4
                ElseIf Mid(strS, i + 1, 6) = "&nbsp;" Then
                    chr = " "
                    i = i + 5
                ElseIf Mid(strS, i + 1, 6) = "&quot;" Then
                    chr = """"
                    i = i + 5
                End If
            End If

            ' The width test is made before drawing, so the last character drawn may reach past
            ' 235 units.
            If iLeft - iOff < 235 Then
                ' Branch priority is sub, then sup, then an open font tag, then a span change,
                ' then the default. Sub and sup use f14 moved 4 units down or up and ignore face
                ' and size, but they keep the span colour.
                If isSub = True Then
                    Using br As New SolidBrush(fontColor)
                        g.DrawString(chr, f14, br, New Rectangle(iLeft, iTop + 4, 30, 30), sf)
                    End Using
                    anysize = g.MeasureString(chr, f14, 50, sf)
                ElseIf isSup = True Then
                    Using br As New SolidBrush(fontColor)
                        g.DrawString(chr, f14, br, New Rectangle(iLeft, iTop - 4, 30, 30), sf)
                    End Using
                    anysize = g.MeasureString(chr, f14, 50, sf)
                ElseIf isIns = True Then
                    ' Uses the face named by the font tag at the current span size. sjqy and
                    ' pinyin load the .ttf of that name from the application's startup folder, and
                    ' a failed load keeps the 微软雅黑 font made here. Fonts built from the private
                    ' family use the Font constructor's default unit, points, while the others use
                    ' pixels.
                    Dim fontF As New Font("微软雅黑", CSng(fontSize), FontStyle.Regular, GraphicsUnit.Pixel)
                    If fontface = "sjqy" Then
                        Dim str As String = System.Windows.Forms.Application.StartupPath + "\sjqy.ttf"
                        Try
                            Dim fc As New System.Drawing.Text.PrivateFontCollection()
                            fc.AddFontFile(str)
                            ' ReplaceFont disposes the 微软雅黑 font that this replaces.
                            ReplaceFont(fontF, New Font(fc.Families(0), CSng(fontSize)))
                        Catch ex As Exception

                        End Try
                    ElseIf fontface = "pinyin" Then
                        Dim str As String = System.Windows.Forms.Application.StartupPath + "\pinyin.ttf"
                        Try
                            Dim fc As New System.Drawing.Text.PrivateFontCollection()
                            fc.AddFontFile(str)
                            ReplaceFont(fontF, New Font(fc.Families(0), CSng(fontSize)))
                        Catch ex As Exception

                        End Try
                    Else
                        ReplaceFont(fontF, New Font(fontface, CSng(fontSize), FontStyle.Regular, GraphicsUnit.Pixel))
                    End If

                    Using br As New SolidBrush(fontColor)
                        g.DrawString(chr, fontF, br, New Rectangle(iLeft, iTop, 30, 30), sf)
                    End Using
                    anysize = g.MeasureString(chr, fontF, 50, sf)
                    ' The font is rebuilt and disposed for each character, so a private font file
                    ' is loaded once per drawn character.
                    fontF.Dispose()
                ElseIf changingFormat = True Then
                    ' Works like the isIns branch except that the starting font already uses
                    ' fontface. This branch runs after a span changed size or colour while isIns
                    ' is False.
                    Dim fontF As New Font(fontface, CSng(fontSize), FontStyle.Regular, GraphicsUnit.Pixel)
                    If fontface = "sjqy" Then
                        Dim str As String = System.Windows.Forms.Application.StartupPath + "\sjqy.ttf"
                        Try
                            Dim fc As New System.Drawing.Text.PrivateFontCollection()
                            fc.AddFontFile(str)
                            ReplaceFont(fontF, New Font(fc.Families(0), CSng(fontSize)))
                        Catch ex As Exception

                        End Try
                    ElseIf fontface = "pinyin" Then
                        Dim str As String = System.Windows.Forms.Application.StartupPath + "\pinyin.ttf"
                        Try
                            Dim fc As New System.Drawing.Text.PrivateFontCollection()
                            fc.AddFontFile(str)
                            ReplaceFont(fontF, New Font(fc.Families(0), CSng(fontSize)))
                        Catch ex As Exception

                        End Try
                    Else
                        ReplaceFont(fontF, New Font(fontface, CSng(fontSize), FontStyle.Regular, GraphicsUnit.Pixel))
                    End If

                    Using br As New SolidBrush(fontColor)
                        g.DrawString(chr, fontF, br, New Rectangle(iLeft, iTop, 30, 30), sf)
                    End Using
                    anysize = g.MeasureString(chr, fontF, 50, sf)
                    fontF.Dispose()
                Else
                    ' The default branch draws in f14 with the current colour, which equals
                    ' strColor unless a span changed it.
                    Using br As New SolidBrush(fontColor)
                        g.DrawString(chr, f14, br, New Rectangle(iLeft, iTop, 30, 30), sf)
                    End Using
                    anysize = g.MeasureString(chr, f14, 50, sf)
                End If
                ' A full-width space advances 15 pixels and an ASCII space 7. Other characters
                ' advance by their measured width minus GM.glyphPadding (5), rounded to Integer: from 100, a width
                ' of 18.6 gives 113.6, so the next character starts at 114.
                If chr = "　" Then
                    iLeft = iLeft + 15
                ElseIf chr = " " Then
                    iLeft = iLeft + 7
                Else
                    iLeft = iLeft + anysize.Width - GM.glyphPadding
                End If
            ElseIf jj = False Then
                ' jj makes the ellipsis appear once, in f14 and strColor, at the position where
                ' drawing stopped.
                jj = True
                Using br As New SolidBrush(strColor)
                    g.DrawString("...", f14, br, New Rectangle(iLeft, iTop, 30, 30), sf)
                End Using
            End If
loopEnd:
        Next
    End Sub

    ''' <summary>
    ''' Fills richText with straS using the same markup scan as DrawTitle. Each character is
    ''' appended through SelectedText, so the current SelectionFont, SelectionColor and
    ''' SelectionCharOffset apply to it. Defaults are white text in 微软雅黑 14. Spans change only the
    ''' colour here, since font-size pairs are ignored, and there is no width limit or ellipsis.
    ''' </summary>
    Public Shared Sub AddRbText(richText As RichTextBox, straS As String)
        ' Clear empties the box, so the appends below start at position 0 and take the selection
        ' formatting set next.
        richText.Clear()
        Dim clr As Color = Color.White
        Dim ff As Font = New System.Drawing.Font("微软雅黑", 14)
        richText.SelectionFont = ff
        richText.SelectionColor = clr
        Dim i As Integer, xb As Boolean = False, ss As Boolean = False
        Dim fontface, fontSize As String, fontColor As Color
        Dim chr, strT As String
        fontSize = "14"
        '循环读取源字符串
        xb = False
        ss = False
        Dim baseFont As New Font("微软雅黑", 14)
        fontface = "微软雅黑"
        fontSize = "14"
        fontColor = clr
        Dim changingFormat As Boolean = False
        For i = 0 To straS.Length - 1
            '定义当前读取的字符或标签
            chr = straS.Substring(i, 1)
            Try
                If chr = "<" AndAlso straS.Substring(i).StartsWith("<sub>", StringComparison.Ordinal) Then
                    '检查是否有两组<sub>标签
                    If TagsPaired(straS, "sub") Then
                        ss = True
                        i += 4
                        Continue For
                    Else
                        GoTo not_sub
                    End If
                ElseIf chr = "<" AndAlso straS.Substring(i).StartsWith("</sub>", StringComparison.Ordinal) Then
                    ss = False
                    i += 5
                    Continue For
                ElseIf chr = "<" AndAlso straS.Substring(i).StartsWith("<sup>", StringComparison.Ordinal) Then
                    '检查是否有两组<sup>标签
                    If TagsPaired(straS, "sup") Then
                        xb = True
                        i += 4
                        Continue For
                    Else
                        GoTo not_sub
                    End If
                ElseIf chr = "<" AndAlso straS.Substring(i).StartsWith("</sup>", StringComparison.Ordinal) Then
                    xb = False
                    i += 5
                    Continue For
                End If

                '判断是否是标签，是标签没有分行
                If chr = "<" Then
                    Dim rightPosition As Integer = straS.IndexOf(">", i)
                    If rightPosition > i AndAlso rightPosition - i > 0 Then
                        strT = straS.Substring(i, rightPosition - i + 1)
                        strT = strT.ToLower()
                        If strT.Length > 6 AndAlso strT.Substring(0, 7) = "</font>" Then
                            ' </font> restores the default 14-point font but leaves fontface as it
                            ' was, so a later tag that reaches the font code reapplies that face.
                            richText.SelectionFont = ff
                            i = i + 6
                            Continue For
                        ElseIf strT.Length > 6 AndAlso strT.Substring(0, 7) = "</span>" Then
                            changingFormat = False
                            fontColor = clr
                            ' </span> puts the selection colour back to white for the following
                            ' characters.
                            richText.SelectionColor = fontColor
                            fontSize = "14"
                            i = i + 6
                            Continue For
                        End If

                        If strT.Length > 5 AndAlso strT.Contains("span") Then

                            'span格式:<span style="font-size:30px;color:red">
                            Dim firstIndex As Integer = strT.IndexOf("'")
                            Dim secondIndex As Integer = strT.IndexOf("'", firstIndex + 1)
                            Dim style As String = ""
                            ' As in DrawTitle, the style is read between single quotes, but only
                            ' color pairs are applied, and each takes effect at once through
                            ' SelectionColor.
                            If firstIndex > 0 AndAlso secondIndex > firstIndex Then
                                style = strT.Substring(firstIndex + 1, secondIndex - firstIndex - 1)
                                Dim propertys As String() = style.Split(";")
                                If propertys.Length > 0 Then
                                    For j = 0 To propertys.Length - 1
                                        Try
                                            Dim key As String = propertys(j).Split(":")(0)
                                            Dim value As String = propertys(j).Split(":")(1)
                                            Select Case key
                                                Case "color"
                                                    fontColor = ColorTranslator.FromHtml(value)
                                                    richText.SelectionColor = fontColor
                                            End Select
                                        Catch ex As Exception

                                        End Try
                                    Next
                                End If
                                i += strT.Length - 1
                                Continue For
                            End If
                        End If

                        If strT.Length > 5 AndAlso strT.Contains("font") Then
                            Dim posFace As Integer = strT.IndexOf("face=")
                            If posFace > 0 Then
                                Dim rightFace As Integer = strT.IndexOf("'", posFace + 6)
                                If rightFace > posFace Then
                                    fontface = strT.Substring(posFace + 6, rightFace - posFace - 6)

                                End If
                            End If
                        End If

                        ' A tag reaching this point sets a new SelectionFont: a sjqy or pinyin
                        ' face from its .ttf in the startup folder, otherwise fontface at
                        ' fontSize. When loading a .ttf fails, the font already selected stays.
                        ' The GoTo fontend jumps bypass the general font line.
                        If fontface = "sjqy" Then
                            Dim str As String = System.Windows.Forms.Application.StartupPath + "\sjqy.ttf"
                            Try
                                Dim fc As New System.Drawing.Text.PrivateFontCollection()
                                fc.AddFontFile(str)
                                richText.SelectionFont = New Font(fc.Families(0), CSng(fontSize))
                            Catch ex As Exception

                            End Try
                            GoTo fontend
                        ElseIf fontface = "pinyin" Then
                            Dim str As String = System.Windows.Forms.Application.StartupPath + "\pinyin.ttf"
                            Try
                                Dim fc As New System.Drawing.Text.PrivateFontCollection()
                                fc.AddFontFile(str)
                                richText.SelectionFont = New Font(fc.Families(0), CSng(fontSize))
                            Catch ex As Exception

                            End Try
                            GoTo fontend
                        End If
                        richText.SelectionFont = New Font(fontface, CSng(fontSize))
fontend:
                        ' Skips the whole tag, with the same index arithmetic as DrawTitle.
                        i = i + strT.Length - 1
                        GoTo loopEnd
                    End If
                End If
not_sub:
            Catch ex As Exception

            End Try
            '判断是否是Html特殊字符
            If chr = "&" Then
                If Mid(straS, i + 1, 4) = "&lt;" Then
                    chr = "<"
                    i = i + 3
                ElseIf Mid(straS, i + 1, 4) = "&gt;" Then
                    chr = ">"
                    i = i + 3
                ElseIf Mid(straS, i + 1, 5) = "&amp;" Then
                    chr = "&"
                    i = i + 4
                ElseIf Mid(straS, i + 1, 6) = "&nbsp;" Then
                    chr = " "
                    i = i + 5
                ElseIf Mid(straS, i + 1, 6) = "&quot;" Then
                    chr = """"
                    i = i + 5
                End If
            End If

            ' Subscript and superscript move the baseline with SelectionCharOffset, -4 for sub and
            ' +4 for sup. The offset is set for each character, so a previous offset does not
            ' carry over to normal text.
            If ss = True Then
                richText.SelectionCharOffset = -4
                richText.SelectedText = chr
            ElseIf xb = True Then
                richText.SelectionCharOffset = 4
                richText.SelectedText = chr
            Else
                richText.SelectionCharOffset = 0
                richText.SelectedText = chr
            End If
loopEnd:
        Next
        ' Moves the caret back to the start once all text is inserted.
        richText.SelectionStart = 0
    End Sub

    ''' <summary>
    ''' Runs the same scan as AddRbText, but the default font is 微软雅黑 11 and the caller's clr is
    ''' both the starting colour and the colour &lt;/span&gt; restores.
    ''' </summary>
    Public Shared Sub AddRbTextForDiscuss(richText As RichTextBox, straS As String, clr As Color)
        richText.Clear()
        Dim ff As Font = New System.Drawing.Font("微软雅黑", 11)
        richText.SelectionFont = ff
        richText.SelectionColor = clr
        Dim i As Integer, xb As Boolean = False, ss As Boolean = False
        Dim fontface, fontSize As String, fontColor As Color
        Dim chr, strT As String

        fontSize = "11"
        xb = False
        ss = False
        Dim baseFont As New Font("微软雅黑", 11)
        fontface = "微软雅黑"
        fontSize = "11"
        fontColor = clr
        Dim changingFormat As Boolean = False
        For i = 0 To straS.Length - 1

            chr = straS.Substring(i, 1)
            Try
                If chr = "<" AndAlso straS.Substring(i).StartsWith("<sub>", StringComparison.Ordinal) Then
                    '检查是否有两组<sub>标签
                    If TagsPaired(straS, "sub") Then
                        ss = True
                        i += 4
                        Continue For
                    Else
                        GoTo not_sub
                    End If
                ElseIf chr = "<" AndAlso straS.Substring(i).StartsWith("</sub>", StringComparison.Ordinal) Then
                    ss = False
                    i += 5
                    Continue For
                ElseIf chr = "<" AndAlso straS.Substring(i).StartsWith("<sup>", StringComparison.Ordinal) Then
                    '检查是否有两组<sup>标签
                    If TagsPaired(straS, "sup") Then
                        xb = True
                        i += 4
                        Continue For
                    Else
                        GoTo not_sub
                    End If
                ElseIf chr = "<" AndAlso straS.Substring(i).StartsWith("</sup>", StringComparison.Ordinal) Then
                    xb = False
                    i += 5
                    Continue For
                End If

                '判断是否是标签，是标签没有分行
                If chr = "<" Then
                    Dim rightPosition As Integer = straS.IndexOf(">", i)
                    If rightPosition > i AndAlso rightPosition - i > 0 Then
                        strT = straS.Substring(i, rightPosition - i + 1)
                        strT = strT.ToLower()
                        If strT.Length > 6 AndAlso strT.Substring(0, 7) = "</font>" Then
                            ' </font> restores the default 11-point font, and fontface keeps the
                            ' last face, as in AddRbText.
                            richText.SelectionFont = ff
                            i = i + 6
                            Continue For
                        ElseIf strT.Length > 6 AndAlso strT.Substring(0, 7) = "</span>" Then
                            changingFormat = False
                            fontColor = clr
                            richText.SelectionColor = fontColor
                            fontSize = "11"
                            i = i + 6
                            Continue For
                        End If

                        If strT.Length > 5 AndAlso strT.Contains("span") Then

                            'span格式:<span style="font-size:30px;color:red">
                            Dim firstIndex As Integer = strT.IndexOf("'")
                            Dim secondIndex As Integer = strT.IndexOf("'", firstIndex + 1)
                            Dim style As String = ""
                            ' Only color pairs are applied, as in AddRbText.
                            If firstIndex > 0 AndAlso secondIndex > firstIndex Then
                                style = strT.Substring(firstIndex + 1, secondIndex - firstIndex - 1)
                                Dim propertys As String() = style.Split(";")
                                If propertys.Length > 0 Then
                                    For j = 0 To propertys.Length - 1
                                        Try
                                            Dim key As String = propertys(j).Split(":")(0)
                                            Dim value As String = propertys(j).Split(":")(1)
                                            Select Case key
                                                Case "color"
                                                    fontColor = ColorTranslator.FromHtml(value)
                                                    richText.SelectionColor = fontColor
                                            End Select
                                        Catch ex As Exception

                                        End Try
                                    Next
                                End If

                                i += strT.Length - 1
                                Continue For
                            End If
                        End If

                        If strT.Length > 5 AndAlso strT.Contains("font") Then
                            Dim posFace As Integer = strT.IndexOf("face=")
                            If posFace > 0 Then
                                Dim rightFace As Integer = strT.IndexOf("'", posFace + 6)
                                If rightFace > posFace Then
                                    fontface = strT.Substring(posFace + 6, rightFace - posFace - 6)

                                End If
                            End If
                        End If

                        If fontface = "sjqy" Then
                            Dim str As String = System.Windows.Forms.Application.StartupPath + "\sjqy.ttf"
                            Try
                                Dim fc As New System.Drawing.Text.PrivateFontCollection()
                                fc.AddFontFile(str)
                                richText.SelectionFont = New Font(fc.Families(0), CSng(fontSize))
                            Catch ex As Exception

                            End Try
                            GoTo fontend
                        ElseIf fontface = "pinyin" Then
                            Dim str As String = System.Windows.Forms.Application.StartupPath + "\pinyin.ttf"
                            Try
                                Dim fc As New System.Drawing.Text.PrivateFontCollection()
                                fc.AddFontFile(str)
                                richText.SelectionFont = New Font(fc.Families(0), CSng(fontSize))
                            Catch ex As Exception

                            End Try
                            GoTo fontend
                        End If
                        richText.SelectionFont = New Font(fontface, CSng(fontSize))
fontend:
                        i = i + strT.Length - 1
                        GoTo loopEnd
                    End If
                End If
not_sub:
            Catch ex As Exception

            End Try
            If chr = "&" Then
                If Mid(straS, i + 1, 4) = "&lt;" Then
                    chr = "<"
                    i = i + 3
                ElseIf Mid(straS, i + 1, 4) = "&gt;" Then
                    chr = ">"
                    i = i + 3
                ElseIf Mid(straS, i + 1, 5) = "&amp;" Then
                    chr = "&"
                    i = i + 4
                ElseIf Mid(straS, i + 1, 6) = "&nbsp;" Then
                    chr = " "
                    i = i + 5
                ElseIf Mid(straS, i + 1, 6) = "&quot;" Then
                    chr = """"
                    i = i + 5
                End If
            End If

            ' The -4 and +4 offsets match AddRbText.
            If ss = True Then
                richText.SelectionCharOffset = -4
                richText.SelectedText = chr
            ElseIf xb = True Then
                richText.SelectionCharOffset = 4
                richText.SelectedText = chr
            Else
                richText.SelectionCharOffset = 0
                richText.SelectedText = chr
            End If
loopEnd:
        Next
        richText.SelectionStart = 0
    End Sub

    ''' <summary>
    ''' Save requires this together with ChapterId. CreateFromXMLContent copies the book root id
    ''' into each chapter and each of its sections.
    ''' </summary>
    Public Property BookId As String
        Get
            Return pBookId
        End Get
        Set(value As String)
            pBookId = value
        End Set
    End Property

    ''' <summary>
    ''' GetById and Save's choice between INSERT and UPDATE use this key, and ListByBookId and
    ''' CreateFromXMLContent use it to attach sections.
    ''' </summary>
    Public Property ChapterId As String
        Get
            Return pChapterId
        End Get
        Set(value As String)
            pChapterId = value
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

    Public Property ImageUrl As String
        Get
            Return pImageUrl
        End Get
        Set(value As String)
            pImageUrl = value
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

    Public Property FreeFlag As String
        Get
            Return pFreeFlag
        End Get
        Set(value As String)
            pFreeFlag = value
        End Set
    End Property

    ''' <summary>
    ''' Stored as DOWNLOAD_LENGTH, and 0 for chapters built from XML.
    ''' </summary>
    Public Property DownloadLength As Long
        Get
            Return pDownloadLength
        End Get
        Set(value As Long)
            pDownloadLength = value
        End Set
    End Property

    ''' <summary>
    ''' 暂停时已下载的字节数 (kept in memory only).
    ''' </summary>
    Public Property DownloadByte As Long

    ''' <summary>
    ''' Stored as TOTAL_LENGTH; in this class only CreateFromDictionary sets it.
    ''' </summary>
    Public Property TotalLength As Long
        Get
            Return pTotalLength
        End Get
        Set(value As Long)
            pTotalLength = value
        End Set
    End Property

    Public Property Status As ChapterStatus
        Get
            Return pStatus
        End Get
        Set(value As ChapterStatus)
            pStatus = value
        End Set
    End Property

    ''' <summary>
    ''' ListByBookId sorts on this value; for chapters built from XML it is the 0-based document
    ''' position.
    ''' </summary>
    Public Property ItemOrder As Integer
        Get
            Return pItemOrder
        End Get
        Set(value As Integer)
            pItemOrder = value
        End Set
    End Property

    ''' <summary>
    ''' Stored as ZIP_FILE_NAME; its default is Nothing rather than "".
    ''' </summary>
    Public Property ZipFileName As String
        Get
            Return pZipFileName
        End Get
        Set(value As String)
            pZipFileName = value
        End Set
    End Property

    ''' <summary>
    ''' Neither saved nor loaded by this class.
    ''' </summary>
    Public Property DataFileUrl As String
        Get
            Return pDataFileUrl
        End Get
        Set(value As String)
            pDataFileUrl = value
        End Set
    End Property

    ''' <summary>
    ''' Holds the chapter's sections in ITEM_ORDER order. GetById leaves it empty and Save does not
    ''' write it.
    ''' </summary>
    Public Property Sections As IList(Of Section)
        Get
            Return pSections
        End Get
        Set(value As IList(Of Section))
            pSections = value
        End Set
    End Property

    ''' <summary>
    ''' Defaults to "N"; stored as PAY_FLAG but not set from the catalogue XML.
    ''' </summary>
    Public Property PayFlag As String
        Get
            Return pPayFlag
        End Get
        Set(value As String)
            pPayFlag = value
        End Set
    End Property

    ''' <summary>
    ''' Stored as TYPE; from the catalogue it is "C" or "P".
    ''' </summary>
    Public Property Type As String
        Get
            Return pType
        End Get
        Set(value As String)
            pType = value
        End Set
    End Property

    ''' <summary>
    ''' In memory only: Save and CreateFromDictionary ignore it, as they do the download and path
    ''' properties below.
    ''' </summary>
    Public Property Image As Image
        Get
            Return pImage
        End Get
        Set(value As Image)
            pImage = value
        End Set
    End Property

    Public Property DownloadPercent As Integer
        Get
            Return pDownloadPercent
        End Get
        Set(value As Integer)
            pDownloadPercent = value
        End Set
    End Property

    Public Property DownloadInfo As String
        Get
            Return pDownloadInfo
        End Get
        Set(value As String)
            pDownloadInfo = value
        End Set
    End Property

    ''' <summary>
    ''' Nothing in this class reads or sets this flag apart from the property itself.
    ''' </summary>
    Public Property IsUnzipping As Boolean
        Get
            Return _isUnzipping
        End Get
        Set(value As Boolean)
            _isUnzipping = value
        End Set
    End Property

    Public Property isCopying As Boolean
        Get
            Return _isCopying
        End Get
        Set(value As Boolean)
            _isCopying = value
        End Set
    End Property

    Public Property SrcPath As String
        Get
            Return pSrcPath
        End Get
        Set(value As String)
            pSrcPath = value
        End Set
    End Property

    Public Property AimPath As String
        Get
            Return pAimPath
        End Get
        Set(value As String)
            pAimPath = value
        End Set
    End Property
End Class
