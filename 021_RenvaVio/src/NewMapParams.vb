Imports Fenlazo.Surveyor.SurveyorGraphics.Tools

''' <summary>
''' What frmNewMap hands back to its caller: the new map's name and designation. Initialized is set
''' once the dialog has a name.
''' </summary>
Public Class NewMapParams
    Public Property Name As String
    Public Property MapDesignation As MapDesignation
    Public Property Initialized As Boolean
End Class

''' <summary>
''' One map designation in frmNewMap's combo: DisplayMember is its text, Value the designation.
''' </summary>
Public Class MapDesignationWrapper
    Private ReadOnly m_Value As MapDesignation

    Public Sub New(ByVal value As MapDesignation)
        m_Value = value
    End Sub

    Public ReadOnly Property Value() As MapDesignation
        Get
            Return m_Value
        End Get
    End Property

    Public ReadOnly Property DisplayMember() As String
        Get
            Return m_Value.ToString()
        End Get
    End Property

    Public Overrides Function ToString() As String
        Return DisplayMember
    End Function
End Class
