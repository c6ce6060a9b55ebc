' Defines the row types that report printing fills: alarm rows, irrigation rows, NonWW rows and
' note rows, each with a matching collection. Apart from the alarm start time and alarm reference,
' every column is a String, so callers format dates, durations and flows before filling a row.
' AlarmPrintReportItems derives from the generic List. The other three collections derive from
' CollectionBase and add only a typed indexer and Add.
Imports System.Collections
Imports System.Collections.Generic

#Region "Alarm Report Items "
''' <summary>
''' The generic List base already supplies a typed Add, an indexer and sorting, so no members are
''' declared.
''' </summary>
Public Class AlarmPrintReportItems
    Inherits List(Of AlarmPrintReportItem)

End Class


''' <summary>
''' One alarm row. Every column is text except StartTime, which stays a Date, and AlarmRef, which
''' points back at the source alarm.
''' </summary>
Public Class AlarmPrintReportItem

    Private _Site As String
    Private _Controller As String
    Private _Device As String
    Private _Program As String
    ''' <summary>
    ''' The only Date-typed column in the alarm row, so date formatting for it is left to whatever
    ''' displays the row.
    ''' </summary>
    Private _StartTime As Date
    Private _Description As String
    Private _Reason As String
    Private _Mode As String
    Private _Response As String
    ''' <summary>
    ''' Typed as Object so any alarm class can be attached. Readers must cast it back to the type
    ''' they expect.
    ''' </summary>
    Private _AlarmRef As Object

    ''' <summary>
    ''' Browsable(False) keeps this property out of property grids and out of the columns that data
    ''' binding generates, so the reference travels with the row without being printed.
    ''' </summary>
    <System.ComponentModel.Browsable(False)> _
    Public Property AlarmRef() As Object
        Get
            Return Me._AlarmRef
        End Get
        Set(ByVal Value As Object)
            Me._AlarmRef = Value
        End Set
    End Property

    Public Property Site() As String
        Get
            Return Me._Site
        End Get
        Set(ByVal Value As String)
            Me._Site = Value
        End Set
    End Property
    Public Property Controller() As String
        Get
            Return _Controller
        End Get
        Set(ByVal Value As String)
            _Controller = Value
        End Set
    End Property
    Public Property Device() As String
        Get
            Return _Device
        End Get
        Set(ByVal Value As String)
            _Device = Value
        End Set
    End Property
    Public Property Program() As String
        Get
            Return _Program
        End Get
        Set(ByVal Value As String)
            _Program = Value
        End Set
    End Property

    Public Property StartTime() As Date
        Get
            Return _StartTime
        End Get
        Set(ByVal Value As Date)
            _StartTime = Value
        End Set
    End Property

    Public Property Description() As String
        Get
            Return _Description
        End Get
        Set(ByVal Value As String)
            _Description = Value
        End Set
    End Property

    Public Property Reason() As String
        Get
            Return Me._Reason
        End Get
        Set(ByVal Value As String)
            Me._Reason = Value
        End Set
    End Property

    Public Property Mode() As String
        Get
            Return Me._Mode
        End Get
        Set(ByVal Value As String)
            Me._Mode = Value
        End Set
    End Property

    Public Property Response() As String
        Get
            Return Me._Response
        End Get
        Set(ByVal Value As String)
            Me._Response = Value
        End Set
    End Property


End Class

#End Region

#Region "Irrigation Report Items "

