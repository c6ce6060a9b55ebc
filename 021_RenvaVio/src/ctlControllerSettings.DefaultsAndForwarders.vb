Imports IMSCore.CoreFramework

' The members of ctlControllerSettings that its pieces call and none of them holds.
Partial Class ctlControllerSettings

    ''' <summary>Creates the exception handlers the pieces report through.</summary>
    Private Sub SetDefaultSettings()
        m_exceptionHandler = New L337Toolkit.UnexpectedExceptionHandler("ctlControllerSettings")
        m_UnexpectedExcptHndlr = m_exceptionHandler
        exceptionHandler = m_exceptionHandler
        controllerUnexpectedExceptionHandler = m_exceptionHandler
        _handler = m_exceptionHandler
    End Sub

    ''' <summary>Gives the control the program's sans serif face.</summary>
    Private Sub InitFonts()
        Me.Font = New Font(GenericCommManager.I18n.GetSansSerifName(), 8.25!)
    End Sub

    Private Sub IMMSColorSupport(ByVal ctl As Control)
        IMMSControlsSupport.ApplyControlTheme(ctl)
    End Sub

    Private Function IsUniqueAddress(ByVal checkController As ControllerBase) As Boolean
        Return IsControllerAddressAvailable(checkController)
    End Function

    Private Function GetGPMFromString(ByVal unitText As String) As ControllerEmulation.WaterFlowSetting_e
        Return WaterFlowSettingFromString(unitText)
    End Function

    Private Function MyControllerFromETSourceString(ByVal controllerName As String) As ControllerBase
        Return GetControllerByName(controllerName)
    End Function

    ''' <summary>Refills the page after a change of units.</summary>
    Private Sub PopulateBaseSettings()
        Populate()
    End Sub

    ''' <summary>Refills the ET source list and the sensor command after the ET sensor is switched.</summary>
    Private Sub PopulateACCETSensor()
        RefreshKeyLists()
    End Sub

    ''' <summary>Fills the ET source list from the controllers of the system's sites.</summary>
    Private Sub UpdateSiteControls()
        RefreshKeyLists()
    End Sub

End Class
