' Keeps an ordered list of Alert records, each holding text, type, creation time and
' acknowledgement state. Add removes every NotEnoughDBStorage alert before appending, so through
' Add such an alert stays in the list only while it is the most recently added one.
Imports GenericCommManager.mdlDeclarations

Namespace CoreFramework
    Public Class Alerts
        Inherits CollectionBase

#Region "Constructors"
        Public Sub New()
            MyBase.New()
        End Sub
#End Region

#Region "IO"
        ''' <summary>
        ''' After the storage alerts are cleared the recursive call finds none left, so it appends
        ''' directly and the recursion stops after one level.
        ''' </summary>
        Public Sub Add(ByVal alt As Alert)
            If Me.HasDBArchivalAlert = False Then
                MyBase.InnerList.Add(alt)
            Else
                Me.RemoveArchivalAlerts()
                Me.Add(alt)
            End If
        End Sub
        ''' <summary>
        ''' Items that are not Alert are skipped without error. Each Alert goes through Add, so
        ''' adding [storage alert, info alert] leaves only the info alert.
        ''' </summary>
        Public Sub AddRange(ByVal icol As ICollection)
            Dim obj As Object
            For Each obj In icol
                If TypeOf obj Is Alert Then
                    Me.Add(DirectCast(obj, Alert))
                End If
            Next
        End Sub

#End Region

#Region "Properties"
        ''' <summary>
        ''' Returns True at the first NotEnoughDBStorage alert found. It is declared without a
        ''' return type, so its result is an Object.
        ''' </summary>
        Public Function HasDBArchivalAlert()
            If Me.InnerList.Count = 0 Then
                Return False
            End If
            Dim iter As Alert
            For Each iter In Me.InnerList
                If iter.AlertType = AlertType.NotEnoughDBStorage Then
                    Return True
                End If
            Next
        End Function

        ''' <summary>
        ''' The index goes straight to the inner list, so an out-of-range index throws. The setter
        ''' replaces an entry in place without the storage-alert check that Add applies.
        ''' </summary>
        Default Public Property Item(ByVal iIndex As Integer) As Alert
            Get
                Dim alt As Alert = DirectCast(Me.InnerList(iIndex), Alert)
                Return alt
            End Get
            Set(ByVal Value As Alert)
                Me.InnerList(iIndex) = Value
            End Set
        End Property

#End Region

#Region "Methods"
        Public Sub RemoveArchivalAlerts()
            If Me.HasDBArchivalAlert Then
                Dim i As Integer
                ' Walks from the end so that RemoveAt cannot shift entries that are still to be
                ' checked.
                For i = Me.InnerList.Count - 1 To 0 Step -1
                    If Me.Item(i).AlertType = AlertType.NotEnoughDBStorage Then
                        Me.InnerList.RemoveAt(i)
                    End If
                Next
            End If
        End Sub

#End Region

#Region "Sort Functions"
#End Region

    End Class

    Public Class Alert
#Region "Constructor"
        Public Sub New()
        End Sub
        Public Sub New(ByVal strText As String, ByVal aType As AlertType, ByVal dtTime As Date)
            Me.AlertText = strText
            Me.AlertType = aType
            Me.AlertTime = dtTime
        End Sub
#End Region

#Region "Properties"
        'Text of alert
        Public AlertText As String = "None"
        'Type of Alert
        Public AlertType As AlertType = Nothing
        'Indicate if alset view has been acknowledged
        Public Acknowledged As Boolean = False
        'Date/time Alert was created
        Public AlertTime As Date = Now
        'Date/Time Alert was acknowledged
        Public AcknowledgeTime As Date = Date.Parse("1/1/1900")

#End Region
    End Class

End Namespace