''' <summary>
''' One irrigation row in which every value, including the date, time, duration and flow, is
''' preformatted text.
''' </summary>
Public Class IrrigationPrintItem
    Private _Site As String
    Private _Controller As String
    Private _Station As String
    Private _Date As String
    Private _StartTime As String
    Private _Duration As String
    Private _Program As String
    Private _Flow As String
    ''' <summary>
    ''' The flow unit is carried as its own text column, apart from the Flow value.
    ''' </summary>
    Private _Unit As String


    Public Property Site() As String
        Get
            Return _Site
        End Get
        Set(ByVal Value As String)
            _Site = Value
        End Set
    End Property


    Public Property Controller() As String
        Get
            Return _Controller
        End Get
        Set(ByVal Value As String)
            _Controller = Value
        End Set
    End Property


    Public Property Station() As String
        Get
            Return _Station
        End Get
        Set(ByVal Value As String)
            _Station = Value
        End Set
    End Property


    ''' <summary>
    ''' Brackets are needed because Date is a Visual Basic keyword; they let it serve as the
    ''' property name.
    ''' </summary>
    Public Property [Date]() As String
        Get
            Return _Date
        End Get
        Set(ByVal Value As String)
            _Date = Value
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


    Public Property Duration() As String
        Get
            Return _Duration
        End Get
        Set(ByVal Value As String)
            _Duration = Value
        End Set
    End Property


    Public Property Program() As String
        Get
            Return _Program
        End Get
        Set(ByVal Value As String)
            _Program = Value
        End Set
    End Property

    Public Property Flow() As String
        Get
            Return _Flow
        End Get
        Set(ByVal Value As String)
            _Flow = Value
        End Set
    End Property

    Public Property Unit() As String
        Get
            Return _Unit
        End Get
        Set(ByVal Value As String)
            _Unit = Value
        End Set
    End Property
End Class

''' <summary>
''' Typed wrapper over CollectionBase. Items go straight into InnerList, which skips
''' CollectionBase's OnInsert, OnSet and OnValidate hooks; none of them is overridden here.
''' </summary>
Public Class IrrigationPrintItems
    Inherits System.Collections.CollectionBase

    ''' <summary>
    ''' An index outside 0 to Count-1 throws ArgumentOutOfRangeException from the inner list. The
    ''' cast fails only if some other type was stored through the untyped IList interface.
    ''' </summary>
    Default Public Property Item(ByVal iindex As Integer) As IrrigationPrintItem
        Get
            Return CType(Me.InnerList.Item(iindex), IrrigationPrintItem)
        End Get
        Set(ByVal Value As IrrigationPrintItem)
            Me.InnerList.Item(iindex) = Value
        End Set
    End Property
    ''' <summary>
    ''' Accepts Nothing as well, because no check rejects it before it reaches the inner list.
    ''' </summary>
    Public Overloads Sub Add(ByVal obj As IrrigationPrintItem)
        Me.InnerList.Add(obj)
    End Sub
End Class

#End Region

#Region "NonWW Print Report Items "

''' <summary>
''' Same pattern as IrrigationPrintItems: a typed indexer and Add working directly on InnerList.
''' </summary>
Public Class NonWWPrintReportItems
    Inherits System.Collections.CollectionBase

    Default Public Property Item(ByVal iindex As Integer) As NonWWPrintReportItem
        Get
            Return CType(Me.InnerList.Item(iindex), NonWWPrintReportItem)
        End Get
        Set(ByVal Value As NonWWPrintReportItem)
            Me.InnerList.Item(iindex) = Value
        End Set
    End Property
    Public Overloads Sub Add(ByVal obj As NonWWPrintReportItem)
        Me.InnerList.Add(obj)
    End Sub
End Class


''' <summary>
''' One NonWW row in which level, name, start and end times, repeat rule and note are all
''' preformatted text.
''' </summary>
Public Class NonWWPrintReportItem

    Private _Level As String
    Private _Name As String
    Private _StartTime As String
    Private _EndTime As String
    Private _Repeat As String
    Private _Note As String


    Public Property Level() As String
        Get
            Return _Level
        End Get
        Set(ByVal Value As String)
            _Level = Value
        End Set
    End Property


    Public Property Name() As String
        Get
            Return _Name
        End Get
        Set(ByVal Value As String)
            _Name = Value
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


    Public Property EndTime() As String
        Get
            Return _EndTime
        End Get
        Set(ByVal Value As String)
            _EndTime = Value
        End Set
    End Property


    Public Property Repeat() As String
        Get
            Return _Repeat
        End Get
        Set(ByVal Value As String)
            _Repeat = Value
        End Set
    End Property


    Public Property Note() As String
        Get
            Return _Note
        End Get
        Set(ByVal Value As String)
            _Note = Value
        End Set
    End Property


End Class

#End Region

#Region "Note Print Items"
''' <summary>
''' Same pattern as IrrigationPrintItems, typed for note rows.
''' </summary>
Public Class NotePrintItems
    Inherits System.Collections.CollectionBase

    Default Public Property Item(ByVal iindex As Integer) As NotePrintItem
        Get
            Return CType(Me.InnerList.Item(iindex), NotePrintItem)
        End Get
        Set(ByVal Value As NotePrintItem)
            Me.InnerList.Item(iindex) = Value
        End Set
    End Property
    Public Overloads Sub Add(ByVal obj As NotePrintItem)
        Me.InnerList.Add(obj)
    End Sub
End Class

''' <summary>
''' One note row holding a date, a recurrence and a message, all as text.
''' </summary>
Public Class NotePrintItem
    Private _Date As String
    Private _Recurrence As String
    Private _Message As String

    ''' <summary>
    ''' Bracketed for the same reason as IrrigationPrintItem.Date: Date is a keyword.
    ''' </summary>
    Public Property [Date]() As String
        Get
            Return _Date
        End Get
        Set(ByVal Value As String)
            _Date = Value
        End Set
    End Property


    Public Property Recurrence() As String
        Get
            Return _Recurrence
        End Get
        Set(ByVal Value As String)
            _Recurrence = Value
        End Set
    End Property

    Public Property Message() As String
        Get
            Return _Message
        End Get
        Set(ByVal Value As String)
            _Message = Value
        End Set
    End Property

End Class

#End Region
