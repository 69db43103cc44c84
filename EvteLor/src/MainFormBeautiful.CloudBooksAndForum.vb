' Fills the library panel with local and cloud books and drives the main form's per-book
' discussion forum. LoadCloudBook runs from a background worker. It merges the server's book list
' with the locally stored books, copies press and author onto matching local books, tags each
' book's cover type, and hands both lists to the local panel on the UI thread. The forum handlers
' share a current book id kept in MyForumButton.Tag, the chapterId and sectionId filters, and the
' isMineOrAll flag. Each list reload passes these to MssvcClient.GetPostList, so switching tab,
' chapter or section, or paging, keeps the same filter. LabelLoad resets the breadcrumb labels
' after each navigation.
Imports System.Collections.Generic
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports APlayer3Lib
Imports Awesomium.Core
Imports Awesomium.Windows.Forms
Imports ICSharpCode.SharpZipLib.Zip
Imports ICSharpCode.SharpZipLib.Core
Imports Microsoft.VisualBasic.PowerPacks
Imports [New].Agreement.Cryption
Imports [New].Agreement.Http
Imports [New].Others
Imports [New].Others.Functions
Imports [New].Others.UI
Imports Newtonsoft.Json
Imports OMCS
Imports OMCS.Passport
Imports BlackwoodTech.Utilities
Imports BlackwoodTech.AgentSentence
Imports System.Net.Sockets
Imports [New].BLL

