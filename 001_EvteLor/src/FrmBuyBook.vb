Partial Class FrmBuyBook

End Class
