' Holds database, SQL Server, controller, backup, sync, modem and logging options as one
' serializable object. Most members store values unchanged; only the sync interval factor checks
' its input.
Imports System.ComponentModel
<Serializable()> _
Public Class ImmsSettings
    ''' <summary>
    ''' These public fields are serialized directly, alongside the private backing fields behind the
    ''' properties.
    ''' </summary>
    Public ActiveDatabaseName As String
    Public ActiveDatabasePath As String
    Public SQLServerName As String
    Public ControllerAddress As Integer

    Private _bckpTime As DateTime
    Public Property BackupTime() As DateTime
        Get
            Return Me._bckpTime
        End Get
        Set(ByVal Value As DateTime)
            Me._bckpTime = Value
        End Set
    End Property

    Private _bckpEn As Boolean
    Public Property EnableScheduledBackups() As Boolean
        Get
            Return Me._bckpEn
        End Get
        Set(ByVal Value As Boolean)
            Me._bckpEn = Value
        End Set
    End Property

    Private _syncIntervalFactor As Integer
    Public Property SyncIntervalFactor() As Integer
        Get
            Return Me._syncIntervalFactor
        End Get
        Set(ByVal Value As Integer)
            ' Out-of-range values are clamped, not rejected: 0 becomes 1 and 45 becomes 30, so the
            ' stored factor stays within 1 to 30.
            If Value < 1 Then
                Value = 1
            End If
            If Value > 30 Then
                Value = 30
            End If
            Me._syncIntervalFactor = Value
        End Set
    End Property

    ''' <summary>
    ''' This attribute is metadata for designers and serializers; it does not assign ModemInitStr.
    ''' </summary>
    <DefaultValue("ATZ&AT&W0")> _
    Public Property ModemInitString() As String
        Get
            Return ModemInitStr
        End Get
        Set(ByVal Value As String)
            ModemInitStr = Value
        End Set
    End Property
    Private ModemInitStr As String

    Private _writeToETLog As Boolean
    Public Property WriteToETLog() As Boolean
        Get
            Return Me._writeToETLog
        End Get
        Set(ByVal Value As Boolean)
            Me._writeToETLog = Value
        End Set
    End Property

End Class
