Imports System.Windows.Forms

Partial Class CustomScrollbar
    Inherits UserControl

End Class
