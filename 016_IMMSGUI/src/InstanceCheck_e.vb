''' <summary>
''' Options for instance checking: none, or the prior instance activated.
''' </summary>
Public Enum InstanceCheck_e
    None
    PriorActivated
End Enum
