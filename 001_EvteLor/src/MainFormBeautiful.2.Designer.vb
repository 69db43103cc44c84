<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MainFormBeautiful
    Inherits System.Windows.Forms.Form

End Class
