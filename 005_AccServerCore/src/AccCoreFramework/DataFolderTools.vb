Imports L337Toolkit.UnexpectedExceptionHandler
Imports System.Reflection
Imports System.IO

Namespace AccCoreFramework
Public Class DataFolderTools
    ''' <summary>
    ''' Builds a version string from the entry assembly's version, with its parts joined by dots.
    ''' </summary>
    Public Shared Function GetApplicationVersion() As String
        Try
            Dim lMajor, lMinor, lRevision, lBuild As Integer
            lMajor = [Assembly].GetEntryAssembly.GetName().Version().Major
            lMinor = [Assembly].GetEntryAssembly.GetName().Version().Minor
            lBuild = [Assembly].GetEntryAssembly.GetName().Version().Build
            lRevision = [Assembly].GetEntryAssembly.GetName().Version().Revision
            Dim lVersion As String = lMajor & "." & lMinor & "." & lBuild
            Return lVersion
        Catch ex As Exception
            ' Errors go to the toolkit handler; if HandleException returns, control falls off the
            ' end and the function yields Nothing.
            Dim eh As New L337Toolkit.UnexpectedExceptionHandler("ACCCommServer")
            eh.HandleException(ex, True)
        End Try

    End Function
    ''' <summary>
    ''' Each call reads the entry assembly name again and checks the disk; the returned path has no
    ''' trailing separator.
    ''' </summary>
    Public Shared Function GetDataPath() As String
        Try
            ' Produces a folder named after the entry assembly under the common application data
            ' folder.
            Dim lPath As String = Environment.GetFolderPath(System.Environment.SpecialFolder.CommonApplicationData) & "\Northwind Systems\" & [Assembly].GetEntryAssembly.GetName().Name
            ' Runs on every call, so a deleted folder is recreated before the path is returned.
            If Not Directory.Exists(lPath) Then Directory.CreateDirectory(lPath)
            Return lPath
        Catch ex As Exception
            ' Errors are reported under a different handler name from GetApplicationVersion; as
            ' there, if HandleException returns, the function yields Nothing.
            Dim eh As New L337Toolkit.UnexpectedExceptionHandler("ACCClasses")
            eh.HandleException(ex, True)
        End Try

    End Function
End Class
End Namespace
