' Models a window of time that repeats once, daily, weekly, monthly or yearly, and decides whether
' an instant or span falls in the occurrence nearest a given date. NextTimes moves a normal window
' forward by whole repeat periods. NextRepeatTime handles a window whose start is later than its
' end by splitting it into a piece ending at EndTime and a piece from StartTime to the next
' midnight, and IsActiveAtTime chooses between these two paths. Setters mark the object Modified
' unless tracking is suppressed, DataStatus passes Modified up to the owning system, and WriteToDB
' picks insert, delete or update from that status.
Imports System.Drawing
Imports System.Data

Imports ControllerEmulation
Imports ControllerEmulation.SharedLib
Imports GenericCommManager.mdlDeclarations


Namespace CoreFramework

#Region "Non-Water Window"
    ''' <summary>
    ''' NonWaterWindow describes a window of time that mainline flow cannot be turned on 
    ''' due to such things as construction in the area.
    ''' </summary>
    ''' <remarks></remarks>
    <Serializable()> _
    Public Class NonWaterWindow
        Implements ControllerEmulation.IIMMSNonWaterWindow, ControllerEmulation.SharedLib.IDataObject

#Region "Class Declarations"
        'Define options for repeat parameters
        Public Enum RepeatType_rt
            Once = 0
            Daily = 1
            Weekly = 2
            Monthly = 3
            Anually = 4
        End Enum

        Private m_strNote As String
        Private m_intNonWaterWindowID As Integer
        Protected m_dtStartTime As Date
        Protected m_dtEndTime As Date
        Private m_rtRepeat As RepeatType_rt
        Protected m_blnInUse As Boolean
        ''' <summary>
        ''' Not serialized, so after deserialization this is Nothing until DeviceRef or
        ''' NonWaterWindowACC.Program assigns it again.
        ''' </summary>
        <NonSerialized()> Private m_refDevice As GenericCommManager.mdlDeclarations.ISystemDevice
        ''' <summary>
        ''' When True, the tracked setters still store the new value but skip every DataStatus
        ''' change.
        ''' </summary>
        Protected m_blnUpdatesOff As Boolean
        ''' <summary>
        ''' Not serialized. GetPosition falls back to the origin while it is Nothing.
        ''' </summary>
        <NonSerialized()> Private m_graphicObject As BrivanixGraphicObject

#End Region
#Region "Constructor"

#End Region