Partial Public Class MainFormBeautiful
    Inherits System.Windows.Forms.Form

    Public Sub LoadCloudBook()
        ' Local books are reread on every call, even when a load is already running and the method
        ' returns straight away.
        localBooks = Book.ListLocal()
        ' The guard sits outside the Try, so this early return leaves the flag alone; only the
        ' call that set the flag clears it at the end.
        If isLoadingCloudData Then Return
        Try
            isLoadingCloudData = True
            ' The server list is fetched once and reused for the metadata match, the cover tagging
            ' and the rebuild of cloudBooks below.
            Dim books = MssvcClient.ListMyBooks
            If localBooks Is Nothing = False Then
                For i = 0 To localBooks.Count - 1
                    Dim tempbook = localBooks(i).Title
                    ' The scratch list is emptied for each local book so matches found for an
                    ' earlier title never carry over.
                    localBooksForCheck.Clear()
                    If Not localBooks(i).CoverImageURL = "" Then
                        'CoverSquareType：0/1/2/4/6  1代表旧版尺寸，2代表新版尺寸
                        If localBooks(i).CoverImageURL.Split("/")(localBooks(i).CoverImageURL.Split("/").Length - 1).Contains("-1") Then
                            localBooks(i).NewCoverImage = 2
                        Else
                            localBooks(i).NewCoverImage = 1
                        End If
                    Else
                        localBooks(i).NewCoverImage = 1
                    End If
                    Try
                        ' Matching is by exact title, and when several cloud books share a title
                        ' the first one supplies Press and Author. If books is Nothing, Where
                        ' throws, the inner Catch swallows it, and the local book keeps its
                        ' metadata.
                        Dim tempBooks = books.Where(Function(p) p.Title = tempbook)
                        For j = 0 To tempBooks.Count - 1 Step 1
                            localBooksForCheck.Add(tempBooks(j))
                        Next
                        If localBooksForCheck.Count > 0 Then
                            localBooks(i).Press = localBooksForCheck(0).Press
                            localBooks(i).Author = localBooksForCheck(0).Author
                            ' The local book is persisted only when a title match was found.
                            localBooks(i).SaveBook()
                        End If
                    Catch ex As Exception
                    End Try
                Next
            End If
            If books Is Nothing = False Then
                For i = 0 To books.Count - 1
                    If Not books(i).SquareImageUrl = "" Then
                        ' Same last-segment rule as for local covers. When the square image is the
                        ' newer kind, it also replaces CoverImageURL so the panel shows the square
                        ' image.
                        If books(i).SquareImageUrl.Split("/")(books(i).SquareImageUrl.Split("/").Length - 1).Contains("-1") Then
                            books(i).NewCoverImage = 2
                            books(i).CoverImageURL = books(i).SquareImageUrl
                        Else
                            books(i).NewCoverImage = 1
                        End If
                    Else
                        books(i).NewCoverImage = 1
                    End If
                Next
            End If

            ' Books still downloading are set aside before cloudBooks is cleared, so their
            ' in-progress objects can be put back after the rebuild.
            Dim tempCloudBooks As New List(Of Book)
            For Each booktemp In cloudBooks
                If booktemp.IsDownloading Then
                    tempCloudBooks.Add(booktemp)
                End If
            Next
            cloudBooks.Clear()
            ' Count is used as a Boolean here, so any nonzero count passes.
            If Not books Is Nothing AndAlso books.Count Then
                ' First pass: synchronizable books not present locally go to the front of the
                ' list. Contains relies on Book's equality.
                For Each b In books
                    If b.Synchronizable Then
                        If Not localBooks.Contains(b) Then
                            cloudBooks.Add(b)
                        End If
                    End If
                Next
                ' Second pass appends, in server order, the synchronizable books already stored
                ' locally (marked as synced) together with each non-synchronizable book (marked as
                ' not synced). For server order [B non-sync, C sync and local, A sync and not
                ' local] the result is A, B, C.
                For Each b In books
                    If b.Synchronizable Then
                        If localBooks.Contains(b) Then
                            b.HasSyncedToLocal = True
                            cloudBooks.Add(b)
                        End If
                    Else
                        b.HasSyncedToLocal = False
                        cloudBooks.Add(b)
                    End If
                Next
            End If
            For Each tempBooks In tempCloudBooks
                ' The probe Book carries only BookId, so a match depends on Book equality taking
                ' BookId into account. A downloading book that no longer appears in the server
                ' list is dropped.
                Dim index = cloudBooks.IndexOf(New Book With {.BookId = tempBooks.BookId})
                If index <> -1 Then
                    cloudBooks(index) = tempBooks
                End If
            Next
            ' LoadCloudBook runs on a background worker thread, so the panel refresh is marshalled
            ' to the UI thread through the panel's Invoke.
            _localPanel.Invoke(Sub()
                                   UpdateBook()
                               End Sub)

        Catch ex As Exception
            ' Any failure in the fetch or merge lands here with a network-error message.
            ' UpdateBook is then skipped, so the panel keeps its previous contents.
            MessageBox.Show("请求服务器失败，请稍后再试", "网络异常", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
        ' Reached after both success and the Catch, so a later call can load again.
        isLoadingCloudData = False
    End Sub

    Public Sub UpdateBook()
        ' The panel is emptied and refilled from both lists, so it reflects the latest localBooks
        ' and cloudBooks.
        _localPanel.ClearAllBooks()
        _localPanel.AddBooks(localBooks, cloudBooks)
    End Sub
    ''' <summary>
    ''' 加载一次本地的书籍数据，防止闪退的时候点击左侧Tab显示不出书籍
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub BackgroundWorker_LoadBooks_DoWork(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorker_LoadBooks.DoWork
        ' Runs the whole local and cloud load on the worker thread.
        LoadCloudBook()
    End Sub

    Private Sub MyForumButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyForumButton.Click
        ' Entering the forum tab starts with no chapter or section filter.
        chapterId = ""
        sectionId = ""
        Pan_Setting.Location = New Point(0, 99)
        Pan_Search.Visible = False
        ' The other tab buttons go back to grey text and normal icons, while the forum button
        ' takes the highlight colour and pressed icon.
        MyLocalButton.ForeColor = Color.FromArgb(68, 68, 68)
        MyLocalButton.Image = My.Resources.mac_48
        MyClassButton.ForeColor = Color.FromArgb(68, 68, 68)
        MyClassButton.Image = My.Resources.teach_class48
        MySettingButton.ForeColor = Color.FromArgb(68, 68, 68)
        MySettingButton.Image = My.Resources.setting
        MyForumButton.Image = My.Resources.Discussicon_press
        MyForumButton.ForeColor = Color.FromArgb(31, 113, 109)
        DiscussPanel.Select()
        Pan_Setting.Visible = True
        DiscussPanel.Visible = True
        ' Mono stacks the settings tiles, made while DiscussPanel was hidden, above it, and a
        ' BringToFront of the first child is a no-op there: send it back, then to the front.
        DiscussPanel.SendToBack()
        DiscussPanel.BringToFront()
        _discussNewMsg.Visible = False
        _discussSavePost.Visible = False
        _discussBookCatalog.Visible = False
        MyDiscussBookLists.Height = MyDiscussBookListPanel.Height - 120
        ' The forum book list is fetched again on every click of this tab.
        Dim mybooks = MssvcClient.GetBookListForum()
        If mybooks IsNot Nothing AndAlso mybooks.Count > 0 Then
            Dim tempData As New BookListForum
            Try
                ' Nested swap sort that puts the latest LastTime first. An entry with an empty
                ' LastTime is swapped with each later entry, so blanks sink behind dated ones. For
                ' [blank, early, late], i=0 gives [early, blank, late] and then [late, blank,
                ' early], and i=1 gives [late, early, blank].
                For i = 0 To mybooks.Count - 1
                    For j = (i + 1) To mybooks.Count - 1
                        If mybooks(i).LastTime <> "" Then
                            If mybooks(j).LastTime <> "" Then
                                If CDate(mybooks(i).LastTime) < CDate(mybooks(j).LastTime) Then
                                    tempData = mybooks(i)
                                    mybooks(i) = mybooks(j)
                                    mybooks(j) = tempData
                                End If
                            End If
                        Else
                            tempData = mybooks(i)
                            mybooks(i) = mybooks(j)
                            mybooks(j) = tempData
                        End If
                    Next
                Next
            Catch ex As Exception
            End Try

            ' The list is shown even if the sort stopped part-way because CDate could not parse a
            ' LastTime. The first entry, the newest after a full sort, becomes the current book.
            panelNoBooks.Visible = False
            MyDiscussBookLists.AddBooks(mybooks, mybooks(0).BookId)
            ' The current book id is stored as a string in MyForumButton.Tag, and each later forum
            ' handler reads it from there as the book filter.
            MyForumButton.Tag = mybooks(0).BookId.ToString
            MydiscussBookId = mybooks(0).BookId.ToString
            _discussBookCatalog.AddRange(MssvcClient.GetBookStructure(mybooks(0).BookId))
            LabBookName.Text = mybooks(0).BookName
            LabBookName.Tag = mybooks(0).BookName
            Call Chapter.AddRbTextForDiscuss(RichTextBoxBookName, mybooks(0).BookName, Color.Black)
            RichTextBoxBookName.Tag = mybooks(0).BookName
            MyDiscussBookLists.Tag = mybooks(0).BookId
            ' Mode 1 is passed for each fresh load of the list, while the paging handler passes 2.
            MyDiscussLists.AddRange(MssvcClient.GetPostList(False, mybooks(0).BookId, "", "", "", "", ""), 1, mybooks(0).BookId)
            Lab_AllDiscuss.ForeColor = Color.FromArgb(39, 187, 201)
            Lab_AllDiscussLine.Visible = True
            Lab_MyDiscussLine.Visible = False
            Lab_MyDiscuss.ForeColor = Color.Black
        Else
            ' With no forum books, an empty-state panel covers the list.
            panelNoBooks.Visible = True
            panelNoBooks.BringToFront()
        End If
        LabelLoad()
        MyDiscussLists.HideTextPanel()

    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Toggles the catalog panel. On closing, focus returns to the post list, which is
        ' repainted.
        If MyDiscussBookCatalogPanel.Visible = True Then
            _discussBookCatalog.Visible = False
            MyDiscussBookCatalogPanel.Visible = False
            MyDiscussLists.Focus()
            MyDiscussLists.RePaint()
        Else
            _discussBookCatalog.Visible = True
            MyDiscussBookCatalogPanel.Visible = True
            MyDiscussBookCatalogPanel.BringToFront()
            MyDiscussBookCatalogPanel.Focus()
        End If
    End Sub

    Public Sub ReadDiscussByBookId(ByVal sender As Object, ByVal b As BookListForum) Handles MyDiscussBookLists.ChangeDiscuss
        ' Choosing another book resets the view to that book's full post list in All mode with no
        ' chapter or section filter.
        MydiscussBookId = b.BookId
        MyForumButton.Tag = b.BookId
        _discussNewMsg.Visible = False
        _discussSavePost.Visible = False
        _discussBookCatalog.Visible = False
        MyDiscussBookCatalogPanel.Visible = False
        LabBookName.Text = b.BookName
        LabBookName.Tag = b.BookName
        Call Chapter.AddRbTextForDiscuss(RichTextBoxBookName, b.BookName, Color.Black)
        RichTextBoxBookName.Tag = b.BookName
        MyDiscussBookLists.Tag = b.BookId
        _discussBookCatalog.AddRange(MssvcClient.GetBookStructure(b.BookId))
        MyDiscussLists.AddRange(MssvcClient.GetPostList(False, b.BookId, "", "", "", "", ""), 1, b.BookId)
        isMineOrAll = False
        _discussBookCatalog.Visible = False
        MyDiscussBookCatalogPanel.Visible = False
        Lab_AllDiscuss.ForeColor = Color.FromArgb(39, 187, 201)
        Lab_AllDiscussLine.Visible = True
        Lab_MyDiscuss.ForeColor = Color.Black
        Lab_MyDiscussLine.Visible = False
        LabelLoad()
        MyDiscussLists.HideTextPanel()
        ' The filters are cleared after the list was loaded, which used empty filter arguments
        ' anyway, so later paging asks for the whole book.
        chapterId = ""
        sectionId = ""
    End Sub

    Public Sub ChangeDiscussChapter(ByVal sender As Object, ByVal b As String) Handles _discussBookCatalog.ClickChatperEvent
        _discussBookCatalog.Visible = False
        MyDiscussBookCatalogPanel.Visible = False
        PicBoxBookCatalog.Image = My.Resources.opened
        'b：Chapterid,chaptername
        If b.Split(",")(0) = MyForumButton.Tag Then
            LabBookName.Text = b.Split(",")(1)
            Call Chapter.AddRbTextForDiscuss(RichTextBoxBookName, b.Split(",")(1), Color.Black)
            chapterId = ""
            sectionId = ""
            If isMineOrAll = True Then
                MyDiscussLists.AddRange(MssvcClient.GetPostList(False, MyForumButton.Tag, "", "", "", "", "MINE"), 1, MyForumButton.Tag)
            Else
                MyDiscussLists.AddRange(MssvcClient.GetPostList(False, MyForumButton.Tag, "", "", "", "", ""), 1, MyForumButton.Tag)
            End If

        Else
            Dim bookIdAndNameArray = b.Split(",")
            LabBookName.Text = bookIdAndNameArray(1)
            Call Chapter.AddRbTextForDiscuss(RichTextBoxBookName, bookIdAndNameArray(1), Color.Black)
            ' Setting chapterId and clearing sectionId keeps the two filters exclusive, which the
            ' tab and paging handlers rely on.
            chapterId = bookIdAndNameArray(0)
            sectionId = ""
            If isMineOrAll = True Then
                MyDiscussLists.AddRange(MssvcClient.GetPostList(False, MyForumButton.Tag, bookIdAndNameArray(0), "", "", "", "MINE"), 1, MyForumButton.Tag)
            Else
                MyDiscussLists.AddRange(MssvcClient.GetPostList(False, MyForumButton.Tag, bookIdAndNameArray(0), "", "", "", ""), 1, MyForumButton.Tag)
            End If
        End If
        MyDiscussLists.HideTextPanel()
    End Sub

    Public Sub ChangeSections(ByVal sender As Object, ByVal b As String) Handles _discussBookCatalog.ClickSectionsEvent
        'b:Sectionid,sectionname
        _discussBookCatalog.Visible = False
        MyDiscussBookCatalogPanel.Visible = False
        PicBoxBookCatalog.Image = My.Resources.opened
        Dim bookIdAndNameArray = b.Split(",")
        LabBookName.Text = bookIdAndNameArray(1)
        Call Chapter.AddRbTextForDiscuss(RichTextBoxBookName, bookIdAndNameArray(1), Color.Black)
        chapterId = ""
        ' The mirror case of a chapter choice: sectionId is set and chapterId is cleared.
        sectionId = bookIdAndNameArray(0)
        If isMineOrAll = True Then
            MyDiscussLists.AddRange(MssvcClient.GetPostList(False, MyForumButton.Tag, "", bookIdAndNameArray(0), "", "", "MINE"), 1, MyForumButton.Tag)
        Else
            MyDiscussLists.AddRange(MssvcClient.GetPostList(False, MyForumButton.Tag, "", bookIdAndNameArray(0), "", "", ""), 1, MyForumButton.Tag)
        End If
        MyDiscussLists.HideTextPanel()
    End Sub

    Private Sub Lab_AllDiscuss_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Lab_AllDiscuss.Click
        isMineOrAll = False
        _discussBookCatalog.Visible = False
        PicBoxBookCatalog.Image = My.Resources.opened
        MyDiscussBookCatalogPanel.Visible = False
        Lab_AllDiscuss.ForeColor = Color.FromArgb(39, 187, 201)
        Lab_AllDiscussLine.Visible = True
        Lab_MyDiscuss.ForeColor = Color.Black
        Lab_MyDiscussLine.Visible = False
        ' Nothing reloads until a book has been chosen. chapterId is checked before sectionId,
        ' though the catalog handlers only ever set one of them.
        If MyForumButton.Tag Is Nothing = False AndAlso MyForumButton.Tag <> "" Then
            If chapterId <> "" Then
                MyDiscussLists.AddRange(MssvcClient.GetPostList(False, MyForumButton.Tag, chapterId, "", "", "", ""), 1, MyForumButton.Tag)
            ElseIf sectionId <> "" Then
                MyDiscussLists.AddRange(MssvcClient.GetPostList(False, MyForumButton.Tag, "", sectionId, "", "", ""), 1, MyForumButton.Tag)
            Else
                MyDiscussLists.AddRange(MssvcClient.GetPostList(False, MyForumButton.Tag, "", "", "", "", ""), 1, MyForumButton.Tag)
            End If
        End If
        MyDiscussLists.HideTextPanel()
    End Sub

    ''' <summary>
    ''' Raised by the list when it needs more posts. Both filters are passed as they stand, with
    ''' DISCUSSMARK in the fifth argument, and no request is made while DISCUSSMARK is "0".
    ''' </summary>
    Public Sub AddRePostDate() Handles MyDiscussLists.NeedGetMoreDate
        If isMineOrAll = True Then
            If DISCUSSMARK <> "0" Then
                MyDiscussLists.AddRange(MssvcClient.GetPostList(False, MyForumButton.Tag, chapterId, sectionId, DISCUSSMARK, "", "MINE"), 2, MyForumButton.Tag)
            End If
        Else
            If DISCUSSMARK <> "0" Then
                MyDiscussLists.AddRange(MssvcClient.GetPostList(False, MyForumButton.Tag, chapterId, sectionId, DISCUSSMARK, "", ""), 2, MyForumButton.Tag)
            End If
        End If
    End Sub

    Private Sub Lab_MyDiscuss_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Lab_MyDiscuss.Click
        ' Mine mode adds "MINE" as the last GetPostList argument and otherwise mirrors
        ' Lab_AllDiscuss_Click, including checking the chapter filter before the section filter.
        isMineOrAll = True
        _discussBookCatalog.Visible = False
        MyDiscussBookCatalogPanel.Visible = False
        PicBoxBookCatalog.Image = My.Resources.opened
        Lab_MyDiscuss.ForeColor = Color.FromArgb(39, 187, 201)
        Lab_MyDiscussLine.Visible = True
        Lab_AllDiscuss.ForeColor = Color.Black
        Lab_AllDiscussLine.Visible = False
        If MyForumButton.Tag Is Nothing = False AndAlso MyForumButton.Tag <> "" Then
            If chapterId <> "" Then
                MyDiscussLists.AddRange(MssvcClient.GetPostList(False, MyForumButton.Tag, chapterId, "", "", "", "MINE"), 1, MyForumButton.Tag)
            ElseIf sectionId <> "" Then
                MyDiscussLists.AddRange(MssvcClient.GetPostList(False, MyForumButton.Tag, "", sectionId, "", "", "MINE"), 1, MyForumButton.Tag)
            Else
                MyDiscussLists.AddRange(MssvcClient.GetPostList(False, MyForumButton.Tag, "", "", "", "", "MINE"), 1, MyForumButton.Tag)
            End If
        End If
        MyDiscussLists.HideTextPanel()
    End Sub

    Public Sub AfterSavePost(ByVal type As String) Handles _discussSavePost.backPostList
        ' Only a type of "1" reloads the list, in whichever mode was active and with the current
        ' filters. Any other value just restores the breadcrumb and repaints the existing list.
        If type = "1" Then
            If isMineOrAll = True Then
                isMineOrAll = True
                _discussBookCatalog.Visible = False
                MyDiscussBookCatalogPanel.Visible = False
                Lab_MyDiscuss.ForeColor = Color.FromArgb(39, 187, 201)
                Lab_MyDiscussLine.Visible = True
                Lab_AllDiscuss.ForeColor = Color.Black
                Lab_AllDiscussLine.Visible = False
                If MyForumButton.Tag Is Nothing = False AndAlso MyForumButton.Tag <> "" Then
                    If chapterId <> "" Then
                        MyDiscussLists.AddRange(MssvcClient.GetPostList(False, MyForumButton.Tag, chapterId, "", "", "", "MINE"), 1, MyForumButton.Tag)
                    ElseIf sectionId <> "" Then
                        MyDiscussLists.AddRange(MssvcClient.GetPostList(False, MyForumButton.Tag, "", sectionId, "", "", "MINE"), 1, MyForumButton.Tag)
                    Else
                        MyDiscussLists.AddRange(MssvcClient.GetPostList(False, MyForumButton.Tag, "", "", "", "", "MINE"), 1, MyForumButton.Tag)
                    End If
                End If
            Else
                isMineOrAll = False
                _discussBookCatalog.Visible = False
                MyDiscussBookCatalogPanel.Visible = False
                Lab_AllDiscuss.ForeColor = Color.FromArgb(39, 187, 201)
                Lab_AllDiscussLine.Visible = True
                Lab_MyDiscuss.ForeColor = Color.Black
                Lab_MyDiscussLine.Visible = False
                If MyForumButton.Tag Is Nothing = False AndAlso MyForumButton.Tag <> "" Then
                    If chapterId <> "" Then
                        MyDiscussLists.AddRange(MssvcClient.GetPostList(False, MyForumButton.Tag, chapterId, "", "", "", ""), 1, MyForumButton.Tag)
                    ElseIf sectionId <> "" Then
                        MyDiscussLists.AddRange(MssvcClient.GetPostList(False, MyForumButton.Tag, "", sectionId, "", "", ""), 1, MyForumButton.Tag)
                    Else
                        MyDiscussLists.AddRange(MssvcClient.GetPostList(False, MyForumButton.Tag, "", "", "", "", ""), 1, MyForumButton.Tag)
                    End If
                End If
            End If
        End If
        LabelLoad()
        MyDiscussLists.Focus()
        MyDiscussLists.RePaint()
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        ' LabelLoad resets first, then the breadcrumb grows to two steps, list then new post. The
        ' arrow and second label are each placed 3 pixels after the right edge of the element
        ' before them.
        LabelLoad()
        LabelFirst.Visible = True
        LabelFirst.ForeColor = Color.Black
        LabelFirst.Text = "讨论列表"
        PictureBoxFirst.Visible = True
        PictureBoxFirst.Location = New Point(LabelFirst.Location.X + LabelFirst.Width + 3, PictureBoxFirst.Location.Y)
        LabelSecond.Visible = True
        LabelSecond.Text = "发布讨论"
        LabelSecond.ForeColor = Color.FromArgb(39, 187, 201)
        LabelSecond.Location = New Point(PictureBoxFirst.Location.X + PictureBoxFirst.Width + 3, LabelSecond.Location.Y)
        LabelThird.Visible = False
        LabelThird.ForeColor = Color.Black
        PictureBoxSecond.Visible = False
        ' Placed 39 pixels down and sized to the remaining DiscussPanel height, so its bottom
        ' lines up with the panel's.
        _discussSavePost.Location = New Point(139, 39)
        _discussSavePost.Height = DiscussPanel.Height - 39
        _discussSavePost.Visible = True
        ' The editor receives the current book id and whichever chapter or section filter is
        ' active.
        _discussSavePost.AddBookDate(MyForumButton.Tag, chapterId, sectionId)
        _discussSavePost.BringToFront()
    End Sub

    ''' <summary>
    ''' Restores the breadcrumb to its single highlighted first step. It is called after list
    ''' navigation and before the new-post view extends the breadcrumb.
    ''' </summary>
    Public Sub LabelLoad()
        LabelFirst.Visible = True
        LabelFirst.ForeColor = Color.FromArgb(39, 187, 201)
        LabelFirst.Text = "讨论列表"
        LabelSecond.Visible = False
        LabelSecond.ForeColor = Color.Black
        LabelThird.Visible = False
        LabelThird.ForeColor = Color.Black
        PictureBoxFirst.Visible = False
        PictureBoxSecond.Visible = False
    End Sub
End Class
