''' <summary>
''' Builds and submits a discussion post for a book using two panels. PanelA holds the text box, the
''' catalog target and up to three image slots; PanelB holds invitee selection through
''' MyDiscussInvitees1. A host calls AddBookDate first to reset the form and fill the catalog, and
''' clicks in the embedded MyDiscussBookCatalog then set chapterId or sectionId. Image slot clicks
''' fill imagePath and invitee confirmation fills inviteesStr. The save handlers shrink large images
''' with ZipImage, upload them, copy the collected values into forum, call SaveForum, hide the
''' control and raise backPostList.
''' </summary>
Public Class MyDiscussSavePost

    ''' <summary>
    ''' Raised right after the control hides itself. The argument is "1" after a save and "2" after
    ''' a close or cancel, so the listener can tell the two apart.
    ''' </summary>
    Public Event backPostList(ByVal type As String)


    ''' <summary>
    ''' Catalog tree hosted inside PanelBCatalog; its click events feed SelectChapter and
    ''' SelectSection.
    ''' </summary>
    Dim WithEvents _booklist As New MyDiscussBookCatalog

    ''' <summary>
    ''' The selection handlers keep chapterId and sectionId mutually exclusive, because setting one
    ''' clears the other. Both values go into forum on save.
    ''' </summary>
    Dim chapterId As String = ""
    Dim sectionId As String = ""
    ''' <summary>
    ''' One instance is reused across saves, and each save handler overwrites the fields it sends
    ''' before calling SaveForum.
    ''' </summary>
    Dim forum As New BookForum

    ''' <summary>
    ''' Comma-joined InviteesId values of the confirmed invitees, for example ids a and b give
    ''' "a,b". It is empty when none are confirmed.
    ''' </summary>
    Dim inviteesStr As String = "" '被邀请人
    Dim classMatesList As New List(Of Invitees)
    Dim teachersList As New List(Of Invitees)
    Dim currentList As New List(Of Invitees)


    ''' <summary>
    ''' Source file for each image slot: index n belongs to PictureBox n and PicCancle n. ZipImage
    ''' may replace an entry with the path of a shrunken copy.
    ''' </summary>
    Dim imagePath As New List(Of String)
    ''' <summary>
    ''' Comma-joined ids returned by UploadImage, built during a save.
    ''' </summary>
    Dim imageId As String = ""


    Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        Panel2.Visible = True
    End Sub

    Public Sub New()

        ' 此调用是设计器所必需的。
        InitializeComponent()

        ' 在 InitializeComponent() 调用之后添加任何初始化。
        _booklist.Location = New Point(0, 0)
        ' The width leaves room for PanelBCatalog's vertical scroll bar, so AutoScroll can show it
        ' without covering the catalog's right edge.
        _booklist.Width = PanelBCatalog.Width - SystemInformation.VerticalScrollBarWidth
        _booklist.Height = PanelBCatalog.Height
        PanelBCatalog.AutoScroll = True
        _booklist.Select()
        PanelBCatalog.Controls.Add(_booklist)

    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Panel2.Visible = False
    End Sub

    ''' <summary>
    ''' Resets the whole form for a new post on bookId and preselects the target. A non-empty cid
    ''' wins over sId. The label shows the matching chapter or section title, or the book name when
    ''' nothing matches. The chapter or section id is stored even when no catalog entry matches it.
    ''' </summary>
    Public Sub AddBookDate(ByVal bookId As String, ByVal cid As String, ByVal sId As String)
        chapterId = ""
        sectionId = ""
        Dim bookList As List(Of BookCatalog) = MssvcClient.GetBookStructure(bookId)
        PanelB.Visible = False
        PanelA.Visible = True
        PanelA.Location = New Point(0, 0)
        _booklist.AddRange(bookList)
        PanelBCatalog.Visible = False

        ' Clears images and invitees left from an earlier post and hides all slots; only slot 0 is
        ' then shown again, as the add button.
        imagePath.Clear()
        imageId = ""
        inviteesStr = ""
        PicCancle0.Visible = False
        PicCancle1.Visible = False
        PicCancle2.Visible = False
        PictureBox0.Visible = False
        PictureBox0.Image = My.Resources.AddImage
        PictureBox1.Visible = False
        PictureBox1.Image = My.Resources.AddImage
        PictureBox2.Visible = False
        PictureBox2.Image = My.Resources.AddImage

        If imagePath.Count = 0 Then
            PictureBox0.Visible = True
            PictureBox0.Image = My.Resources.AddImage
        End If


        MyDiscussInvitees1.ClearDate()
        ' Grey placeholder text. TextBox1_Enter, TextBox1_Leave and PictBox_Save_Click all compare
        ' against this exact string, so the four places must stay in step.
        TextBox1.Text = "说出你的观点...（至少5个字）"
        TextBox1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(153, Byte), Integer), CType(CType(153, Byte), Integer), CType(CType(153, Byte), Integer))
        Lab_PeopleNumber.Text = "邀请参与讨论的人（0）"
        Lab_SelectedInvitees.Text = "已选0人"
        Label7.Text = "最多可选择9人"
        MyDiscussInvitees1.LookSelectInvitees()


        ' Returning on the first match leaves the label on that title. A null or empty list leaves
        ' the label text unchanged.
        If Not bookList Is Nothing AndAlso bookList.Count > 0 Then
            Lab_BookCatalog.Text = bookList(0).BookName
            Chapter.AddRbTextForDiscuss(RichTextBoxBookName, bookList(0).BookName, Color.FromArgb(115, 115, 115))
            If Not cid = "" Then
                chapterId = cid
                For Each catalog As BookCatalog In bookList
                    If catalog.ChapterId.ToString = cid Then
                        Lab_BookCatalog.Text = catalog.Title
                        Chapter.AddRbTextForDiscuss(RichTextBoxBookName, catalog.Title, Color.FromArgb(115, 115, 115))
                        Return
                    End If
                Next
            ElseIf Not sId = "" Then
                sectionId = sId
                For Each catalog As BookCatalog In bookList
                    If catalog.Sections.Count > 0 Then
                        For Each sec As Section In catalog.Sections
                            If sec.SectionId = sId Then
                                Lab_BookCatalog.Text = sec.Title
                                Chapter.AddRbTextForDiscuss(RichTextBoxBookName, sec.Title, Color.FromArgb(115, 115, 115))

                                Return
                            End If
                        Next
                    End If
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' The catalog sends "id,title", so the payload needs at least one comma. The first part
    ''' becomes chapterId and the second is shown in brackets. Choosing a chapter clears sectionId
    ''' and closes the catalog panel.
    ''' </summary>
    Public Sub SelectChapter(ByVal sender As Object, ByVal b As String) Handles _booklist.ClickChatperEvent
        PanelBCatalog.Visible = False
        Dim chapterArry() As String = b.Split(","c)
        chapterId = chapterArry(0)
        sectionId = ""
        Lab_BookCatalog.Text = "[" + chapterArry(1).ToString() + "]"
        Chapter.AddRbTextForDiscuss(RichTextBoxBookName, "[" + chapterArry(1).ToString() + "]", Color.FromArgb(115, 115, 115))
        PicBoxBookCatalog.Image = My.Resources.opened
    End Sub

    ''' <summary>
    ''' Mirror of SelectChapter for a section: it takes the same "id,title" payload, sets sectionId
    ''' and clears chapterId.
    ''' </summary>
    Public Sub SelectSection(ByVal sender As Object, ByVal b As String) Handles _booklist.ClickSectionsEvent
        PanelBCatalog.Visible = False
        Dim sectionArry() As String = b.Split(","c)
        sectionId = sectionArry(0)
        chapterId = ""
        Lab_BookCatalog.Text = "[" + sectionArry(1).ToString() + "]"
        Chapter.AddRbTextForDiscuss(RichTextBoxBookName, "[" + sectionArry(1).ToString() + "]", Color.FromArgb(115, 115, 115))
        PicBoxBookCatalog.Image = My.Resources.opened
    End Sub

    ''' <summary>
    ''' The control starts on the post panel, with invitee selection hidden.
    ''' </summary>
    Private Sub MyDiscussSavePost_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        PanelA.Visible = True
        PanelA.Location = New Point(0, 0)
        PanelB.Visible = False
    End Sub

    ''' <summary>
    ''' Button5 returns to PanelA; Button6 below opens PanelB. Each places the shown panel at the
    ''' origin.
    ''' </summary>
    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click

        PanelB.Visible = False
        PanelA.Visible = True
        PanelA.Location = New Point(0, 0)
    End Sub

    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click

        PanelB.Visible = True
        PanelB.Location = New Point(0, 0)
        PanelA.Visible = False

    End Sub

    ''' <summary>
    ''' Toggles the catalog. Both the panel and the list are brought to the front so they sit above
    ''' PanelA's other controls.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        If PanelBCatalog.Visible = True Then
            PanelBCatalog.Visible = False
        Else
            PanelBCatalog.Visible = True
            PanelBCatalog.BringToFront()
            _booklist.BringToFront()
        End If
    End Sub

    ''' <summary>
    ''' Closes without saving. Nothing is reset here; AddBookDate does that on the next open.
    ''' </summary>
    Private Sub Button2_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Me.Visible = False
        RaiseEvent backPostList("2")
    End Sub

    ''' <summary>
    ''' Highlights the teacher tab, hides the other tab markers and loads the teacher candidates for
    ''' the current book. An empty reply returns early and keeps the list as it was. A null parse
    ''' result shows an empty list instead.
    ''' </summary>
    Private Sub LabelINviteTeacher_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LabelINviteTeacher.Click, Panel7.Click
        Lab_SelectedInvitees.ForeColor = Color.Black
        Label1.Visible = False
        LabelINviteTeacher.ForeColor = Color.FromArgb(CType(CType(39, Byte), Integer), CType(CType(187, Byte), Integer), CType(CType(201, Byte), Integer))
        Label2.Visible = True
        LabelINviteClassmate.ForeColor = Color.Black
        Label3.Visible = False
        Dim obj = MssvcClient.GetInviteeNames(MainFormBeautiful.MydiscussBookId, "teacher")
        If obj = "" Then
            Return
        End If
        teachersList = Invitees.CreateFromJSONArrayString(obj)
        If teachersList Is Nothing Then
            MyDiscussInvitees1.AddRange(New List(Of Invitees), True)
        Else
            MyDiscussInvitees1.AddRange(teachersList, True)
        End If
        MyDiscussInvitees1.Focus()
    End Sub

    ''' <summary>
    ''' Same flow as the teacher tab, but with False as AddRange's second argument. PanelNextPage is
    ''' shown only when MainFormBeautiful.inviteeChangeFlag is "Y".
    ''' </summary>
    Private Sub LabelINviteClassmate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LabelINviteClassmate.Click, Panel8.Click
        Lab_SelectedInvitees.ForeColor = Color.Black
        Label1.Visible = False
        LabelINviteTeacher.ForeColor = Color.Black
        Label2.Visible = False
        LabelINviteClassmate.ForeColor = Color.FromArgb(CType(CType(39, Byte), Integer), CType(CType(187, Byte), Integer), CType(CType(201, Byte), Integer))
        Label3.Visible = True

        Dim obj = MssvcClient.GetInviteeNames(MainFormBeautiful.MydiscussBookId, "classmate")
        If obj = "" Then
            Return
        End If
        classMatesList = Invitees.CreateFromJSONArrayString(obj)

        If classMatesList Is Nothing Then
            MyDiscussInvitees1.AddRange(classMatesList, False)
        Else
            MyDiscussInvitees1.AddRange(classMatesList, False)
        End If

        If MainFormBeautiful.inviteeChangeFlag = "Y" Then
            PanelNextPage.Visible = True
            PanelNextPage.BringToFront()
        Else
            PanelNextPage.Visible = False
        End If

        MyDiscussInvitees1.Focus()
    End Sub
    Private Sub LabelNextPage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        classMatesList = MssvcClient.InviteClassmate(MainFormBeautiful.MydiscussBookId)
        If Not classMatesList Is Nothing Then
            MyDiscussInvitees1.AddRange(classMatesList, False)
        End If
    End Sub
    ''' <summary>
    ''' Shared by the three slots; the sender's Tag gives the slot number, 0 to 2. Picked files fill
    ''' slots starting at that number, so at most 3 - num files are accepted; for example, clicking
    ''' slot 1 allows two.
    ''' </summary>
    Private Sub PictureBox0_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PictureBox0.Click, PictureBox1.Click, PictureBox2.Click
        Dim num As Integer
        num = Convert.ToInt32(sender.tag)
        Dim openFile As New OpenFileDialog
        openFile.Filter = "图片|*.jpg;*.png"
        openFile.Multiselect = True
        If openFile.ShowDialog = Windows.Forms.DialogResult.OK Then
            Dim iLen As String() = openFile.FileNames
            If iLen.Length > 3 - num Then
                MessageBox.Show("最多只能选择3张图片", "提示")
                Return
            End If

            Dim H As Integer = 20
            For i As Integer = 0 To iLen.Length - 1
                Dim img As Image
                img = Image.FromFile(iLen(i))

                ' Appends when the slot is past the end of imagePath; otherwise it replaces that
                ' slot's file. Example: with one image stored, clicking slot 1 and picking two
                ' files adds both, filling slots 1 and 2.
                If num > imagePath.Count - 1 Then
                    imagePath.Add(iLen(i))
                Else
                    imagePath(num) = (iLen(i))
                End If


                ' Slots are found by control name inside Panel2, so the PictureBoxN and PicCancleN
                ' names must stay as they are.
                Dim picBox As PictureBox = Panel2.Controls("PictureBox" + num.ToString())
                Dim picCancle As PictureBox = Panel2.Controls("PicCancle" + num.ToString())
                picBox.Image = Image.FromFile(iLen(i))

                picCancle.Visible = True
                ' Advances to the next slot and reveals it as an add button. At slot 2 there is no
                ' next slot, so num stops there.
                If num < 2 Then
                    Dim picBox1 As PictureBox = Panel2.Controls("PictureBox" + (num + 1).ToString())
                    num += 1
                    picBox1.Visible = True

                End If


            Next
        End If
    End Sub

    Private Sub Button7_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button7.Click
        MssvcClient.InviteClassmate(MainFormBeautiful.MydiscussBookId)
    End Sub
    ''' <summary>
    ''' The invitee list passes the count as text, and the remaining allowance is 9 minus it; for
    ''' example, "3" shows 6 left. Non-numeric text makes Convert.ToInt32 throw.
    ''' </summary>
    Public Sub ChangeSelectedCount(ByVal count As String) Handles MyDiscussInvitees1.ChangSelectCount
        Lab_SelectedInvitees.Text = "已选择 " + count + " 人"
        Label7.Text = "最多可选择" + (9 - Convert.ToInt32(count)).ToString + "人"
    End Sub
    ''' <summary>
    ''' Switches to the selected-invitees tab, which is the same tab state PictBox_Invite_Click sets
    ''' on opening.
    ''' </summary>
    Private Sub Lab_SelectedInvitees_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Panel5.Click, Lab_SelectedInvitees.Click
        Lab_SelectedInvitees.ForeColor = Color.FromArgb(CType(CType(39, Byte), Integer), CType(CType(187, Byte), Integer), CType(CType(201, Byte), Integer))
        Label1.Visible = True
        LabelINviteTeacher.ForeColor = Color.Black
        Label2.Visible = False
        LabelINviteClassmate.ForeColor = Color.Black
        Label3.Visible = False

        MyDiscussInvitees1.LookSelectInvitees()
        MyDiscussInvitees1.Focus()
    End Sub

    ''' <summary>
    ''' Removes the image for the tag's slot and resets all three slots. The remaining images are
    ''' then redrawn from slot 0, so the list stays packed. Example: with three images, removing
    ''' slot 0 moves the others into slots 0 and 1 and shows slot 2 as the add button.
    ''' </summary>
    Private Sub PicCancle0_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PicCancle0.Click, PicCancle1.Click, PicCancle2.Click
        Dim num As Integer
        num = Convert.ToInt32(sender.tag)

        imagePath.RemoveAt(num)
        PicCancle0.Visible = False
        PicCancle1.Visible = False
        PicCancle2.Visible = False
        PictureBox0.Visible = False
        PictureBox0.Image = My.Resources.AddImage
        PictureBox1.Visible = False
        PictureBox1.Image = My.Resources.AddImage
        PictureBox2.Visible = False
        PictureBox2.Image = My.Resources.AddImage

        ' With nothing left, slot 0 alone shows as the add button.
        If imagePath.Count = 0 Then
            PictureBox0.Visible = True
            PictureBox0.Image = My.Resources.AddImage
        End If

        For i As Integer = 0 To imagePath.Count - 1
            Dim picBox As PictureBox = Panel2.Controls("PictureBox" + i.ToString())
            Dim picCancle As PictureBox = Panel2.Controls("PicCancle" + i.ToString())
            picBox.Image = Image.FromFile(imagePath(i))

            picBox.Visible = True
            picCancle.Visible = True

            ' The slot after the last image becomes the add button. After a third image there is
            ' no such slot, so none is shown.
            If i < 2 Then


                Dim picBox1 As PictureBox = Panel2.Controls("PictureBox" + (i + 1).ToString())
                picBox1.Image = My.Resources.AddImage
                picBox1.Visible = True
            End If


        Next

    End Sub

    ''' <summary>
    ''' Confirms invitees the same way as PictBox_OK_Click, but does not raise InviteeOk.
    ''' </summary>
    Private Sub Button4_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        PanelB.Visible = False
        PanelA.Visible = True
        PanelA.Location = New Point(0, 0)
        currentList = MyDiscussInvitees1.GetSelectInvitees()
        inviteesStr = ""
        If currentList.Count > 0 Then
            For i As Integer = 0 To currentList.Count - 1
                inviteesStr += currentList(i).InviteesId + ","
            Next
            ' Drops the trailing comma left by the loop.
            inviteesStr = inviteesStr.Substring(0, inviteesStr.Length - 1)
        End If
        Lab_PeopleNumber.Text = "邀请参与讨论的人（" + currentList.Count.ToString() + "）"

    End Sub
    ''' <summary>
    ''' Posts without the text checks of PictBox_Save_Click and sends the text exactly as typed.
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        ZipImage()
        If imagePath.Count > 0 Then
            For i As Integer = 0 To imagePath.Count - 1
                imageId = imageId + MssvcClient.UploadImage(imagePath(i)) + ","
            Next
            imageId = imageId.Substring(0, imageId.Length - 1)
        End If


        forum.AttachmentIds = imageId
        forum.BookId = MainFormBeautiful.MydiscussBookId
        forum.ChapterId = chapterId
        forum.SectionId = sectionId
        forum.InviteeIds = inviteesStr
        forum.Content = TextBox1.Text
        MssvcClient.SaveForum(forum)

        Me.Visible = False
        RaiseEvent backPostList("1")
    End Sub

    ''' <summary>
    ''' Any image whose larger side exceeds 1024 pixels is divided by (that side / 1024 + 0.01),
    ''' which keeps the aspect ratio and lands just under 1024. Example: 3000x2000 gives a scale of
    ''' 2.9396875 and a 1021x680 copy. The copy is saved under GM.dataPath with the original file
    ''' name and replaces the path in imagePath. An error on one file leaves that entry unchanged
    ''' and the loop moves on.
    ''' </summary>
    Public Sub ZipImage()
        For iLen As Integer = 0 To imagePath.Count - 1
            Try

                Dim imageSource As Image = Image.FromFile(imagePath.Item(iLen))
                Dim nameSplit As String() = imagePath(iLen).Split("\"c)
                Dim imageName As String = nameSplit.Last

                If imageSource.Width > 1024 Or imageSource.Height > 1024 Then
                    If imageSource.Width / 1024 > 1 Or imageSource.Height / 1024 > 1 Then
                        ' The larger ratio picks the side that sets the scale, so both sides end
                        ' within the limit.
                        If imageSource.Width / 1024 > imageSource.Height / 1024 Then
                            Dim zipScale As Double = imageSource.Width / 1024 + 0.01
                            Dim bmp As New Bitmap(imageSource, CInt(imageSource.Width / zipScale), CInt(imageSource.Height / zipScale))
                            Dim filePath As String = GM.dataPath + "\" + imageName
                            bmp.Save(filePath)
                            imagePath.Item(iLen) = filePath
                        Else
                            Dim zipScale As Double = imageSource.Height / 1024 + 0.01
                            Dim bmp As New Bitmap(imageSource, CInt(imageSource.Width / zipScale), CInt(imageSource.Height / zipScale))
                            Dim filePath As String = GM.dataPath + "\" + imageName
                            bmp.Save(filePath)
                            imagePath.Item(iLen) = filePath
                        End If
                    End If

                End If

            Catch ex As Exception

            End Try
        Next
    End Sub

    ''' <summary>
    ''' Rejects blank text, text shorter than five characters after trimming, or the untouched
    ''' placeholder, before anything is uploaded.
    ''' </summary>
    Private Sub PictBox_Save_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictBox_Save.Click
        If TextBox1.Text.Trim = "" Or TextBox1.Text.Trim.Length < 5 Or TextBox1.Text = "说出你的观点...（至少5个字）" Then
            MessageBox.Show("至少5个字", "提示")
            Return
        End If

        ' Images are shrunk first, so UploadImage receives the smaller copies.
        ZipImage()
        If imagePath.Count > 0 Then
            For i As Integer = 0 To imagePath.Count - 1
                imageId = imageId + MssvcClient.UploadImage(imagePath(i)) + ","
            Next
            imageId = imageId.Substring(0, imageId.Length - 1)
        End If


        forum.AttachmentIds = imageId
        forum.BookId = MainFormBeautiful.MydiscussBookId
        ' A chapter id equal to the book id is sent as empty.
        If chapterId = MainFormBeautiful.MydiscussBookId Then
            chapterId = ""
        End If
        forum.ChapterId = chapterId
        forum.SectionId = sectionId
        forum.InviteeIds = inviteesStr
        ' Trims the text and turns CRLF line breaks into LF before sending.
        forum.Content = TextBox1.Text.Trim().Replace(vbCrLf, vbLf)
        MssvcClient.SaveForum(forum)
        Me.Visible = False
        RaiseEvent backPostList("1")
    End Sub

    Private Sub PictBox_Close_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictBox_Close.Click
        Me.Visible = False
        RaiseEvent backPostList("2")
    End Sub

    ''' <summary>
    ''' Same toggle as Button1_Click, but it also swaps the icon. The opened image marks the hidden
    ''' state, matching what SelectChapter and SelectSection set.
    ''' </summary>
    Private Sub PicBoxBookCatalog_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PicBoxBookCatalog.Click
        If PanelBCatalog.Visible = True Then
            PicBoxBookCatalog.Image = My.Resources.opened
            PanelBCatalog.Visible = False
        Else
            PanelBCatalog.Visible = True
            PicBoxBookCatalog.Image = My.Resources.clossed
            PanelBCatalog.BringToFront()
            _booklist.BringToFront()
        End If
    End Sub

    ''' <summary>
    ''' InviteEvent and CancleInviteEvent tell the host that invitee selection opened or was
    ''' abandoned.
    ''' </summary>
    Public Event InviteEvent()
    Public Event CancleInviteEvent()
    ''' <summary>
    ''' Opens PanelB on the selected-invitees tab. It clears Panel10's hover colour set by
    ''' Panel10_MouseEnter and hides PanelNextPage until the classmate tab shows it.
    ''' </summary>
    Private Sub PictBox_Invite_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PictBox_Invite.Click, Lab_PeopleNumber.Click, Panel10.Click
        RaiseEvent InviteEvent()
        PanelB.Visible = True
        PanelB.Location = New Point(0, 0)
        PanelA.Visible = False

        Lab_SelectedInvitees.ForeColor = Color.FromArgb(CType(CType(39, Byte), Integer), CType(CType(187, Byte), Integer), CType(CType(201, Byte), Integer))
        Label1.Visible = True
        LabelINviteTeacher.ForeColor = Color.Black
        Label2.Visible = False
        LabelINviteClassmate.ForeColor = Color.Black
        Label3.Visible = False

        MyDiscussInvitees1.LookSelectInvitees()
        Panel10.BackColor = Color.White
        PanelNextPage.Visible = False


    End Sub

    Public Event InviteeOk()
    ''' <summary>
    ''' Collects the selected invitees into inviteesStr, shows their count on PanelA, then raises
    ''' InviteeOk.
    ''' </summary>
    Private Sub PictBox_OK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PictBox_OK.Click
        PanelB.Visible = False
        PanelA.Visible = True
        PanelA.Location = New Point(0, 0)
        currentList = MyDiscussInvitees1.GetSelectInvitees()
        inviteesStr = ""
        If currentList.Count > 0 Then
            For i As Integer = 0 To currentList.Count - 1
                inviteesStr += currentList(i).InviteesId + ","
            Next
            inviteesStr = inviteesStr.Substring(0, inviteesStr.Length - 1)
        End If
        Lab_PeopleNumber.Text = "邀请参与讨论的人（" + currentList.Count.ToString() + "）"
        RaiseEvent InviteeOk()
    End Sub
    ''' <summary>
    ''' Discards every selection by clearing the list control, inviteesStr and the count labels,
    ''' then returns to PanelA.
    ''' </summary>
    Private Sub PictBox_Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PictBox_Cancel.Click
        RaiseEvent CancleInviteEvent()
        PanelB.Visible = False
        PanelA.Visible = True
        PanelA.Location = New Point(0, 0)
        MyDiscussInvitees1.ClearDate()
        inviteesStr = ""
        Lab_PeopleNumber.Text = "邀请参与讨论的人（0）"
        Label7.Text = "最多可选择9人"
        Lab_SelectedInvitees.Text = "已选0人"
        MyDiscussInvitees1.LookSelectInvitees()

    End Sub

    ''' <summary>
    ''' Public version of the cancel path for the host; unlike PictBox_Cancel_Click it leaves Label7
    ''' as it is.
    ''' </summary>
    Public Sub HideInvtieNavigation()
        RaiseEvent CancleInviteEvent()
        PanelB.Visible = False
        PanelA.Visible = True
        PanelA.Location = New Point(0, 0)
        MyDiscussInvitees1.ClearDate()
        inviteesStr = ""
        Lab_PeopleNumber.Text = "邀请参与讨论的人（0）"
        Lab_SelectedInvitees.Text = "已选0人"
        MyDiscussInvitees1.LookSelectInvitees()
    End Sub

    ''' <summary>
    ''' Leaves invitee selection and closes the control with backPostList("2"). inviteesStr is left
    ''' as it is until AddBookDate clears it.
    ''' </summary>
    Public Sub HideSavePost()
        RaiseEvent CancleInviteEvent()
        PanelB.Visible = False
        PanelA.Visible = True
        PanelA.Location = New Point(0, 0)
        MyDiscussInvitees1.ClearDate()
        Lab_PeopleNumber.Text = "邀请参与讨论的人（0）"
        Lab_SelectedInvitees.Text = "已选0人"
        MyDiscussInvitees1.LookSelectInvitees()
        Me.Visible = False
        RaiseEvent backPostList("2")
    End Sub

    ''' <summary>
    ''' The close and cancel buttons share one image set, so hovering either one changes both.
    ''' </summary>
    Private Sub PictBox_Close_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictBox_Close.MouseEnter, PictBox_Cancel.MouseEnter
        PictBox_Close.Image = My.Resources.cancel_hover
        PictBox_Cancel.Image = My.Resources.cancel_hover
    End Sub

    Private Sub PictBox_Close_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictBox_Close.MouseLeave, PictBox_Cancel.MouseLeave
        PictBox_Close.Image = My.Resources.cancel
        PictBox_Cancel.Image = My.Resources.cancel
    End Sub

    Private Sub PictBox_Close_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictBox_Close.MouseClick, PictBox_Cancel.MouseClick
        PictBox_Close.Image = My.Resources.cancel_click
        PictBox_Cancel.Image = My.Resources.cancel_click
    End Sub
    Private Sub PictBox_Save_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictBox_Save.MouseEnter
        PictBox_Save.Image = My.Resources.Release_hover
    End Sub

    Private Sub PictBox_Save_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictBox_Save.MouseLeave
        PictBox_Save.Image = My.Resources.Release
    End Sub

    Private Sub PictBox_Save_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictBox_Save.MouseClick
        PictBox_Save.Image = My.Resources.Release_click
    End Sub

    Private Sub PictBox_OK_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictBox_OK.MouseEnter
        PictBox_OK.Image = My.Resources.confirm_hover
    End Sub

    Private Sub PictBox_OK_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictBox_OK.MouseLeave
        PictBox_OK.Image = My.Resources.confirm
    End Sub

    Private Sub PictBox_OK_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictBox_OK.MouseClick
        PictBox_OK.Image = My.Resources.confirm_click
    End Sub
    ''' <summary>
    ''' Removes the placeholder on focus, so typing starts in an empty box in black.
    ''' </summary>
    Private Sub TextBox1_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.Enter
        If TextBox1.Text = "说出你的观点...（至少5个字）" Then
            TextBox1.Text = ""
            TextBox1.ForeColor = Color.Black
        End If
    End Sub
    ''' <summary>
    ''' Restores the grey placeholder when the box is left empty.
    ''' </summary>
    Private Sub TextBox1_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.Leave
        If TextBox1.Text = "" Then
            TextBox1.Text = "说出你的观点...（至少5个字）"
            TextBox1.ForeColor = Color.FromArgb(CType(CType(153, Byte), Integer), CType(CType(153, Byte), Integer), CType(CType(153, Byte), Integer))
        End If
    End Sub


    Private Sub Panel10_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles Panel10.MouseEnter, Lab_PeopleNumber.MouseEnter, PictBox_Invite.MouseEnter
        Panel10.BackColor = Color.FromArgb(202, 205, 211)
    End Sub

    Private Sub Panel10_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Panel10.MouseLeave
        Panel10.BackColor = Color.White
    End Sub

    ''' <summary>
    ''' GetLineFromCharIndex at the end of the text is zero-based, so adding 1 gives the line count.
    ''' The scroll bar appears only beyond nine lines.
    ''' </summary>
    Private Sub TextBox1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox1.TextChanged
        Dim i As Integer = TextBox1.GetLineFromCharIndex(TextBox1.TextLength) + 1
        If i > 9 Then
            TextBox1.ScrollBars = ScrollBars.Vertical
        Else
            TextBox1.ScrollBars = ScrollBars.None
        End If
    End Sub

    ''' <summary>
    ''' Loads another batch of classmates into the list through the panel shown by the classmate
    ''' tab. A null result leaves the list unchanged.
    ''' </summary>
    Private Sub LabelNextPage_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LabelNextPage.Click
        classMatesList = MssvcClient.InviteClassmate(MainFormBeautiful.MydiscussBookId)
        If Not classMatesList Is Nothing Then
            MyDiscussInvitees1.AddRange(classMatesList, False)
        End If
    End Sub
End Class
