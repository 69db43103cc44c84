''' <summary>
''' The gallery description's scroll bar: the same bar as the reader's.
''' </summary>
Friend Class MyGalleryScroll
    Inherits CustomControls.CustomScrollbar
End Class
