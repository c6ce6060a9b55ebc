' Defines a plain record for one station log entry and a named list to hold such records. Each
' property only stores and returns its backing field, with no checks or conversion. StationIndex,
' SSGIndex and Date carry Browsable(False), so browsing tools such as a property grid hide them
' while the text fields stay visible.
Option Compare Text

Imports IMMSCore.Utilities
Imports GenericCommManager
Imports ValviRex
Imports RenvaVio.Utilities
Imports System.ComponentModel

Public Class StationLogItm

    Private m_StationIndex As Int32
    Private m_SSGIndex As Int32
    Private m_strStation As String
    ''' <summary>
    ''' StartTime and Date are set separately; nothing here keeps them consistent with each other.
    ''' </summary>
    Private m_dtStartTime, m_dtDate As Date
    ''' <summary>
    ''' Held as text, so callers do any formatting; it is never parsed here.
    ''' </summary>
    Private m_strDuration As String
    Private m_strDescription As String
    Private m_strMode As String
    Private m_strProgram As String
    ''' <summary>
    ''' Placeholder returned until SSG is assigned, whereas the other string fields start as
    ''' Nothing.
    ''' </summary>
    Private m_strSsg As String = "<N/A>"

    <Browsable(False)> Public Property StationIndex() As Int32
        Get
            Return m_StationIndex
        End Get

        Set(ByVal Value As Int32)
            m_StationIndex = Value
        End Set
    End Property

    <Browsable(False)> Public Property SSGIndex() As Int32
        Get
            Return m_SSGIndex
        End Get

        Set(ByVal Value As Int32)
            m_SSGIndex = Value
        End Set
    End Property

    Public Property [Station]() As String
        Get
            Return m_strStation
        End Get

        Set(ByVal Value As String)
            m_strStation = Value
        End Set
    End Property
    Public Property SSG() As String
        Get
            Return Me.m_strSsg
        End Get

        Set(ByVal Value As String)
            Me.m_strSsg = Value
        End Set
    End Property

    ''' <summary>
    ''' Brackets let the keyword Date serve as a property name.
    ''' </summary>
    <Browsable(False)> Public Property [Date]() As Date
        Get
            Return m_dtDate
        End Get

        Set(ByVal Value As Date)
            m_dtDate = Value
        End Set
    End Property

    Public Property StartTime() As Date
        Get
            Return m_dtStartTime
        End Get

        Set(ByVal Value As Date)
            m_dtStartTime = Value
        End Set
    End Property

    Public Property Duration() As String
        Get
            Return m_strDuration
        End Get

        Set(ByVal Value As String)
            m_strDuration = Value
        End Set
    End Property

    Public Property Description() As String
        Get
            Return m_strDescription
        End Get

        Set(ByVal Value As String)
            m_strDescription = Value
        End Set
    End Property

    Public Property Mode() As String
        Get
            Return m_strMode
        End Get

        Set(ByVal Value As String)
            m_strMode = Value
        End Set
    End Property

    Public Property Program() As String
        Get
            Return m_strProgram
        End Get

        Set(ByVal Value As String)
            m_strProgram = Value
        End Set
    End Property

End Class

''' <summary>
''' Adds no members, so ordering, duplicates and Nothing entries follow ordinary List behaviour.
''' </summary>
Public Class StationLogItms
    Inherits System.Collections.Generic.List(Of StationLogItm)

End Class
