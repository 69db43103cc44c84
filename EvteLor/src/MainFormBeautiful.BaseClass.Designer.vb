Partial Class MainFormBeautiful
    Inherits System.Windows.Forms.Form

End Class
