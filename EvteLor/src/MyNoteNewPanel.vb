''' <summary>
''' Panel with no drawing or state beyond the designer's component container.
''' </summary>
Public Class MyNoteNewPanel
    Public Sub New()

        ' 此调用是设计器所必需的。
        InitializeComponent()

        ' 在 InitializeComponent() 调用之后添加任何初始化。

    End Sub
End Class
