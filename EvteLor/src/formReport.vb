''' <summary>
''' Lets the user pick a report reason and sends it with postId through MssvcClient.PostReport,
''' closing only when that call returns True. A MouseHook is set when the form loads and released
''' when the form closes. The radio buttons switch between a compact 180-pixel layout and a
''' 240-pixel layout with a free-text box for other reasons. The header panel and its label share
''' drag handlers, with bFormDragging and oPointClicked carrying state from MouseDown through
''' MouseMove to MouseUp.
''' </summary>
Public Class FormReport

    Public postId As String = ""
    Dim mh As New MouseHook
    Dim bFormDragging As Boolean = False
    ''' <summary>
    ''' Cursor position inside the header at MouseDown, kept as the drag offset.
    ''' </summary>
    Dim oPointClicked As Point

    Public Sub New()
        InitializeComponent()
        ' MouseDown is attached here instead of with Handles, so both header controls share one
        ' handler and either can start a drag.
        AddHandler pane_Head.MouseDown, AddressOf pane_Head_MouseDown
        AddHandler lab_Report.MouseDown, AddressOf pane_Head_MouseDown
    End Sub

    Private Sub PicBox_Close_Click(sender As Object, e As EventArgs) Handles PicBox_Close.Click
        mh.UnHook()
        Close()
    End Sub

    Private Sub PicBox_Close_MouseEnter(sender As Object, e As EventArgs) Handles PicBox_Close.MouseEnter
        PicBox_Close.Image = My.Resources.reportRedX
    End Sub

    Private Sub PicBox_Close_MouseLeave(sender As Object, e As EventArgs) Handles PicBox_Close.MouseLeave
        PicBox_Close.Image = My.Resources.reportX
    End Sub

    Private Sub PicBox_ReportBtn_MouseEnter(sender As Object, e As EventArgs) Handles PicBox_ReportBtn.MouseEnter
        PicBox_ReportBtn.Image = My.Resources.report_honver
    End Sub

    Private Sub PicBox_ReportBtn_MouseLeave(sender As Object, e As EventArgs) Handles PicBox_ReportBtn.MouseLeave
        PicBox_ReportBtn.Image = My.Resources.report
    End Sub

    ''' <summary>
    ''' Shared by the three fixed reasons. It hides and clears the free-text box so an old reason is
    ''' not sent, and moves the button up to fit the 180-pixel height.
    ''' </summary>
    Private Sub RadBtn_First_Click(sender As Object, e As EventArgs) Handles RadBtn_First.Click, RadBtn_Second.Click, RadBtn_Third.Click
        Height = 180
        PicBox_Text.Visible = False
        TxtContent.Visible = False
        TxtContent.Text = ""
        PicBox_ReportBtn.Location = New Point(202, 129)
    End Sub

    Private Sub RadBtn_Others_Click(sender As Object, e As EventArgs) Handles RadBtn_Others.Click
        PicBox_Text.Visible = True
        TxtContent.Visible = True
        PicBox_ReportBtn.Location = New Point(202, 192)
        TxtContent.Focus()
        Height = 240
    End Sub

    Private Sub PicBox_ReportBtn_Click(sender As Object, e As EventArgs) Handles PicBox_ReportBtn.Click
        ' If no option is checked, the code stays empty and the report is still posted.
        Dim senOption As String = ""
        If RadBtn_First.Checked Then
            senOption = "IP"
        ElseIf RadBtn_Second.Checked Then
            senOption = "PORN"
        ElseIf RadBtn_Third.Checked Then
            senOption = "LAW"
        ElseIf RadBtn_Others.Checked Then
            senOption = "OTHER "
            ' Blank or whitespace-only reasons are rejected only for the Others option.
            If TxtContent.Text.Trim() = "" Or TxtContent.Text.Trim().Length < 1 Then
                MessageBox.Show("请输入举报原因", "提示")
                Exit Sub
            End If
        End If
        ' Windows line breaks become LF before sending. For fixed reasons this is empty because
        ' the box was cleared.
        Dim senContent As String = TxtContent.Text.Trim().Replace(vbCrLf, vbLf)
        ' On False the form stays open so the user can try again.
        If MssvcClient.PostReport(postId, senOption, senContent) Then
            MessageBox.Show("感谢您的支持，我们会尽快处理", "提示")
            mh.UnHook()
            Close()
        End If
    End Sub

    Private Sub FormReport_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        mh.SetHook()
    End Sub

    Private Sub FormReport_FormClosed(sender As Object, e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        mh.UnHook()
    End Sub

    Private Sub pane_Head_MouseDown(sender As Object, e As MouseEventArgs)
        bFormDragging = True
        oPointClicked = New Point(e.X, e.Y)
    End Sub

    Private Sub pane_Head_MouseMove(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles pane_Head.MouseMove, lab_Report.MouseMove
        If bFormDragging Then
            Dim newPoint As Point = Me.PointToScreen(New Point(e.X, e.Y))
            ' Removes the click offset plus caption and border height. For example, a click at
            ' (10,5) with caption 23 and border 1 and a cursor mapped to (500,300) gives the
            ' location (490,271).
            newPoint.Offset(oPointClicked.X * -1, (oPointClicked.Y + SystemInformation.CaptionHeight + SystemInformation.BorderSize.Height) * -1)
            Me.Location = newPoint
        End If
    End Sub

    Private Sub pane_Head_MouseUp(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles pane_Head.MouseUp, lab_Report.MouseUp
        bFormDragging = False
    End Sub


End Class
