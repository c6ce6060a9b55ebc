Partial Public Class dsOverview

End Class
