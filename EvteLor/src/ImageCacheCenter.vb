' Caches downloaded images in memory, one per URL, behind a lazily created singleton. GetImage
' either returns a cached image at once or queues one background download for the URL and returns
' Nothing. DownloadImage fetches the image on a thread-pool thread, stores a copy in _images,
' clears the pending entry and raises ImageDownloadCompleteEvent, after which callers call
' GetImage again. _images and _downloadingUrls are each guarded by locking the collection itself.
Imports System.Net
Imports System.Threading

Public Class ImageCacheCenter

#Region "Events"

    ''' <summary>
    ''' Raised on the thread-pool thread that did the download, so a UI handler must switch to its
    ''' own thread before touching controls.
    ''' </summary>
    Public Event ImageDownloadCompleteEvent(surl As String)

#End Region

#Region "Fields"

    Private Shared _theLock = New Object()
    Private Shared _instance As ImageCacheCenter = Nothing

    ''' <summary>
    ''' 已经下载的图片
    ''' </summary>
    ''' <remarks></remarks>
    Public _images As New Dictionary(Of String, Image)

    ''' <summary>
    ''' 正在下载的图片
    ''' </summary>
    ''' <remarks></remarks>
    Private _downloadingUrls As New List(Of String)

#End Region

#Region "Properties"

    ''' <summary>
    ''' Gets the instance.
    ''' </summary>
    ''' <value>
    ''' The instance.
    ''' </value>
    ''' <remarks></remarks>
    Public Shared ReadOnly Property Instance() As ImageCacheCenter
        Get

            ' The lock ensures that concurrent first calls create only one instance.
            SyncLock _theLock

                If _instance Is Nothing Then
                    _instance = New ImageCacheCenter()
                End If
                Return _instance
            End SyncLock
        End Get
    End Property


#End Region

#Region "Public Method"

    ''' <summary>
    ''' 获取图片，如果存在，直接返回，如果不存在，开启线程下载，并且返回空
    ''' </summary>
    ''' <param name="surl"></param>
    ''' <remarks></remarks>
    Public Function GetImage(surl As String) As Image
        If String.IsNullOrEmpty(surl) Then
            Return Nothing
        End If

        SyncLock _images
            If _images.ContainsKey(surl) Then
                Return _images(surl)
            End If
        End SyncLock

        SyncLock _downloadingUrls
            ' The check and the add happen under one lock, so two callers asking for the same URL
            ' start only one download.
            If Not _downloadingUrls.Contains(surl) Then
                _downloadingUrls.Add(surl)
                ThreadPool.QueueUserWorkItem(New WaitCallback(AddressOf DownloadImage), surl)
            End If

        End SyncLock
        Return Nothing
    End Function
#End Region

#Region "Private Method"

    ''' <summary>
    ''' Downloads the image.
    ''' </summary>
    ''' <param name="surl">The surl.</param>
    ''' <remarks></remarks>
    Private Sub DownloadImage(surl As String)
        Try
            Dim request = System.Net.WebRequest.CreateHttp(surl)
            Dim img As Bitmap = Nothing
            Using response As HttpWebResponse = request.GetResponse()
                If response.StatusCode = HttpStatusCode.OK Then
                    Using src As Image = Image.FromStream(response.GetResponseStream())
                        ' Copying into a new Bitmap lets the response stream close, since an Image
                        ' made by FromStream needs its stream to stay open for as long as the
                        ' Image is used.
                        img = New Bitmap(src)
                    End Using
                End If
            End Using
            If img IsNot Nothing Then

                SyncLock _images
                    If Not _images.ContainsKey(surl) Then
                        _images.Add(surl, img)
                    End If
                End SyncLock

                SyncLock _downloadingUrls
                    Call _downloadingUrls.Remove(surl)
                End SyncLock

                ' Raised after both locks are released, so a handler can call GetImage without
                ' waiting on them.
                RaiseEvent ImageDownloadCompleteEvent(surl)

            End If
        Catch ex As Exception

            SyncLock _downloadingUrls
                Call _downloadingUrls.Remove(surl)
            End SyncLock

        End Try
    End Sub

#End Region

End Class
