Namespace CoreFramework
    ''' <summary>
    ''' A controller type with its display name, for the controller type combos: ToString gives the
    ''' translated name that frmAdd and the controller settings screen compare the selection with.
    ''' </summary>
    Public Class ControllerTypeWrapper

        ''' <summary>
        ''' Set only by the constructor, so a wrapper never changes type after it is built.
        ''' </summary>
        Private _value As IMMSEnums.ControllerType_e

        Public Sub New(ByVal controllerType As IMMSEnums.ControllerType_e)
            _value = controllerType
        End Sub

        Public ReadOnly Property Value() As IMMSEnums.ControllerType_e
            Get
                Return _value
            End Get
        End Property

        ''' <summary>
        ''' Each listed type maps to a string from I18n, so the text follows the current language.
        ''' Two wrappers compared by text match only when both were rendered in the same language.
        ''' Any type not listed, for example one added to the enum later, falls to Case Else and
        ''' shows its enum member name untranslated.
        ''' </summary>
        Public Overrides Function ToString() As String
            Select Case _value
                Case IMMSEnums.ControllerType_e.ACC
                    Return GenericCommManager.I18n.GetString("CTLC_ACC_2132")
                Case IMMSEnums.ControllerType_e.ACCDecoder
                    Return GenericCommManager.I18n.GetString("CTLC_ACCDECO_1343")
                Case IMMSEnums.ControllerType_e.ICC
                    Return GenericCommManager.I18n.GetString("CTLC_ICC_1344")
                Case IMMSEnums.ControllerType_e.None
                    Return GenericCommManager.I18n.GetString("IMMS_NOCONTR_2133")
                Case IMMSEnums.ControllerType_e.Other
                    Return GenericCommManager.I18n.GetString("IMMS_OTHERCO_2134")
                Case IMMSEnums.ControllerType_e.PROC
                    Return GenericCommManager.I18n.GetString("CTLC_PROC_1345")
                Case IMMSEnums.ControllerType_e.SRC
                    Return GenericCommManager.I18n.GetString("CTLC_SRC_1346")
                Case IMMSEnums.ControllerType_e.SRRCommander
                    Return GenericCommManager.I18n.GetString("IMMS_SRRCOMM_2135")
                Case Else
                    Return _value.ToString()
            End Select
        End Function
    End Class
End Namespace
