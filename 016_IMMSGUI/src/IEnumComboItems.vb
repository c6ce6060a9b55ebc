''' <summary>
''' Supplies an enum type plus its values and texts for combo-box population.
''' </summary>
Public Interface IEnumComboItems
    Property EnumType() As Type
    ReadOnly Property Values() As Object()
    ReadOnly Property Text() As String()
End Interface
