''' <summary>
''' 接收验证窗口。
''' </summary>
Public Class ReceiveVerificationForm
    Inherits Form
End Class
