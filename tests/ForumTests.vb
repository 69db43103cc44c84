Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Reflection
Imports System.Windows.Forms
Imports Newtonsoft.Json.Linq
Imports Xunit
Imports EvteLor

''' <summary>
''' The discussion forum through its own controls and MssvcClient, against the server
''' replacement (stubs/Mssvc) started in-process with its own data folder.
''' </summary>
<Collection("Mssvc")>
Public Class ForumTests
    Implements IDisposable

    ''' <summary>
    ''' Book id used by every post and query in this class. It matches the single book written to
    ''' forum_books.json in the constructor.
    ''' </summary>
    Private Const Book As String = "fb1"
    ''' <summary>
    ''' A GUID-named folder under the temp path, so each test instance gets its own users, books,
    ''' posts and database. Dispose deletes the folder recursively.
    ''' </summary>
    Private ReadOnly dataDir As String = Path.Combine(Path.GetTempPath(), "forum-test-" & System.Guid.NewGuid().ToString("N"))
    ''' <summary>
    ''' Shown docks each control under test into this form and shows the form. Once the form is
    ''' shown, the control has a parent window and gets laid out. Dispose disposes the form.
    ''' </summary>
    Private ReadOnly host As New Form With {.Width = 700, .Height = 640}

    ''' <summary>
    ''' xUnit creates a new instance for every test, so this seeding and server start happen before
    ''' each test. The client setting is pointed at the same port as the server, so MssvcClient
    ''' calls reach the server started here.
    ''' </summary>
    Public Sub New()
        Directory.CreateDirectory(dataDir)
        ' Three users, all in class c1; t1 has role teacher. The tests act as u1 and u2 and expect
        ' t1 to be the only teacher invitee.
        File.WriteAllText(Path.Combine(dataDir, "users.json"),
            "[{""user_id"":""u1"",""account_name"":""zs"",""nick_name"":""张三"",""full_name"":""张三"",""class_id"":""c1""}," &
            "{""user_id"":""u2"",""account_name"":""ls"",""nick_name"":""李四"",""full_name"":""李四"",""class_id"":""c1""}," &
            "{""user_id"":""t1"",""account_name"":""wl"",""nick_name"":""王老师"",""full_name"":""王老师"",""class_id"":""c1"",""role"":""teacher""}]")
        ' One book, fb1, with chapter c1 holding section s1. Later calls pass "c1,第一章" and
        ' "s1,1.1": an id and its title joined by a comma.
        File.WriteAllText(Path.Combine(dataDir, "forum_books.json"),
            "[{""book_id"":""fb1"",""book_title"":""物理"",""small_image_url"":"""",""square_image_url"":"""",""chapters"":[" &
            "{""chapter_id"":""c1"",""title"":""第一章"",""sections"":[{""section_id"":""s1"",""title"":""1.1"",""item_order"":1}]}]}]")
        ' Binding port 0 lets the OS pick a free loopback port. The port is read and the listener
        ' released, so the server can bind that port.
        Dim probe As New TcpListener(IPAddress.Loopback, 0)
        probe.Start()
        Dim port = CType(probe.LocalEndpoint, IPEndPoint).Port
        probe.Stop()
        ' The server gets the prefix with a trailing slash; the client setting below has none.
        ' Both name the same /mssvc path on the chosen port.
        Mssvc.Server.Start(String.Format("http://127.0.0.1:{0}/mssvc/", port), dataDir)
        ' This is an application-wide setting. The Collection("Mssvc") attribute puts this class
        ' and MssvcTests in one xUnit collection, so they never run in parallel while both start
        ' the shared server and rewrite this setting.
        Global.EvteLor.My.MySettings.Default.MssvcUrl = String.Format("http://127.0.0.1:{0}/mssvc", port)
        ' Copies mbp.db3 from the test output folder into dataDir, the folder GM.dataPath is set
        ' to next, before CheckEdition runs.
        File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "mbp.db3"), Path.Combine(dataDir, "mbp.db3"))
        GM.dataPath = dataDir
        GM.CheckEdition()
    End Sub

    ''' <summary>
    ''' The host form goes first, then the server. DBM.Cleanup runs before the folder holding the
    ''' mbp.db3 copy is deleted recursively.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        host.Dispose()
        Mssvc.Server.Stop()
        DBM.Cleanup()
        Directory.Delete(dataDir, True)
    End Sub

    ''' <summary>
    ''' Switches the acting user only by replacing GM.currentUser, with no server login. The tests
    ''' rely on later client calls acting as this user: for example, u1 and u2 get different
    ''' new-message counts.
    ''' </summary>
    Private Shared Sub LogIn(ByVal id As String, ByVal nick As String)
        GM.currentUser = New User With {.UserId = id, .NickName = nick, .PhoneFlag = "Y"}
    End Sub

    ''' <summary>
    ''' Posts to fb1 with no chapter or section. An empty replyTo starts a topic; a post id makes
    ''' the post a reply to that post. The result is SaveForum's DiscussList, which the tests expect
    ''' to be Nothing when a post is refused.
    ''' </summary>
    Private Shared Function Post(ByVal text As String, Optional ByVal replyTo As String = "", Optional ByVal invitees As String = "") As DiscussList
        Return MssvcClient.SaveForum(New BookForum With {.BookId = Book, .ChapterId = "", .SectionId = "", .Content = text, .ReplyToId = replyTo, .InviteeIds = invitees})
    End Function

    ''' <summary>
    ''' Adds c to the same host on each call and returns it with its own type, so the caller can
    ''' reach that type's members.
    ''' </summary>
    Private Function Shown(Of T As Control)(ByVal c As T) As T
        c.Dock = DockStyle.Fill
        host.Controls.Add(c)
        host.Show()
        Return c
    End Function

    ''' <summary>The post texts and reply labels the list shows, top to bottom.</summary>
    Private Shared Function Texts(ByVal list As MyDiscussList) As List(Of String)
        ' Refreshes before reading. It then keeps the visible RichTextBox and LinkLabel children,
        ' except jSRichTextBoxn, and orders them by Top so the result follows screen order: a
        ' topic, then the reply labels under it.
        list.DiscussPanel.Refresh()
        Return list.DiscussPanel.Controls.Cast(Of Control)().
            Where(Function(c) c.Visible AndAlso c IsNot list.jSRichTextBoxn AndAlso (TypeOf c Is RichTextBox OrElse TypeOf c Is LinkLabel)).
            OrderBy(Function(c) c.Top).Select(Function(c) c.Text).ToList()
    End Function

    Private Shared Function Field(ByVal o As Object, ByVal name As String) As Object
        ' GetField returns Nothing for a name that doesn't exist, so a renamed field surfaces here
        ' as a NullReferenceException.
        Return o.GetType().GetField(name, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(o)
    End Function

    Private Shared Sub Raise(ByVal c As Control, ByVal method As String, ByVal e As EventArgs)
        ' Calls a protected On* handler by reflection, which simulates a user event without real
        ' input. The single argument is the event args.
        c.GetType().GetMethod(method, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(c, New Object() {e})
    End Sub

    ''' <summary>Clicks the drawn footer link whose hit-box label starts with label.</summary>
    Private Shared Sub ClickFooter(ByVal list As MyDiscussList, ByVal label As String)
        list.DiscussPanel.Refresh()
        ' positionXY maps each footer hit rectangle to a "label|post id" string. The refresh just
        ' before it redraws the footers first.
        Dim hits = CType(Field(list, "positionXY"), Dictionary(Of Rectangle, String))
        ' First throws if no hit box starts with label, so a missing footer fails the test here.
        Dim rect = hits.First(Function(kv) kv.Value.StartsWith(label)).Key
        ' A left-button mouse-up two pixels inside the rectangle's top-left corner falls within
        ' the hit box.
        Raise(list.DiscussPanel, "OnMouseUp", New MouseEventArgs(MouseButtons.Left, 1, rect.X + 2, rect.Y + 2, 0))
    End Sub

    <Fact>
    Public Sub Opening_the_forum_tab_shows_book_forums_catalogue_and_posts()
        ' u1 creates the only post; the window is then opened as u2.
        LogIn("u1", "张三")
        Post("牛顿第一定律怎么理解？")
        LogIn("u2", "李四")
        Dim main As New MainFormBeautiful()
        Try
            main.Show()
            ' Opening the forum tab should select the only book, show its title and its single
            ' post. DISCUSSMARK should be left at "0": one post is less than a page, so no next
            ' page remains.
            main.MyForumButton.PerformClick()
            Assert.Equal(Book, MainFormBeautiful.MydiscussBookId)
            Assert.Equal("物理", main.LabBookName.Text)
            Assert.Equal({"牛顿第一定律怎么理解？"}, Texts(main.MyDiscussLists))
            Assert.Equal("0", MainFormBeautiful.DISCUSSMARK)
        Finally
            main.Dispose()
        End Try
    End Sub

    <Fact>
    Public Sub Paging_marks_bring_the_next_page_when_scrolled_and_stop_at_zero()
        LogIn("u1", "张三")
        ' ForumPageSize + 2 posts: a full first page plus two posts left for the next page.
        For i = 1 To Mssvc.Server.ForumPageSize + 2
            Post("第" & i & "个问题的内容")
        Next
        ' A page request returns ForumPageSize posts and sets MainFormBeautiful.DISCUSSMARK to the
        ' id of the last post returned.
        Dim first = MssvcClient.GetPostList(False, Book, "", "", "", "", "")
        Assert.Equal(Mssvc.Server.ForumPageSize, first.Count)
        Assert.Equal(first.Last().DiscussListId, MainFormBeautiful.DISCUSSMARK)
        ' The reader's list keeps its own mark.
        Dim panel = Shown(New MyReadDiscuss())
        panel.AddDate(Book, "物理")
        ' The reader panel sets ReadForm.DISCUSSMARK, not the main window's mark.
        Assert.Equal(first.Last().DiscussListId, ReadForm.DISCUSSMARK)
        ' Posts come newest first, so the last post made, number ForumPageSize + 2, heads the
        ' list. The literal 12 matches that only for a page size of 10.
        Assert.Equal("第12个问题的内容", Texts(panel.MyDiscussList1).First())
        ' Scrolling to the maximum loads the next page: the two remaining posts arrive, the mark
        ' drops to "0", and the rows total ForumPageSize + 2.
        panel.MyDiscussList1.MyVScrollBar.Value = panel.MyDiscussList1.MyVScrollBar.Maximum
        Assert.Equal("0", ReadForm.DISCUSSMARK)
        Assert.Equal(Mssvc.Server.ForumPageSize + 2, CType(Field(panel.MyDiscussList1, "_postRows"), IList).Count)
        ' A second scroll to the end with the mark at "0"; the oldest post, number 1, stays last.
        panel.MyDiscussList1.MyVScrollBar.Value = panel.MyDiscussList1.MyVScrollBar.Maximum
        Assert.Equal("第1个问题的内容", Texts(panel.MyDiscussList1).Last())

        ' The main window's list filtered to a chapter appends only that chapter's next page, and a
        ' post's line break stays one CRLF.
        For i = 1 To Mssvc.Server.ForumPageSize + 1
            ' ForumPageSize + 1 posts filed under chapter c1. Every post except the first carries
            ' a bare LF line break.
            MssvcClient.SaveForum(New BookForum With {.BookId = Book, .ChapterId = "c1", .SectionId = "", .Content = "第一章第" & i & "个问题" & If(i > 1, vbLf & "第二行", ""), .ReplyToId = "", .InviteeIds = ""})
        Next
        Dim main As New MainFormBeautiful()
        Try
            main.Show()
            main.MyForumButton.PerformClick()
            ' The filter argument is the chapter id and title joined by a comma, as in
            ' forum_books.json.
            main.ChangeDiscussChapter(Nothing, "c1,第一章")
            ' Scrolling the filtered list appends only c1 posts: ForumPageSize + 1 rows and none
            ' of the earlier book-level posts. The newest post's LF comes back as a single CRLF,
            ' not a doubled CR.
            main.MyDiscussLists.MyVScrollBar.Value = main.MyDiscussLists.MyVScrollBar.Maximum
            ' Each row's post is read through its PostData property by reflection.
            Dim posts = CType(Field(main.MyDiscussLists, "_postRows"), IList).Cast(Of Object)().Select(Function(r) CType(r.GetType().GetProperty("PostData").GetValue(r), DiscussList).Content).ToList()
            Assert.Equal(Mssvc.Server.ForumPageSize + 1, posts.Count)
            Assert.Equal("第一章第1个问题", posts.Last())
            Assert.Equal("第一章第11个问题" & vbCrLf & "第二行", posts.First())
        Finally
            main.Dispose()
        End Try
        ' The reader's list opened again after its mine tab shows everyone's posts, as its all tab says.
        LogIn("u2", "李四")
        ' As u2, clicking the mine tab and then reopening the panel with AddDate and the c1 filter
        ' should still give a full page of u1's chapter posts. This means the mine filter does not
        ' carry over.
        Raise(panel.Lab_MinePost, "OnClick", EventArgs.Empty)
        panel.AddDate(Book, "物理")
        panel.ChangeDiscussChapter(Nothing, "c1,第一章")
        Assert.Equal(Mssvc.Server.ForumPageSize, CType(Field(panel.MyDiscussList1, "_postRows"), IList).Count)
    End Sub

    <Fact>
    Public Sub A_new_post_carries_its_picture_and_notifies_the_invitee()
        LogIn("u1", "张三")
        ' Shared state, set the way the main window's forum tab leaves it after the first test.
        MainFormBeautiful.MydiscussBookId = Book
        Dim picture = Path.Combine(dataDir, "board.png")
        ' A 40×30 PNG saved inside dataDir, so it is removed with the folder. Its bytes are later
        ' compared with the downloaded attachment.
        Using bmp As New Drawing.Bitmap(40, 30)
            bmp.Save(picture, Drawing.Imaging.ImageFormat.Png)
        End Using
        Dim editor = Shown(New MyDiscussSavePost())
        editor.AddBookDate(Book, "c1", "")
        ' The server returns invitee lists as JSON arrays, one per role. t1 is the only teacher in
        ' users.json.
        Dim teachers = Invitees.CreateFromJSONArrayString(MssvcClient.GetInviteeNames(Book, "teacher"))
        Assert.Equal("王老师", teachers.Single().NickName)
        ' The single classmate is the user who later receives the notice as u2.
        Dim classmates = Invitees.CreateFromJSONArrayString(MssvcClient.GetInviteeNames(Book, "classmate"))
        Assert.Equal("N", MainFormBeautiful.inviteeChangeFlag)
        ' Adds to the list GetSelectInvitees returns, instead of clicking in the picker;
        ' PictBox_OK then confirms the choice.
        CType(editor.MyDiscussInvitees1.GetSelectInvitees(), List(Of Invitees)).Add(classmates.Single())
        Raise(editor.PictBox_OK, "OnClick", EventArgs.Empty)
        ' Attaches the picture by adding its path to the private imagePath list, without a file
        ' dialog.
        CType(Field(editor, "imagePath"), List(Of String)).Add(picture)
        editor.TextBox1.Text = "大家看看这张受力图"
        Raise(editor.PictBox_Save, "OnClick", EventArgs.Empty)

        ' Single passes only if exactly one post is filed under c1.
        Dim saved = MssvcClient.GetPostList(False, Book, "c1", "", "", "", "").Single()
        Assert.Equal("大家看看这张受力图", saved.Content)
        Dim shot = saved.Attachments.Single()
        Using client As New WebClient()
            ' Byte-for-byte equality shows the upload stored the image unchanged.
            Assert.Equal(File.ReadAllBytes(picture), client.DownloadData(shot.ImageUrl))
        End Using
        ' The same id is listed twice, yet strUrl should hold one URL, the attachment's.
        Dim viewer As New FormPicture With {.imgId = shot.ImageId & "|" & shot.ImageId}
        Try
            viewer.Show()
            Assert.Equal(shot.ImageUrl, viewer.strUrl.Single())
        Finally
            viewer.Dispose()
        End Try
        LogIn("u2", "李四")
        ' The invitee u2 has one new message naming the poster and the post. Fetching the messages
        ' resets the count to "0".
        Assert.Equal("1", MssvcClient.GetNewMessageCount(Book))
        Dim notice = MssvcClient.GetNewMessage(Book).Single()
        Assert.Equal("张三", notice.ReplyUserNickName)
        Assert.Equal(saved.DiscussListId, notice.PostId)
        Assert.Equal("0", MssvcClient.GetNewMessageCount(Book))

        ' A chapter then a section files a post under the section alone, and an invitee confirmed and
        ' then deselected, or dropped by the picker's cancel, is not sent: in the main window's
        ' editor, then twice in the reader's.
        LogIn("u1", "张三")
        ' The editor starts with no chapter or section. Choosing chapter c1 and then section s1
        ' files the post under s1 alone. The invitee is added and confirmed, then cleared and
        ' confirmed again.
        editor.AddBookDate(Book, "", "")
        editor.SelectChapter(Nothing, "c1,第一章")
        editor.SelectSection(Nothing, "s1,1.1")
        Dim chosen = CType(editor.MyDiscussInvitees1.GetSelectInvitees(), List(Of Invitees))
        chosen.Add(classmates.Single())
        Raise(editor.PictBox_OK, "OnClick", EventArgs.Empty)
        chosen.Clear()
        Raise(editor.PictBox_OK, "OnClick", EventArgs.Empty)
        editor.TextBox1.Text = "这一节的受力怎么分析"
        Raise(editor.PictBox_Save, "OnClick", EventArgs.Empty)
        ' Set before the reader editor is created, as the reader window would leave it.
        ReadForm.discussBookId = Book
        Dim reader = Shown(New MyReadSavePost())
        Dim readerChosen = CType(reader.MyReadDiscussInvitees1.GetSelectInvitees(), List(Of Invitees))
        ' Two rounds. In the first, the invitee is confirmed and then cleared. In the second, it
        ' is confirmed and then the picker is cancelled. Neither round should send the invitee.
        For Each cancelled In {False, True}
            reader.AddBookDate(Book, "", "")
            reader.SelectChapter(Nothing, "c1,第一章")
            reader.SelectSection(Nothing, "s1,1.1")
            readerChosen.Add(classmates.Single())
            Raise(reader.PictBox_OK, "OnClick", EventArgs.Empty)
            If cancelled Then
                Raise(reader.PictBox_Cancel, "OnClick", EventArgs.Empty)
            Else
                readerChosen.Clear()
                Raise(reader.PictBox_OK, "OnClick", EventArgs.Empty)
            End If
            reader.TextBox1.Text = "阅读时想到的一个问题"
            Raise(reader.PictBox_Save, "OnClick", EventArgs.Empty)
        Next
        ' Three posts sit under s1: one from the main editor and two from the reader. The c1 query
        ' still returns only the picture post, so section posts are not also filed under their
        ' chapter.
        Assert.Equal(3, MssvcClient.GetPostList(False, Book, "", "s1", "", "", "").Count)
        Assert.Single(MssvcClient.GetPostList(False, Book, "c1", "", "", "", ""))
        LogIn("u2", "李四")
        ' None of the three section posts notified u2.
        Assert.Equal("0", MssvcClient.GetNewMessageCount(Book))
    End Sub

    <Fact>
    Public Sub Short_posts_are_refused_but_short_replies_are_not()
        LogIn("u1", "张三")
        ' A three-character topic is refused and returns Nothing, while a one-character reply to
        ' an existing topic is accepted.
        Assert.Null(Post("太短了"))
        Dim topic = Post("这一节的实验怎么做")
        Assert.NotNull(Post("好", topic.DiscussListId))
    End Sub

    <Fact>
    Public Sub The_replied_to_user_sees_the_notice_and_the_reply_lands_under_the_post()
        LogIn("u1", "张三")
        Dim older = Post("第一个话题的内容")
        Post("第二个话题的内容")
        Post("第一条回复", older.DiscussListId)
        LogIn("u2", "李四")
        Dim list = Shown(New MyDiscussList())
        list.AddRange(MssvcClient.GetPostList(False, Book, "", "", "", "", ""), 1, Book)
        ' The newer topic comes first, and the reply appears as a "nick：text" label directly under
        ' the topic it answers.
        Assert.Equal({"第二个话题的内容", "第一个话题的内容", "张三：第一条回复"}, Texts(list))
        ' 李四 answers the older topic from its footer; the reply goes after its run of replies.
        Dim hits = CType(Field(list, "positionXY"), Dictionary(Of Rectangle, String))
        ' Picks the older topic's reply footer by its exact hit-box string, which ends in that
        ' topic's id.
        Dim replyRect = hits.Where(Function(kv) kv.Value = "回复 张三：|" & older.DiscussListId).Single().Key
        Raise(list.DiscussPanel, "OnMouseUp", New MouseEventArgs(MouseButtons.Left, 1, replyRect.X + 2, replyRect.Y + 2, 0))
        Assert.True(list.Panel_MainFormReply.Visible)
        list.TextBox1.Text = "李四的看法"
        ' Raises KeyUp as typing would; after it, the send button is expected to be enabled.
        Raise(list.TextBox1, "OnKeyUp", New KeyEventArgs(Keys.A))
        Assert.True(list.PictureBox3.Enabled)
        Raise(list.PictureBox3, "OnClick", EventArgs.Empty)
        Assert.False(list.Panel_MainFormReply.Visible)
        ' Sending hides the reply panel and puts the new reply after the topic's existing replies.
        Assert.Equal({"第二个话题的内容", "第一个话题的内容", "张三：第一条回复", "李四：李四的看法"}, Texts(list))

        ' 张三 gets the notice bar, opens the notices, and likes the topic.
        LogIn("u1", "张三")
        Dim notices As List(Of MyDiscussNewMessage) = Nothing
        ' Captures the notice list the event passes when the notice button is clicked.
        AddHandler list.HaveNewMsgEvent, Sub(l) notices = l
        ' Reloading as u1, the author of the replied-to topic, brings up the notice bar with one
        ' message.
        list.AddRange(MssvcClient.GetPostList(False, Book, "", "", "", "", ""), 1, Book)
        list.DiscussPanel.Refresh()
        Assert.True(list.But_NewMsg.Visible)
        Assert.Equal("1条新消息", list.But_NewMsg.Text)
        list.But_NewMsg.PerformClick()
        Assert.Equal("李四的看法", notices.Single().ReplySummary)
        Assert.Equal("第一个话题的内容", notices.Single().Summary)
        ' Liking from the footer: afterwards the server reports a like count of "1", HaveLike
        ' "True" in the detail, and "1" from HaveLike.
        ClickFooter(list, "赞|" & older.DiscussListId)
        Dim liked = MssvcClient.GetPostDetial(older.DiscussListId).First()
        Assert.Equal("1", liked.LikeCount)
        Assert.Equal("True", liked.HaveLike)
        Assert.Equal("1", MssvcClient.HaveLike(older.DiscussListId))
    End Sub

    <Fact>
    Public Sub A_reply_to_a_reply_names_it_and_goes_right_after_it()
        LogIn("u1", "张三")
        Dim topic = Post("讨论一下声音的传播")
        Dim first = Post("需要介质", topic.DiscussListId)
        Post("真空不能传声", topic.DiscussListId)
        LogIn("u2", "李四")
        Dim panel = Shown(New MyReadDiscuss())
        panel.AddDate(Book, "物理")
        Dim list = panel.MyDiscussList1
        list.DiscussPanel.Refresh()
        ' Finds the visible label of the first reply and clicks it through OnClick, which opens
        ' the reader's reply panel.
        Dim label = list.DiscussPanel.Controls.OfType(Of LinkLabel)().Single(Function(l) l.Visible AndAlso l.Text = "张三：需要介质")
        label.GetType().GetMethod("OnClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(label, New Object() {EventArgs.Empty})
        Assert.True(list.Panel_ReadFormReply.Visible)
        list.TextBox2.Text = "固体也可以"
        Raise(list.PictureBox5, "OnClick", EventArgs.Empty)
        ' The answer goes right after the reply it answers and before the later reply. Its label
        ' names both the replier and the replied-to user.
        Assert.Equal({"讨论一下声音的传播", "张三：需要介质", "李四回复张三：固体也可以", "张三：真空不能传声"}, Texts(list))
        ' The newest detail row is the answer: it keeps the topic as ReplyPostId and the answered
        ' reply as ReplyCommentId.
        Dim saved = MssvcClient.GetPostDetial(topic.DiscussListId).Last()
        Assert.Equal(topic.DiscussListId, saved.ReplyPostId)
        Assert.Equal(first.DiscussListId, saved.ReplyCommentId)
    End Sub

    <Fact>
    Public Sub Deleting_a_post_removes_its_replies_and_only_the_author_may()
        LogIn("u1", "张三")
        Dim topic = Post("这个帖子会被删除")
        Dim keep = Post("这个帖子会留下来")
        LogIn("u2", "李四")
        Dim reply = Post("一条回复", topic.DiscussListId)
        ' A report needs a type and a reason; with both empty, it is refused.
        Assert.True(MssvcClient.PostReport(topic.DiscussListId, "OTHER ", "与课程无关"))
        Assert.False(MssvcClient.PostReport(topic.DiscussListId, "", ""))
        ' u2 is not the author, so the delete is refused.
        Assert.False(MssvcClient.DelPost(topic.DiscussListId))
        LogIn("u1", "张三")
        ' u1's one new message comes from u2's reply.
        Assert.Equal("1", MssvcClient.GetNewMessageCount(Book))
        ' Deleting the topic empties its detail, leaves only the kept post, and clears the notice.
        ' The reply cannot be deleted on its own afterwards.
        Assert.True(MssvcClient.DelPost(topic.DiscussListId))
        Assert.Empty(MssvcClient.GetPostDetial(topic.DiscussListId))
        Assert.Equal({keep.DiscussListId}, MssvcClient.GetPostList(False, Book, "", "", "", "", "").Select(Function(p) p.DiscussListId))
        Assert.Equal("0", MssvcClient.GetNewMessageCount(Book))
        Assert.False(MssvcClient.DelPost(reply.DiscussListId))
    End Sub
End Class
