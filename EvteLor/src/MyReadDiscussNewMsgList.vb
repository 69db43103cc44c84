''' <summary>
''' Draws a list of discussion messages as 100-pixel rows on a white background and turns clicks on
''' each row's "回复" and "详情" labels into events. AddDate stores the list, sizes the control and asks
''' for a repaint. OnPaint lays out the rows and records where each label was drawn in two
''' dictionaries. MouseUp hit-tests those dictionaries, so clicks only work once a paint has filled
''' them.
''' </summary>
Public Class MyReadDiscussNewMsgList
    '定义数据集合
    Dim listData As New List(Of MyDiscussNewMessage)

    Sub New()
        ' 此调用是设计器所必需的。
        InitializeComponent()
        ' 在 InitializeComponent() 调用之后添加任何初始化。
        listData = New List(Of MyDiscussNewMessage)
    End Sub

    Public Sub AddDate(ByVal list As List(Of MyDiscussNewMessage))
        ' Passing Nothing leaves an empty list. The list given last time is kept, not copied, so it is
        ' replaced here rather than cleared.
        listData = New List(Of MyDiscussNewMessage)
        ' On Nothing this returns before the height is set, so the control keeps its old height
        ' but draws no rows.
        If list Is Nothing Then Return
        Me.Height = 350
        listData = list
        ' Each row is 100 pixels tall, so up to three rows fit in 350. Five messages, for example,
        ' give a height of 500.
        If list.Count > 3 Then
            Me.Height = listData.Count * 100
        End If
        ' The repaint rebuilds the click areas for the new list.
        Me.Invalidate()
    End Sub
    ''' <summary>
    ''' OnPaint事件-在这里开始画
    ''' </summary>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        ' Clearing first keeps the hit areas limited to the rows drawn now. Otherwise a longer
        ' earlier list would leave rectangles that still raise events.
        dicRePostion.Clear()
        dicDetialPostion.Clear()
        MyBase.OnPaint(e)
        Dim g As Graphics = e.Graphics
        g.Clear(Color.White)
        g.PageUnit = GraphicsUnit.Pixel
        g.SmoothingMode = System.Drawing.Drawing2D.SmoothingMode.HighQuality

        Dim FontD As Font = New Font("微软雅黑", 14, FontStyle.Regular, GraphicsUnit.Pixel)
        Dim testFormat As StringFormat = New StringFormat()
        testFormat.FormatFlags = StringFormatFlags.MeasureTrailingSpaces
        testFormat.Trimming = StringTrimming.EllipsisCharacter
        Dim grayBrush As New SolidBrush(Color.FromArgb(100, 100, 100))
        Dim blueBrush As New SolidBrush(Color.FromArgb(39, 186, 201))
        Dim linePen As New Pen(Color.FromArgb(204, 204, 204))

        If listData.Count > 0 Then
            Dim c As Integer = 0
            For i As Integer = 0 To listData.Count - 1
                ' c advances 16+25+28+31 = 100 per row. The second row's name therefore sits at y
                ' 116 and its time and labels at y 169.
                c = c + 16
                ' The summary box is 85 wide and 60 tall, starts 6 pixels above the name line, and
                ' is trimmed with an ellipsis.
                g.DrawString(listData(i).Summary, FontD, grayBrush, New Rectangle(335, c - 3 - 3, 302 - 217, 60), testFormat)
                g.DrawString(listData(i).ReplyUserNickName, FontD, blueBrush, New Rectangle(20, c, 265, 20), testFormat)
                c = c + 25
                g.DrawString(listData(i).ReplySummary, FontD, grayBrush, New Rectangle(20, c, 265, 20), testFormat)
                c = c + 25 + 3
                g.DrawString(listData(i).CreateTime, FontD, grayBrush, New Rectangle(20, c, 150, 20), testFormat)
                g.DrawString("回复", FontD, blueBrush, New Rectangle(335, c, 40, 20), testFormat)
                ' The keys stay distinct because each row's c is 100 pixels apart.
                dicRePostion.Add(New Rectangle(335, c, 40, 20), listData(i))
                g.DrawString("详情", FontD, blueBrush, New Rectangle(240, c, 40, 20), testFormat)
                dicDetialPostion.Add(New Rectangle(240, c, 40, 20), listData(i).PostId)
                c = c + 25 + 5 + 1
                g.DrawLine(linePen, 0, c, 285 + 300 + 57, c)
            Next
        End If
        linePen.Dispose()
        blueBrush.Dispose()
        grayBrush.Dispose()
        testFormat.Dispose()
        FontD.Dispose()
    End Sub
    Dim dicRePostion As New Dictionary(Of Rectangle, MyDiscussNewMessage)
    Dim dicDetialPostion As New Dictionary(Of Rectangle, String)
    Public Event ReplyEvent(ByVal b As MyDiscussNewMessage)
    Public Event DetialEvent(ByVal id As String)
    ''' <summary>
    ''' Within a row the labels don't overlap, and the rows are spaced apart, so a click raises at
    ''' most one event.
    ''' </summary>
    Private Sub MyDiscussNewMsgList_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseUp
        For Each item As KeyValuePair(Of Rectangle, MyDiscussNewMessage) In dicRePostion
            If item.Key.Contains(e.X, e.Y) Then
                RaiseEvent ReplyEvent(item.Value)
            End If
        Next
        For Each item As KeyValuePair(Of Rectangle, String) In dicDetialPostion
            If item.Key.Contains(e.X, e.Y) Then
                RaiseEvent DetialEvent(item.Value.ToString)
            End If
        Next
    End Sub

End Class