#Region "Next Start-End Time Search Methods"

        ''' <summary>
        ''' Shifts the window by whole weeks into the week of pointOfViewDate, then one more week if
        ''' that copy has already ended. For example, a window from the 1st 08:00 to the 1st 17:00
        ''' seen from the 16th 12:00 gives 15 days, rounded down to 14, so the copy is the 15th
        ''' 08:00–17:00. That copy has ended, so the result is the 22nd 08:00–17:00.
        ''' </summary>
        Private Sub NextWeekTimes(ByRef dtNextStartTime As Date, ByRef dtNextEndTime As Date, ByVal pointOfViewDate As Date)
            Try
                'First we have to find out how many weeks have passed
                Dim lngWeekDiff As Long
                lngWeekDiff = DateDiff("d", Me.StartTime, pointOfViewDate)
                ' Integer division drops the partial week, so the shift is a multiple of seven and
                ' keeps both the weekday and the time of day.
                lngWeekDiff = (lngWeekDiff \ 7) * 7
                dtNextStartTime = Me.StartTime.AddDays(lngWeekDiff)
                dtNextEndTime = Me.EndTime.AddDays(lngWeekDiff)
                If pointOfViewDate > dtNextEndTime Then
                    dtNextStartTime = Me.StartTime.AddDays(lngWeekDiff + 7)
                    dtNextEndTime = Me.EndTime.AddDays(lngWeekDiff + 7)
                End If

            Catch ex As Exception
                ' Errors go to the shared unexpected-exception handler. The ByRef results keep
                ' whatever was assigned before the failure.
                Dim ueh As New L337Toolkit.UnexpectedExceptionHandler("IMMSSystem")
                ueh.HandleException(ex, True)
            End Try
        End Sub
        ''' <summary>
        ''' Uses the same scheme in calendar months. DateDiff with "m" counts month boundaries
        ''' crossed rather than elapsed months, and AddMonths clamps to the last day of the month,
        ''' so a window on the 31st moved into a 30-day month lands on the 30th.
        ''' </summary>
        Private Sub Nextmonthtimes(ByRef dtNextStartTime As Date, ByRef dtNextEndTime As Date, ByVal pointOfViewDate As Date)
            Try
                'First we have to find out how many months have passed
                Dim lngmonthDiff As Long
                lngmonthDiff = DateDiff("m", Me.StartTime, pointOfViewDate)
                dtNextStartTime = Me.StartTime.AddMonths(lngmonthDiff)
                dtNextEndTime = Me.EndTime.AddMonths(lngmonthDiff)
                ' Steps one more month when the projected copy has already ended before the point
                ' of view, so the caller gets the coming occurrence instead of a past one.
                If pointOfViewDate > dtNextEndTime Then
                    dtNextStartTime = Me.StartTime.AddMonths(lngmonthDiff + 1)
                    dtNextEndTime = Me.EndTime.AddMonths(lngmonthDiff + 1)
                End If

            Catch ex As Exception

                Dim ueh As New L337Toolkit.UnexpectedExceptionHandler("IMMSSystem")
                ueh.HandleException(ex, True)

            End Try
        End Sub
        ''' <summary>
        ''' Yearly variant. DateDiff with "yyyy" is the difference of the year numbers, so a window
        ''' late in one year seen from early in the next gets a difference of 1. Its copy in the new
        ''' year has not ended, so that copy is returned unchanged.
        ''' </summary>
        Private Sub nextyeartimes(ByRef dtNextStartTime As Date, ByRef dtNextEndTime As Date, ByVal pointOfViewDate As Date)
            Try
                'First we have to find out how many years have passed
                Dim lngyearDiff As Long
                lngyearDiff = DateDiff("yyyy", Me.StartTime, pointOfViewDate)
                dtNextStartTime = Me.StartTime.AddYears(lngyearDiff)
                dtNextEndTime = Me.EndTime.AddYears(lngyearDiff)
                If pointOfViewDate > dtNextEndTime Then
                    dtNextStartTime = Me.StartTime.AddYears(lngyearDiff + 1)
                    dtNextEndTime = Me.EndTime.AddYears(lngyearDiff + 1)
                End If

            Catch ex As Exception

                Dim ueh As New L337Toolkit.UnexpectedExceptionHandler("IMMSSystem")
                ueh.HandleException(ex, True)

            End Try
        End Sub

        ''' <summary>
        ''' For a window whose StartTime is later than its EndTime, fills two pieces: the Last pair
        ''' runs from midnight of EndTime's date to EndTime, and the Next pair runs from StartTime
        ''' to the midnight after EndTime's date. For example, StartTime 10th 22:00 with EndTime
        ''' 10th 06:00 gives 10th 00:00–06:00 and 10th 22:00–11th 00:00. For an ordinary window only
        ''' the Last pair is filled.
        ''' </summary>
        Private Sub NextRepeatTime(ByRef dtLastStartTime As Date, ByRef dtLastEndTime As Date, ByRef dtNextStartTime As Date, _
                                   ByRef dtNextEndTime As Date, ByVal pointOfViewDate As Date)
            Try

                If Me.StartTime > Me.EndTime Then

                    ' Beyond the day after StartTime's date the pieces are moved forward by repeat
                    ' type. Before that, the unshifted pieces are used only when the point of view
                    ' lies inside one of them.
                    If Me.StartTime.Date.AddDays(1) < pointOfViewDate Then
                        Select Case m_rtRepeat
                            Case RepeatType_rt.Once
                                dtLastStartTime = Me.EndTime.Date
                                dtLastEndTime = Me.EndTime
                                dtNextStartTime = Me.StartTime
                                dtNextEndTime = Me.EndTime.Date.AddDays(1)
                            ' For example, with EndTime's date on the 10th and a point of view of
                            ' the 15th 03:00, the shift is 5 days, giving 15th 00:00–06:00 and
                            ' 15th 22:00–16th 00:00.
                            Case RepeatType_rt.Daily
                                ' Both pieces are moved forward by the same whole days, from
                                ' EndTime's midnight to pointOfViewDate.
                                dtLastStartTime = DateAdd(DateInterval.Day, DateDiff(DateInterval.Day, Me.EndTime.Date, pointOfViewDate), Me.EndTime.Date)
                                dtLastEndTime = DateAdd(DateInterval.Day, DateDiff(DateInterval.Day, Me.EndTime.Date, pointOfViewDate), Me.EndTime)
                                dtNextStartTime = DateAdd(DateInterval.Day, DateDiff(DateInterval.Day, Me.EndTime.Date, pointOfViewDate), Me.StartTime)
                                dtNextEndTime = DateAdd(DateInterval.Day, DateDiff(DateInterval.Day, Me.EndTime.Date, pointOfViewDate), Me.EndTime.Date.AddDays(1))
                            Case RepeatType_rt.Weekly
                                ' The week count is taken from StartTime. The Next piece ends one
                                ' day after the shifted EndTime date, and the +7/+8 branch moves
                                ' both pieces a week on when the Next piece has already ended.
                                Dim lngDaysAhead As Long = DateDiff("d", Me.StartTime, pointOfViewDate)
                                lngDaysAhead = (lngDaysAhead \ 7) * 7
                                dtLastStartTime = CDate(Me.EndTime.Date).AddDays(lngDaysAhead)
                                dtLastEndTime = CDate(Me.EndTime).AddDays(lngDaysAhead)
                                dtNextStartTime = CDate(Me.StartTime).AddDays(lngDaysAhead)
                                dtNextEndTime = CDate(Me.EndTime.Date).AddDays(lngDaysAhead + 1)
                                If pointOfViewDate > dtNextEndTime Then
                                    dtLastStartTime = CDate(Me.EndTime.Date).AddDays(lngDaysAhead + 7)
                                    dtLastEndTime = CDate(Me.EndTime).AddDays(lngDaysAhead + 7)
                                    dtNextStartTime = CDate(Me.StartTime).AddDays(lngDaysAhead + 7)
                                    dtNextEndTime = CDate(Me.EndTime.Date).AddDays(lngDaysAhead + 8)
                                End If
                            ' The monthly and yearly cases follow the weekly pattern in calendar
                            ' units. The extra day is added after the month or year shift, so the
                            ' Next piece still ends at the midnight after the shifted EndTime
                            ' date.
                            Case RepeatType_rt.Monthly
                                Dim lngmonthDiff As Long
                                lngmonthDiff = DateDiff("m", Me.StartTime, pointOfViewDate)
                                dtLastStartTime = CDate(Me.EndTime.Date).AddMonths(lngmonthDiff)
                                dtLastEndTime = CDate(Me.EndTime).AddMonths(lngmonthDiff)
                                dtNextStartTime = CDate(Me.StartTime).AddMonths(lngmonthDiff)
                                dtNextEndTime = CDate(Me.EndTime.Date).AddMonths(lngmonthDiff).AddDays(1)
                                If pointOfViewDate > dtNextEndTime Then
                                    dtLastStartTime = CDate(Me.EndTime.Date).AddMonths(lngmonthDiff + 1)
                                    dtLastEndTime = CDate(Me.EndTime).AddMonths(lngmonthDiff + 1)
                                    dtNextStartTime = CDate(Me.StartTime).AddMonths(lngmonthDiff + 1)
                                    dtNextEndTime = CDate(Me.EndTime.Date).AddMonths(lngmonthDiff + 1).AddDays(1)
                                End If
                            Case RepeatType_rt.Anually
                                Dim lngyearDiff As Long
                                lngyearDiff = DateDiff("yyyy", Me.StartTime, pointOfViewDate)
                                dtLastStartTime = CDate(Me.EndTime.Date).AddYears(lngyearDiff)
                                dtLastEndTime = CDate(Me.EndTime).AddYears(lngyearDiff)
                                dtNextStartTime = CDate(Me.StartTime).AddYears(lngyearDiff)
                                dtNextEndTime = CDate(Me.EndTime.Date).AddYears(lngyearDiff).AddDays(1)
                                If pointOfViewDate > dtNextEndTime Then
                                    dtLastStartTime = CDate(Me.EndTime.Date).AddYears(lngyearDiff + 1)
                                    dtLastEndTime = CDate(Me.EndTime).AddYears(lngyearDiff + 1)
                                    dtNextStartTime = CDate(Me.StartTime).AddYears(lngyearDiff + 1)
                                    dtNextEndTime = CDate(Me.EndTime.Date).AddYears(lngyearDiff + 1).AddDays(1)
                                End If
                        End Select
                    Else
                        ' Close to the original dates, the unshifted pieces are returned only when
                        ' the point of view falls inside one of them. Otherwise the ByRef outputs
                        ' stay as the caller passed them.
                        If Me.EndTime.Date <= pointOfViewDate Then
                            If (Me.EndTime.Date <= pointOfViewDate And Me.EndTime >= pointOfViewDate) Or _
                            (Me.StartTime <= pointOfViewDate And Me.EndTime.Date.AddDays(1) >= pointOfViewDate) Then
                                dtLastStartTime = Me.EndTime.Date
                                dtLastEndTime = Me.EndTime
                                dtNextStartTime = Me.StartTime
                                dtNextEndTime = Me.EndTime.Date.AddDays(1)
                            End If
                        End If
                    End If
                Else
                    ' An ordinary window that has ended is moved forward with the same helpers
                    ' NextTimes uses, but the result goes into the Last pair.
                    If Me.EndTime < pointOfViewDate Then
                        Select Case m_rtRepeat
                            Case RepeatType_rt.Once
                                dtLastStartTime = Me.StartTime
                                dtLastEndTime = Me.EndTime
                            Case RepeatType_rt.Daily
                                ' Start and end are shifted separately, by whole days counted from
                                ' StartTime and from EndTime respectively.
                                dtLastStartTime = DateAdd(DateInterval.Day, DateDiff(DateInterval.Day, Me.StartTime, pointOfViewDate), Me.StartTime)
                                dtLastEndTime = DateAdd(DateInterval.Day, DateDiff(DateInterval.Day, Me.EndTime, pointOfViewDate), Me.EndTime)
                            Case RepeatType_rt.Weekly
                                NextWeekTimes(dtLastStartTime, dtLastEndTime, pointOfViewDate)
                            Case RepeatType_rt.Monthly
                                Nextmonthtimes(dtLastStartTime, dtLastEndTime, pointOfViewDate)
                            Case RepeatType_rt.Anually
                                nextyeartimes(dtLastStartTime, dtLastEndTime, pointOfViewDate)
                        End Select
                    Else
                        ' A window that has not ended is returned only if it has already started.
                        ' A future window leaves the Last pair untouched.
                        If Me.StartTime <= pointOfViewDate Then

                            If Me.StartTime <= pointOfViewDate And Me.EndTime >= pointOfViewDate Then
                                dtLastStartTime = Me.StartTime
                                dtLastEndTime = Me.EndTime
                            End If
                        End If
                    End If
                    ' An ordinary window has a single piece, so the Next pair is reset to Date's
                    ' default value.
                    dtNextStartTime = Nothing
                    dtNextEndTime = Nothing
                End If
            Catch ex As Exception

            End Try
        End Sub
        ''' <summary>
        ''' Returns the next New window begining and end time since a given time
        ''' </summary>
        ''' <param name="dtS">Begining time of window</param>
        ''' <param name="dtE">Ending time of window</param>
        ''' <param name="pointOfViewDate">Given point of view date</param>
        ''' <remarks></remarks>
        Public Sub NextTimes(ByRef dtS As Date, ByRef dtE As Date, ByVal pointOfViewDate As Date)

            ' A window that has ended is moved forward by repeat type, and Once returns the
            ' original past times. Daily shifts both ends by the whole days since StartTime: 1st
            ' 08:00–17:00 seen from the 5th 10:00 becomes 5th 08:00–17:00.
            If Me.EndTime < pointOfViewDate Then
                Select Case m_rtRepeat
                    Case RepeatType_rt.Once
                        dtS = Me.StartTime
                        dtE = Me.EndTime
                    Case RepeatType_rt.Daily
                        dtS = DateAdd(DateInterval.Day, DateDiff(DateInterval.Day, Me.StartTime, pointOfViewDate), Me.StartTime)
                        dtE = DateAdd(DateInterval.Day, DateDiff(DateInterval.Day, Me.StartTime, pointOfViewDate), Me.EndTime)
                    Case RepeatType_rt.Weekly
                        NextWeekTimes(dtS, dtE, pointOfViewDate)
                    Case RepeatType_rt.Monthly
                        Nextmonthtimes(dtS, dtE, pointOfViewDate)
                    Case RepeatType_rt.Anually
                        nextyeartimes(dtS, dtE, pointOfViewDate)
                End Select
            Else
                ' A window that has not ended is returned unchanged, whether it is still ahead or
                ' already running, so this branch always assigns both ByRef arguments.
                If Me.StartTime > pointOfViewDate Then
                    dtS = Me.StartTime
                    dtE = Me.EndTime
                Else
                    If Me.StartTime <= pointOfViewDate And Me.EndTime >= pointOfViewDate Then
                        dtS = Me.StartTime
                        dtE = Me.EndTime
                    End If
                End If
            End If

        End Sub

        ''' <summary>
        ''' checks if the given overlap is active at any point during a given time period
        ''' </summary>
        ''' <param name="dtDate1">Begining of time period</param>
        ''' <param name="dtDate2">End of time period</param>
        ''' <returns>True if active, False if not</returns>
        ''' <remarks></remarks>
        Public Function IsActiveAtTime(ByVal dtDate1 As Date, ByVal dtDate2 As Date) As Boolean Implements ControllerEmulation.IIMMSNonWaterWindow.IsActiveAtTime
            Dim startTime1, endTime1, startTime2, endTime2 As Date
            Dim LastStartTime As Date
            Dim LastEndTime As Date
            LastStartTime = Nothing
            LastEndTime = Nothing
            Try
                ' For a normal window, the span dtDate1–dtDate2 is compared with the occurrence
                ' found from dtDate1. It overlaps when either end lies inside the occurrence or
                ' the span encloses it. Equal dates reduce this to a single point test.
                If Me.StartTime < Me.EndTime Then
                    NextTimes(LastStartTime, LastEndTime, dtDate1)

                    If dtDate1 <> dtDate2 Then
                        If dtDate1 >= LastStartTime And dtDate1 <= LastEndTime Then
                            Return True
                        End If
                        If dtDate2 >= LastStartTime And dtDate2 <= LastEndTime Then
                            Return True
                        End If
                        ' The span encloses the occurrence, for example 07:00–18:00 against
                        ' 08:00–17:00.
                        If dtDate1 < LastStartTime And dtDate2 > LastEndTime Then
                            Return True
                        End If

                    Else
                        If dtDate1 >= LastStartTime And dtDate1 <= LastEndTime Then
                            Return True
                        End If
                    End If
                Else
                    ' A window whose start equals its end never counts as active.
                    If Me.StartTime = Me.EndTime Then Return False
                    ' When the start is later than the end, each endpoint of the span is checked
                    ' against both pieces from NextRepeatTime.
                    NextRepeatTime(startTime1, endTime1, startTime2, endTime2, dtDate1)

                    If dtDate1 <> dtDate2 Then
                        If dtDate1 >= startTime1 And dtDate1 <= endTime1 Then
                            Return True
                        End If
                        If dtDate1 >= startTime2 And dtDate1 <= endTime2 Then
                            Return True
                        End If
                        If dtDate2 >= startTime1 And dtDate2 <= endTime1 Then
                            Return True
                        End If
                        If dtDate2 >= startTime2 And dtDate2 <= endTime2 Then
                            Return True
                        End If
                    Else
                        If dtDate1 >= startTime1 And dtDate1 <= endTime1 Then
                            Return True
                        End If
                        If dtDate1 >= startTime2 And dtDate1 <= endTime2 Then
                            Return True
                        End If
                    End If
                End If
            Catch ex As Exception

                ' After the handler runs the function reaches its end, so the result is the
                ' Boolean default, False, which is also returned when no test matched.
                Dim ueh As New L337Toolkit.UnexpectedExceptionHandler("IMMSSystem")
                ueh.HandleException(ex, True)

            End Try

        End Function

#End Region
#Region "Custom Properties"
        'Added these to NWW for the Infragistics Report Creator
        Public ReadOnly Property DeviceId() As Int32
            Get
                ' Reads through DeviceRef, so it throws a NullReferenceException while no device
                ' is attached.
                Return DeviceRef.DeviceID
            End Get
        End Property

        Public ReadOnly Property DeviceType() As DeviceType_e
            Get
                Return DeviceRef.DeviceType
            End Get
        End Property

        Public Property NonWaterWindowID() As Integer
            Get
                Return m_intNonWaterWindowID
            End Get
            Set(ByVal Value As Integer)
                m_intNonWaterWindowID = Value
            End Set
        End Property
        Public Overridable Property StartTime() As Date Implements IIMMSNonWaterWindow.StartTime
            Get
                Return m_dtStartTime
            End Get
            Set(ByVal Value As Date)
                m_dtStartTime = Value

                ' The value is stored first. The flag and the loading check only decide whether
                ' the change is tracked.
                If m_blnUpdatesOff Then Exit Property

                ' Changes made while LoadStatusManager reports loading do not mark the object
                ' Modified.
                If Not LoadStatusManager.IsLoading Then
                    Me.DataStatus = DataStatus_e.Modified
                End If

            End Set
        End Property
        Public Overridable Property EndTime() As Date Implements IIMMSNonWaterWindow.EndTime
            Get
                Return m_dtEndTime
            End Get
            Set(ByVal Value As Date)
                m_dtEndTime = Value

                If m_blnUpdatesOff Then Exit Property

                If Not LoadStatusManager.IsLoading Then
                    Me.DataStatus = DataStatus_e.Modified
                End If

            End Set
        End Property
        Public Overridable Property InUse() As Boolean Implements IIMMSNonWaterWindow.InUse
            Get
                Return m_blnInUse
            End Get
            Set(ByVal Value As Boolean)
                m_blnInUse = Value

                If m_blnUpdatesOff Then Exit Property

                If Not LoadStatusManager.IsLoading Then
                    Me.DataStatus = DataStatus_e.Modified
                End If

            End Set
        End Property
        ''' <summary>
        ''' Stored as BrivanixGraphicObject but returned as EmuRectangleGraphic. DirectCast throws
        ''' InvalidCastException if a graphic of another type was stored, while Nothing passes
        ''' through.
        ''' </summary>
        Public Property GraphicObject() As EmuRectangleGraphic Implements ControllerEmulation.IIMMSNonWaterWindow.GraphicObject
            Get
                Return DirectCast(m_graphicObject, EmuRectangleGraphic)
            End Get
            Set(ByVal Value As EmuRectangleGraphic)
                m_graphicObject = Value
            End Set
        End Property
        ''' <summary>
        ''' With no graphic attached the position is (0, 0).
        ''' </summary>
        Public Function GetPosition() As System.Drawing.PointF Implements ControllerEmulation.IIMMSNonWaterWindow.GetPosition
            If Not Me.m_graphicObject Is Nothing Then
                Return Me.m_graphicObject.GetPosition
            Else
                Dim pt As New PointF
                Return pt
            End If
        End Function

        ''' <summary>
        ''' Shared, so all windows use one LoadStatusManager created during the type's shared
        ''' initialization.
        ''' </summary>
        Shared Property MainDBStatus() As LoadStatusManager = New LoadStatusManager()

#End Region

#Region "State Manager"

#End Region

#Region "IDataObject"
        ''' <summary>
        ''' Set here directly or through NonWaterWindowACC.Program. The DataStatus setter casts it
        ''' according to DeviceType when it passes changes up.
        ''' </summary>
        Public Property DeviceRef() As GenericCommManager.mdlDeclarations.ISystemDevice
            Get
                Return m_refDevice
            End Get
            Set(ByVal Value As GenericCommManager.mdlDeclarations.ISystemDevice)
                m_refDevice = Value
            End Set
        End Property


        ''' <summary>
        ''' Changing the repeat type changes how later NextTimes, NextRepeatTime and IsActiveAtTime
        ''' calls move the window.
        ''' </summary>
        Public Overridable Property RepeatType() As RepeatType_rt
            Get
                Return m_rtRepeat
            End Get
            Set(ByVal Value As RepeatType_rt)
                m_rtRepeat = Value

                If m_blnUpdatesOff Then Exit Property

                If Not LoadStatusManager.IsLoading Then
                    Me.DataStatus = DataStatus_e.Modified
                End If

            End Set
        End Property

        Public Property Note() As String

            Get
                Return m_strNote
            End Get
            Set(ByVal Value As String)
                m_strNote = Value

                If m_blnUpdatesOff Then Exit Property

                If Not LoadStatusManager.IsLoading Then
                    Me.DataStatus = DataStatus_e.Modified
                End If

            End Set
        End Property

        ''' <summary>
        ''' A new window starts as NewData, which WriteToDB handles as an insert.
        ''' </summary>
        Private m_dsDataStatus As DataStatus_e = DataStatus_e.NewData
        Public Property DataStatus() As DataStatus_e Implements ControllerEmulation.SharedLib.IDataObject.DataStatus
            Get
                Return m_dsDataStatus
            End Get
            Set(ByVal Value As DataStatus_e)
                ' A status is taken only when IMMSTools.IsNewstatusValid accepts the move from the
                ' current one. A rejected value is dropped without error.
                If IMMSTools.IsNewstatusValid(Me.m_dsDataStatus, Value) Then
                    Me.m_dsDataStatus = Value

                    ' NewData, Modified and Deleted also mark the owning system Modified. Other
                    ' statuses change only this object.
                    Select Case m_dsDataStatus
                        Case DataStatus_e.NewData, DataStatus_e.Modified, DataStatus_e.Deleted

                            ' ACC windows reach their system through Program.Controller.Site. Exit
                            ' Select leaves the outer Select, so the DeviceType dispatch below is
                            ' skipped.
                            If TypeOf Me Is NonWaterWindowACC Then
                                DirectCast(Me, NonWaterWindowACC).Program.Controller.Site.System.DataStatus = DataStatus_e.Modified
                                Exit Select
                            End If

                            ' Device types other than the three listed pass nothing up. DeviceRef
                            ' must be of the class matching DeviceType, or DirectCast throws.
                            Select Case Me.DeviceType

                                Case GenericCommManager.mdlDeclarations.DeviceType_e.IMMS
                                    DirectCast(Me.DeviceRef, IMMSSystem).DataStatus = DataStatus_e.Modified
                                Case GenericCommManager.mdlDeclarations.DeviceType_e.Site
                                    DirectCast(Me.DeviceRef, SiteBase).System.DataStatus = DataStatus_e.Modified
                                Case GenericCommManager.mdlDeclarations.DeviceType_e.Controller
                                    DirectCast(Me.DeviceRef, ControllerBase).Site.System.DataStatus = DataStatus_e.Modified
                            End Select
                    End Select

                End If

            End Set
        End Property

        ''' <summary>
        ''' Unlike the DataStatus setter, this skips IsNewstatusValid and acts only on ACC windows,
        ''' so for a plain NonWaterWindow it does nothing. Exceptions, such as from an ACC window
        ''' with no Program, are discarded.
        ''' </summary>
        Public Sub SetDataStatus(ByVal ds As DataStatus_e)
            Try
                If TypeOf Me Is NonWaterWindowACC AndAlso Me.m_dsDataStatus <> ds Then
                    Me.m_dsDataStatus = ds
                    DirectCast(Me, NonWaterWindowACC).Program.Controller.Site.System.DataStatus = DataStatus_e.Modified
                End If
            Catch ex As Exception

            End Try

        End Sub

        Public Function RefreshFromDB(ByRef conn As System.Data.IDbConnection) As Boolean Implements ControllerEmulation.SharedLib.IDataObject.RefreshFromDB

        End Function

        Public Function RefreshFromDB(ByRef conn As System.Data.IDbConnection, ByVal getParam As Object) As Boolean Implements ControllerEmulation.SharedLib.IDataObject.RefreshFromDB

        End Function

        ''' <summary>
        ''' Picks insert, delete or update from the current status. Any other status writes nothing
        ''' and still returns True. Inserts cast Conn to SqlConnection, so another connection type
        ''' ends in the catch and returns False.
        ''' </summary>
        Public Function WriteToDB(ByRef Conn As System.Data.IDbConnection) As Boolean Implements ControllerEmulation.SharedLib.IDataObject.WriteToDB

            Try
                Select Case Me.m_dsDataStatus
                    Case SharedLib.DataStatus_e.NewData
                        ' ACC windows use their own ACC add, delete and modify routines in each
                        ' branch.
                        If TypeOf Me Is NonWaterWindowACC Then
                            IMMSSQLDBAccess.IMMSSQL2005DBAccess.AddACCNonWaterWindow(DirectCast(Conn, SqlClient.SqlConnection), DirectCast(Me, NonWaterWindowACC), False)
                        Else
                            IMMSSQLDBAccess.IMMSSQL2005DBAccess.AddNonWaterWindow(DirectCast(Conn, SqlClient.SqlConnection), Me, False)
                        End If
                    Case SharedLib.DataStatus_e.Deleted
                        If TypeOf Me Is NonWaterWindowACC Then
                            IMMSSQLDBAccess.IMMSSQL2005DBAccess.DeleteACCNonWaterWindow(Conn, DirectCast(Me, NonWaterWindowACC))
                        Else
                            IMMSSQLDBAccess.IMMSSQL2005DBAccess.DeleteNonWaterWindow(Conn, Me)
                        End If
                    Case SharedLib.DataStatus_e.Modified
                        If TypeOf Me Is NonWaterWindowACC Then
                            IMMSSQLDBAccess.IMMSSQL2005DBAccess.ModifyACCNonWaterWindow(Conn, DirectCast(Me, NonWaterWindowACC))
                        Else
                            IMMSSQLDBAccess.IMMSSQL2005DBAccess.ModifyNonWaterWindow(Conn, Me)
                        End If
                End Select
            Catch ex As Exception
                Return False
            End Try
            ' A failed write returns False from the handler above; reaching here means no error.
            Return True
        End Function


