' Describes one printed column: the key that ColInfoCollection stores it under, plus a caption,
' width, visible position and date/time format. Each is a plain property holding a default until
' it is set.
Imports System
Imports System.Windows.Forms

#Region "ColInfoForPrinting Class "
''' <summary>
''' ColInfoForPrinting Class
''' </summary>
Public Class ColInfoForPrinting
    Private mColumnKey As String
    Private mCaption As String
    Private mColumnWidth As Integer = 20
    Private mVisiblePosition As Integer = 1
    Private mIsHidden As Boolean = False
    Private mDateTimeFormat As String = ""

    ''' <summary>
    ''' Must be set before the object is passed to ColInfoCollection.Add, which uses it as the
    ''' hashtable key. A Nothing key makes Add throw.
    ''' </summary>
    Public Property ColumnKey() As String
        Get
            Return mColumnKey
        End Get
        Set(ByVal Value As String)
            mColumnKey = Value
        End Set
    End Property

    Public Property DateTimeFormat() As String
        Get
            Return mDateTimeFormat
        End Get
        Set(ByVal Value As String)
            mDateTimeFormat = Value
        End Set
    End Property


    ''' <summary>
    ''' Starts at 1. Nothing here keeps positions unique or contiguous across the columns of a
    ''' collection.
    ''' </summary>
    Public Property VisiblePosition() As Integer
        Get
            Return mVisiblePosition
        End Get
        Set(ByVal Value As Integer)
            mVisiblePosition = Value
        End Set
    End Property

    Public Property Caption() As String
        Get
            Return mCaption
        End Get
        Set(ByVal Value As String)
            mCaption = Value
        End Set
    End Property

    Public Property ColumnWidth() As Integer
        Get
            Return mColumnWidth
        End Get
        Set(ByVal Value As Integer)
            mColumnWidth = Value
        End Set
    End Property

    ''' <summary>
    ''' Parameterless constructor; every field keeps its declared initial value until a property is
    ''' set.
    ''' </summary>
    Public Sub New()
    End Sub
End Class
#End Region
