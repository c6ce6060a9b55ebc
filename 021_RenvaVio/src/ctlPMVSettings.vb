Option Compare Text
Option Explicit On
Imports L337Toolkit
Imports IMSCore
Imports IMSCore.CoreFramework
Imports IMSCore.IMMSEnums
Imports ControllerEmulation
Imports ControllerEmulation.SharedLib
Imports GenericCommManager
Imports System.ComponentModel

''' <summary>
''' This control manages the the settings for the entire ACC as a whole.  
''' </summary>
''' <remarks>This used to be the setting for each individual room, but now this config option is done at the ACC level.</remarks>
Partial Public Class ctlPMVSettings
    Private mHandler As New UnexpectedExceptionHandler("ctlPMVSettings")

    Public Sub New()
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

    Private mPMV1Setting As ACCPMVSettingType_e
    Private mPMV2Setting As ACCPMVSettingType_e
    Private mACCController As ACCController
    ''' <summary>
    ''' True while UpdateControl fills the combos. The change handlers skip saving while it is set.
    ''' </summary>
    Private mUpdatingControls As Boolean

    ''' <summary>
    ''' Assigning a controller rebuilds all four combos from its current values. Assigning Nothing
    ''' leaves them empty.
    ''' </summary>
    Public Property Controller() As ACCController
        Get
            Return mACCController
        End Get
        Set(ByVal value As ACCController)
            mACCController = value

            ' Update the control to reflect the new data.
            UpdateControl()
        End Set
    End Property

    ''' <summary>
    ''' This method will refresh the control when a new ACCController has been 
    ''' referenced. 
    ''' </summary>
    Private Sub UpdateControl()
        Dim PMVsettings() As ACCPMVSettingType_e
        Dim SensorLocationTypes() As ControllerEmulation.SharedLib.SensorLocationType
        Dim curOverride As ACCPMVSettingType_e
        Dim curLocation As ControllerEmulation.SharedLib.SensorLocationType
        Dim PMVSetting As PMVTypeWrapper

        Try
            ' Set before clearing, so selection events raised while the combos are rebuilt do not
            ' write back to the controller.
            mUpdatingControls = True

            ' Remove any previous items.
            cboPMV1.Items.Clear()
            cboPMV2.Items.Clear()

            cboPMV1Loc.Items.Clear()
            cboPMV2Loc.Items.Clear()


            ' If the controller is nothing, then bail!
            If mACCController Is Nothing Then
                ' Leaves the combos empty when no controller is assigned, and mUpdatingControls
                ' stays set.
                Exit Sub
            End If


            ' Add the items to the combo.
            ' For limits per room.
            PMVsettings = [Enum].GetValues(GetType(ACCPMVSettingType_e))
            ' Both setting combos list every ACCPMVSettingType_e member in enum order. The
            ' handlers write back only NotAllowed or Normal.
            For Each curOverride In PMVsettings
                ' Create a wrapper here.

                PMVSetting = New PMVTypeWrapper(curOverride)

                cboPMV1.Items.Add(PMVSetting.ToString)
                cboPMV2.Items.Add(PMVSetting.ToString)
            Next

            SensorLocationTypes = [Enum].GetValues(GetType(ControllerEmulation.SharedLib.SensorLocationType))

            ' Load the correct setting into the combo.
            If mACCController.PMV1SettingType = ACCPMVSettingType_e.Normally_On Then
                ' The item is found by its translated text, so the wrapper's ToString must produce
                ' these same strings. Any setting other than NotAllowed shows as the normal item.
                ' If FindString finds no match it returns -1, which clears the selection.
                cboPMV1.SelectedIndex = cboPMV1.FindString(I18n.GetString("CTLP_NORMALL_1576"))
            Else
                cboPMV1.SelectedIndex = cboPMV1.FindString(I18n.GetString("IMMS_NORMALL_2232"))
            End If

            If mACCController.PMV2SettingType = ACCPMVSettingType_e.Normally_On Then
                cboPMV2.SelectedIndex = cboPMV2.FindString(I18n.GetString("CTLP_NORMALL_1576"))
            Else
                cboPMV2.SelectedIndex = cboPMV2.FindString(I18n.GetString("IMMS_NORMALL_2232"))
            End If

            With mACCController

                ' An IMMS controller offers only OutsideBox and ControlSensor as locations.
                If mACCController.ControllerType = ControllerType_e.ACC Then
                    For Each curLocation In SensorLocationTypes
                        If curLocation = ControllerEmulation.SharedLib.SensorLocationType.ADM1 Then
                            ' OutsideBox gets its text here because SensorLocationLabel returns
                            ' String.Empty for that value.
                            cboPMV1Loc.Items.Add(I18n.GetString("CTLA_ADM_2159"))
                            cboPMV2Loc.Items.Add(I18n.GetString("CTLA_ADM_2159"))

                        ElseIf curLocation = ControllerEmulation.SharedLib.SensorLocationType.Controller Then
                            cboPMV1Loc.Items.Add(SensorLocationLabel(curLocation))
                            cboPMV2Loc.Items.Add(SensorLocationLabel(curLocation))
                        End If

                    Next

                    ' Fix this because the items were dynamiconally updated.
                    ' The OS and WS-TR should not appear on the PMV settings:
                    If .PMV1LocationType = SensorLocationType.ETrain Or .PMV1LocationType = SensorLocationType.ETTemp Or .PMV1LocationType = SensorLocationType.ETWind Then
                        ' This assigns to the controller itself during a refresh, not just to the
                        ' combo. An ET location that cannot be shown becomes ControlSensor.
                        .PMV1LocationType = SensorLocationType.Controller
                    End If
                    If .PMV2LocationType = SensorLocationType.ETrain Or .PMV2LocationType = SensorLocationType.ETTemp Or .PMV2LocationType = SensorLocationType.ETWind Then
                        .PMV2LocationType = SensorLocationType.Controller
                    End If


                    Select Case .PMV1LocationType
                        Case SharedLib.SensorLocationType.ADM1
                            cboPMV1Loc.SelectedIndex = cboPMV1Loc.FindString(I18n.GetString("CTLA_ADM_2159"))
                        ' After the coercion above, only ControlSensor reaches this case for IMMS.
                        Case SharedLib.SensorLocationType.Controller, SharedLib.SensorLocationType.ETrain, SharedLib.SensorLocationType.ETTemp, SharedLib.SensorLocationType.ETWind
                            cboPMV1Loc.SelectedIndex = cboPMV1Loc.FindString(SensorLocationLabel(.PMV1LocationType))
                    End Select

                    Select Case .PMV2LocationType
                        Case SharedLib.SensorLocationType.ADM1
                            cboPMV2Loc.SelectedIndex = cboPMV2Loc.FindString(I18n.GetString("CTLA_ADM_2159"))
                        Case SharedLib.SensorLocationType.Controller, SharedLib.SensorLocationType.ETrain, SharedLib.SensorLocationType.ETTemp, SharedLib.SensorLocationType.ETWind
                            cboPMV2Loc.SelectedIndex = cboPMV2Loc.FindString(SensorLocationLabel(.PMV2LocationType))
                    End Select

                    cboPMV1Loc.Enabled = True
                    cboPMV2Loc.Enabled = True

                ElseIf mACCController.ControllerType = ControllerType_e.ACCDecoder Then

                    ' Load the locations into the comboboxes.
                    For Each curLocation In SensorLocationTypes
                        ' Every location is listed, including OutsideBox, which gets an empty
                        ' label from SensorLocationLabel.
                        cboPMV1Loc.Items.Add(SensorLocationLabel(curLocation))
                        cboPMV2Loc.Items.Add(SensorLocationLabel(curLocation))
                    Next

                    cboPMV1Loc.SelectedIndex = cboPMV1Loc.FindString(SensorLocationLabel(.PMV1LocationType))
                    cboPMV2Loc.SelectedIndex = cboPMV2Loc.FindString(SensorLocationLabel(.PMV2LocationType))

                    ' On ACCDecoder the locations are shown read-only.
                    cboPMV1Loc.Enabled = False
                    cboPMV2Loc.Enabled = False
                End If

            End With

            mUpdatingControls = False

        Catch ex As Exception
            mHandler.HandleException(ex, True)

            ' Cleared here too, so user edits are saved again after a failed refresh.
            mUpdatingControls = False
        End Try
    End Sub

    Private Sub cboPMV1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboPMV2Loc.SelectedIndexChanged
        ' If someone has changed the selection.

        Try

        Catch ex As Exception
            mHandler.HandleException(ex, True)
        End Try
    End Sub

    Private Sub cboPMV1Setting_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboPMV1.SelectedIndexChanged
        ' If someone has changed the selection.
        Try
            ' As long as we have a controller, then we can do this.
            If Controller Is Nothing Then
                Exit Sub
            End If

            ' Only show this if we have room selected.

            If cboPMV1.SelectedItem Is Nothing Then
                Exit Sub
            End If

            If Not mUpdatingControls _
            AndAlso cboPMV1.SelectedItem IsNot Nothing _
            Then
                ' if they selected the item called "Not Allowed"
                If (I18n.GetString("CTLP_NORMALL_1576") = cboPMV1.SelectedItem) Then
                    Me.mPMV1Setting = ACCPMVSettingType_e.Normally_On
                Else
                    Me.mPMV1Setting = ACCPMVSettingType_e.Normally_Closed
                End If


                ' Save the setting.
                Controller.PMV1SettingType = Me.mPMV1Setting

            End If
        Catch ex As Exception
            mHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' go and change the corresponding values on the ACC
    ''' </summary>
    Private Sub cboPMV2_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboPMV2.SelectedIndexChanged
        ' If someone has changed the selection.
        Try
            ' As long as we have a controller, then we can do this.
            If Controller Is Nothing Then
                Exit Sub
            End If

            ' Only show this if we have room selected.

            If cboPMV2.SelectedItem Is Nothing Then
                Exit Sub
            End If

            If Not mUpdatingControls _
            AndAlso cboPMV2.SelectedItem IsNot Nothing _
            Then
                ' if they selected the item called "Not Allowed"
                If (I18n.GetString("CTLP_NORMALL_1576") = cboPMV2.SelectedItem) Then
                    Me.mPMV2Setting = ACCPMVSettingType_e.Normally_On
                Else
                    Me.mPMV2Setting = ACCPMVSettingType_e.Normally_Closed
                End If
                ' Save the setting.
                Controller.PMV2SettingType = Me.mPMV2Setting

            End If
        Catch ex As Exception
            mHandler.HandleException(ex, True)
        End Try
    End Sub

