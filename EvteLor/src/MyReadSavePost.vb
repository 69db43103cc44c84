''' <summary>
''' Composes a discussion post for a book, switching between panel A (text, up to three images,
''' chosen chapter or section) and panel B (invitee picker), with only one shown at a time.
''' AddBookDate resets the form and fills the catalog control `_booklist` from `MssvcClient`.
''' Catalog clicks set either `chapterId` or `sectionId` and clear the other. Confirming the picker
''' turns the selection into the comma-joined `inviteesStr`. Saving shrinks large images with
''' `ZipImage`, uploads each image, copies all state into `forum`, sends it, hides the form and
''' raises `backPostList`.
''' </summary>
Public Class MyReadSavePost
#Region "事件委托"
    ''' <summary>
    ''' Raised with "1" after a post is saved and "2" when the form is closed without saving; in
    ''' both cases the form has already hidden itself.
    ''' </summary>
    Public Event backPostList(ByVal type As String)
#End Region
    Public bookid As String = "" '所属课程
    ''' <summary>
    ''' Declared `WithEvents` so `SelectChapter` and `SelectSection` can handle its click events;
    ''' the constructor places it inside `PanelBCatalog`.
    ''' </summary>
    Private WithEvents _booklist As New MyDiscussBookCatalog
    ''' <summary>
    ''' The catalog handlers set at most one of `chapterId` and `sectionId` and clear the other;
    ''' both are copied to `forum` on save.
    ''' </summary>
    Private chapterId As String = "" '所属章节
    Private sectionId As String = "" '所属章节
    ''' <summary>
    ''' One instance is reused for every save; each save overwrites the fields it sends.
    ''' </summary>
    Private forum As New BookForum
    ''' <summary>
    ''' Comma-joined `InviteesId` values, rebuilt when the picker is confirmed and cleared by cancel
    ''' or `AddBookDate`.
    ''' </summary>
    Private inviteesStr As String = "" '邀请人的id

    Private classMatesList As New List(Of Invitees) '邀请班课同学
    Private teachersList As New List(Of Invitees) '邀请班课教师
    ''' <summary>
    ''' Holds the selection last read from the picker by an OK click.
    ''' </summary>
    Private currentList As New List(Of Invitees)

    Private Sub Button7_Click(sender As System.Object, e As System.EventArgs)
        Panel2.Visible = True
    End Sub

    Public Sub New()

        ' 此调用是设计器所必需的。
        InitializeComponent()

        ' 在 InitializeComponent() 调用之后添加任何初始化。
        _booklist.Location = New Point(0, 0)
        ' The width leaves room for the vertical scroll bar that `AutoScroll` on the panel may
        ' show.
        _booklist.Width = PanelBCatalog.Width - SystemInformation.VerticalScrollBarWidth
        _booklist.Height = PanelBCatalog.Height
        PanelBCatalog.AutoScroll = True
        _booklist.Select()
        PanelBCatalog.Controls.Add(_booklist)
    End Sub

    Private Sub Button4_Click(sender As System.Object, e As System.EventArgs)
        Panel2.Visible = False
    End Sub

    Private Sub Button2_Click(sender As System.Object, e As System.EventArgs)

    End Sub
    ''' <summary>
    ''' Paths of attached images in slot order: entry i is shown in PictureBox{i}, so the list never
    ''' holds more than three. `ZipImage` may replace an entry with the path of a shrunk copy.
    ''' </summary>
    Private imagePath As New List(Of String)
    ''' <summary>
    ''' Built by appending each upload id plus a comma, then dropping the last comma.
    ''' </summary>
    Private imageId As String = ""
    ''' <summary>
    ''' Resets every input, then loads the catalog for `bookId`. A non-empty `cid` wins over `sId`:
    ''' `sId` is ignored even when no chapter matches `cid`. On the first matching chapter or
    ''' section the title is shown and the method returns. Without a match the label keeps the book
    ''' name.
    ''' </summary>
    Public Sub AddBookDate(ByVal bookId As String, ByVal cid As String, ByVal sId As String)
        Dim booklist = DirectCast(MssvcClient.GetBookStructure(bookId), List(Of BookCatalog))
        PanelB.Visible = False
        PanelA.Visible = True
        PanelA.Location = New Point(0, 0)
        _booklist.AddRange(booklist)
        PanelBCatalog.Visible = False

        ' All three image slots are hidden and reset to the add icon before the empty-list check
        ' re-shows slot 0.
        imagePath.Clear()
        imageId = ""
        PicCancle0.Visible = False
        PicCancle1.Visible = False
        PicCancle2.Visible = False


        inviteesStr = ""
        PictureBox0.Visible = False
        PictureBox0.Image = My.Resources.AddImage
        PictureBox1.Visible = False
        PictureBox1.Image = My.Resources.AddImage
        PictureBox2.Visible = False
        PictureBox2.Image = My.Resources.AddImage


        ' With the list just cleared, this leaves slot 0 as the only visible add button.
        If imagePath.Count = 0 Then
            PictureBox0.Visible = True
            PictureBox0.Image = My.Resources.AddImage
        End If


        chapterId = ""
        sectionId = ""
        MyReadDiscussInvitees1.ClearDate()
        Lab_PeopleNumber.Text = "邀请参与讨论的人（" & "0" & "）"
        Lab_SelectedInvitees.Text = "已选0人"
        MyReadDiscussInvitees1.LookSelectInvitees()
        Label7.Text = "最多可选择9人"
        ' Grey placeholder text. `TextBox1_Enter`, `TextBox1_Leave` and `PictBox_Save_Click`
        ' compare against this exact string, so all copies must match.
        TextBox1.Text = "说出你的观点...（至少5个字）"
        TextBox1.ForeColor = Color.FromArgb(153, 153, 153)
        ' The first catalog entry supplies the book name as the default label; a matching chapter
        ' or section title then overwrites it.
        If booklist IsNot Nothing AndAlso booklist.Count > 0 Then
            Lab_BookCatalog.Text = booklist.Item(0).BookName
            Chapter.AddRbTextForDiscuss(RichTextBoxBookName, booklist.Item(0).BookName, Color.FromArgb(115, 115, 115))
            If cid <> "" Then
                chapterId = cid
                For Each book As BookCatalog In booklist
                    ' `ChapterId` is compared as text because `cid` arrives as a string.
                    If book.ChapterId.ToString = cid Then
                        Lab_BookCatalog.Text = book.Title
                        Chapter.AddRbTextForDiscuss(RichTextBoxBookName, book.Title, Color.FromArgb(115, 115, 115))
                        Exit Sub
                    End If
                Next

                Return
            ElseIf sId <> "" Then
                sectionId = sId
                For Each book As BookCatalog In booklist
                    If book.Sections.Count > 0 Then
                        For Each sect As Section In book.Sections
                            If sect.SectionId = sId Then
                                Lab_BookCatalog.Text = sect.Title
                                Chapter.AddRbTextForDiscuss(RichTextBoxBookName, sect.Title, Color.FromArgb(115, 115, 115))
                                Exit Sub
                            End If
                        Next
                    End If
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' `b` is expected as "id,title": `tmp(0)` becomes the chapter id and `tmp(1)` the displayed
    ''' title. Without a comma `tmp(1)` raises `IndexOutOfRangeException`. A title with a comma
    ''' shows only its first part.
    ''' </summary>
    Public Sub SelectChapter(ByVal sender As Object, ByVal b As String) Handles _booklist.ClickChatperEvent
        PanelBCatalog.Visible = False
        Dim tmp() As String = b.Split(",")
        chapterId = tmp(0)
        sectionId = ""
        Lab_BookCatalog.Text = "[" & tmp(1).ToString & "]"
        Chapter.AddRbTextForDiscuss(RichTextBoxBookName, "[" & tmp(1).ToString & "]", Color.FromArgb(115, 115, 115))
        ' Closing the catalog resets the arrow icon to match the state `PicBoxBookCatalog_Click`
        ' expects.
        PicBoxBookCatalog.Image = My.Resources.opened
    End Sub
    ''' <summary>
    ''' Mirrors `SelectChapter` for sections: it sets `sectionId` and clears `chapterId`.
    ''' </summary>
    Public Sub SelectSection(ByVal sender As Object, ByVal b As String) Handles _booklist.ClickSectionsEvent
        PanelBCatalog.Visible = False
        Dim tmp() As String = b.Split(",")
        sectionId = tmp(0)
        chapterId = ""
        Lab_BookCatalog.Text = "[" & tmp(1).ToString & "]"
        Chapter.AddRbTextForDiscuss(RichTextBoxBookName, "[" & tmp(1).ToString & "]", Color.FromArgb(115, 115, 115))
        PicBoxBookCatalog.Image = My.Resources.opened
    End Sub

    ''' <summary>
    ''' Every load starts on the post panel with the invitee panel hidden.
    ''' </summary>
    Private Sub MyDiscussSavePost_Load(sender As System.Object, e As System.EventArgs) Handles Me.Load


        PanelA.Visible = True
        PanelA.Location = New Point(0, 0)
        PanelB.Visible = False

    End Sub

    Private Sub Button5_Click(sender As System.Object, e As System.EventArgs) Handles Button5.Click
        PanelB.Visible = False
        PanelA.Visible = True
        PanelA.Location = New Point(0, 0)
    End Sub

    Private Sub Button6_Click(sender As System.Object, e As System.EventArgs)
        PanelB.Visible = True
        PanelB.Location = New Point(0, 0)
        PanelA.Visible = False
    End Sub

    ''' <summary>
    ''' Toggles the catalog like `PicBoxBookCatalog_Click` does, but leaves the arrow icon
    ''' unchanged.
    ''' </summary>
    Private Sub Button1_Click(sender As System.Object, e As System.EventArgs) Handles Button1.Click
        If PanelBCatalog.Visible Then
            PanelBCatalog.Visible = False
        Else
            PanelBCatalog.Visible = True
            PanelBCatalog.BringToFront()
            _booklist.BringToFront()
        End If
    End Sub

    Private Sub Button2_Click_1(sender As System.Object, e As System.EventArgs)
        Me.Visible = False
        RaiseEvent backPostList("2")
    End Sub

    ''' <summary>
    ''' Highlights the teacher tab and loads teacher names for `bookid`. An empty reply returns
    ''' early and leaves the picker as it was. A reply that deserializes to `Nothing` clears the
    ''' picker with an empty list. `AddRange` gets `True` for teachers and `False` for classmates.
    ''' </summary>
    Private Sub LabelINviteTeacher_Click(sender As System.Object, e As System.EventArgs) Handles LabelINviteTeacher.Click, Panel7.Click
        Lab_SelectedInvitees.ForeColor = Color.Black
        Label1.Visible = False
        LabelINviteTeacher.ForeColor = Color.FromArgb(39, 187, 201)
        Label2.Visible = True
        LabelINviteClassmate.ForeColor = Color.Black
        Label3.Visible = False
        Dim a = MssvcClient.GetInviteeNames(bookid, "teacher")
        If a = "" Then
            Exit Sub
        End If
        teachersList = DirectCast(Invitees.CreateFromJSONArrayString(a), List(Of Invitees))
        If teachersList IsNot Nothing Then
            MyReadDiscussInvitees1.AddRange(teachersList, True)
        Else
            MyReadDiscussInvitees1.AddRange(New List(Of Invitees), True)
        End If
    End Sub

    Private Sub LabelINviteClassmate_Click(sender As System.Object, e As System.EventArgs) Handles LabelINviteClassmate.Click, Panel8.Click
        Lab_SelectedInvitees.ForeColor = Color.Black
        Label1.Visible = False
        LabelINviteTeacher.ForeColor = Color.Black
        Label2.Visible = False
        LabelINviteClassmate.ForeColor = Color.FromArgb(39, 187, 201)
        Label3.Visible = True
        ' Same flow as the teacher tab, with the "classmate" type and the classmate list.
        Dim a = MssvcClient.GetInviteeNames(bookid, "classmate")
        If a = "" Then
            Exit Sub
        End If
        classMatesList = DirectCast(Invitees.CreateFromJSONArrayString(a), List(Of Invitees))
        If classMatesList IsNot Nothing Then
            MyReadDiscussInvitees1.AddRange(classMatesList, False)
        Else
            MyReadDiscussInvitees1.AddRange(New List(Of Invitees), False)
        End If
        ' The "change batch" panel appears only when `MainFormBeautiful.inviteeChangeFlag` is "Y".
        If MainFormBeautiful.inviteeChangeFlag = "Y" Then
            PanelNextPage.Visible = True
            PanelNextPage.BringToFront()
        Else
            PanelNextPage.Visible = False
        End If
    End Sub

    Private Sub LabelNextPage_Click(sender As System.Object, e As System.EventArgs) Handles LabelNextPage.Click
        '换一批
        classMatesList = DirectCast(MssvcClient.InviteClassmate(bookid), List(Of Invitees))
        If classMatesList IsNot Nothing Then
            MyReadDiscussInvitees1.AddRange(classMatesList, False)
        End If
    End Sub


    ''' <summary>
    ''' Each slot's `Tag` holds its index 0–2. The check `p.Length &gt; 3 - ta` caps the total at
    ''' three. For example, clicking slot 1 allows at most two files, which fill slots 1 and 2.
    ''' </summary>
    Private Sub PictureBox0_Click(sender As System.Object, e As System.EventArgs) Handles PictureBox2.Click, PictureBox1.Click, _
        PictureBox0.Click 'AddImage

        ' `sender.tag` is late-bound, which relies on `Option Strict Off`.
        Dim ta As Integer = Convert.ToInt32(sender.tag)
        Dim o As New OpenFileDialog
        o.Filter = "图片|*.jpg;*.png"
        o.Multiselect = True
        If o.ShowDialog = DialogResult.OK Then
            Dim p() As String = o.FileNames
            If p.Length > 3 - ta Then
                MessageBox.Show("最多只能选择3张图片！", "提示")
                Exit Sub
            End If
            Dim lef As Integer = 20
            For i As Integer = 0 To p.Length - 1
                Dim image As Image = System.Drawing.Image.FromFile(p(i))
                Dim a1 As Boolean = image.Width > 1024 Or image.Height > 1024
                ' A slot past the end of the list appends a path. Clicking a slot that already
                ' holds an image replaces that path in place.
                If ta > imagePath.Count - 1 Then
                    imagePath.Add(p(i))
                Else
                    imagePath.Item(ta) = p(i)
                End If
                ' Controls are found by name in `Panel2.Controls`. The three PictureBox and
                ' PicCancle controls must therefore be direct children of `Panel2` named with
                ' suffixes 0 to 2.
                Dim ab1 As PictureBox = Panel2.Controls.Item("PictureBox" & ta.ToString)
                Dim ac1 As PictureBox = Panel2.Controls.Item("PicCancle" & ta.ToString)
                ab1.Image = System.Drawing.Image.FromFile(p(i))
                ac1.Visible = True
                ' After filling slot `ta`, the next slot is shown as an add button and `ta`
                ' advances. Slot 2 has no successor, so `ta` stops there.
                If ta < 2 Then
                    Dim ab12 As PictureBox = Panel2.Controls.Item("PictureBox" & (ta + 1).ToString)
                    ta = ta + 1
                    ab12.Visible = True
                End If
            Next

        End If

    End Sub

    Private Sub Button7_Click_1(sender As System.Object, e As System.EventArgs) Handles Button7.Click
        MssvcClient.InviteClassmate(bookid)
    End Sub

    ''' <summary>
    ''' `count` comes from the picker as text; a non-numeric value makes `Convert.ToInt32` throw.
    ''' For example, "3" shows three selected and six remaining out of nine.
    ''' </summary>
    Public Sub ChangeSelectedCount(ByVal count As String) Handles MyReadDiscussInvitees1.ChangSelectCount
        Lab_SelectedInvitees.Text = "已选择 " & count & " 人"
        Label7.Text = "最多可选择" & (9 - Convert.ToInt32(count)).ToString & "人"
    End Sub

    ''' <summary>
    ''' Switches the picker to the already-selected list and highlights that tab.
    ''' </summary>
    Private Sub Lab_SelectedInvitees_Click(sender As System.Object, e As System.EventArgs) Handles Lab_SelectedInvitees.Click, Panel5.Click
        MyReadDiscussInvitees1.LookSelectInvitees()
        Lab_SelectedInvitees.ForeColor = Color.FromArgb(39, 187, 201)
        Label1.Visible = True
        LabelINviteTeacher.ForeColor = Color.Black
        Label2.Visible = False
        LabelINviteClassmate.ForeColor = Color.Black
        Label3.Visible = False
    End Sub


    ''' <summary>
    ''' Removes the slot given by the `Tag` index, hides every slot, then redraws from `imagePath`
    ''' so later images shift down. For example, removing slot 0 from [a, b] leaves b in slot 0 and
    ''' an add button in slot 1.
    ''' </summary>
    Private Sub PicCancle0_Click(sender As System.Object, e As System.EventArgs) Handles PicCancle1.Click, PicCancle2.Click, PicCancle0.Click 'Cancle X

        Dim ta As Integer = Convert.ToInt32(sender.tag)
        imagePath.RemoveAt(ta)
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
        ' Each remaining image is reloaded from disk. The slot after it becomes the add button
        ' unless it is the third slot.
        For i As Integer = 0 To imagePath.Count - 1
            Dim ab1 As PictureBox = Panel2.Controls.Item("PictureBox" & i.ToString)
            Dim ac1 As PictureBox = Panel2.Controls.Item("PicCancle" & i.ToString)
            ab1.Image = System.Drawing.Image.FromFile(imagePath(i))
            ab1.Visible = True
            ac1.Visible = True
            If i < 2 Then
                Dim ab12 As PictureBox = Panel2.Controls.Item("PictureBox" & (i + 1).ToString)
                ab12.Image = My.Resources.AddImage
                ab12.Visible = True
            End If
        Next


    End Sub

    ''' <summary>
    ''' Performs the same confirmation as `PictBox_OK_Click`: it returns to panel A and rebuilds
    ''' `inviteesStr` and the count label from the picker's selection.
    ''' </summary>
    Private Sub Button4_Click_1(sender As System.Object, e As System.EventArgs) Handles Button4.Click
        PanelB.Visible = False
        PanelA.Visible = True
        PanelA.Location = New Point(0, 0)
        currentList = MyReadDiscussInvitees1.GetSelectInvitees()
        inviteesStr = ""
        If currentList.Count > 0 Then
            For i As Integer = 0 To currentList.Count - 1
                inviteesStr = inviteesStr + currentList(i).InviteesId & ","
            Next
            ' Drops the trailing comma, so ids 7 and 9 give "7,9". An empty selection leaves an
            ' empty string.
            inviteesStr = inviteesStr.Substring(0, inviteesStr.Length - 1)
        End If
        Lab_PeopleNumber.Text = "邀请参与讨论的人（" & currentList.Count.ToString & "）"
    End Sub

    ''' <summary>
    ''' Runs the same shrink, upload and save sequence as `PictBox_Save_Click`. It skips the length
    ''' check and trimming, and neither hides the form nor raises an event.
    ''' </summary>
    Private Sub Button3_Click(sender As System.Object, e As System.EventArgs) '保存讨论
        ZipImage()

        If imagePath.Count > 0 Then
            For i As Integer = 0 To imagePath.Count - 1
                ' Each upload id is appended to the current value of `imageId`, followed by a
                ' comma.
                imageId = imageId + MssvcClient.UploadImage(imagePath(i)) + ","
            Next
            imageId = imageId.Substring(0, imageId.Length - 1)
        End If
        forum.AttachmentIds = imageId
        forum.BookId = ReadForm.discussBookId
        forum.ChapterId = chapterId
        forum.SectionId = sectionId
        forum.InviteeIds = inviteesStr
        forum.Content = TextBox1.Text
        MssvcClient.SaveForum(forum)
    End Sub

    '压缩图片，规定大小为1024*1024以下。
    Public Sub ZipImage() '压缩图片，规定大小为1024*1024以下。
        ' Shrinks each image whose width or height exceeds 1024. Both sides are divided by (longer
        ' side / 1024) + 0.01. For example, 2048×1024 gives a divisor of 2.01 and about 1019×509.
        ' The copy is saved under `GM.dataPath` with the same file name and replaces the list
        ' entry. Any exception skips that image and keeps its original path.
        For i As Integer = 0 To imagePath.Count - 1
            Try
                Dim img As Image = Image.FromFile(imagePath(i))
                Dim name As String = imagePath(i).Split("\").Last
                If img.Width > 1024 Or img.Height > 1024 Then
                    If img.Width / 1024 > 1 Or img.Height / 1024 > 1 Then
                        If img.Width / 1024 > img.Height / 1024 Then
                            Dim times As Double = (img.Width / 1024) + 0.01
                            ' The `Double` sizes are converted to `Integer` by rounding, which
                            ' relies on `Option Strict Off`.
                            Dim pic As New Bitmap(img, (img.Width / times), img.Height / times)
                            Dim newname As String = GM.dataPath & "\" & name
                            pic.Save(newname)
                            imagePath(i) = newname
                        Else
                            Dim times As Double = (img.Height / 1024) + 0.01
                            Dim pic As New Bitmap(img, (img.Width / times), img.Height / times)
                            Dim newname As String = GM.dataPath & "\" & name
                            pic.Save(newname)
                            imagePath(i) = newname
                        End If

                    End If
                End If
            Catch ex As Exception

            End Try


        Next
    End Sub

    Public Event InviteEvent()
    Public Event CancleInviteEvent()
    ''' <summary>
    ''' Raises `InviteEvent`, then opens panel B on the selected-invitees tab with the change-batch
    ''' panel hidden. Panel10 is reset to white because the hover colour would otherwise remain.
    ''' </summary>
    Private Sub PictBox_Invite_Click(sender As System.Object, e As System.EventArgs) Handles PictBox_Invite.Click, Panel10.Click, Lab_PeopleNumber.Click
        RaiseEvent InviteEvent()
        PanelB.Visible = True
        PanelB.Location = New Point(0, 0)
        PanelA.Visible = False
        Lab_SelectedInvitees.ForeColor = Color.FromArgb(39, 187, 201)
        Label1.Visible = True
        LabelINviteTeacher.ForeColor = Color.Black
        Label2.Visible = False
        LabelINviteClassmate.ForeColor = Color.Black
        Label3.Visible = False
        MyReadDiscussInvitees1.LookSelectInvitees()
        Panel10.BackColor = Color.White
        PanelNextPage.Visible = False
    End Sub

    Private Sub PictBox_Save_Click(sender As System.Object, e As System.EventArgs) Handles PictBox_Save.Click
        ' Rejects text whose trimmed length is under five, as well as the untouched placeholder,
        ' before any upload happens.
        If TextBox1.Text.Trim = "" Or TextBox1.Text.Trim.Length < 5 Or TextBox1.Text = "说出你的观点...（至少5个字）" Then
            MessageBox.Show("至少5个字", "提示")
            Exit Sub
        End If

        ' Images are shrunk before upload, so `imagePath` may point at the copies under
        ' `GM.dataPath`.
        ZipImage()
        If imagePath.Count > 0 Then
            For i As Integer = 0 To imagePath.Count - 1
                imageId = imageId + MssvcClient.UploadImage(imagePath(i)) + ","
            Next
            imageId = imageId.Substring(0, imageId.Length - 1)
        End If
        forum.AttachmentIds = imageId
        forum.BookId = ReadForm.discussBookId
        forum.ChapterId = chapterId
        forum.SectionId = sectionId
        forum.InviteeIds = inviteesStr

        ' The content is trimmed and Windows line breaks become single LF characters before
        ' saving.
        forum.Content = TextBox1.Text.Trim.Replace(vbCrLf, vbLf)
        MssvcClient.SaveForum(forum)
        Me.Visible = False
        RaiseEvent backPostList("1")
    End Sub

    Private Sub PictBox_Close_Click(sender As System.Object, e As System.EventArgs) Handles PictBox_Close.Click
        Me.Visible = False
        RaiseEvent backPostList("2")
    End Sub

    Private Sub PictBox_OK_Click(sender As System.Object, e As System.EventArgs) Handles PictBox_OK.Click
        PanelB.Visible = False
        PanelA.Visible = True
        PanelA.Location = New Point(0, 0)

        currentList = MyReadDiscussInvitees1.GetSelectInvitees()
        inviteesStr = ""
        If currentList.Count > 0 Then
            For i As Integer = 0 To currentList.Count - 1
                inviteesStr = inviteesStr + currentList(i).InviteesId & ","
            Next
            inviteesStr = inviteesStr.Substring(0, inviteesStr.Length - 1)
        End If
        Lab_PeopleNumber.Text = "邀请参与讨论的人（" & currentList.Count.ToString & "）"
    End Sub

    ''' <summary>
    ''' Discards the picker's selection and raises `CancleInviteEvent`. It resets the counters to
    ''' zero and the limit to nine, matching the state `AddBookDate` sets.
    ''' </summary>
    Private Sub PictBox_Cancel_Click(sender As System.Object, e As System.EventArgs) Handles PictBox_Cancel.Click
        PanelB.Visible = False
        PanelA.Visible = True
        PanelA.Location = New Point(0, 0)
        currentList.Clear()
        inviteesStr = ""
        MyReadDiscussInvitees1.ClearDate()
        RaiseEvent CancleInviteEvent()
        Lab_PeopleNumber.Text = "邀请参与讨论的人（0）"
        Lab_SelectedInvitees.Text = "已选0人"
        Label7.Text = "最多可选择9人"
        MyReadDiscussInvitees1.LookSelectInvitees()
    End Sub

    ''' <summary>
    ''' Toggles the catalog: the "opened" icon shows while it is hidden and "clossed" while it is
    ''' shown. Both the panel and `_booklist` are brought to the front so nothing covers them.
    ''' </summary>
    Private Sub PicBoxBookCatalog_Click(sender As System.Object, e As System.EventArgs) Handles PicBoxBookCatalog.Click
        If PanelBCatalog.Visible Then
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
    ''' Close and Cancel share one set of hover, normal and click images, so both change together
    ''' whichever one the mouse is on.
    ''' </summary>
    Private Sub PictBox_Close_MouseEnter(sender As System.Object, e As System.EventArgs) Handles PictBox_Close.MouseEnter, PictBox_Cancel.MouseEnter
        PictBox_Close.Image = My.Resources.cancel_hover
        PictBox_Cancel.Image = My.Resources.cancel_hover
    End Sub

    Private Sub PictBox_Close_MouseLeave(sender As System.Object, e As System.EventArgs) Handles PictBox_Close.MouseLeave, PictBox_Cancel.MouseLeave
        PictBox_Close.Image = My.Resources.cancel
        PictBox_Cancel.Image = My.Resources.cancel
    End Sub

    Private Sub PictBox_Close_MouseClick(sender As System.Object, e As System.Windows.Forms.MouseEventArgs) Handles PictBox_Close.MouseClick, PictBox_Cancel.MouseClick
        PictBox_Close.Image = My.Resources.cancel_click
        PictBox_Cancel.Image = My.Resources.cancel_click
    End Sub

    Private Sub PictBox_Save_MouseEnter(sender As System.Object, e As System.EventArgs) Handles PictBox_Save.MouseEnter
        PictBox_Save.Image = My.Resources.Release_hover
    End Sub

    Private Sub PictBox_Save_MouseLeave(sender As System.Object, e As System.EventArgs) Handles PictBox_Save.MouseLeave
        PictBox_Save.Image = My.Resources.Release
    End Sub

    Private Sub PictBox_Save_MouseClick(sender As System.Object, e As System.Windows.Forms.MouseEventArgs) Handles PictBox_Save.MouseClick
        PictBox_Save.Image = My.Resources.Release_click
    End Sub

    Private Sub PictBox_OK_MouseEnter(sender As System.Object, e As System.EventArgs) Handles PictBox_OK.MouseEnter
        PictBox_OK.Image = My.Resources.confirm_hover
    End Sub

    Private Sub PictBox_OK_MouseLeave(sender As System.Object, e As System.EventArgs) Handles PictBox_OK.MouseLeave
        PictBox_OK.Image = My.Resources.confirm
    End Sub

    Private Sub PictBox_OK_MouseClick(sender As System.Object, e As System.Windows.Forms.MouseEventArgs) Handles PictBox_OK.MouseClick
        PictBox_OK.Image = My.Resources.confirm_click
    End Sub

    ''' <summary>
    ''' Clears the placeholder and switches to black text on first focus; `TextBox1_Leave` restores
    ''' the placeholder if the box is left empty.
    ''' </summary>
    Private Sub TextBox1_Enter(sender As System.Object, e As System.EventArgs) Handles TextBox1.Enter
        If TextBox1.Text = "说出你的观点...（至少5个字）" Then
            TextBox1.Text = ""
            TextBox1.ForeColor = Color.Black
        End If
    End Sub

    Private Sub TextBox1_Leave(sender As System.Object, e As System.EventArgs) Handles TextBox1.Leave
        If TextBox1.Text = "" Then
            TextBox1.Text = "说出你的观点...（至少5个字）"
            TextBox1.ForeColor = Color.FromArgb(153, 153, 153)
        End If
    End Sub

    ''' <summary>
    ''' The hover colour is applied from three controls but removed only by Panel10's `MouseLeave`.
    ''' </summary>
    Private Sub Panel10_MouseEnter(sender As System.Object, e As System.EventArgs) Handles Panel10.MouseEnter, Lab_PeopleNumber.MouseEnter, PictBox_Invite.MouseEnter
        Panel10.BackColor = Color.FromArgb(202, 205, 211)
    End Sub

    Private Sub Panel10_MouseLeave(sender As System.Object, e As System.EventArgs) Handles Panel10.MouseLeave
        Panel10.BackColor = Color.FromArgb(247, 250, 252)
    End Sub

    Private Sub TextBox1_TextChanged(sender As System.Object, e As System.EventArgs) Handles TextBox1.TextChanged
        ' `GetLineFromCharIndex` is zero-based, so adding one gives the line count. A vertical
        ' scroll bar appears from the tenth line onward.
        If TextBox1.GetLineFromCharIndex(TextBox1.TextLength) + 1 > 9 Then
            TextBox1.ScrollBars = ScrollBars.Vertical
        Else
            TextBox1.ScrollBars = ScrollBars.None
        End If


    End Sub


End Class
