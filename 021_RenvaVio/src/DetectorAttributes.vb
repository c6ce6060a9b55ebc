' Wraps sensor enum values so list controls can display readable text, with each item keeping its
' enum value in a public field for reading back after selection.
Imports IMSCore.IMMSEnums

Public Class SensorResponseComboItem
    Public SResponse As SensorResponse_e

    Public Sub New(ByVal value As SensorResponse_e)
        SResponse = value
    End Sub


    Public Overrides Function ToString() As String
        ' Underscores become hyphens, so a member named X_Y displays as "X-Y".
        Return SResponse.ToString().Replace("_", "-")
    End Function
End Class

Public Class SensorModelComboItem
    Public SModel As SensorTypes_e

    Public Sub New(ByVal value As SensorTypes_e)
        SModel = value
    End Sub


    Public Overrides Function ToString() As String
        ' Underscores become spaces here, unlike the hyphens used for responses.
        Return SModel.ToString().Replace("_", " ")
    End Function

End Class