#Region "ComboBox Key Press"

    Private Sub cboPMVs_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles cboPMV1Loc.KeyPress, cboPMV2Loc.KeyPress
        ' Swallows typed characters, so a key press cannot jump the location selection to another
        ' item.
        e.Handled = True
    End Sub

#End Region


    ''' <summary>
    ''' SelectionChangeCommitted fires only on a user change, not when UpdateControl sets
    ''' SelectedIndex. mUpdatingControls is a second guard.
    ''' </summary>
    Private Sub cboPMV1Loc_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboPMV1Loc.SelectionChangeCommitted
        Try
            If Controller Is Nothing Then Exit Sub
            If Not mUpdatingControls Then
                ' The displayed text is mapped back to the enum, so the labels in both
                ' SensorLocationLabel overloads must stay identical.
                Controller.PMV1LocationType = SensorLocationLabel(CStr(cboPMV1Loc.SelectedItem))

            End If
        Catch ex As Exception
            mHandler.HandleException(ex, True)
        End Try

    End Sub

    Private Sub cboPMV2Loc_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboPMV2Loc.SelectionChangeCommitted
        Try
            If Controller Is Nothing Then Exit Sub
            If Not mUpdatingControls Then
                Controller.PMV2LocationType = SensorLocationLabel(CStr(cboPMV2Loc.SelectedItem))
            End If

        Catch ex As Exception
            mHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Given a term, return the correct sensor type we want to display on the control screen.
    ''' </summary>
    ''' <param name="t"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function SensorLocationLabel(ByVal t As SensorLocationType) As String
        ' Values with no case here, such as OutsideBox, give String.Empty.
        Dim retval As String = String.Empty

        Select Case t
            Case SensorLocationType.Controller
                retval = I18n.GetString("CTLL_CONTROL_272")
            Case SensorLocationType.ETrain
                retval = I18n.GetString("CTLA_ETRAIN_2160")
            Case SensorLocationType.ETTemp
                retval = I18n.GetString("CTLA_ETTEMP_2161")
            Case SensorLocationType.ETWind
                retval = I18n.GetString("CTLA_ETWIND_2162")
        End Select

        Return retval
    End Function

    ''' <summary>
    ''' This is the reverse of the overload above, and it also knows the OutsideBox text. If no
    ''' label matches, the function ends without Return and yields the enum's zero value. Select
    ''' Case compares case-insensitively under Option Compare Text.
    ''' </summary>
    Private Function SensorLocationLabel(ByVal l As String) As SensorLocationType
        Select Case l
            Case I18n.GetString("CTLA_ADM_2159")
                Return ControllerEmulation.SharedLib.SensorLocationType.ADM1
            Case I18n.GetString("CTLL_CONTROL_272")
                Return ControllerEmulation.SharedLib.SensorLocationType.Controller
            Case I18n.GetString("CTLA_ETRAIN_2160")
                Return ControllerEmulation.SharedLib.SensorLocationType.ETrain
            Case I18n.GetString("CTLA_ETTEMP_2161")
                Return ControllerEmulation.SharedLib.SensorLocationType.ETTemp
            Case I18n.GetString("CTLA_ETWIND_2162")
                Return ControllerEmulation.SharedLib.SensorLocationType.ETWind
        End Select
    End Function


End Class
