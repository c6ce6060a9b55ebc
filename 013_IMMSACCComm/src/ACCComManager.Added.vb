Partial Public Class ACCComManager

    ''' <summary>
    ''' The stop test the steps make after their cancel test: True when the comm server's last
    ''' command ended in an error, so the remaining steps are skipped.
    ''' </summary>
    Private Function CommErrorOccurred() As Boolean
        Return AccCommServer.LastCommError <> AccServerCore.AccCoreFramework.AccCore.CommErrors.NoError
    End Function

End Class
