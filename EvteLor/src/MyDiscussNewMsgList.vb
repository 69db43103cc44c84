' Draws a list of reply messages by hand and turns clicks on their "回复" and "详情" labels into
' events. AddDate stores the list, resizes the control and asks for a repaint. OnPaint lays out
' each message and records where each label was drawn in two rectangle-keyed maps. The MouseUp
' handler checks the click point against those maps, so hit-testing only works after at least one
' paint.
Imports System
Imports System.Drawing
Imports System.Drawing.Drawing2D
Public Class MyDiscussNewMsgList

    ''' <summary>
    ''' 全部的被回复的数据
    ''' </summary>
    Dim listData As New List(Of MyDiscussNewMessage)
    ''' <summary>
    ''' Both maps are rebuilt on every paint, so they always describe the layout currently on
    ''' screen.
    ''' </summary>
    Dim dicRePostion As New Dictionary(Of Rectangle, MyDiscussNewMessage)
    Dim dicDetialPostion As New Dictionary(Of Rectangle, String)

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        listData = New List(Of MyDiscussNewMessage)()
    End Sub

    ''' <summary>
    ''' A null or empty list leaves the current data untouched. Otherwise the caller's list instance
    ''' is kept. Height is 400 for up to three items, then 100 per item; for example, five items
    ''' give 500.
    ''' </summary>
    Public Sub AddDate(ByVal list As List(Of MyDiscussNewMessage))
        If list Is Nothing Then
            Exit Sub
        End If
        If list.Count > 0 Then
            listData = list
            Me.Height = 400
            If list.Count > 3 Then
                Me.Height = listData.Count * 100
            End If
            Me.Invalidate()
        End If
    End Sub

    Protected Overrides Sub OnPaint(e As PaintEventArgs)
        ' Cleared first because Dictionary.Add throws on a duplicate key, and a repaint would
        ' otherwise add the same rectangles again.
        dicRePostion.Clear()
        dicDetialPostion.Clear()
        MyBase.OnPaint(e)
        Dim g As Graphics = e.Graphics
        g.Clear(Color.FromArgb(245, 245, 245))
        g.PageUnit = GraphicsUnit.Pixel
        g.SmoothingMode = Drawing2D.SmoothingMode.HighQuality
        Dim f As Font = New Font("微软雅黑", 14, FontStyle.Regular, GraphicsUnit.Pixel)
        Dim sf As StringFormat = New StringFormat()
        sf.FormatFlags = StringFormatFlags.MeasureTrailingSpaces
        sf.Trimming = StringTrimming.EllipsisCharacter
        Dim grayBrush As New SolidBrush(Color.FromArgb(100, 100, 100))
        Dim blueBrush As New SolidBrush(Color.FromArgb(39, 186, 201))
        Dim linePen As New Pen(Color.FromArgb(204, 204, 204))
        If (listData.Count > 0) Then
            Dim ur As Integer = 0
            '每个回复的数据
            For i As Integer = 0 To listData.Count - 1
                ' Each item advances ur by 16 + 25 + 28 + 31 = 100 pixels, matching the
                ' 100-per-item height set in AddDate.
                ur = ur + 16
                ' The summary sits in the right column, starting 6 pixels above the nickname row,
                ' in a box 60 pixels tall.
                g.DrawString(listData(i).Summary, f, grayBrush, New Rectangle(514, ur - 6, 116, 60), sf)

                g.DrawString(listData(i).ReplyUserNickName, f, blueBrush, New Rectangle(20, ur, 450, 20), sf)
                ur = ur + 25
                g.DrawString(listData(i).ReplySummary, f, grayBrush, New Rectangle(20, ur, 450, 20), sf)
                ur = ur + 25 + 3
                g.DrawString(listData(i).CreateTime, f, grayBrush, New Rectangle(20, ur, 150, 20), sf)
                g.DrawString("回复", f, blueBrush, New Rectangle(433, ur, 40, 20), sf)
                dicRePostion.Add(New Rectangle(433, ur, 40, 20), listData(i))

                g.DrawString("详情", f, blueBrush, New Rectangle(514, ur, 40, 20), sf)
                dicDetialPostion.Add(New Rectangle(514, ur, 40, 20), listData(i).PostId)

                '画一根线 
                ur = ur + 25 + 6
                g.DrawLine(linePen, 0, ur, 642, ur)
            Next
        End If
        grayBrush.Dispose()
        blueBrush.Dispose()
        linePen.Dispose()
        sf.Dispose()
        f.Dispose()
    End Sub

#Region ""
    Event ReplyEvent(ByVal b As MyDiscussNewMessage)
    Event DetialEvent(ByVal id As String)

    Private Sub MyDiscussNewMsgList_MouseUp(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseUp
        For Each kvp As KeyValuePair(Of Rectangle, MyDiscussNewMessage) In dicRePostion
            ' Every rectangle containing the point raises its event, not just the first match.
            If (kvp.Key.Contains(e.X, e.Y)) Then
                RaiseEvent ReplyEvent(kvp.Value)
            End If
        Next
        For Each kvp As KeyValuePair(Of Rectangle, String) In dicDetialPostion
            If (kvp.Key.Contains(e.X, e.Y)) Then
                ' The detail event carries the message's PostId, not the message itself.
                RaiseEvent DetialEvent(kvp.Value.ToString())
            End If
        Next
    End Sub

    Private Sub PictureBox3_Click(sender As Object, e As EventArgs)

    End Sub

    Private Sub PictureBox4_Click(sender As Object, e As EventArgs)

    End Sub
#End Region
End Class
