' Models calendar notes with a date, message and recurrence, tracks each note's change state, and
' keeps notes in collections that find the ones falling on a given day and save them. Setting a
' note's date, message or recurrence marks it Modified unless the shared MainDBStatus reports a
' load in progress. Marking a note also flags the system it belongs to as Modified. Notes.Remove
' only flags saved notes, and Notes.WriteToDB writes every note and then drops the deleted ones.
' The file also holds plain containers for off dates, analysis settings and historical irrigation
' events.
Imports ControllerEmulation.SharedLib
Imports L337Toolkit
Imports GenericCommManager.mdlDeclarations 'for ISystemDevice interface

Namespace CoreFramework
    ''' <summary>
    ''' One calendar note whose DataStatus decides whether WriteToDB inserts, updates or deletes it,
    ''' and whose changes are passed up to the owning system through SystemDevice.
    ''' </summary>
    <Serializable()> Public Class Note
        Implements IDataObject
        Private miNoteID As Integer
        ''' <summary>
        ''' Defaults to today at midnight: the short date string holds no time part, so DateValue
        ''' gives back only the date.
        ''' </summary>
        Private mdtNoteDate As Date = DateValue(Now.ToShortDateString)
        Private msNoteMessage As String
        ''' <summary>
        ''' Starts as NewLoad, so a note that has not been saved goes down the insert path in
        ''' WriteToDB.
        ''' </summary>
        Private miDataStatus As DataStatus_e = DataStatus_e.NewLoad
        ''' <summary>
        ''' Owner whose system gets flagged Modified whenever this note's DataStatus changes; left
        ''' as Nothing, the flagging is skipped.
        ''' </summary>
        Private mISystemDevice As ISystemDevice
        ''' <summary>
        ''' Marked NonSerialized, so this handler is not carried along when the note is serialized.
        ''' </summary>
        <NonSerialized()> Private moExceptionHandler As New L337Toolkit.UnexpectedExceptionHandler("IMMSSystem")
        Private moRecurrence As EnumNoteRecurrence = EnumNoteRecurrence.Once
        ''' <summary>
        ''' Shared by every Note instance, so one loading flag turns off change tracking for all
        ''' notes at once, not just for one.
        ''' </summary>
        Private Shared mMainDBStatus As New LoadStatusManager
        ''' <summary>
        ''' Callers loading notes from the database should put this manager into its loading state
        ''' first, so that filling the properties does not mark every note Modified.
        ''' </summary>
        Public Shared Property MainDBStatus() As LoadStatusManager
            Get
                Return mMainDBStatus
            End Get

            Set(ByVal Value As LoadStatusManager)
                mMainDBStatus = Value
            End Set

        End Property
        Public Property SystemDevice() As ISystemDevice
            Get
                Return mISystemDevice
            End Get
            Set(ByVal Value As ISystemDevice)
                mISystemDevice = Value
            End Set
        End Property
        ''' <summary>
        ''' Copies ID, date, message and recurrence through the properties, so outside a load each
        ''' assignment asks for Modified on the copy. SystemDevice is not copied, so no system is
        ''' flagged. If an exception occurs it goes to the handler and Nothing is returned.
        ''' </summary>
        Public Function Clone() As Note
            Try
                Dim ret As New Note

                ret.NoteID = Me.NoteID
                ret.NoteDate = Me.NoteDate
                ret.NoteMessage = Me.NoteMessage
                ret.Recurrence = Me.Recurrence
                Return ret
            Catch ex As Exception
                moExceptionHandler.HandleException(ex, True)
            End Try
        End Function

        Public Property NoteID() As Integer
            Get
                NoteID = miNoteID
            End Get
            Set(ByVal Value As Integer)
                miNoteID = Value
            End Set
        End Property
        Public Property NoteDate() As Date
            Get
                Return mdtNoteDate
            End Get
            Set(ByVal Value As Date)
                mdtNoteDate = Value
                ' Edits made while the shared load flag is set are taken as database values and
                ' leave the status alone.
                If mMainDBStatus.IsLoading = False Then
                    DataStatus = DataStatus_e.Modified
                End If
            End Set
        End Property
        Public Property NoteMessage() As String
            Get
                Return msNoteMessage
            End Get
            Set(ByVal Value As String)
                msNoteMessage = Value
                If mMainDBStatus.IsLoading = False Then
                    DataStatus = DataStatus_e.Modified
                End If
            End Set
        End Property
        Public Property Recurrence() As EnumNoteRecurrence
            Get
                Return moRecurrence
            End Get
            Set(ByVal Value As EnumNoteRecurrence)
                moRecurrence = Value
                If mMainDBStatus.IsLoading = False Then
                    DataStatus = DataStatus_e.Modified
                End If
            End Set
        End Property

        ''' <summary>
        ''' Any change goes through IsNewstatusValid; a transition it rejects leaves the status as
        ''' it was and flags nothing.
        ''' </summary>
        Public Property DataStatus() As DataStatus_e Implements IDataObject.DataStatus
            Get
                Return miDataStatus
            End Get
            Set(ByVal Value As DataStatus_e)
                If IsNewstatusValid(miDataStatus, Value) = True Then
                    miDataStatus = Value
                    ' Only NewLoad, Modified and Deleted go on to flag the owner; any other
                    ' accepted status is stored but exits before the owner is touched.
                    Select Case miDataStatus
                        Case DataStatus_e.NewLoad
                        Case DataStatus_e.Modified
                        Case DataStatus_e.Deleted
                        Case Else
                            Exit Property
                    End Select
                    ' Walks up to the owning system from whichever level owns the note: the system
                    ' itself, a site's System, or a controller's Site.System.
                    If TypeOf (mISystemDevice) Is IMMSSystem Then
                        CType(mISystemDevice, IMMSSystem).DataStatus = DataStatus_e.Modified
                    ElseIf TypeOf (mISystemDevice) Is SiteBase Then
                        CType(mISystemDevice, SiteBase).System.DataStatus = DataStatus_e.Modified
                    ElseIf TypeOf (mISystemDevice) Is ControllerBase Then
                        CType(mISystemDevice, ControllerBase).Site.System.DataStatus = DataStatus_e.Modified
                    End If
                End If
            End Set
        End Property
        ''' <summary>
        ''' Has no body, so it returns the Boolean default, False, without reading anything.
        ''' </summary>
        Public Overloads Function RefreshFromDB(ByRef conn As System.Data.IDbConnection) As Boolean Implements IDataObject.RefreshFromDB

        End Function
        ''' <summary>
        ''' Ignores getParam and defers to the single-argument overload.
        ''' </summary>
        Public Overloads Function RefreshFromDB(ByRef conn As System.Data.IDbConnection, ByVal getParam As Object) As Boolean Implements IDataObject.RefreshFromDB
            Return RefreshFromDB(conn)
        End Function
        ''' <summary>
        ''' Chooses insert, delete or update from DataStatus. New notes need Conn to be a
        ''' SqlClient.SqlConnection; any other connection type fails the cast, and the Catch ends
        ''' the write and returns False.
        ''' </summary>
        Public Function WriteToDB(ByRef Conn As System.Data.IDbConnection) As Boolean Implements IDataObject.WriteToDB
            Try
                Select Case miDataStatus
                    Case DataStatus_e.NewLoad
                        Call IMMSSQLDBAccess.IMMSSQL2005DBAccess.AddNote(CType(Conn, System.Data.SqlClient.SqlConnection), Me, False)
                    Case DataStatus_e.Deleted
                        Call IMMSSQLDBAccess.IMMSSQL2005DBAccess.DeleteNote(Conn, Me)
                    Case DataStatus_e.Modified
                        Call IMMSSQLDBAccess.IMMSSQL2005DBAccess.ModifyNote(Conn, Me)
                End Select
                ' Also reached for any status other than the three above, in which case nothing is
                ' written but True is still returned.
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function
        Public Sub New()
            MyBase.New()
        End Sub
    End Class


    ''' <summary>
    ''' Holds the result of a recurrence search; it does no status tracking or database work.
    ''' </summary>
    Public Class NotesList
        Inherits CollectionBase

        Public Sub New()

        End Sub
        Public Function Remove(ByVal obj As Object) As Boolean
            Try
                Me.InnerList.Remove(obj)
            Catch ex As Exception

            End Try
        End Function
        Public Function Contains(ByVal obj As Object) As Boolean
            Try
                Return Me.InnerList.Contains(obj)
            Catch ex As Exception

            End Try
        End Function

        ''' <summary>
        ''' The TypeOf test fails only for Nothing, so null entries are skipped and never added to
        ''' the list.
        ''' </summary>
        Public Function Add(ByVal value As Note) As Integer
            If TypeOf (value) Is Note Then
                Me.InnerList.Add(value)
            End If
        End Function
        ''' <summary>
        ''' Each element is cast to Note by the loop variable, so an element of another type throws
        ''' InvalidCastException here, since this method has no Try. Nothing elements are skipped by
        ''' Add.
        ''' </summary>
        Public Sub AddRange(ByVal c As ICollection)
            Dim tmp As Note
            For Each tmp In c
                Add(tmp)
            Next
        End Sub
        ''' <summary>
        ''' The getter casts, so an entry that is not a Note throws. The setter accepts Nothing,
        ''' which Add does not.
        ''' </summary>
        Default Public Property Item(ByVal index As Integer) As Note
            Get
                Return CType(Me.InnerList.Item(index), Note)
            End Get
            Set(ByVal Value As Note)
                If TypeOf (Value) Is Note Or Value Is Nothing Then
                    Me.InnerList.Item(index) = Value
                End If
            End Set
        End Property
    End Class
    ''' <summary>
    ''' The collection of notes for one owner; it supports lookup by date and saving, and removal is
    ''' deferred until the next WriteToDB.
    ''' </summary>
    Public Class Notes
        Inherits CollectionBase
        Implements IDataObject
        Public Sub New()
            MyBase.New()
        End Sub
        ''' <summary>
        ''' Looks only at one-time notes and returns the first whose calendar date equals dtVal's,
        ''' ignoring the time of day; with no match the result is Nothing.
        ''' </summary>
        Public Function GetNoteByDate(ByVal dtVal As Date) As Note
            Dim objNotes As Note

            For Each objNotes In Me.InnerList
                If objNotes.Recurrence = EnumNoteRecurrence.Once Then
                    ' Both sides go through a string and back through DateValue, so only the date
                    ' parts are compared.
                    If DateValue(CType(objNotes.NoteDate.Date, String)) = DateValue(CType(dtVal, String)) Then Return objNotes
                End If
            Next
        End Function
        ''' <summary>
        ''' Gathers every recurring note that falls on dtVal, keeping list order. Weekly notes match
        ''' on weekday alone, with no start-date limit, so a note dated on a Monday matches every
        ''' Monday, earlier ones included. An exception makes the function return Nothing instead of
        ''' a partial list.
        ''' </summary>
        Public Function GetRecurranceNotes(ByVal dtVal As Date) As NotesList
            Try
                Dim retVal As New NotesList
                Dim tmp As Note
                Dim dtEventDate As Date

                For Each tmp In Me.InnerList
                    If tmp.Recurrence <> EnumNoteRecurrence.Once Then
                        dtEventDate = tmp.NoteDate
                        Select Case tmp.Recurrence
                            Case EnumNoteRecurrence.Weekly
                                If tmp.NoteDate.DayOfWeek = dtVal.DayOfWeek Then retVal.Add(tmp)
                            Case EnumNoteRecurrence.Monthly
                                ' A monthly note dated the 31st matches only dates numbered 31, so
                                ' it is missed in months with fewer days; the same-date test is
                                ' already covered by the day test.
                                If DateValue(CType(dtVal, String)) = DateValue(CType(dtEventDate.Date, String)) Then
                                    retVal.Add(tmp)
                                ElseIf DateAndTime.Day(dtVal) = DateAndTime.Day(dtEventDate.Date) Then
                                    retVal.Add(tmp)
                                End If
                            Case EnumNoteRecurrence.Yearly
                                ' Yearly notes match on month and day from the note's own year
                                ' onward. A note dated 15 Mar 2020 matches 15 Mar 2023 but not 15
                                ' Mar 2019, and one dated 29 Feb matches only in leap years.
                                If Year(dtVal) >= Year(dtEventDate) Then
                                    'same month and day
                                    If Month(dtVal) = Month(dtEventDate) And _
                                        DateAndTime.Day(dtVal) = DateAndTime.Day(dtEventDate) Then
                                        retVal.Add(tmp)
                                    End If
                                End If
                        End Select
                    End If
                Next
                Return retVal
            Catch ex As Exception
            End Try
        End Function
        ''' <summary>
        ''' Uses the same weekly, monthly and yearly rules as GetRecurranceNotes, but returns the
        ''' first match in list order, or Nothing if none is found or an exception occurs.
        ''' </summary>
        Public Function GetRecurranceNote(ByVal dtVal As Date) As Note
            Try
                Dim objNotes As Note
                Dim dtEventDate As Date

                For Each objNotes In Me.InnerList
                    If objNotes.Recurrence <> EnumNoteRecurrence.Once Then
                        dtEventDate = objNotes.NoteDate
                        Select Case objNotes.Recurrence
                            Case EnumNoteRecurrence.Weekly
                                If objNotes.NoteDate.DayOfWeek = dtVal.DayOfWeek Then Return objNotes
                            Case EnumNoteRecurrence.Monthly
                                If DateValue(CType(dtVal, String)) = DateValue(CType(dtEventDate, String)) Then
                                    Return objNotes
                                ElseIf DateAndTime.Day(dtVal) = DateAndTime.Day(dtEventDate) Then
                                    Return objNotes
                                End If
                            Case EnumNoteRecurrence.Yearly
                                If Year(dtVal) >= Year(dtEventDate) Then
                                    'same month and day
                                    If Month(dtVal) = Month(dtEventDate) And _
                                        DateAndTime.Day(dtVal) = DateAndTime.Day(dtEventDate) Then
                                        Return objNotes
                                    End If
                                End If
                        End Select

                    End If
                Next
            Catch ex As Exception
            End Try
        End Function
        ''' <summary>
        ''' Adds without checking status or ownership; the note keeps whatever DataStatus it already
        ''' has.
        ''' </summary>
        Public Sub Add(ByVal objNote As Note)
            Try
                Me.InnerList.Add(objNote)

            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>
        ''' A NewLoad note was never saved, so it is dropped at once. Any other note is only marked
        ''' Deleted and stays in the list, so WriteToDB can delete its row and then remove it.
        ''' </summary>
        Public Sub Remove(ByVal obj As Note)
            Try
                If obj.DataStatus = DataStatus_e.NewLoad Then
                    Me.InnerList.Remove(obj)
                Else
                    obj.DataStatus = DataStatus_e.Deleted
                End If
            Catch ex As Exception
            End Try
        End Sub
        ''' <summary>
        ''' Removes the note outright, whatever its status, so no delete reaches the database
        ''' through WriteToDB.
        ''' </summary>
        Public Sub ObjectRemoved(ByRef obj As Note)
            Try
                Me.InnerList.Remove(obj)
            Catch ex As Exception
            End Try
        End Sub
        ''' <summary>
        ''' Reading an index out of range is caught and gives Nothing instead of an exception;
        ''' writing one is not caught.
        ''' </summary>
        Default Public Property Item(ByVal index As Integer) As Note
            Get
                Try
                    Return CType(Me.InnerList.Item(index), Note)
                Catch ex As Exception
                End Try
            End Get
            Set(ByVal Value As Note)
                Me.InnerList.Item(index) = Value
            End Set
        End Property
        ''' <summary>
        ''' Empty accessors: reading gives the enum default, and setting does nothing, so the
        ''' collection holds no status of its own.
        ''' </summary>
        Public Property DataStatus() As ControllerEmulation.SharedLib.DataStatus_e Implements ControllerEmulation.SharedLib.IDataObject.DataStatus
            Get
            End Get
            Set(ByVal Value As ControllerEmulation.SharedLib.DataStatus_e)

            End Set
        End Property

        ''' <summary>
        ''' Both RefreshFromDB overloads are empty and return False.
        ''' </summary>
        Public Overloads Function RefreshFromDB(ByRef conn As System.Data.IDbConnection) As Boolean Implements ControllerEmulation.SharedLib.IDataObject.RefreshFromDB

        End Function
        Public Overloads Function RefreshFromDB(ByRef conn As System.Data.IDbConnection, ByVal getParam As Object) As Boolean Implements ControllerEmulation.SharedLib.IDataObject.RefreshFromDB

        End Function
        ''' <summary>
        ''' Saving happens in two passes: first every note runs its own insert, update or delete,
        ''' then the notes marked Deleted are taken out of the list.
        ''' </summary>
        Public Function WriteToDB(ByRef Conn As System.Data.IDbConnection) As Boolean Implements ControllerEmulation.SharedLib.IDataObject.WriteToDB
            Try
                Dim i As Integer
                Dim tmp As Note
                For Each tmp In MyBase.InnerList
                    tmp.WriteToDB(Conn)
                Next
                ' Goes backwards so that removing an item does not shift the indices still to be
                ' visited.
                For i = Me.InnerList.Count - 1 To 0 Step -1
                    tmp = CType(Me.InnerList(i), Note)
                    If tmp.DataStatus = DataStatus_e.Deleted Then
                        Me.InnerList.Remove(tmp)
                    End If
                Next
            Catch ex As Exception

            End Try
        End Function

    End Class

    'the following classes are used for loading off date information from the db
    Public Class OffDate
        Implements IDataObject
        Private miiDOffDate As Integer
        Private miiDDevice As Integer
        Private miiDDeviceType As Integer
        Private mdOffDate As Date
        Private msNote As String
        ''' <summary>
        ''' Recurrence is kept as a raw Integer here, unlike the enum on Note.
        ''' </summary>
        Private miiDRecurrence As Integer
        Public Property OffDateID() As Integer
            Get
                Return miiDOffDate
            End Get
            Set(ByVal Value As Integer)
                miiDOffDate = Value
            End Set
        End Property
        Public Property DeviceID() As Integer
            Get
                Return miiDDevice
            End Get
            Set(ByVal Value As Integer)
                miiDDevice = Value
            End Set
        End Property
        Public Property DeviceType() As Integer
            Get
                Return miiDDeviceType
            End Get
            Set(ByVal Value As Integer)
                miiDDeviceType = Value
            End Set
        End Property
        Public Property OffDateDate() As Date
            Get
                Return mdOffDate
            End Get
            Set(ByVal Value As Date)
                mdOffDate = Value
            End Set
        End Property
        Public Property Note() As String
            Get
                Return msNote
            End Get
            Set(ByVal Value As String)
                msNote = Value
            End Set
        End Property
        Public Property Recurrence() As Integer
            Get
                Return miiDRecurrence
            End Get
            Set(ByVal Value As Integer)
                miiDRecurrence = Value
            End Set
        End Property
        ''' <summary>
        ''' Empty accessors: the getter returns the enum default and the setter discards the value.
        ''' </summary>
        Public Property DataStatus() As ControllerEmulation.SharedLib.DataStatus_e Implements ControllerEmulation.SharedLib.IDataObject.DataStatus
            Get

            End Get
            Set(ByVal Value As ControllerEmulation.SharedLib.DataStatus_e)

            End Set
        End Property

        ''' <summary>
        ''' This and the other IDataObject methods below hold only empty Try blocks, so each returns
        ''' False.
        ''' </summary>
        Public Overloads Function RefreshFromDB(ByRef conn As System.Data.IDbConnection) As Boolean Implements ControllerEmulation.SharedLib.IDataObject.RefreshFromDB
            Try

            Catch ex As Exception

            End Try
        End Function
        Public Overloads Function RefreshFromDB(ByRef conn As System.Data.IDbConnection, ByVal getParam As Object) As Boolean Implements ControllerEmulation.SharedLib.IDataObject.RefreshFromDB
            Try

            Catch ex As Exception

            End Try
        End Function
        Public Function WriteToDB(ByRef Conn As System.Data.IDbConnection) As Boolean Implements ControllerEmulation.SharedLib.IDataObject.WriteToDB
            Try

            Catch ex As Exception

            End Try
        End Function

    End Class
    ''' <summary>
    ''' Typed list of OffDate values whose IDataObject members are all empty and do nothing.
    ''' </summary>
    Public Class OffDates
        Inherits CollectionBase
        Implements IDataObject
        Public Sub New()
            MyBase.new()
        End Sub
        Public Sub Add(ByVal objOffDate As OffDate)
            Try
                Me.InnerList.Add(objOffDate)
            Catch ex As Exception

            End Try
        End Sub
        Public Sub Remove(ByVal od As OffDate)
            Try
                Me.InnerList.Remove(od)
            Catch ex As Exception

            End Try
        End Sub
        ''' <summary>
        ''' Reading out of range is caught and returns Nothing; writing out of range still throws.
        ''' </summary>
        Default Public Property Item(ByVal index As Integer) As OffDate
            Get
                Try
                    Return CType(Me.InnerList.Item(index), OffDate)
                Catch ex As Exception

                End Try
            End Get
            Set(ByVal value As OffDate)
                Me.InnerList.Item(index) = value
            End Set
        End Property

        ''' <summary>
        ''' Like OffDate, this status is not stored: reads give the enum default.
        ''' </summary>
        Public Property DataStatus() As ControllerEmulation.SharedLib.DataStatus_e Implements ControllerEmulation.SharedLib.IDataObject.DataStatus
            Get

            End Get
            Set(ByVal Value As ControllerEmulation.SharedLib.DataStatus_e)

            End Set
        End Property

        ''' <summary>
        ''' The RefreshFromDB and WriteToDB bodies below are empty Try blocks and return False.
        ''' </summary>
        Public Overloads Function RefreshFromDB(ByRef conn As System.Data.IDbConnection) As Boolean Implements ControllerEmulation.SharedLib.IDataObject.RefreshFromDB
            Try

            Catch ex As Exception

            End Try
        End Function
        Public Overloads Function RefreshFromDB(ByRef conn As System.Data.IDbConnection, ByVal getParam As Object) As Boolean Implements ControllerEmulation.SharedLib.IDataObject.RefreshFromDB
            Try

            Catch ex As Exception

            End Try
        End Function
        Public Function WriteToDB(ByRef Conn As System.Data.IDbConnection) As Boolean Implements ControllerEmulation.SharedLib.IDataObject.WriteToDB
            Try

            Catch ex As Exception

            End Try
        End Function
    End Class
    ''' <summary>
    ''' Settings for one analysis run; the class only stores values and does no checks.
    ''' </summary>
    Public Class AnalysisParams
        Private mEvalType As IMMSEnums.AnalysisType_e = AnalysisType_e.Flow
        ''' <summary>
        ''' The start and end dates are kept as text in the current culture's short date format,
        ''' both defaulting to today.
        ''' </summary>
        Private sStartDate As String = Now.ToShortDateString
        Private sEndDate As String = Now.ToShortDateString
        ''' <summary>
        ''' Defaults are 1 for WaterCost and 1000 for WaterCostFactor; nothing here combines the
        ''' two.
        ''' </summary>
        Private mfWaterCost As Single = 1.0F
        Private mfWaterCostFactor As Single = 1000.0F

        Public Property EvalType() As IMMSEnums.AnalysisType_e
            Get
                Return mEvalType
            End Get
            Set(ByVal Value As IMMSEnums.AnalysisType_e)
                mEvalType = Value
            End Set
        End Property
        Public Property StartDate() As String
            Get
                Return sStartDate
            End Get
            Set(ByVal Value As String)
                sStartDate = Value
            End Set
        End Property
        Public Property EndDate() As String
            Get
                Return sEndDate
            End Get
            Set(ByVal Value As String)
                sEndDate = Value
            End Set
        End Property

        Public Property WaterCost() As Single
            Get
                Return mfWaterCost
            End Get
            Set(ByVal Value As Single)
                mfWaterCost = Value
            End Set
        End Property
        Public Property WaterCostFactor() As Single
            Get
                Return mfWaterCostFactor
            End Get
            Set(ByVal Value As Single)
                mfWaterCostFactor = Value
            End Set
        End Property

    End Class

    ''' <summary>
    ''' Typed list of historical irrigation events.
    ''' </summary>
    Public Class HistoricalEventsColl
        Inherits CollectionBase

        Public Sub New()
            MyBase.new()
        End Sub

        Public Sub Add(ByVal he As ControllerEmulation.HistoricalIrrigationEvent)
            Try
                Me.InnerList.Add(he)
            Catch ex As Exception
            End Try

        End Sub
        ''' <summary>
        ''' Elements that are not HistoricalIrrigationEvent are skipped without error, unlike
        ''' NotesList.AddRange, which throws on them.
        ''' </summary>
        Public Sub AddRange(ByVal icol As ICollection)
            Dim temp As Object
            For Each temp In icol
                If TypeOf temp Is ControllerEmulation.HistoricalIrrigationEvent Then
                    Me.Add(CType(temp, ControllerEmulation.HistoricalIrrigationEvent))
                End If
            Next
        End Sub

        ''' <summary>
        ''' Clears InnerList directly, so the CollectionBase OnClear and OnClearComplete hooks do
        ''' not run.
        ''' </summary>
        Public Sub Clear()
            Me.InnerList.Clear()
        End Sub
    End Class
End Namespace
