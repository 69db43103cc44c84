<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmBuyBook
    Inherits System.Windows.Forms.Form

End Class
