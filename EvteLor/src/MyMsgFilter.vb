''' <summary>
''' Application message filter built with the windows whose messages it watches (the reader's web
''' control). It lets every message through.
''' </summary>
Public Class MyMsgFilter
    Implements IMessageFilter

    Private ReadOnly _hwnds As IntPtr()

    Public Sub New(hwnds As IntPtr())
        _hwnds = hwnds
    End Sub

    Public Function PreFilterMessage(ByRef m As Message) As Boolean Implements IMessageFilter.PreFilterMessage
        Return False
    End Function
End Class
