' Writes text lines to a log file through one StreamWriter that the constructor opens via
' CreateLogger, with AutoFlush on. The path and logging option are kept in fields so that AddLine
' can close and reopen the file after a failed write. Errors go to the shared exception handler
' instead of being raised, except in CloseLogger, which discards them.
Imports System.IO
Imports ControllerEmulation


Public Class CustomLogger
    Private _logger As StreamWriter
    Private _filePath As String
    Private _logOpt As EMULoggingOptions

    Private handler As New L337Toolkit.UnexpectedExceptionHandler("IMMSTools")

    Public Sub New(ByVal path As String, ByVal logOpt As EMULoggingOptions)
        Try
            CreateLogger(path, logOpt)
        Catch ex As Exception
            handler.HandleException(ex, True)
        End Try
    End Sub

    Public Sub CreateLogger(ByVal path As String, ByVal logOpt As EMULoggingOptions)
        Try
            _logOpt = logOpt
            Dim append As Boolean
            If logOpt = EMULoggingOptions.logNewFile Then
                append = True
            Else
                append = False
            End If

            _filePath = path

            ' If opening throws (bad path, file locked), the assignment never happens and Logger
            ' keeps its previous value, which is Nothing on first creation, so later writes fail
            ' and go through the reopen path in AddLine.
            Me.Logger = New StreamWriter(path, append)

            ' With AutoFlush on, each WriteLine reaches the file without a call to SaveLogger.
            Logger.AutoFlush = True
        Catch ex As Exception
            handler.HandleException(ex, True)
        End Try

    End Sub

    Public Property Logger() As StreamWriter
        Get
            Return _logger
        End Get
        Set(ByVal Value As StreamWriter)
            _logger = Value
        End Set
    End Property

    Public Sub AddLineFeed()
        Try
            AddLine(vbCr)
        Catch ex As Exception
            handler.HandleException(ex, True)
        End Try

    End Sub

    Public Sub AddSeparator()
        Try
            AddLine("- - - - - - - - - - - - - - - - - - - -")
        Catch ex As Exception
            handler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' With the default blnTimeStamp, "Started" is written as "Started @ Time = " followed by
    ''' Now.ToLongTimeString in the current culture; pass False to write the text unchanged.
    ''' </summary>
    Public Sub AddLine(ByVal strLine As String, Optional ByVal blnTimeStamp As Boolean = True)
        Try

            If blnTimeStamp Then
                strLine = strLine & " @ Time = " & Now.ToLongTimeString
            End If
            Logger.WriteLine(strLine)

        Catch ex As Exception
            ' retry to open log file.
            Try
                Try
                    ' Closing the broken writer first releases its file handle before CreateLogger
                    ' opens the same path again. Errors from either step are ignored, the line
                    ' that failed is not written again, and the original exception still goes to
                    ' the handler.
                    Logger.Close()
                Catch exC As Exception
                End Try
                Me.CreateLogger(_filePath, _logOpt)
            Catch exB As Exception
            End Try
            handler.HandleException(ex, True)
        End Try
    End Sub

    Public Sub ClearLogger()
        Try
        Catch ex As Exception
            handler.HandleException(ex, True)
        End Try

    End Sub

    Public Sub LoadLast()
        Try
        Catch ex As Exception
            handler.HandleException(ex, True)
        End Try
    End Sub

    Public Sub SaveLogger()
        Try
            Logger.Flush()
        Catch ex As Exception
            handler.HandleException(ex, True)
        End Try
    End Sub

    Public Sub CloseLogger()
        Try
            ' The writer is flushed and closed but not set to Nothing, so a later AddLine fails on
            ' the closed writer and its catch block reopens the file.
            If Not Logger Is Nothing Then
                Logger.Flush()
                Logger.Close()
            End If
        Catch ex As Exception
        End Try
    End Sub


End Class
