Partial Class PerformanceDataForm
    Inherits System.Windows.Forms.Form

End Class