#End Region

    End Class
#End Region

#Region "Non-Water-Window ACC"
    ''' <summary>
    ''' A non-water window bound to an ACC program, which also serves as its device reference.
    ''' Changes to time or use also set the program's SendHeader flag.
    ''' </summary>
    <Serializable()> _
    Public Class NonWaterWindowACC
        Inherits NonWaterWindow
        ''' <summary>
        ''' The reference-date field is assigned directly, so no tracking runs for it here, while
        ''' the repeat type goes through the base property setter.
        ''' </summary>
        Public Sub New()
            m_dtReferenceDate = Now
            MyBase.RepeatType = RepeatType_rt.Daily
        End Sub


#Region "Class Declarations"
        Private m_prgProgram As ACCProgram
        Private m_strDailySchedule As String
        Private m_dtReferenceDate As Date
#End Region

#Region "Custom Properties"
        Public Property Program() As ACCProgram
            Get
                Return m_prgProgram
            End Get
            Set(ByVal Value As ACCProgram)
                m_prgProgram = Value
                ' Assigning Nothing leaves the previous DeviceRef in place. Any other program also
                ' becomes DeviceRef, so DeviceId and DeviceType read from the program.
                If Not Value Is Nothing Then MyBase.DeviceRef = Value
            End Set
        End Property

        ''' <summary>
        ''' The schedule text is stored as given; only change tracking is applied.
        ''' </summary>
        Public Property DailySchedule() As String
            Get
                Return m_strDailySchedule
            End Get
            Set(ByVal Value As String)
                m_strDailySchedule = Value

                If m_blnUpdatesOff Then Exit Property

                If Not LoadStatusManager.IsLoading Then
                    Me.DataStatus = DataStatus_e.Modified
                End If

            End Set
        End Property

        Public Property ReferenceDate() As Date
            Get
                Return m_dtReferenceDate
            End Get
            Set(ByVal Value As Date)
                ' Only the date part is kept, so a value of the 10th 14:30 is stored as the 10th
                ' 00:00.
                m_dtReferenceDate = Value.Date

                If m_blnUpdatesOff Then Exit Property

                If Not LoadStatusManager.IsLoading Then
                    Me.DataStatus = DataStatus_e.Modified
                End If


            End Set
        End Property

        'Note - Changes to StartTime, EndTime and InUse need to set the change
        'status to touch both the nwws parent but also the programs nwws accessed
        'by ACC through their VAr 6
        Public Overrides Property StartTime() As Date
            Get
                Return MyBase.StartTime
            End Get
            Set(ByVal Value As Date)
                ' The base setter has already stored the value and may have marked Modified. This
                ' override sets the status again and adds the SendHeader flag.
                MyBase.StartTime = Value

                'This is to keep the program running speed up during deserealization
                If m_blnUpdatesOff Then Exit Property
                If Not LoadStatusManager.IsLoading Then
                    Me.DataStatus = DataStatus_e.Modified
                    ' SendHeader is set only when a program is attached and no load is in
                    ' progress.
                    If Me.Program Is Nothing = False Then Me.Program.SendHeader = True
                End If

            End Set
        End Property

        Public Overrides Property EndTime() As Date
            Get
                Return MyBase.EndTime
            End Get
            Set(ByVal Value As Date)
                MyBase.EndTime = Value

                If m_blnUpdatesOff Then Exit Property

                If Not LoadStatusManager.IsLoading Then
                    Me.DataStatus = DataStatus_e.Modified
                    If Me.Program Is Nothing = False Then Me.Program.SendHeader = True
                End If
            End Set
        End Property

        Public Overrides Property InUse() As Boolean
            Get
                Return MyBase.InUse
            End Get
            Set(ByVal Value As Boolean)
                MyBase.InUse = Value

                If m_blnUpdatesOff Then Exit Property

                If Not LoadStatusManager.IsLoading Then
                    Me.DataStatus = DataStatus_e.Modified
                    If Me.Program Is Nothing = False Then Me.Program.SendHeader = True
                End If
            End Set
        End Property


#End Region

    End Class
#End Region

End Namespace
