' A Panel that keeps its current scroll position instead of scrolling to a newly focused child
' control.
Imports System.Drawing
Imports System.Windows.Forms

Public Class PanelNoScrollOnFocus
    Inherits Panel
    Protected Overrides Function ScrollToControl(ByVal activeControl As Control) As Point
        Return DisplayRectangle.Location
    End Function

End Class
