' Pairs a FlowUnit_e value with a fixed English display name, so a list or combo control shows the
' name through ToString.
Imports ControllerEmulation


Public Class FlowUnitWrapper
    Private mstrName As String
    Private mFlowUnitEnum As FlowUnit_e

    ''' <summary>
    ''' Untyped property. Any assigned value is stored through CStr.
    ''' </summary>
    Public Property Name()
        Get
            Return mstrName
        End Get
        Set(ByVal value)
            mstrName = CStr(value)
        End Set
    End Property
    Public Property Value() As FlowUnit_e
        Get
            Return mFlowUnitEnum
        End Get
        Set(ByVal value As FlowUnit_e)
            mFlowUnitEnum = value
        End Set
    End Property

    ''' <summary>
    ''' Bound list controls call this to display the item.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return CStr(Name)
    End Function

    ''' <summary>
    ''' Only Gallons, Liters and CubicMeters are mapped. Any other value leaves Name as Nothing and Value at
    ''' its default.
    ''' </summary>
    Public Sub New(ByVal fu As FlowUnit_e)
        Select Case fu
            Case FlowUnit_e.GALLONS
                ' These names are fixed text and are not passed through I18n.
                Name = "Gallons"
                Value = FlowUnit_e.GALLONS
            Case FlowUnit_e.LITERS
                Name = "Liters"
                Value = FlowUnit_e.LITERS
            Case FlowUnit_e.CubicMeters
                Name = "m"
                Value = FlowUnit_e.CubicMeters
        End Select
    End Sub
End Class
