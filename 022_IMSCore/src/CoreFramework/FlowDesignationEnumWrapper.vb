Namespace CoreFramework
    ''' <summary>
    ''' An ACC flow designation with its text, for the station grids: ToString gives the name and
    ''' New(String) reads it back.
    ''' </summary>
    Public Class FlowDesignationEnumWrapper

        Private _value As IMMSEnums.ACCFlowDesignation_e

        Public Sub New(ByVal fde As IMMSEnums.ACCFlowDesignation_e)
            _value = fde
        End Sub

        Public Sub New(ByVal text As String)
            _value = CType([Enum].Parse(GetType(IMMSEnums.ACCFlowDesignation_e), text, True), IMMSEnums.ACCFlowDesignation_e)
        End Sub

        Public ReadOnly Property Value() As IMMSEnums.ACCFlowDesignation_e
            Get
                Return _value
            End Get
        End Property

        Public Overrides Function ToString() As String
            Return _value.ToString()
        End Function
    End Class
End Namespace
