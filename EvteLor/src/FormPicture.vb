' Shows a viewer for one to three attachment images: one large picture and a row of up to three
' thumbnail slots numbered 0 to 2. The slot of the large picture is kept in MaxPicBox.Tag. Load
' parses imgId into attachment URLs in strUrl, lays out the thumbnails for that count, marks the
' selected slot and starts BackgroundWorker1, which downloads the large image and the thumbnails.
' Arrow clicks, clicks on the left or right part of the large picture, and thumbnail clicks all
' copy a thumbnail's image into the large box, update the Tag and call ChangeBoder to shrink the
' new slot and restore the old one. With two images only slots 0 and 2 are used.
Imports System.IO
Public Class FormPicture
    ''' <summary>
    ''' Expected as "firstId|id,id,...": the id before the bar is shown large at first, and the
    ''' comma-separated ids after it are the thumbnails in order. It must be set before the form
    ''' loads, because Load and the worker both split it and index element 1, so a value with no bar
    ''' fails.
    ''' </summary>
    Public imgId As String = ""
    ''' <summary>
    ''' Attachment URLs in list order, rebuilt on each Load. Its Count (1, 2 or 3) picks the layout
    ''' and navigation branch in every handler, and any other count leaves navigation inert.
    ''' </summary>
    Public strUrl As New List(Of String)
    Private WithEvents _imageCacheCenter As ImageCacheCenter = ImageCacheCenter.Instance

    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.strUrl.Clear()
        MaxPicBox.Image = My.Resources.coverLoading
        PictureBox0.Image = My.Resources.coverLoading
        PictureBox1.Image = My.Resources.coverLoading
        PictureBox2.Image = My.Resources.coverLoading

        ' For "b|a,b,c", array is {a,b,c} and firstId is b, so the loop below sets MaxPicBox.Tag
        ' to 1.
        Dim array() As String = Me.imgId.Split("|")(1).Split(",")
        Dim firstId As String = Me.imgId.Split("|")(0)
        For i As Integer = 0 To array.Length - 1
            ' Tag is set only on a match, so firstId is expected to be one of the listed ids. If
            ' an id repeats, the last match wins.
            If array(i) = firstId Then
                MaxPicBox.Tag = i
            End If

            Me.strUrl.Add(MssvcClient.GetAttachmentUrl(array(i)))
        Next

        ' With one image only the centre slot remains and the arrows are hidden, so nothing can be
        ' navigated. ChangeBoder("1", -1) shrinks that slot as selected, and -1 matches no slot,
        ' so nothing is restored.
        If Me.strUrl.Count = 1 Then
            PictureBox0.Visible = False
            PictureBox2.Visible = False
            Panel0.Visible = False
            Panel2.Visible = False
            PictBox_Left.Visible = False
            PictBox_Right.Visible = False
            ChangeBoder("1", -1)
        ElseIf Me.strUrl.Count = 2 Then
            PictureBox1.Visible = False
            Panel1.Visible = False

            ' With two images the list indices 0 and 1 map to slots 0 and 2, so index 1 becomes
            ' slot 2 while index 0 already matches.
            If MaxPicBox.Tag = 1 Then
                MaxPicBox.Tag = 2
            End If


            ' Each outer thumbnail and its panel move 35 px toward the centre to close the gap
            ' left by the hidden middle slot.
            Panel0.Location = New Point(Panel0.Location.X + 35, Panel0.Location.Y)
            PictureBox0.Location = New Point(PictureBox0.Location.X + 35, PictureBox0.Location.Y)

            Panel2.Location = New Point(Panel2.Location.X - 35, Panel2.Location.Y)
            PictureBox2.Location = New Point(PictureBox2.Location.X - 35, PictureBox2.Location.Y)

            ChangeBoder(MaxPicBox.Tag.ToString, -1)

        ElseIf Me.strUrl.Count = 3 Then
            For i As Integer = 0 To Me.strUrl.Count - 1
                Dim picConTemp As PictureBox = Me.Controls.Item("PictureBox" + i.ToString)
            Next

            ' With three images the list index and the slot number coincide, so the Tag from the
            ' loop is used as is.
            ChangeBoder(MaxPicBox.Tag.ToString, -1)

        End If

        ' The worker fills the images after Load returns, so the loading covers set above stay
        ' until each download finishes.
        If BackgroundWorker1.IsBusy Then
            Exit Sub '如果线程在执行，不用再重新执行
        Else
            BackgroundWorker1.RunWorkerAsync()  '开始线程  运转worker1的dowork事件。
        End If

    End Sub

    ''' <summary>
    ''' Marks slot idAdd as selected by shrinking it from 56 to 50 px and moving it 3 px right and
    ''' down, which keeps it centred because (56 - 50) / 2 = 3. Slot idCut gets the reverse. Values
    ''' other than "0", "1" and "2", such as "-1", match nothing, and if both name the same slot
    ''' only the shrink runs. Each shrink must be paired with a later restore of the same slot, or
    ''' the box drifts 3 px per extra call.
    ''' </summary>
    Public Sub ChangeBoder(ByVal idAdd As String, ByVal idCut As String)
        For i As Integer = 0 To 2
            If idAdd = i.ToString Then
                Dim changePic As PictureBox = Me.Controls.Item("PictureBox" + idAdd)
                changePic.Height = 50
                changePic.Width = 50
                changePic.Location = New Point(changePic.Location.X + 3, changePic.Location.Y + 3)
            ElseIf idCut = i.ToString Then
                Dim changePic As PictureBox = Me.Controls.Item("PictureBox" + idCut)
                changePic.Height = 56
                changePic.Width = 56
                changePic.Location = New Point(changePic.Location.X - 3, changePic.Location.Y - 3)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Next picture. With two images it toggles between slots 0 and 2. With three it steps 0, 1, 2
    ''' and wraps back to 0. With one image nothing changes, and any exception is discarded.
    ''' </summary>
    Private Sub PictBox_Right_Click(sender As Object, e As EventArgs) Handles PictBox_Right.Click, Panel_right.Click
        Try
            If Me.strUrl.Count = 2 Then
                If MaxPicBox.Tag <> 2 Then
                    MaxPicBox.Image = PictureBox2.Image
                    MaxPicBox.Tag = 2
                    ChangeBoder(MaxPicBox.Tag.ToString, "0")
                Else
                    MaxPicBox.Image = PictureBox0.Image
                    MaxPicBox.Tag = 0
                    ChangeBoder(MaxPicBox.Tag.ToString, "2")
                End If
            ElseIf Me.strUrl.Count = 3 Then
                If MaxPicBox.Tag <> 2 Then
                    ' From Tag 1 this shows PictureBox2's image, sets Tag to 2 and calls
                    ' ChangeBoder("2", "1").
                    Dim changePic As PictureBox = Me.Controls.Item("PictureBox" + (MaxPicBox.Tag + 1).ToString)
                    MaxPicBox.Image = changePic.Image
                    MaxPicBox.Tag = MaxPicBox.Tag + 1
                    ChangeBoder(MaxPicBox.Tag.ToString, (MaxPicBox.Tag - 1).ToString)
                Else
                    Dim changePic As PictureBox = Me.Controls.Item("PictureBox0")
                    MaxPicBox.Image = changePic.Image
                    MaxPicBox.Tag = 0
                    ChangeBoder(MaxPicBox.Tag.ToString, "2")
                End If
            End If
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Mirror of the right-arrow handler: it steps back one slot, and with three images slot 0
    ''' wraps to slot 2.
    ''' </summary>
    Private Sub PictBox_Left_Click(sender As Object, e As EventArgs) Handles PictBox_Left.Click, Panel_left.Click
        Try
            If Me.strUrl.Count = 2 Then
                If MaxPicBox.Tag <> 0 Then
                    MaxPicBox.Image = PictureBox0.Image
                    MaxPicBox.Tag = 0
                    ChangeBoder(MaxPicBox.Tag.ToString, "2")
                Else
                    MaxPicBox.Image = PictureBox2.Image
                    MaxPicBox.Tag = 2
                    ChangeBoder(MaxPicBox.Tag.ToString, "0")
                End If
            ElseIf Me.strUrl.Count = 3 Then
                If MaxPicBox.Tag <> 0 Then
                    Dim changePic As PictureBox = Me.Controls.Item("PictureBox" + (MaxPicBox.Tag - 1).ToString)
                    MaxPicBox.Image = changePic.Image
                    MaxPicBox.Tag = MaxPicBox.Tag - 1
                    ChangeBoder(MaxPicBox.Tag.ToString, (MaxPicBox.Tag + 1).ToString)
                Else
                    Dim changePic As PictureBox = Me.Controls.Item("PictureBox2")
                    MaxPicBox.Image = changePic.Image
                    MaxPicBox.Tag = 2
                    ChangeBoder(MaxPicBox.Tag.ToString, "0")
                End If
            End If
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Hovering swaps the arrow icon. The arrow and its surrounding panel both raise these events,
    ''' so the whole area reacts.
    ''' </summary>
    Private Sub PictBox_Right_MouseEnter(sender As Object, e As EventArgs) Handles PictBox_Right.MouseEnter, Panel_right.MouseEnter
        PictBox_Right.Image = My.Resources.rightW
    End Sub
    Private Sub PictBox_Right_MouseLeave(sender As Object, e As EventArgs) Handles PictBox_Right.MouseLeave, Panel_right.MouseLeave
        PictBox_Right.Image = My.Resources.rightH
    End Sub

    Private Sub PictBox_Left_MouseEnter(sender As Object, e As EventArgs) Handles PictBox_Left.MouseEnter, Panel_left.MouseEnter
        PictBox_Left.Image = My.Resources.leftW
    End Sub
    Private Sub PictBox_Left_MouseLeave(sender As Object, e As EventArgs) Handles PictBox_Left.MouseLeave, Panel_left.MouseLeave
        PictBox_Left.Image = My.Resources.leftH
    End Sub

    ''' <summary>
    ''' The close button uses the same hover swap.
    ''' </summary>
    Private Sub PicBox_Close_MouseEnter(sender As Object, e As EventArgs) Handles PicBox_Close.MouseEnter
        PicBox_Close.Image = My.Resources.closeImgR
    End Sub
    Private Sub PicBox_Close_MouseLeave(sender As Object, e As EventArgs) Handles PicBox_Close.MouseLeave
        PicBox_Close.Image = My.Resources.closeImg
    End Sub

    Private Sub PicBox_Close_Click(sender As Object, e As EventArgs) Handles PicBox_Close.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' The large picture is split by x into zones: under 300 px acts as the left arrow, over 490 px
    ''' as the right arrow, and the space between is neutral. At x = 400 both arrows show their
    ''' normal icon.
    ''' </summary>
    Private Sub MaxPicBox_MouseMove(sender As Object, e As MouseEventArgs) Handles MaxPicBox.MouseMove
        If e.X < 300 Then
            PictBox_Left.Image = My.Resources.leftW
            PictBox_Right.Image = My.Resources.rightH
        ElseIf e.X > 490 Then
            PictBox_Right.Image = My.Resources.rightW
            PictBox_Left.Image = My.Resources.leftH
        Else
            PictBox_Right.Image = My.Resources.rightH
            PictBox_Left.Image = My.Resources.leftH
        End If
    End Sub

    ''' <summary>
    ''' A release in the left or right zone repeats the matching arrow logic, including the
    ''' wrap-around. A release between 300 and 490 px does nothing.
    ''' </summary>
    Private Sub MaxPicBox_MouseUp(sender As Object, e As MouseEventArgs) Handles MaxPicBox.MouseUp
        Try
            If e.X < 300 Then
                If Me.strUrl.Count = 2 Then
                    If MaxPicBox.Tag <> 0 Then
                        MaxPicBox.Image = PictureBox0.Image
                        MaxPicBox.Tag = 0
                        ChangeBoder(MaxPicBox.Tag.ToString, "2")
                    Else
                        MaxPicBox.Image = PictureBox2.Image
                        MaxPicBox.Tag = 2
                        ChangeBoder(MaxPicBox.Tag.ToString, "0")
                    End If
                ElseIf Me.strUrl.Count = 3 Then
                    If MaxPicBox.Tag <> 0 Then
                        Dim changePic As PictureBox = Me.Controls.Item("PictureBox" + (MaxPicBox.Tag - 1).ToString)
                        MaxPicBox.Image = changePic.Image
                        MaxPicBox.Tag = MaxPicBox.Tag - 1
                        ChangeBoder(MaxPicBox.Tag.ToString, (MaxPicBox.Tag + 1).ToString)
                    Else
                        MaxPicBox.Image = PictureBox2.Image
                        MaxPicBox.Tag = 2
                        ChangeBoder(MaxPicBox.Tag.ToString, "0")
                    End If
                End If
            ElseIf e.X > 490 Then
                If Me.strUrl.Count = 2 Then
                    If MaxPicBox.Tag <> 2 Then
                        MaxPicBox.Image = PictureBox2.Image
                        MaxPicBox.Tag = 2
                        ChangeBoder(MaxPicBox.Tag.ToString, "0")
                    Else
                        MaxPicBox.Image = PictureBox0.Image
                        MaxPicBox.Tag = 0
                        ChangeBoder(MaxPicBox.Tag.ToString, "2")
                    End If
                ElseIf Me.strUrl.Count = 3 Then
                    If MaxPicBox.Tag <> 2 Then
                        Dim changePic As PictureBox = Me.Controls.Item("PictureBox" + (MaxPicBox.Tag + 1).ToString)
                        MaxPicBox.Image = changePic.Image
                        MaxPicBox.Tag = MaxPicBox.Tag + 1
                        ChangeBoder(MaxPicBox.Tag.ToString, (MaxPicBox.Tag - 1).ToString)
                    Else
                        MaxPicBox.Image = PictureBox0.Image
                        MaxPicBox.Tag = 0
                        ChangeBoder(MaxPicBox.Tag.ToString, "2")
                    End If
                End If
            End If
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Shared by all three thumbnails. The sender's Tag holds its slot number and is compared with
    ''' MaxPicBox.Tag by late binding. Clicking the slot already shown exits early, so ChangeBoder
    ''' never shrinks the same slot twice. With one image no branch runs.
    ''' </summary>
    Private Sub PictureBox0_Click(sender As Object, e As EventArgs) Handles PictureBox0.Click, PictureBox1.Click, PictureBox2.Click
        Try
            If Me.strUrl.Count = 2 Then

                If sender.Tag = 0 Then
                    If MaxPicBox.Tag = sender.Tag Then
                        Exit Sub
                    Else
                        ' changeTemp keeps the old slot, so ChangeBoder can restore its size after
                        ' the Tag is overwritten.
                        Dim changeTemp As Integer = MaxPicBox.Tag
                        MaxPicBox.Image = PictureBox0.Image
                        MaxPicBox.Tag = sender.Tag
                        ChangeBoder(MaxPicBox.Tag.ToString, changeTemp)
                    End If
                ElseIf sender.Tag = "2" Then
                    If MaxPicBox.Tag = sender.Tag Then
                        Exit Sub
                    Else
                        Dim changeTemp As Integer = MaxPicBox.Tag
                        MaxPicBox.Image = PictureBox2.Image
                        MaxPicBox.Tag = sender.Tag
                        ChangeBoder(MaxPicBox.Tag.ToString, changeTemp)
                    End If
                End If

            ElseIf Me.strUrl.Count = 3 Then
                ' With three images the slot number names the box directly, so a single branch
                ' covers every thumbnail.
                If MaxPicBox.Tag = sender.Tag Then
                    Exit Sub
                Else
                    Dim changeTemp As Integer = MaxPicBox.Tag
                    Dim changPic As PictureBox = Me.Controls.Item("PictureBox" + sender.Tag.ToString)
                    MaxPicBox.Image = changPic.Image
                    MaxPicBox.Tag = sender.Tag
                    ChangeBoder(MaxPicBox.Tag.ToString, changeTemp)
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub

    Dim bFormDragging As Boolean = False
    Dim oPointClicked As Point
    ''' <summary>
    ''' Cursor position within Panel_Head at the left-button press, used as the anchor for dragging
    ''' the window by its header.
    ''' </summary>
    Dim startX As Integer = 0
    Dim startY As Integer = 0

    Private Sub Panel_Head_MouseDown(sender As Object, e As MouseEventArgs) Handles Panel_Head.MouseDown
        If e.Button = MouseButtons.Left Then
            startX = e.X
            startY = e.Y
        End If

    End Sub

    Private Sub Panel_Head_MouseMove(sender As Object, e As MouseEventArgs) Handles Panel_Head.MouseMove
        If e.Button = MouseButtons.Left Then
            ' Moves the form by the cursor's offset from the press point. The panel moves with the
            ' form, so after each step the cursor sits near the anchor again. Pressed at (10, 5)
            ' and moved to (14, 5), the form moves 4 px right.
            Me.Left = Me.Left + (e.X - startX)
            Me.Top = Me.Top + (e.Y - startY)
        End If

    End Sub

    ''' <summary>
    ''' Runs on the worker thread. It downloads the large picture first, then each thumbnail in turn
    ''' into the slots Load laid out. Any exception ends the work, and images not yet fetched keep
    ''' their loading cover.
    ''' </summary>
    Private Sub BackgroundWorker1_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorker1.DoWork

        Try
            Dim array() As String = Me.imgId.Split("|")(1).Split(",")
            Dim firstId As String = Me.imgId.Split("|")(0)
            ' The preview is fetched from firstId directly, not taken from strUrl. Each download is
            ' read whole, so no response is left holding one of the few connections to the server.
            MaxPicBox.Image = Image.FromStream(New MemoryStream(New Net.WebClient().DownloadData(MssvcClient.GetAttachmentUrl(firstId))))
            If Me.strUrl.Count = 1 Then

                ' With one image the only visible thumbnail is the centre slot.
                PictureBox1.Image = Image.FromStream(New MemoryStream(New Net.WebClient().DownloadData(Me.strUrl(0))))
                Exit Sub
            ElseIf Me.strUrl.Count = 2 Then
                ' List indices 0 and 1 go to slots 0 and 2, the same mapping Load uses for the
                ' Tag.
                PictureBox0.Image = Image.FromStream(New MemoryStream(New Net.WebClient().DownloadData(Me.strUrl(0))))
                PictureBox2.Image = Image.FromStream(New MemoryStream(New Net.WebClient().DownloadData(Me.strUrl(1))))
                Exit Sub
            ElseIf Me.strUrl.Count = 3 Then
                ' Here index i fills PictureBox i.
                For i As Integer = 0 To Me.strUrl.Count - 1
                    Dim picConTemp As PictureBox = Me.Controls.Item("PictureBox" + i.ToString)
                    picConTemp.Image = Image.FromStream(New MemoryStream(New Net.WebClient().DownloadData(Me.strUrl(i))))
                Next
                Exit Sub
            End If

        Catch ex As Exception

        End Try
    End Sub

End Class
