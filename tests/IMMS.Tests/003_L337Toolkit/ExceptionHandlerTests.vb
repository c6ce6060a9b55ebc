Imports System.IO
Imports System.Windows.Forms
Imports L337Toolkit
Imports Xunit

Public Class ExceptionHandlerTests
    <Fact>
    Public Sub LogOnlyAppendsTheExceptionToTheModuleLog()
        ' The Guid in "N" form gives each run its own log file, so an older file can't satisfy the
        ' assertions.
        Dim name As String = "test" & Guid.NewGuid().ToString("N")
        Dim handler As New UnexpectedExceptionHandler("Tests", False, True, name)
        Try
            Throw New InvalidOperationException("boom")
        Catch ex As Exception
            handler.HandleException(ex, True)
        End Try
        Dim logPath As String = Path.Combine(Application.StartupPath, "UnexpectedException_" & name & ".log")
        Dim text As String = File.ReadAllText(logPath)
        ' The file is deleted before the assertions run, so it is removed even when an assertion
        ' fails.
        File.Delete(logPath)
        Assert.Contains("Exception: boom", text)
        Assert.Contains("Module: Tests", text)
        ' The exception is thrown inside this test method, so the log names it as the method.
        Assert.Contains("Method: LogOnlyAppendsTheExceptionToTheModuleLog", text)
    End Sub
End Class
