' Remembers a window's last bounds and state so a form can be restored, in a shape XmlSerializer
' can handle: a public parameterless constructor and public read/write properties.
Imports System.Xml.Serialization
Imports System.Drawing
Imports System.Windows.Forms

Public Class Settings
    Public Sub New()
    End Sub

    Private m_lastwindowbounds As Rectangle
    Private m_lastwindowstate As FormWindowState

    ''' <summary>
    ''' Left out of XML serialization; the bounds are stored through LastWindowPos and
    ''' LastWindowSize instead, which both read and write this one field.
    ''' </summary>
    <XmlIgnore()> _
    Public Property LastWindowBounds() As Rectangle
        Get
            Return m_lastwindowbounds
        End Get
        Set(ByVal Value As Rectangle)
            m_lastwindowbounds = Value
        End Set
    End Property

    Public Property LastWindowPos() As Point
        Get
            Return m_lastwindowbounds.Location
        End Get
        Set(ByVal Value As Point)
            m_lastwindowbounds.Location = Value
        End Set
    End Property

    Public Property LastWindowSize() As Size
        Get
            Return m_lastwindowbounds.Size
        End Get
        Set(ByVal Value As Size)
            m_lastwindowbounds.Size = Value
        End Set
    End Property

    Public Property LastWindowState() As FormWindowState
        Get
            Return m_lastwindowstate
        End Get
        Set(ByVal Value As FormWindowState)
            m_lastwindowstate = Value
        End Set
    End Property

End Class
