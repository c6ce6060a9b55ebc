Imports IMSCore.IMMSEnums

''' <summary>
''' One pump/master valve setting in ctlPMVSettings' combos: ToString gives the text the combo shows
''' and is searched by (Normally_On as CTLP_NORMALL_1576, any other as IMMS_NORMALL_2232).
''' </summary>
Public Class PMVTypeWrapper
    Private ReadOnly m_Value As ACCPMVSettingType_e

    Public Sub New(ByVal value As ACCPMVSettingType_e)
        m_Value = value
    End Sub

    Public ReadOnly Property Value() As ACCPMVSettingType_e
        Get
            Return m_Value
        End Get
    End Property

    Public Overrides Function ToString() As String
        If m_Value = ACCPMVSettingType_e.Normally_On Then
            Return GenericCommManager.I18n.GetString("CTLP_NORMALL_1576")
        End If
        Return GenericCommManager.I18n.GetString("IMMS_NORMALL_2232")
    End Function
End Class
