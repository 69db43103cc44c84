' Shows a checklist of possible invitees and keeps a separate list of chosen ones, capped at nine.
' Two modes share one paint and click path: after AddRange every candidate is listed with a
' checkbox, and after LookSelectInvitees only the chosen invitees are listed, each with a delete
' link. OnPaint rebuilds postionXY, which maps each clickable rectangle to its Invitees, and
' MouseUp looks up clicks there, so a click only hits what the last paint drew. Each item's
' Changed flag drives its checkbox, and each change to the selection raises ChangSelectCount with
' the new count.
Imports System.Drawing.Drawing2D
Public Class MyDiscussInvitees
    ''' <summary>
    ''' lists holds the candidates shown in checklist mode. selectedList holds the chosen invitees
    ''' and is kept by AddRange and LookSelectInvitees, so choices persist when the candidate list
    ''' is reloaded.
    ''' </summary>
    Private lists As List(Of Invitees) = New List(Of Invitees)
    Private selectedList As List(Of Invitees) = New List(Of Invitees)
    ''' <summary>
    ''' Rebuilt on every paint. Keys are whole-row rectangles in checklist mode and delete-link
    ''' rectangles in selected mode; rows have distinct Y positions, so keys do not collide.
    ''' </summary>
    Private postionXY As Dictionary(Of Rectangle, Invitees) = New Dictionary(Of Rectangle, Invitees)

    Public Sub New()

        ' 此调用是设计器所必需的。
        InitializeComponent()

        ' 在 InitializeComponent() 调用之后添加任何初始化。

    End Sub

    Dim selectedView As Boolean = False
    Public Sub ClearDate()
        For Each item In lists
            item.Changed = False
        Next
        selectedList.Clear()
        Invalidate()
    End Sub
    ''' <summary>
    ''' Switches to selected mode and drops the candidate list. Height is 74 pixels per chosen
    ''' invitee, or 416 when none are chosen; three chosen give 222.
    ''' </summary>
    Public Sub LookSelectInvitees()
        lists = New List(Of Invitees)
        Dim ww As Integer = 416
        If selectedList.Count <> 0 Then
            ww = 74 * selectedList.Count
        End If
        isClassmateType = False
        Me.Height = ww
        Invalidate()
    End Sub


    ''' <summary>
    ''' Returns the live selectedList rather than a copy, so later clicks change what the caller
    ''' holds.
    ''' </summary>
    Public Function GetSelectInvitees()
        Return selectedList
    End Function

    ''' <summary>
    ''' isTeacherOrStudent picks the hint text shown when there are no candidates; isClassmateType
    ''' chooses checklist mode (True) or selected mode (False).
    ''' </summary>
    Private isTeacherOrStudent As Boolean = True
    Private isClassmateType As Boolean = True

    ''' <summary>
    ''' Switches to checklist mode and keeps the passed list itself. Candidates whose InviteesId is
    ''' already in selectedList get Changed = True, so their boxes show as ticked. An empty list
    ''' keeps the height at 416 to fit the hint and QR code; otherwise the height is 74 pixels per
    ''' candidate.
    ''' </summary>
    Public Sub AddRange(ByRef list As List(Of Invitees), ByVal teacherOrNot As Boolean)
        isTeacherOrStudent = teacherOrNot
        isClassmateType = True
        lists = New List(Of Invitees)
        ' With Nothing, the candidate list stays empty and only a repaint happens; Height keeps
        ' its previous value.
        If list Is Nothing Then
            Me.Invalidate()
            Return
        End If
        Dim all As Integer = 416
        If Not list.Count = 0 Then
            lists = list
            all = 74 * lists.Count
            For ii = 0 To list.Count - 1
                For jj = 0 To selectedList.Count - 1
                    If list(ii).InviteesId = selectedList(jj).InviteesId Then
                        list(ii).Changed = True
                        Exit For
                    End If
                Next
            Next
        End If
        Me.Height = all
        Invalidate()
    End Sub

    Public Event ChangSelectCount(ByVal count As String)
    Friend Shared ReadOnly checkboxYImage As Image = My.Resources.CheckboxY
    Friend Shared ReadOnly checkboxNImage As Image = My.Resources.CheckboxN
    Friend Shared ReadOnly mainQrcodeImage As Image = My.Resources.MainQrcode
    Protected Overrides Sub OnPaint(e As System.Windows.Forms.PaintEventArgs)
        postionXY.Clear()
        MyBase.OnPaint(e)
        Dim g As Graphics = e.Graphics
        g.Clear(Color.White)
        g.PageUnit = GraphicsUnit.Pixel
        g.SmoothingMode = SmoothingMode.HighQuality
        Dim font As Font = New Font("微软雅黑", 14, FontStyle.Regular, GraphicsUnit.Pixel)
        Dim textFomat As StringFormat = New StringFormat()
        textFomat.FormatFlags = StringFormatFlags.MeasureTrailingSpaces
        textFomat.Trimming = StringTrimming.EllipsisCharacter
        Dim blackBrush As SolidBrush = New SolidBrush(Color.Black)
        Dim fullNameBrush As SolidBrush = New SolidBrush(Color.FromArgb(115, 115, 115))
        Dim hintBrush As SolidBrush = New SolidBrush(Color.FromArgb(100, 100, 100))
        Dim linePen As Pen = New Pen(Color.FromArgb(204, 204, 204))

        If isClassmateType = True Then
            If lists.Count > 0 Then
                ' Each row spans 74 pixels: the name line (24) and full-name line (35) reach the
                ' divider, then 15 more before the next row. For the first row the divider lands
                ' at fd = 74, so its hit rectangle covers Y 0 to 74, and the second row's covers
                ' 74 to 148.
                Dim fd As Integer = 15
                For ii = 0 To lists.Count - 1
                    If lists(ii).Changed = True Then
                        g.DrawImage(checkboxYImage, New Rectangle(30, fd + 14, 18, 18))
                    Else
                        g.DrawImage(checkboxNImage, New Rectangle(30, fd + 14, 18, 18))
                    End If

                    ' Only the text before the first full-width parenthesis is shown as the
                    ' nickname; a name without one is shown whole.
                    g.DrawString(lists(ii).NickName.Split("（"c)(0), font, blackBrush, New Rectangle(65, fd, 575, 20), textFomat)
                    fd += 20 + 4
                    g.DrawString(lists(ii).FullName, font, fullNameBrush, New Rectangle(65, fd, 575, 20), textFomat)
                    fd += 20 + 15
                    If lists.Count > 4 Then
                        g.DrawLine(linePen, 7, fd, 642, fd)
                    Else
                        g.DrawLine(linePen, 19, fd, 642, fd)
                    End If
                    postionXY.Add(New Rectangle(0, fd - 74, 630, 74), lists(ii))
                    fd += 15
                Next
            Else
                If isTeacherOrStudent = True Then
                    g.DrawString("想邀请你的老师加入讨论吗，让老师扫一扫二维码将云班课推荐给他吧", font, hintBrush, New Rectangle(100, 60, 575, 20), textFomat)
                    g.DrawImage(mainQrcodeImage, New Rectangle(265, 100, 120, 120))
                Else
                    g.DrawString("想邀请你的同学加入讨论吗，让同学扫一扫二维码将云班课推荐给他吧", font, hintBrush, New Rectangle(100, 60, 575, 20), textFomat)
                    g.DrawImage(mainQrcodeImage, New Rectangle(265, 100, 120, 120))
                End If
            End If

        Else
            If selectedList.Count > 0 Then
                Dim fd As Integer = 15
                For ii = 0 To selectedList.Count - 1
                    If selectedList(ii).Changed = True Then
                        g.DrawImage(checkboxYImage, New Rectangle(30, fd + 14, 18, 18))
                    Else
                        g.DrawImage(checkboxNImage, New Rectangle(30, fd + 14, 18, 18))
                    End If

                    g.DrawString(selectedList(ii).NickName.Split("（"c)(0), font, blackBrush, New Rectangle(65, fd, 575, 20), textFomat)
                    ' In selected mode only the delete text is clickable, so its rectangle, not
                    ' the whole row, goes into postionXY.
                    g.DrawString("删除", font, hintBrush, New Rectangle(594, fd + 12, 40, 20), textFomat)
                    postionXY.Add(New Rectangle(594, fd + 12, 40, 20), selectedList(ii))
                    fd += 20 + 4
                    g.DrawString(selectedList(ii).FullName, font, fullNameBrush, New Rectangle(65, fd, 468, 20), textFomat)
                    fd += 20 + 15
                    If selectedList.Count > 4 Then
                        g.DrawLine(linePen, 7, fd, 642, fd)
                    Else
                        g.DrawLine(linePen, 19, fd, 642, fd)
                    End If
                    fd += 15
                Next
            End If
        End If
        linePen.Dispose()
        hintBrush.Dispose()
        fullNameBrush.Dispose()
        blackBrush.Dispose()
        textFomat.Dispose()
        font.Dispose()

    End Sub
    Private Sub MyDiscussInvitees_MouseMove(sender As Object, e As MouseEventArgs) Handles Me.MouseMove
    End Sub

    ''' <summary>
    ''' In checklist mode a click toggles the candidate under the pointer. With nine already chosen
    ''' (Count &gt; 8), the first block can only remove the clicked invitee; that drops the count to
    ''' 8, so the second block then clears its Changed flag. If the clicked candidate was not among
    ''' the nine, the count stays 9 and the limit message is shown instead.
    ''' </summary>
    Private Sub MyDiscussInvitees_MouseUp(sender As Object, e As MouseEventArgs) Handles Me.MouseUp
        If isClassmateType Then
            For Each data As KeyValuePair(Of Rectangle, Invitees) In postionXY
                If data.Key.Contains(e.X, e.Y) Then
                    If selectedList.Count > 8 Then
                        For ii = 0 To selectedList.Count - 1
                            If selectedList(ii).InviteesId = data.Value.InviteesId Then
                                selectedList.Remove(selectedList(ii))
                                RaiseEvent ChangSelectCount(selectedList.Count)
                                Invalidate()
                                Exit For
                            End If
                        Next
                    End If

                    If selectedList.Count < 9 Then
                        For ii = 0 To selectedList.Count - 1
                            If selectedList(ii).InviteesId = data.Value.InviteesId Then
                                selectedList.Remove(selectedList(ii))
                                RaiseEvent ChangSelectCount(selectedList.Count)
                                Invalidate()
                                Exit For
                            End If
                        Next

                        ' The candidate's Changed flag decides the direction: ticked means it was
                        ' just removed above, so only the flag is cleared; unticked means it gets
                        ' added. The method returns after the first matching rectangle.
                        For ii = 0 To lists.Count - 1
                            If lists(ii).InviteesId = data.Value.InviteesId Then
                                If lists(ii).Changed = True Then
                                    lists(ii).Changed = False
                                    RaiseEvent ChangSelectCount(selectedList.Count)
                                    Invalidate()
                                    Return
                                Else
                                    lists(ii).Changed = True
                                    Dim select0token As Object = New Object()
                                    ' The same Invitees object goes into both lists, so its
                                    ' Changed flag is shared between them.
                                    select0token = data.Value
                                    selectedList.Add(select0token)
                                    RaiseEvent ChangSelectCount(selectedList.Count)
                                    Invalidate()
                                    Return
                                End If

                            End If
                        Next
                        Return
                    Else
                        MessageBox.Show("最多邀请9人", "提示")
                    End If
                End If
            Next
        Else
            ' In selected mode a delete click clears Changed and removes the item, which unticks
            ' it wherever the same object is shown.
            For Each data As KeyValuePair(Of Rectangle, Invitees) In postionXY
                If data.Key.Contains(e.X, e.Y) Then
                    data.Value.Changed = False
                    selectedList.Remove(data.Value)
                    RaiseEvent ChangSelectCount(selectedList.Count)
                    Invalidate()
                    Return
                End If
            Next
        End If
    End Sub
End Class
