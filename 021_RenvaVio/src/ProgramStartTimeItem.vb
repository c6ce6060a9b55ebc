' Holds one row of program start time data for a grid (name, configured start, actual start and a
' numeric ID) and orders such rows through IComparable. CompareTo puts items whose start time is
' off after every timed item. It orders timed items by time of day with later times first, and
' breaks ties by LocalID with higher IDs first. Option Compare Text makes the string equality
' checks below case-insensitive.
Option Compare Text
Option Explicit On
Option Strict On

Imports L337Toolkit
Imports GenericCommManager

Public Class ProgramStartTimeItem
    Implements System.IComparable

    Dim _Name As String
    Dim _StartTime As String
    Dim _ActualStart As String
    Dim _LocalID As Integer
    Dim uex As New L337Toolkit.UnexpectedExceptionHandler("frmStartTimes")

#Region "   Properties"

    Public Property Name() As String
        Get
            Return _Name
        End Get
        Set(ByVal Value As String)
            _Name = Value
        End Set
    End Property

    <System.ComponentModel.Browsable(False)> _
    Public Property LocalID() As Integer
        Get
            Return _LocalID
        End Get
        Set(ByVal Value As Integer)
            _LocalID = Value
        End Set
    End Property

    Public Property StartTime() As String
        Get
            Return _StartTime
        End Get
        Set(ByVal Value As String)
            _StartTime = Value
        End Set
    End Property

    Public Property ActualStart() As String
        Get
            Return _ActualStart
        End Get
        Set(ByVal Value As String)
            _ActualStart = Value
        End Set
    End Property

#End Region

#Region "    Private Functions"

    ''' <summary>
    ''' Tests another item's start time against the localized off text, while IsStartTimeOff below
    ''' tests this item's own value against the literal OFF.
    ''' </summary>
    Private Function IsStartTimeObjOff(ByVal objectToCheck As String) As Boolean

        Return (objectToCheck.ToUpper = I18n.GetString("EMUL_OFF_148"))

    End Function
    Private Function IsStartTimeOff() As Boolean

        Return (_StartTime.ToUpper = "OFF")

    End Function

    ''' <summary>
    ''' A positive result means this item sorts after obj. Example: this at 6:30 and obj at 18:00
    ''' gives object1Time &lt; object2Time, so the result is 1 and this item follows. Equal times,
    ''' or two off items, return obj.LocalID minus this LocalID, so IDs 5 and 2 give 3. If a time
    ''' cannot be parsed, the exception is handled and the function falls through to return 0.
    ''' </summary>
    Public Function CompareTo(ByVal obj As Object) As Integer Implements System.IComparable.CompareTo

        Dim object1Time As Date
        Dim object2Time As Date
        Dim tempStartTime As ProgramStartTimeItem = CType(obj, ProgramStartTimeItem)

        Try
            If Me.IsStartTimeOff() Then
                If Me.IsStartTimeObjOff(tempStartTime.StartTime) Then
                    Return (tempStartTime.LocalID - LocalID)
                Else
                    Return (1)
                End If
            ElseIf Me.IsStartTimeObjOff(tempStartTime.StartTime) Then
                Return (-1)
            Else
                Try
                    ' CDate parses the text, ToShortTimeString drops the date part, and TimeValue
                    ' turns the result back into a time of day, so only the clock time is
                    ' compared.
                    object1Time = TimeValue(CDate(StartTime).ToShortTimeString)
                    object2Time = TimeValue(CDate(tempStartTime.StartTime).ToShortTimeString)

                    If object1Time = object2Time Then
                        Return (tempStartTime.LocalID - LocalID)
                    ElseIf object1Time > object2Time Then
                        Return (-1)
                    Else
                        Return (1)
                    End If
                Catch ex As Exception
                    uex.HandleException(ex, True)
                End Try

            End If
        Catch ex As Exception
            uex.HandleException(ex, True)
        End Try

    End Function

#End Region

End Class
