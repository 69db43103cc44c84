' Stand-in for SendFileTo.MAPI (Simple MAPI, the Windows mail program): there is no mail
' program here, so nothing is sent and no window opens; the call answers MAPI's failure code.
Namespace SendFileTo

    Public Class MAPI
        Private Const MAPI_E_FAILURE As Integer = 2
        Private ReadOnly _attachments As New List(Of String)

        Public Sub AddAttachment(path As String)
            _attachments.Add(path)
        End Sub

        Public Function SendMailPopup(subject As String, body As String) As Integer
            Return MAPI_E_FAILURE
        End Function
    End Class

End Namespace
