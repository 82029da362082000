Partial Public Class Main
    Inherits System.Windows.Forms.Form

#Region "Form Designer Variables"
#End Region

End Class
