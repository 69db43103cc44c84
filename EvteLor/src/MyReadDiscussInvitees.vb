' A custom-drawn list control where the user ticks up to nine invitees, with a second mode that
' shows only the ticked ones, each with a delete link. AddRange loads a list and switches to pick
' mode, re-ticking entries whose InviteesId is already selected. LookSelectInvitees switches to
' the review mode. OnPaint draws 74-pixel rows and rebuilds postionXY, which maps clickable
' rectangles to invitees, and MouseUp hit-tests against it, so clicks only work after a paint has
' run. Every selection change raises ChangSelectCount with the new count and repaints.
Imports System.Drawing.Drawing2D
Imports System.Drawing.Text
Public Class MyReadDiscussInvitees

#Region "数据"
    ''' <summary>
    ''' Invitees drawn in pick mode. AddRange stores the caller's list object here, so Changed flags
    ''' set later land on the caller's items.
    ''' </summary>
    Dim lists As New List(Of Invitees)
    ''' <summary>
    ''' Ticked invitees. This list survives AddRange calls, so ticks persist when a different list
    ''' is loaded.
    ''' </summary>
    Dim selectedList As New List(Of Invitees)
    ''' <summary>
    ''' Hit areas from the last paint, keyed by rectangle and pointing at the invitee drawn there.
    ''' </summary>
    Dim postionXY As New Dictionary(Of Rectangle, Invitees)
#End Region

#Region "事件"
    ''' <summary>
    ''' Receives the number of currently selected invitees after each change.
    ''' </summary>
    Public Event ChangSelectCount(count As String)
