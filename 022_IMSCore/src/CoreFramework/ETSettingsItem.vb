' Defines a list type and a record of text settings paired with one station device. Every setting
' is a string passed straight through its property, with no parsing or checks.
Namespace CoreFramework
''' <summary>
''' Adds nothing to List(Of ETSettingsItem), so duplicates and Nothing entries are accepted and
''' items keep insertion order.
''' </summary>
Public Class ETSettingsItems
    Inherits System.Collections.Generic.List(Of ETSettingsItem)


End Class

''' <summary>
''' Every field starts as Nothing, so an unset property returns Nothing rather than an empty string.
''' </summary>
Public Class ETSettingsItem
    Private _name As String
    Private _cycle As String
    Private _soak As String
    Private _planttype As String
    Private _maturity As String
    Private _sun As String
    Private _soil As String
    Private _sprinklertype As String
    Private _precip As String
    Private _deficit As String
    Private _deficitpercentage As String
    Private _program As String
    Private _pct As String
    Private _efficieny As String
    Private _slopepct As String
    Private _cyclesoakmode As String
    ''' <summary>
    ''' The only field that is not a string; it is set from outside and stays Nothing until
    ''' assigned.
    ''' </summary>
    Private _stationdev As ControllerEmulation.IStationDevice

    ''' <summary>
    ''' Browsable(False) keeps the device object out of property grids, so they show only the text
    ''' settings.
    ''' </summary>
    <System.ComponentModel.Browsable(False)> _
    Public Property StationDevice() As ControllerEmulation.IStationDevice
        Get
            Return _stationdev
        End Get
        Set(ByVal Value As ControllerEmulation.IStationDevice)
            _stationdev = Value
        End Set
    End Property

    ''' <summary>
    ''' The stored text comes back exactly as set; any mode names or numeric meaning are up to the
    ''' code that reads it.
    ''' </summary>
    Public Property CycleSoakMode() As String
        Get
            Return _cyclesoakmode
        End Get
        Set(ByVal Value As String)
            _cyclesoakmode = Value
        End Set
    End Property


    Public Property SlopePct() As String
        Get
            Return _slopepct
        End Get
        Set(ByVal Value As String)
            _slopepct = Value
        End Set
    End Property


    Public Property Name() As String
        Get
            Return _name
        End Get
        Set(ByVal Value As String)
            _name = Value
        End Set
    End Property

    ''' <summary>
    ''' Cycle and Soak are independent strings, and setting one never changes the other.
    ''' </summary>
    Public Property Cycle() As String
        Get
            Return _cycle
        End Get
        Set(ByVal Value As String)
            _cycle = Value
        End Set
    End Property

    Public Property Soak() As String
        Get
            Return _soak
        End Get
        Set(ByVal Value As String)
            _soak = Value
        End Set
    End Property


    Public Property PlantType() As String
        Get
            Return _planttype
        End Get
        Set(ByVal Value As String)
            _planttype = Value
        End Set
    End Property


    Public Property Maturity() As String
        Get
            Return _maturity
        End Get
        Set(ByVal Value As String)
            _maturity = Value
        End Set
    End Property


    Public Property Sun() As String
        Get
            Return _sun
        End Get
        Set(ByVal Value As String)
            _sun = Value
        End Set
    End Property


    Public Property Soil() As String
        Get
            Return _soil
        End Get
        Set(ByVal Value As String)
            _soil = Value
        End Set
    End Property


    Public Property SprinklerType() As String
        Get
            Return _sprinklertype
        End Get
        Set(ByVal Value As String)
            _sprinklertype = Value
        End Set
    End Property


    ''' <summary>
    ''' Held as text, so a value such as "0.5" is neither checked nor converted here.
    ''' </summary>
    Public Property Precip() As String
        Get
            Return _precip
        End Get
        Set(ByVal Value As String)
            _precip = Value
        End Set
    End Property


    Public Property Deficit() As String
        Get
            Return _deficit
        End Get
        Set(ByVal Value As String)
            _deficit = Value
        End Set
    End Property


    ''' <summary>
    ''' Deficit and DeficitPercentage are stored separately, and nothing here computes one from the
    ''' other.
    ''' </summary>
    Public Property DeficitPercentage() As String
        Get
            Return _deficitpercentage
        End Get
        Set(ByVal Value As String)
            _deficitpercentage = Value
        End Set
    End Property


    Public Property Program() As String
        Get
            Return _program
        End Get
        Set(ByVal Value As String)
            _program = Value
        End Set
    End Property


    Public Property Pct() As String
        Get
            Return _pct
        End Get
        Set(ByVal Value As String)
            _pct = Value
        End Set
    End Property


    ''' <summary>
    ''' Backed by the field _efficieny, so a rename must change both sides together.
    ''' </summary>
    Public Property Efficiency() As String
        Get
            Return _efficieny
        End Get
        Set(ByVal Value As String)
            _efficieny = Value
        End Set
    End Property

End Class
End Namespace
