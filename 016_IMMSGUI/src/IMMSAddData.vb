Namespace Global.IMSCore.CoreFramework

    ''' <summary>
    ''' What the Add dialog (frmAdd) hands to the builder: the kind of object to add and the site,
    ''' controller or station data chosen for it.
    ''' </summary>
    Public Class IMMSAddData
        Public Property AddType As IMMSEnums.IMMSAddType
        Public Property SiteData As IMMSStructures.SiteData_Add
        Public Property ControllerData As IMMSStructures.ControllerData_Add
        Public Property StationData As IMMSStructures.StationData_Add

        Public Sub New(ByVal addTyp As IMMSEnums.IMMSAddType)
            AddType = addTyp
        End Sub
    End Class

End Namespace