#End Region
    Dim selectedView As Boolean = False
    ''' <summary>
    ''' Picks which empty-list prompt is drawn: the teacher text when True, the classmate text when
    ''' False.
    ''' </summary>
    Dim isTeacherOrStudent As Boolean = True
    ''' <summary>
    ''' True means pick mode (draw lists), False means review mode (draw selectedList).
    ''' </summary>
    Dim isClassmateType As Boolean = True
#Region "方法"

    ''' <summary>
    ''' 清空数据
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub ClearDate()
        ' Unticks every loaded item and empties the selection without raising ChangSelectCount.
        For Each item In lists
            item.Changed = False
        Next
        selectedList.Clear()
        Me.Invalidate()
    End Sub

    Sub LookSelectInvitees()
        ' Review mode draws selectedList only, so the loaded list is dropped. The height becomes
        ' 74 per selected row, so three selections give 222, or 416 when nothing is selected.
        lists = New List(Of Invitees)
        Dim height As Integer = 416
        If selectedList.Count <> 0 Then
            height = 74 * selectedList.Count
        End If
        isClassmateType = False
        Me.Height = height
        Me.Invalidate()
    End Sub

    Function GetSelectInvitees()
        ' Hands back the live selection list itself, so changes made by the caller affect this
        ' control.
        Return selectedList
    End Function

    Sub AddRange(ByRef list As List(Of Invitees), teacherOrNot As Boolean)

        isClassmateType = True
        isTeacherOrStudent = teacherOrNot

        ' This reset happens before the null check. A null argument therefore leaves an empty
        ' list, but the height and the display are not updated until the next paint.
        lists = New List(Of Invitees)


        If list Is Nothing Then
            Return
        End If
        ' An empty list keeps 416 pixels, which leaves room for the prompt and QR image.
        Dim Height As Integer = 416
        If list.Count <> 0 Then
            lists = list
            Height = 74 * lists.Count
            ' This only sets ticks for matching ids. Items not in the selection keep whatever
            ' Changed value they already had.
            For i As Integer = 0 To list.Count - 1
                For k As Integer = 0 To selectedList.Count - 1
                    If list(i).InviteesId = selectedList(k).InviteesId Then
                        list(i).Changed = True
                        Exit For
                    End If
                Next
            Next
        End If

        Me.Height = Height
        Me.Invalidate()

    End Sub

    Protected Overrides Sub OnPaint(e As PaintEventArgs)
        ' Cleared first so that rectangles from the previous layout cannot catch clicks.
        postionXY.Clear()
        MyBase.OnPaint(e)

        Dim g As Graphics = e.Graphics
        g.Clear(Color.FromArgb(247, 250, 252))
        g.PageUnit = GraphicsUnit.Pixel
        g.SmoothingMode = SmoothingMode.HighQuality

        Dim f As New Font("微软雅黑", 14, FontStyle.Regular, GraphicsUnit.Pixel)
        Dim sf_ As New StringFormat()
        sf_.FormatFlags = StringFormatFlags.MeasureTrailingSpaces
        sf_.Trimming = StringTrimming.EllipsisCharacter
        Dim blackBrush As New SolidBrush(Color.Black)
        Dim grayBrush As New SolidBrush(Color.FromArgb(115, 115, 115))
        Dim tipBrush As New SolidBrush(Color.FromArgb(100, 100, 100))
        Dim linePen As New Pen(Color.FromArgb(204, 204, 204))

        Dim height As Integer
        Dim height2 As Integer

        If isClassmateType Then

            If lists.Count > 0 Then
                height = 15
                For i As Integer = 0 To lists.Count - 1
                    If CBool(lists(i).Changed) Then
                        g.DrawImage(MyDiscussInvitees.checkboxYImage, New Rectangle(30, height + 14, 18, 18))
                    Else
                        g.DrawImage(MyDiscussInvitees.checkboxNImage, New Rectangle(30, height + 14, 18, 18))
                    End If

                    ' Only the part of the nickname before the first full-width parenthesis is
                    ' shown.
                    g.DrawString(lists(i).NickName.Split("（")(0), f, blackBrush, New Rectangle(65, height, 355, 20), sf_)

                    ' Row layout is 15 top padding, 20 for the name, 4 gap, 20 for the full name
                    ' and 15 bottom padding, which totals 74.
                    height += 20 + 4

                    g.DrawString(lists(i).FullName, f, grayBrush, New Rectangle(65, height, 355, 20), sf_)

                    height += 20 + 15
                    ' With more than four rows the divider starts at x=7 instead of 19.
                    If lists.Count > 4 Then
                        g.DrawLine(linePen, 7, height, 420, height)
                    Else
                        g.DrawLine(linePen, 19, height, 420, height)
                    End If

                    ' The line sits at the row's bottom, so the row spans height-74 to height. The
                    ' first row therefore covers y 0–74 and the second 74–148.
                    postionXY.Add(New Rectangle(0, height - 74, 420, 74), lists(i))

                    height += 15
                Next
            Else
                ' With no invitees, a QR-code invitation is shown instead of rows.
                If isTeacherOrStudent Then
                    g.DrawString("想邀请你的老师加入讨论吗,让老师扫一扫二维", f, tipBrush, New Rectangle(75, 60, 575, 20), sf_)
                    g.DrawString("码将云班课推荐给他吧", f, tipBrush, New Rectangle(140, 82, 575, 20), sf_)
                    g.DrawImage(MyDiscussInvitees.mainQrcodeImage, New Rectangle(155, 120, 120, 120))
                Else
                    g.DrawString("想邀请你的同学加入讨论吗,让同学扫一扫二维", f, tipBrush, New Rectangle(75, 60, 575, 20), sf_)
                    g.DrawString("码将云班课推荐给他吧", f, tipBrush, New Rectangle(140, 82, 575, 20), sf_)
                    g.DrawImage(MyDiscussInvitees.mainQrcodeImage, New Rectangle(155, 120, 120, 120))

                End If
            End If

        Else
            If selectedList.Count > 0 Then
                height2 = 15
                For j = 0 To selectedList.Count - 1
                    If CBool(selectedList(j).Changed) Then
                        g.DrawImage(MyDiscussInvitees.checkboxYImage, New Rectangle(30, height2 + 14, 18, 18))
                    Else
                        g.DrawImage(MyDiscussInvitees.checkboxNImage, New Rectangle(30, height2 + 14, 18, 18))
                    End If

                    g.DrawString(selectedList(j).NickName.Split("（")(0), f, blackBrush, New Rectangle(65, height2, 575, 20), sf_)

                    g.DrawString("删除", f, tipBrush, New Rectangle(380, height2 + 12, 40, 20), sf_)
                    ' Only the delete text is registered, so in review mode a click counts only on
                    ' that 40×20 area.
                    postionXY.Add(New Rectangle(380, height2 + 12, 40, 20), selectedList(j))
                    height2 += 20 + 4

                    g.DrawString(selectedList(j).FullName, f, grayBrush, New Rectangle(65, height2, 305, 20), sf_)

                    height2 += 20 + 15
                    If selectedList.Count > 4 Then
                        g.DrawLine(linePen, 7, height2, 420, height2)
                    Else
                        g.DrawLine(linePen, 19, height2, 420, height2)
                    End If

                    height2 += 15
                Next
            End If
        End If



        ' Drawing objects are created on each paint and released here.
        blackBrush.Dispose()
        grayBrush.Dispose()
        tipBrush.Dispose()
        linePen.Dispose()
        sf_.Dispose()
        f.Dispose()
    End Sub


#End Region
#Region "鼠标事件"
    Private Sub MyDiscussInvitees_MouseMove(sender As Object, e As MouseEventArgs) Handles Me.MouseMove
    End Sub
    Private Sub MyDiscussInvitees_MouseUp(sender As Object, e As MouseEventArgs) Handles Me.MouseUp
        If isClassmateType Then
            For Each data As KeyValuePair(Of Rectangle, Invitees) In postionXY
                If data.Key.Contains(e.X, e.Y) Then
                    ' The nine-item limit blocks only new ticks. Clicking an already ticked row
                    ' still unticks it.
                    If selectedList.Count >= 9 AndAlso Not CBool(data.Value.Changed) Then
                        MessageBox.Show("最多选9个")
                    Else
                        ' The invitee is removed from the selection by id first. This covers both
                        ' an untick and stale entries.
                        For i = 0 To selectedList.Count - 1
                            If selectedList(i).InviteesId = data.Value.InviteesId Then
                                selectedList.Remove(selectedList(i))
                                RaiseEvent ChangSelectCount(selectedList.Count)
                                Me.Invalidate()
                                Exit For
                            End If
                        Next

                        For i = 0 To lists.Count - 1
                            If lists(i).InviteesId = data.Value.InviteesId Then
                                ' If the row was ticked, the removal above already happened, so
                                ' the row only needs unticking.
                                If CBool(lists(i).Changed) Then
                                    lists(i).Changed = False
                                    RaiseEvent ChangSelectCount(selectedList.Count)
                                    Me.Invalidate()
                                    Return
                                End If
                                lists(i).Changed = True
                                Dim xinstance As New Object
                                xinstance = data.Value
                                ' This adds the clicked item object, the same one the lists entry
                                ' matched by id.
                                selectedList.Add(xinstance)
                                RaiseEvent ChangSelectCount(selectedList.Count)
                                Me.Invalidate()
                                Return
                            End If
                        Next
                        ' Only the first rectangle that contains the click is handled.
                        Return
                    End If
                End If
            Next
        Else
            For Each data As KeyValuePair(Of Rectangle, Invitees) In postionXY
                If data.Key.Contains(e.X, e.Y) Then   '点击删除
                    data.Value.Changed = False
                    ' Removal here is by object reference, not by id.
                    selectedList.Remove(data.Value)
                    RaiseEvent ChangSelectCount(selectedList.Count)
                    Me.Invalidate()
                    Return
                End If
            Next
        End If

    End Sub
#End Region


End Class
