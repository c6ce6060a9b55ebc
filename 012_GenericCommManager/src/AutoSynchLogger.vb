' Writes a text log file for synchronisation runs, either directly to disk or by buffering lines
' in memory and writing them later. The constructor opens the file once, and every write goes
' through that one StreamWriter, so the file must open before any output can reach disk. AddLine,
' AddSeparator and AddLineFeed only fill the Lines buffer. WriteToFile copies the buffer to the
' file, ClearLogger empties it, and CloseLogger ends the file. Failures inside the methods go to
' the shared UnexpectedExceptionHandler instead of reaching the caller.
Option Strict On
Imports System
Imports System.IO
Imports L337Toolkit

Public Class AutoSynchLogger
    Private _sw As StreamWriter
    Private _Lines As New Specialized.StringCollection
    Private _ex As New UnexpectedExceptionHandler("CommMGR")
    Public Sub New(ByVal path As String, ByVal logOpt As SynchLoggingOptions)
        Try
            Dim appnd As Boolean
            ' With SynchLoggingOptions.Append the existing file content is kept; any other option
            ' makes the StreamWriter overwrite the file.
            If logOpt = SynchLoggingOptions.Append Then
                appnd = True
            Else
                appnd = False
            End If
            Me.Logger = New StreamWriter(path, appnd)
            ' Each WriteLine is pushed to the file at once, so written lines are on disk even if
            ' CloseLogger is never called.
            Me.Logger.AutoFlush = True
        Catch ex As Exception
            ' If the file cannot be opened, Logger stays Nothing, and each later write throws a
            ' NullReferenceException that its own handler catches.
            _ex.HandleException(ex, True)
        End Try
    End Sub
    Public Property Logger() As StreamWriter
        Get
            Return Me._sw
        End Get
        Set(ByVal Value As StreamWriter)
            Me._sw = Value
        End Set
    End Property
    Public Sub AddLineFeed()
        Try
            ' The entry is buffered on its own, and WriteToFile writes it with WriteLine, so it
            ' yields a carriage return followed by the writer's line terminator.
            Me._Lines.Add(vbCr)
        Catch ex As Exception
            _ex.HandleException(ex, True)
        End Try
    End Sub
    Public Sub AddSeparator()
        Try
            ' Nineteen "- " pairs plus a final dash make a 39-character dashed rule.
            Me._Lines.Add("- " & "- " & "- " & "- " & "- " & "- " & "- " & "- " & "- " & "- " & _
                            "- " & "- " & "- " & "- " & "- " & "- " & "- " & "- " & "- " & "-")
        Catch ex As Exception
            _ex.HandleException(ex, True)
        End Try
    End Sub
    Public Sub WriteLine(ByVal strLine As String)
        Try
            ' Bypasses the Lines buffer, so this text can land in the file ahead of lines that
            ' were added earlier but not yet written by WriteToFile.
            Me.Logger.WriteLine(strLine)
        Catch ex As Exception
            _ex.HandleException(ex, True)
        End Try
    End Sub
    Public Sub AddLine(ByVal strLine As String, Optional ByVal blnTimeStamp As Boolean = True)
        Try
            If blnTimeStamp Then
                ' Example: "Sync done" becomes "Sync done @ Time = " followed by the current time
                ' in the culture's long time format.
                strLine = strLine & " @ Time = " & Now.ToLongTimeString()
            End If
            Me._Lines.Add(strLine)
        Catch ex As Exception
            _ex.HandleException(ex, True)
        End Try
    End Sub
    Public Sub ClearLogger()
        Try
            ' This is the only method that empties the buffer, because WriteToFile leaves it as it
            ' is.
            Me.Lines.Clear()
        Catch ex As Exception
            _ex.HandleException(ex, True)
        End Try
    End Sub
    Public Sub LoadLast()
        Try


        Catch ex As Exception
            _ex.HandleException(ex, True)
        End Try
    End Sub
    Public Sub SaveLogger()
        Try


        Catch ex As Exception
            _ex.HandleException(ex, True)
        End Try
    End Sub
    Public Sub CloseLogger()
        Try
            ' Flush comes before Close. After Close, further writes throw ObjectDisposedException,
            ' which each method's handler catches.
            Me.Logger.Flush()
            Me.Logger.Close()
        Catch ex As Exception
            _ex.HandleException(ex, True)
        End Try
    End Sub
    Public Property Lines() As Specialized.StringCollection
        Get
            Return Me._Lines
        End Get
        Set(ByVal Value As Specialized.StringCollection)
            Me._Lines = Value
        End Set
    End Property
    Public Sub WriteToFile()
        Try
            ' Entries are written in the order they were added, and the buffer is not cleared, so
            ' two calls without ClearLogger between them write the same lines twice.
            If Me.Lines.Count > 0 Then
                Dim enu As Specialized.StringEnumerator = Lines.GetEnumerator()
                Dim col As String
                While enu.MoveNext()
                    col = enu.Current
                    Me.Logger.WriteLine(col)
                End While
            End If
        Catch ex As Exception
            _ex.HandleException(ex, True)
        End Try
    End Sub
End Class
