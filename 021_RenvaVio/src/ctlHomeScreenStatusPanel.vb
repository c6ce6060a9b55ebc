' Drives a status strip that shows the currently selected system, site or controller: its last
' communication, flow, active stations and retrieval time, plus toolbar buttons that send commands
' through the system's ComMGR or open dialogs. Data enters through the SelectedObject setter,
' which calls UpdateCurStatus. That method moves onto the UI thread, records the owning system in
' _priam and swaps the WithEvents site or controller reference, then calls UpdateStatus, which in
' turn calls UpdateSelectedObjectProperties. The button handlers read _priam (directly or through
' SystemObject), so they depend on a selection having been made first. CommEnablementChanged
' events from the selected site or controller refresh the comm-enable child control.
Option Compare Text
Option Strict Off
Option Explicit On
Imports System.Windows.Forms
Imports System.Diagnostics
Imports GenericCommManager
Imports GenericCommManager.mdlDeclarations
Imports GenericCommManager.clsComStatusSnapshot
Imports GenericCommManager.clsMessageData
Imports IMSCore.clsPriamInterface
Imports System.Collections.ObjectModel
Imports IMSCore.CoreFramework
Imports ControllerEmulation

Imports L337Toolkit

''' <summary>
''' A user control whose state is whatever was last assigned to SelectedObject; the toolbar handlers
''' act on that selection, and only EnterRetrievalMode is raised from inside this class.
''' </summary>
Public Class ctlHomeScreenStatusPanel
    Inherits System.Windows.Forms.UserControl

#Region "Events"
    Public Event PerformCommCommand(ByVal sender As Object, ByVal cmd As CommAction)
    ''' <summary>
    ''' Raised only by tbarBtnReadConfig, and only when SystemObject.CanEnterRetrieveMode is True;
    ''' the panel does not change any mode itself and leaves that to whoever handles the event.
    ''' </summary>
    Public Event EnterRetrievalMode(ByVal sender As Object)
    Public Event ReselectLastSelected(ByVal sender As Object, ByVal selObj As Object)
#End Region

    ''' <summary>
    ''' Set only when a ControllerBase is selected and cleared when a system or site is selected.
    ''' Being WithEvents, each new assignment detaches the handler from the old controller and
    ''' attaches it to the new one.
    ''' </summary>
    Private WithEvents _selectedController As IMSCore.CoreFramework.ControllerBase
    ''' <summary>
    ''' The site counterpart of _selectedController. After any non-null selection, at most one of
    ''' the two references is non-null.
    ''' </summary>
    Private WithEvents _selectedSite As IMSCore.CoreFramework.SiteBase
    ''' <summary>
    ''' The system that owns the current selection, reached directly or through Site.System.
    ''' Selecting Nothing does not clear it, so it keeps the previous system.
    ''' </summary>
    Private WithEvents _priam As IMSCore.CoreFramework.IMMSSystem
    ''' <summary>
    ''' Every method in this control routes its caught exceptions through this single handler
    ''' instance.
    ''' </summary>
    Private ExceptionHandling As New UnexpectedExceptionHandler("ctlHomeScreenStatusPanel")

#Region "Constructor"
    '===================================================================================================================================
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        '-- Add any initialization after the InitializeComponent() call.

        Try
            ' The ET feature flag is read once here for the button's Enabled state;
            ' UpdateCurStatus reads it again on every selection to set the same button's Visible
            ' state.
            If (GenericCommManager.mdlApplicationFeatures.ApplicationFeaturesManager.ETEnabled) Then
                Me.tbarBtnViewETSources.Enabled = True
            Else
                Me.tbarBtnViewETSources.Enabled = False
            End If

            ' The bottom panel, the selected-object panel and the sync-history button start
            ' hidden, and nothing in this class shows them again.
            Me.pnlBottom.Visible = False
            Me.pnlSelectedObject.Visible = False
            Me.tbarBtnSyncHistory.Visible = False

            ' A fixed 35-pixel height is set after InitializeComponent so it overrides the
            ' designer size.
            Me.Height = 35

            ' Must run after InitializeComponent because it writes text and fonts into controls
            ' the designer creates.
            Application2()

        Catch ex As Exception
            ExceptionHandling.HandleException(ex, True)
        End Try

    End Sub
#End Region

#Region "Init"
    '===================================================================================================================================

    Private Sub Application2()

        ' Replaces the designer captions, tooltips and fonts with localized ones. Font family and
        ' style also come from I18n keys, so each language can pick its own typeface. The status
        ' labels start with the not-available suffix until UpdateStatus fills them for a real
        ' selection.
        Try
            Me.lblLastRetrieve.Text = I18n.GetString("CTLH_LASTRET_1528") & " " & I18n.GetString("CTLC_NA_2149")
            Me.lblLastComm.Text = I18n.GetString("CTLH_LASTCOM_1503")
            Me.CtlCommEnabled1.Font = New System.Drawing.Font(I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 7.0!, I18n.GetFontStyle("FNT_STYLE_REGULAR"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.lblLastFlow.Text = I18n.GetString("CTLH_LASTFLO_1527") & " " & I18n.GetString("CTLC_NA_2149")
            Me.lblActiveStations.Text = I18n.GetString("CTLH_ACTIVES_1525") & " " & I18n.GetString("CTLC_NA_2149")
            Me.tbarBtnRetrieveMode.Font = New System.Drawing.Font(I18n.GetString("FNT_FAMILY_TAHOMA_5"), 8.25!, I18n.GetFontStyle("FNT_STYLE_BOLD"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))

            Me.tbarBtnRetrieveMode.Text = I18n.GetString("CTLH_RETRIEV_1506")
            Me.tbarBtnRetrieveMode.ToolTipText = I18n.GetString("CTLH_ENTERRE_1507")
            Me.tbarBtnGetAlarmsStatus.Font = New System.Drawing.Font(I18n.GetString("FNT_FAMILY_TAHOMA_5"), 8.25!, I18n.GetFontStyle("FNT_STYLE_BOLD"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.tbarBtnGetAlarmsStatus.Text = I18n.GetString("CTLH_GETALAR_1508")
            Me.tbarBtnGetAlarmsStatus.ToolTipText = I18n.GetString("CTLH_GETALAR_1508")
            Me.tbarBtnGetETRain.Font = New System.Drawing.Font(I18n.GetString("FNT_FAMILY_TAHOMA_5"), 8.25!, I18n.GetFontStyle("FNT_STYLE_BOLD"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.tbarBtnGetETRain.Text = I18n.GetString("CTLE_GETETRA_1406")
            Me.tbarBtnGetETRain.ToolTipText = I18n.GetString("CTLH_GETCURR_1509")
            Me.tbarBtnSyncHistory.ToolTipText = I18n.GetString("CTLH_VIEWCOM_1511")
            Me.tbarBtnViewLastActivity.ToolTipText = I18n.GetString("CTLH_VIEWLAS_1512")
            Me.tbarBtnViewETSources.Font = New System.Drawing.Font(I18n.GetString("FNT_FAMILY_TAHOMA_5"), 8.25!, I18n.GetFontStyle("FNT_STYLE_BOLD"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.tbarBtnViewETSources.Text = I18n.GetString("CTLH_SOURCES_1513")
            Me.tbarBtnViewETSources.ToolTipText = I18n.GetString("CTLH_VIEWETS_1514")
            Me.tbarBtnViewStationLog.Font = New System.Drawing.Font(I18n.GetString("FNT_FAMILY_TAHOMA_5"), 8.25!, I18n.GetFontStyle("FNT_STYLE_BOLD"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.tbarBtnViewStationLog.Text = I18n.GetString("CTLE_STATION_1403")
            Me.lblProp1.Font = New System.Drawing.Font(I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 8.25!, I18n.GetFontStyle("FNT_STYLE_REGULAR"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.lblProp1.Text = I18n.GetString("CTLH_COMTYPE_1515")
            Me.lblProp2.Font = New System.Drawing.Font(I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 8.25!, I18n.GetFontStyle("FNT_STYLE_REGULAR"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            ' This placeholder text lasts only until the first selection, because
            ' UpdateSelectedObjectProperties clears lblProp2 before refilling it.
            Me.lblProp2.Text = I18n.GetString("CTLH_CONTROL_1520") & " <01>"
            Me.lblSelectedObjectValue.Font = New System.Drawing.Font(I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 8.25!, I18n.GetFontStyle("FNT_STYLE_REGULAR"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.lblSelectedObject.Font = New System.Drawing.Font(I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 8.25!, I18n.GetFontStyle("FNT_STYLE_BOLD"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.lblSelectedObject.Text = I18n.GetString("CTLH_SELECTE_1517")

        Catch ex As Exception
            ExceptionHandling.HandleException(ex, True)
        End Try

    End Sub

#End Region

#Region "Properties"
    ''' <summary>
    ''' A private accessor over _priam. tbarBtnReadConfig, SyncHistory, RefreshHistory and
    ''' ShowStationLog call it, so they rely on UpdateCurStatus having set _priam through an earlier
    ''' selection.
    ''' </summary>
    Private Property SystemObject() As IMSCore.CoreFramework.IMMSSystem
        Get
            Return _priam
        End Get
        Set(ByVal value As IMSCore.CoreFramework.IMMSSystem)
            _priam = value
        End Set
    End Property

    ''' <summary>
    ''' Lets UpdateCurStatus queue itself onto the UI thread with the same argument.
    ''' </summary>
    Private Delegate Sub UpdateCurStatusCallback(ByVal obj As ISystemDevice)
    '===================================================================================================================================
    Public Property SelectedObject() As GenericCommManager.mdlDeclarations.ISystemDevice
        Get
            Return m_SelectedObject
        End Get
        Set(ByVal Value As GenericCommManager.mdlDeclarations.ISystemDevice)
            Me.m_SelectedObject = Value
            Me.UpdateCurStatus(Value)
        End Set
    End Property
    ''' <summary>
    ''' The backing field is typed Object although the property is ISystemDevice. Option Strict Off
    ''' lets the getter convert it implicitly.
    ''' </summary>
    Dim m_SelectedObject As Object

    Private Sub UpdateCurStatus(ByVal obj As ISystemDevice)
        Try
            ' When called off the UI thread, the method runs itself again through Invoke, which
            ' waits for it to finish, and then returns. This keeps every label and button change
            ' on the thread that owns the control.
            If Me.InvokeRequired Then
                Me.Invoke(New UpdateCurStatusCallback(AddressOf UpdateCurStatus), New Object() {obj})
                Return
            End If

            ' The button starts disabled by default; only the ACCController branch below turns it
            ' back on.
            Me.tbarBtnViewLastActivity.Enabled = False

            Try
                If Not obj Is Nothing Then
                    ' A whole system gives the comm-enable control no target, so that control is
                    ' cleared and disabled. Both WithEvents references are also dropped, so no
                    ' enablement events arrive from the previous site or controller.
                    If TypeOf obj Is IMSCore.CoreFramework.IMMSSystem Then
                        Me._priam = obj

                        Me.tbarBtnViewLastActivity.Enabled = False

                        Me.CtlCommEnabled1.Enabled = False
                        Me.CtlCommEnabled1.SelectedObject = Nothing
                        Me._selectedController = Nothing
                        Me._selectedSite = Nothing

                        Dim allETControllers As Collection(Of ControllerEmulation.IETController)
                        allETControllers = Me._priam.GetAllETControllers()

                        ' A null collection and an empty one both hide the ET rain button; it
                        ' shows only when the system returns at least one ET controller.
                        If Not (allETControllers Is Nothing) Then
                            If (allETControllers.Count > 0) Then
                                Me.tbarBtnGetETRain.Visible = True
                            Else
                                Me.tbarBtnGetETRain.Visible = False
                            End If
                        Else
                            Me.tbarBtnGetETRain.Visible = False
                        End If

                    ElseIf TypeOf obj Is IMSCore.CoreFramework.SiteBase Then
                        ' For a site, the owning system is taken from its System property.
                        Me._priam = CType(obj, IMSCore.CoreFramework.SiteBase).System

                        tbarBtnViewLastActivity.Enabled = False
                        Me.CtlCommEnabled1.SelectedObject = obj
                        Me.CtlCommEnabled1.Enabled = True

                        Dim HasETCtlr As Boolean = False
                        Dim c As IMSCore.CoreFramework.ControllerBase
                        ' Every controller of the site is checked. One controller with a non-null
                        ' ETSource is enough to show the ET rain button, and a site with no
                        ' controllers hides it.
                        For Each c In CType(obj, IMSCore.CoreFramework.SiteBase).SiteControllers
                            If Not (c.ETSource Is Nothing) Then
                                HasETCtlr = True
                            End If
                        Next
                        If (HasETCtlr) Then
                            Me.tbarBtnGetETRain.Visible = True
                        Else
                            Me.tbarBtnGetETRain.Visible = False
                        End If

                        Me._selectedController = Nothing
                        ' Assigning the WithEvents field moves the CommEnablementChanged
                        ' subscription to this site.
                        Me._selectedSite = obj

                    ElseIf TypeOf obj Is IMSCore.CoreFramework.ControllerBase Then
                        ' A controller reaches its system through Site.System, so a controller
                        ' without a Site ends in the exception handler.
                        Me._priam = CType(obj, IMSCore.CoreFramework.ControllerBase).Site.System

                        ' Only ACC controllers enable the last-activity button, which matches
                        ' ViewLastActivity exiting for every other type.
                        If TypeOf obj Is IMSCore.CoreFramework.ACCController Then
                            Me.tbarBtnViewLastActivity.Enabled = True

                            If Not CType(obj, IMSCore.CoreFramework.ACCController).ModeAlarms Is Nothing Then
                            End If
                        Else
                            tbarBtnViewLastActivity.Enabled = False
                        End If

                        Me.CtlCommEnabled1.SelectedObject = obj
                        Me.CtlCommEnabled1.Enabled = True

                        ' For a controller, the ET rain button depends only on that controller's
                        ' own ETSource.
                        If Not (CType(obj, IMSCore.CoreFramework.ControllerBase).ETSource Is Nothing) Then
                            Me.tbarBtnGetETRain.Visible = True
                        Else
                            Me.tbarBtnGetETRain.Visible = False
                        End If


                        Me._selectedSite = Nothing
                        Me._selectedController = obj

                    End If
                End If

                ' This runs for a null selection too, and UpdateStatus then disables the retrieve,
                ' alarms and last-activity buttons.
                Me.UpdateStatus()
            Catch ex As Exception
                ExceptionHandling.HandleException(ex, True)
            End Try
        Catch ex As Exception
            ExceptionHandling.HandleException(ex, True)
        Finally
            Try
                ' The Finally block applies the ET feature flag last. When ET is off, it hides the
                ' ET rain button whatever visibility the branches above gave it.
                If (GenericCommManager.mdlApplicationFeatures.ApplicationFeaturesManager.ETEnabled) Then
                    Me.tbarBtnViewETSources.Visible = True
                Else
                    Me.tbarBtnViewETSources.Visible = False

                    Me.tbarBtnGetETRain.Visible = False

                End If
            Catch ex As Exception
                ExceptionHandling.HandleException(ex, True)
            End Try
        End Try
    End Sub
#End Region

#Region "Prop Display"
    '===================================================================================================================================
    Private Sub UpdateSelectedObjectProperties(ByVal d As ISystemDevice)

        ' Puts the comm type and port settings text in lblProp1 and the controller address in
        ' lblProp2. Both labels are cleared first, so every early return leaves them blank.
        Try
            Me.lblProp1.Text = ""
            Me.lblProp2.Text = ""

            If (d Is Nothing) Then
                Return
            End If

            If (TypeOf d Is IMSCore.CoreFramework.IMMSSystem) Then
                Me.lblProp1.Text = ""
                Me.lblProp2.Text = ""
            ElseIf (TypeOf d Is IMSCore.CoreFramework.SiteBase) Then

                Dim commType As String
                Dim PhoneNum As String
                Dim PortSett As PortSettings

                If (TypeOf d Is IMSCore.CoreFramework.SiteACC) Then
                    PortSett = IMSCore.IMMSTools.GetACCSitePortSettings(d)
                Else
                    PortSett = IMSCore.IMMSTools.GetACCSitePortSettings(d)
                End If

                ' Without port settings for the device, both property labels stay empty.
                If (PortSett Is Nothing) Then
                    Return
                End If
                PhoneNum = PortSett.phoneNumber

                If Not PortSett Is Nothing Then
                    If Len(PortSett.phoneNumber) = 0 Then PhoneNum = "<N/A>"
                    ' Only a site whose CommType is Hardwire gets the hardwire caption; every
                    ' other comm type gets the modem caption. PortSett.ToString is then appended
                    ' directly with no separator.
                    If (CType(d, IMSCore.CoreFramework.SiteBase).CommType = IMSCore.IMMSEnums.CommType_e.Hardwire) Then
                        commType = I18n.GetString("CTLH_HARDWIR_1518")
                    Else
                        commType = I18n.GetString("CTLH_MODEM_1519")
                    End If
                    commType &= PortSett.ToString

                    Me.lblProp1.Text = commType
                End If
                Me.lblProp2.Text = ""

            ElseIf (TypeOf d Is IMSCore.CoreFramework.ControllerBase) Then
                'NOTE: We expect this to be an ACCController in this context!

                Dim commType As String
                Dim PortSett As PortSettings
                Dim PhoneNum As String

                If (TypeOf d Is IMSCore.CoreFramework.ACCController) Then
                    PortSett = IMSCore.IMMSTools.GetACCSitePortSettings(d)
                Else
                    PortSett = IMSCore.IMMSTools.GetACCSitePortSettings(d)
                End If

                If (PortSett Is Nothing) Then
                    Return
                End If
                PhoneNum = PortSett.phoneNumber

                If Len(PortSett.phoneNumber) = 0 Then
                    PhoneNum = "<N/A>"
                End If

                ' A controller has no comm type of its own here, so the comm type is read from its
                ' Site.
                If (CType(d, IMSCore.CoreFramework.ControllerBase).Site.CommType = IMSCore.IMMSEnums.CommType_e.Hardwire) Then
                    commType = I18n.GetString("CTLH_HARDWIR_1518")
                Else
                    commType = I18n.GetString("CTLH_MODEM_1519")
                End If
                commType &= PortSett.ToString

                Me.lblProp1.Text = commType
                ' The controller address is read from SelectedObject instead of d. UpdateStatus
                ' passes SelectedObject as d, so both are the same object on that path.
                Me.lblProp2.Text = String.Format(I18n.GetString("CTLH_CONTROL_1520"), CType(Me.SelectedObject, IMSCore.CoreFramework.ControllerBase).ControllerAddress)
            End If

        Catch ex As Exception
            ExceptionHandling.HandleException(ex, True)
        End Try
    End Sub

    '===================================================================================================================================
    Private Sub UpdateStatus()

        ' Sets buttons and status labels for the selection's type using only values already cached
        ' on the objects and their snapshots; no communication happens here. It finishes by
        ' refreshing the property labels.
        Try
            If Not SelectedObject Is Nothing Then
                If TypeOf Me.SelectedObject Is IMSCore.CoreFramework.IMMSSystem Then
                    tbarBtnViewLastActivity.Enabled = False
                    ' Get Alarms stays enabled for a system only if the system counts at least one
                    ' ACC controller.
                    If Me.SystemObject.GetTotalControllerCount(IMSCore.IMMSEnums.ControllerType_e.ACC_Controller) > 0 Then
                        Me.tbarBtnGetAlarmsStatus.Enabled = True
                    Else
                        Me.tbarBtnGetAlarmsStatus.Enabled = False
                    End If
                    Me.tbarBtnRetrieveMode.Enabled = True

                    Me.lblActiveStations.Text = I18n.GetString("CTLH_ACTIVES_1525") & " " & I18n.GetString("CTLC_NA_2149")
                    Me.lblLastFlow.Text = I18n.GetString("CTLH_LASTFLO_1527") & " " & I18n.GetString("CTLC_NA_2149")
                    Me.lblSelectedObjectValue.Text = I18n.GetString("CTLH_SYSTEM0_1523") & CType(Me.SelectedObject, IMSCore.CoreFramework.IMMSSystem).SystemName

                    ' "<N/A>" works as a marker for "no value" and is shown as the localized
                    ' not-available text. Under Option Compare Text, this string comparison
                    ' ignores case.
                    If "<N/A>" = CType(CType(Me.SelectedObject, IMSCore.CoreFramework.IMMSSystem).LastComStatusSnapShot, ComStatusSnapShotBase).LastCommTime Then
                        Me.lblLastComm.Text = I18n.GetString("CTLH_LASTCOM_1524") & " " & I18n.GetString("CTLC_NA_2149")
                    Else
                        Me.lblLastComm.Text = I18n.GetString("CTLH_LASTCOM_1524") & " " & CType(CType(Me.SelectedObject, IMSCore.CoreFramework.IMMSSystem).LastComStatusSnapShot, ComStatusSnapShotBase).LastCommTime
                    End If

                ElseIf TypeOf Me.SelectedObject Is IMSCore.CoreFramework.SiteBase Then
                    tbarBtnViewLastActivity.Enabled = False

                    ' Retrieve mode is enabled here first and then decided again below: it stays
                    ' on only for a SiteACC.
                    Me.tbarBtnRetrieveMode.Enabled = True

                    Me.lblActiveStations.Text = I18n.GetString("CTLH_ACTIVES_1525") & " " & I18n.GetString("CTLC_NA_2149")
                    Me.lblSelectedObjectValue.Text = I18n.GetString("CTLH_SITE0_1526") & CType(Me.SelectedObject, IMSCore.CoreFramework.SiteBase).SiteName

                    If "<N/A>" = CType(Me.SelectedObject, IMSCore.CoreFramework.SiteBase).LastCommTime Then
                        Me.lblLastComm.Text = I18n.GetString("CTLH_LASTCOM_1524") & " " & I18n.GetString("CTLC_NA_2149")
                    Else
                        Me.lblLastComm.Text = I18n.GetString("CTLH_LASTCOM_1524") & " " & CType(Me.SelectedObject, IMSCore.CoreFramework.SiteBase).LastCommTime
                    End If

                    If (TypeOf Me.SelectedObject Is IMSCore.CoreFramework.SiteACC) Then
                        Me.tbarBtnRetrieveMode.Enabled = True
                    Else
                        Me.tbarBtnRetrieveMode.Enabled = False
                    End If

                    Dim ps As PortSettings
                    ' SiteACC enables Get Alarms, and SiteConventional disables it and resets the
                    ' last-retrieve label. A site of any other subclass leaves the alarms button
                    ' and the last-flow label as the previous selection set them.
                    If (TypeOf Me.SelectedObject Is IMSCore.CoreFramework.SiteACC) Then
                        ps = IMSCore.IMMSTools.GetACCSitePortSettings(Me.SelectedObject)
                        Me.tbarBtnGetAlarmsStatus.Enabled = True

                        Me.lblLastFlow.Text = I18n.GetString("CTLH_LASTFLO_1527") & " " & I18n.GetString("CTLC_NA_2149")
                    ElseIf (TypeOf Me.SelectedObject Is IMSCore.CoreFramework.SiteConventional) Then
                        ps = IMSCore.IMMSTools.GetACCSitePortSettings(Me.SelectedObject)
                        Me.tbarBtnGetAlarmsStatus.Enabled = False

                        Me.lblLastRetrieve.Text = I18n.GetString("CTLH_LASTRET_1528") & " " & I18n.GetString("CTLC_NA_2149")
                        Me.lblLastFlow.Text = I18n.GetString("CTLH_LASTFLO_1527") & " " & NOT_APPLICABLE
                    End If

                ElseIf TypeOf Me.SelectedObject Is IMSCore.CoreFramework.ControllerBase Then
                    Dim ctl As IMSCore.CoreFramework.ControllerBase

                    tbarBtnViewLastActivity.Enabled = True

                    Me.tbarBtnRetrieveMode.Enabled = True

                    Me.lblSelectedObjectValue.Text = I18n.GetString("CTLH_CONTROL_1529") & CType(Me.SelectedObject, IMSCore.CoreFramework.ControllerBase).ControllerName

                    ctl = CType(Me.SelectedObject, IMSCore.CoreFramework.ControllerBase)
                    Dim Untz As String
                    Try
                        ' The unit text comes from the system's flow unit. Any exception is
                        ' swallowed, and a unit not listed leaves Untz unset, so the flow line
                        ' then carries no unit text.
                        Select Case ctl.Site.System.WaterFlowUnit
                            Case FlowUnit_e.GPM
                                Untz = UNITS_GPM
                            Case FlowUnit_e.LPM
                                Untz = UNITS_LPM
                            Case FlowUnit_e.CubicMeters
                                Untz = UNITS_M3PH
                        End Select
                    Catch exx As Exception
                    End Try

                    If TypeOf Me.SelectedObject Is IMSCore.CoreFramework.ACCController Then
                        ' A real flow reading is formatted together with the unit; the marker
                        ' value falls back to the not-available text.
                        If "<N/A>" <> CType(Me.SelectedObject, IMSCore.CoreFramework.ACCController).LastComStatusSnapshot.LastCheckedCurrentFlow Then
                            Me.lblLastFlow.Text = String.Format(I18n.GetString("CTLH_LASTFLO_1530"), CType(Me.SelectedObject, IMSCore.CoreFramework.ACCController).LastComStatusSnapshot.LastCheckedCurrentFlow, Untz)
                        Else
                            Me.lblLastFlow.Text = I18n.GetString("CTLH_LASTFLO_1531") & " " & I18n.GetString("CTLC_NA_2149")
                        End If

                        ' Each active station's Number is copied into an array sized to the list
                        ' and joined with commas. For example, stations 3, 7 and 12 give "3,7,12".
                        ' The index n starts at 0 because Integers default to zero.
                        If CType(Me.SelectedObject, IMSCore.CoreFramework.ACCController).LastComStatusSnapshot.ActiveList.Count > 0 Then
                            Dim stns(CType(Me.SelectedObject, IMSCore.CoreFramework.ACCController).LastComStatusSnapshot.ActiveList.Count - 1) As String
                            Dim n As Integer
                            For Each s1 As ActiveStationSSGItem In CType(Me.SelectedObject, IMSCore.CoreFramework.ACCController).LastComStatusSnapshot.ActiveList
                                stns(n) = CStr(s1.Number)
                                n += 1
                            Next
                            Me.lblActiveStations.Text = I18n.GetString("CTLH_ACTIVES_1525") & " " & Join(stns, ",")
                        Else
                            Me.lblActiveStations.Text = I18n.GetString("CTLH_ACTIVES_1525") & " " & I18n.GetString("CTLC_NA_2149")
                        End If

                        If "<N/A>" = CType(Me.SelectedObject, IMSCore.CoreFramework.ACCController).LastComStatusSnapshot.LastCommTime Then
                            Me.lblLastComm.Text = I18n.GetString("CTLH_LASTCOM_1524") & " " & I18n.GetString("CTLC_NA_2149")
                        Else
                            Me.lblLastComm.Text = I18n.GetString("CTLH_LASTCOM_1524") & " " & CType(Me.SelectedObject, IMSCore.CoreFramework.ACCController).LastComStatusSnapshot.LastCommTime
                        End If

                        Me.tbarBtnRetrieveMode.Enabled = True
                        Dim ps As PortSettings
                        ps = IMSCore.IMMSTools.GetACCSitePortSettings(Me.SelectedObject)
                        Me.tbarBtnGetAlarmsStatus.Enabled = True
                        ' Only retrieval times later than 2000-01-01 are displayed; earlier
                        ' values, including an unset date, show the not-available text.
                        If CType(Me.SelectedObject, IMSCore.CoreFramework.ACCController).RetrievalTime > DateValue("2000-01-01 00:00:00") Then
                            Me.lblLastRetrieve.Text = I18n.GetString("CTLH_LASTRET_1528") & " " & CType(Me.SelectedObject, IMSCore.CoreFramework.ACCController).RetrievalTime
                        Else
                            Me.lblLastRetrieve.Text = I18n.GetString("CTLH_LASTRET_1528") & " " & I18n.GetString("CTLC_NA_2149")
                        End If
                    ElseIf TypeOf Me.SelectedObject Is IMSCore.CoreFramework.BController Then
                        Me.lblActiveStations.Text = I18n.GetString("CTLH_ACTIVES_1525") & " " & NOT_APPLICABLE
                        Me.tbarBtnRetrieveMode.Enabled = False
                        Me.tbarBtnViewLastActivity.Enabled = False
                        Me.lblLastFlow.Text = I18n.GetString("CTLH_LASTFLO_1527") & " " & NOT_APPLICABLE
                        If "<N/A>" = CType(Me.SelectedObject, IMSCore.CoreFramework.BController).LastCommTime Then
                            Me.lblLastComm.Text = I18n.GetString("CTLH_LASTCOM_1524") & " " & I18n.GetString("CTLC_NA_2149")
                        Else
                            Me.lblLastComm.Text = I18n.GetString("CTLH_LASTCOM_1524") & " " & CType(Me.SelectedObject, IMSCore.CoreFramework.BController).LastCommTime
                        End If
                        Dim ps As PortSettings
                        ps = IMSCore.IMMSTools.GetACCSitePortSettings(CType(Me.SelectedObject, IMSCore.CoreFramework.BController).Site)
                        Me.tbarBtnGetAlarmsStatus.Enabled = False
                    End If
                End If

                ' For any non-null selection, the property labels are refreshed after the status
                ' labels.
                UpdateSelectedObjectProperties(Me.SelectedObject)
            Else

                ' With nothing selected, the three action buttons are disabled, but the labels
                ' keep whatever text the previous selection left in them.
                tbarBtnViewLastActivity.Enabled = False
                tbarBtnGetAlarmsStatus.Enabled = False
                tbarBtnRetrieveMode.Enabled = False

            End If
        Catch ex As Exception
            ExceptionHandling.HandleException(ex, True)
        End Try
    End Sub
#End Region

#Region "Buttons"
    '===================================================================================================================================
    Private Sub SyncHistory()
        ' Sends a sync command for a system, an ACC site or an ACC controller; any other selection
        ' does nothing. The CommAction has to be stored as ComMGR.ActiveCommand before
        ' ExecuteCommCommand runs, since execution takes no argument.
        Try
            If Me.SelectedObject Is Nothing Then Return
            Dim tmpAction As New CommAction
            With tmpAction
                .DevRef = Me.SelectedObject
                If TypeOf Me.SelectedObject Is IMSCore.CoreFramework.IMMSSystem Then
                    .DevType = DeviceType_e.SystemType
                    .Action = CommActionType_e.SYSTEMSYNC

                    ' SystemObject has to be set here; it was set by the UpdateCurStatus run that
                    ' made this selection.
                    SystemObject.ComMGR.ActiveCommand = tmpAction
                    SystemObject.ComMGR.ExecuteCommCommand()
                ElseIf TypeOf Me.SelectedObject Is IMSCore.CoreFramework.SiteACC Then
                    .DevType = DeviceType_e.ACCSITETYPE
                    .Action = CommActionType_e.ACCSITESYNC
                    .PortSettings = IMSCore.IMMSTools.GetACCSitePortSettings(Me.SelectedObject)

                    SystemObject.ComMGR.ActiveCommand = tmpAction
                    SystemObject.ComMGR.ExecuteCommCommand()
                ElseIf TypeOf Me.SelectedObject Is IMSCore.CoreFramework.ACCController Then

                    Dim tmpSavedSel As Object

                    .DevRef = Me.SelectedObject
                    tmpSavedSel = Me.SelectedObject
                    .DevType = DeviceType_e.ACCCONTROLLER
                    .Action = CommActionType_e.CONTROLLERSYNC
                    .PortSettings = IMSCore.IMMSTools.GetACCSitePortSettings(Me.SelectedObject)

                    SystemObject.ComMGR.ActiveCommand = tmpAction
                    SystemObject.ComMGR.ExecuteCommCommand()
                    ' Assigning the saved selection again reruns UpdateCurStatus, so the labels
                    ' reread the controller's snapshot after ExecuteCommCommand returns.
                    Me.SelectedObject = tmpSavedSel

                End If
            End With
        Catch ex As Exception
            ExceptionHandling.HandleException(ex, True)
        End Try
    End Sub
#End Region


#Region "New toolbar"

#Region "RetrieveMode"
    Private Sub tbarBtnReadConfig()
        Try
            ' The event is raised only when the system allows retrieve mode; otherwise a warning
            ' box is shown and nothing else happens.
            If SystemObject.CanEnterRetrieveMode = True Then
                RaiseEvent EnterRetrievalMode(Me)
            Else
                MessageBox.Show(I18n.GetString("CTLH_YOUMUST_1534"), I18n.GetString("FRMD_RETRIEV_159"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If

        Catch ex As Exception
            ExceptionHandling.HandleException(ex, True)
        End Try
    End Sub

#End Region


#Region "Refresh History"
    ''' <summary>
    ''' Opens the communication history dialog modally, bound to the system's ComMGR. A selection is
    ''' required, but only the system behind it is used.
    ''' </summary>
    Private Sub RefreshHistory()
        Try
            If SelectedObject Is Nothing Then Return
            Dim oForm As New GenericCommManager.frmComHistory
            oForm.StartPosition = FormStartPosition.CenterScreen


            oForm.CommServer = SystemObject.ComMGR
            oForm.ShowDialog()
        Catch ex As Exception
            ExceptionHandling.HandleException(ex, True)
        End Try
    End Sub
#End Region

#Region "View Last Activity"
    ''' <summary>
    ''' Works only for ACC controllers and shows their LastComStatusSnapshot in a modal dialog;
    ''' every other selection exits silently.
    ''' </summary>
    Private Sub ViewLastActivity()
        Try
            If SelectedObject Is Nothing Then Exit Sub
            If TypeOf SelectedObject Is IMSCore.CoreFramework.ACCController = False Then Exit Sub


            Dim accForm As GenericCommManager.frmActivitySnapShot
            accForm = New GenericCommManager.frmActivitySnapShot
            accForm.LastStatusSnapshot() = CType(SelectedObject, IMSCore.CoreFramework.ACCController).LastComStatusSnapshot
            accForm.StartPosition = FormStartPosition.CenterScreen
            accForm.ShowDialog()

        Catch ex As Exception
            ExceptionHandling.HandleException(ex, True)
        End Try
    End Sub
#End Region

#Region "ViewModeAlarms"
    ''' <summary>
    ''' Shows the mode alarms of the selected ACC controller in a modal dialog; other selections
    ''' exit without doing anything.
    ''' </summary>
    Private Sub ViewModeAlarms()
        Try
            If SelectedObject Is Nothing Then Exit Sub
            If TypeOf SelectedObject Is IMSCore.CoreFramework.ACCController = False Then Exit Sub


            Dim modeAlarms As frmModeAlarms
            modeAlarms = New frmModeAlarms
            modeAlarms.StartPosition = FormStartPosition.CenterScreen
            modeAlarms.Controller = CType(SelectedObject, IMSCore.CoreFramework.ACCController)
            modeAlarms.ShowDialog()

        Catch ex As Exception
            ExceptionHandling.HandleException(ex, True)
        End Try
    End Sub
#End Region

#End Region

#Region "Toolstrip"

#Region "Toolbar Button Clicks"
    Private Sub tbarBtnViewETSources_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        Try
            Me.ViewModeAlarms()
        Catch ex As Exception
            ExceptionHandling.HandleException(ex, True)
        End Try


    End Sub

    ''' <summary>
    ''' The last-activity button goes straight to ViewLastActivity, which repeats the ACC-only
    ''' check.
    ''' </summary>
    Private Sub tbarBtnViewLastActivity_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbarBtnViewLastActivity.Click

        Try
            Me.ViewLastActivity()
        Catch ex As Exception
            ExceptionHandling.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' The sync-history button opens the history dialog; it does not send a sync command.
    ''' </summary>
    Private Sub tbarBtnSyncHistory_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbarBtnSyncHistory.Click
        Try
            Me.RefreshHistory()
        Catch ex As Exception
            ExceptionHandling.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' The Get Alarms button runs SyncHistory, which sends the sync command suited to the
    ''' selection's type.
    ''' </summary>
    Private Sub tbarBtnGetAlarmsStatus_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbarBtnGetAlarmsStatus.Click

        Try
            Me.SyncHistory()
        Catch ex As Exception
            ExceptionHandling.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' The retrieve-mode button only asks permission and raises EnterRetrievalMode through
    ''' tbarBtnReadConfig.
    ''' </summary>
    Private Sub tbarBtnRetrieveMode_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbarBtnRetrieveMode.Click

        Try
            Me.tbarBtnReadConfig()
        Catch ex As Exception
            ExceptionHandling.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Picks a device type and action from the selection. BController is checked before
    ''' ACCController, both sites get a retrieval action and a system gets GetSystemInfo. Any other
    ''' type, including Nothing, exits. The command is sent only when _priam is known, using port
    ''' settings resolved from the selection.
    ''' </summary>
    Private Sub tbarBtnGetETRain_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbarBtnGetETRain.Click
        Try
            Dim tmpAction As New CommAction
            With tmpAction
                .DevRef = Me.SelectedObject
                If TypeOf Me.SelectedObject Is IMSCore.CoreFramework.BController Then
                    .DevType = DeviceType_e.Ctlr2WT
                    .Action = CommActionType_e.IET_SOURCE_GROUP1_REQ
                ElseIf TypeOf Me.SelectedObject Is IMSCore.CoreFramework.ACCController Then
                    .DevType = DeviceType_e.ACCCONTROLLER

                    .Action = CommActionType_e.IET_SOURCE_GROUP1_REQ
                ElseIf TypeOf Me.SelectedObject Is SiteConventional Then
                    .DevType = DeviceType_e.Site2WType
                    Dim SiteConvention As IMSCore.CoreFramework.SiteBase = CType(Me.SelectedObject, SiteBase)

                    .Action = CommActionType_e.ACCPERFORMRETRIEVAL

                ElseIf TypeOf Me.SelectedObject Is SiteACC Then
                    .DevType = DeviceType_e.ACCSITETYPE
                    .Action = CommActionType_e.ACCPERFORMRETRIEVAL
                ElseIf TypeOf Me.SelectedObject Is IMSCore.CoreFramework.IMMSSystem Then
                    .DevType = DeviceType_e.SystemType
                    .Action = CommActionType_e.GetSystemInfo
                Else
                    Exit Sub
                End If

                If (Not Me._priam Is Nothing) Then
                    .PortSettings = IMSCore.IMMSTools.GetACCSitePortSettings(Me.SelectedObject)
                    Me._priam.ComMGR.ActiveCommand = tmpAction
                    Me._priam.ComMGR.ExecuteCommCommand()
                End If

            End With
        Catch ex As Exception
            ExceptionHandling.HandleException(ex, True)
        End Try

    End Sub
#End Region

#End Region

#Region "EtSources"

    ''' <summary>
    ''' Holds the ET sources dialog only while it is open; ViewETSources creates a new one on each
    ''' call and disposes it afterwards.
    ''' </summary>
    Private WithEvents _frmETSources As frmETSources

    ''' <summary>
    ''' Shows the ET sources dialog modally for the current system and disposes it on close. It then
    ''' reassigns SelectedObject to itself so the ET rain button visibility is recomputed.
    ''' </summary>
    Private Sub ViewETSources()
        Try
            Me._frmETSources = New frmETSources
            Me._frmETSources.StartPosition = FormStartPosition.CenterScreen
            Me._frmETSources.SystemObject = Me._priam

            Me._frmETSources.ShowDialog()
            Me._frmETSources.Dispose()

            Me.SelectedObject = Me.SelectedObject

        Catch ex As Exception
            ExceptionHandling.HandleException(ex, True)
        End Try

    End Sub

    Private Sub tbarBtnViewETSources_Click1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbarBtnViewETSources.Click

        Try
            Me.ViewETSources()
        Catch ex As Exception
            ExceptionHandling.HandleException(ex, True)
        End Try
    End Sub

#End Region

#Region "StationLogs"
    ''' <summary>
    ''' A form instance is created when the control is built; ShowStationLog disposes it before
    ''' creating the window it actually shows.
    ''' </summary>
    Dim mFormStationLogs As New frmStationLogItems

    ''' <summary>
    ''' Unlike the other dialogs, this window is shown non-modally. Disposing the previous instance
    ''' first closes any earlier log window, so only one stays open from this panel. Errors during
    ''' that disposal are ignored.
    ''' </summary>
    Private Sub ShowStationLog(ByVal c As IMSCore.CoreFramework.ACCController)
        Try

            If Not Me.mFormStationLogs Is Nothing Then

                Try
                    Me.mFormStationLogs.Dispose()
                Catch ex As Exception
                End Try
            End If

            Me.mFormStationLogs = New frmStationLogItems
            Me.mFormStationLogs.SystemObject = Me.SystemObject
            Me.mFormStationLogs.StartPosition = Windows.Forms.FormStartPosition.CenterParent
            Me.mFormStationLogs.SelectedController = c
            '-- show the new window
            Me.mFormStationLogs.Show()

        Catch ex As Exception
            ExceptionHandling.HandleException(ex, True)
        End Try

    End Sub
    ''' <summary>
    ''' A selection that is not an ACC controller opens the log window with a Nothing controller.
    ''' </summary>
    Private Sub tbarBtnViewStationLog_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbarBtnViewStationLog.Click
        Try

            If (TypeOf Me.SelectedObject Is IMSCore.CoreFramework.ACCController) Then
                Me.ShowStationLog(CType(Me.SelectedObject, IMSCore.CoreFramework.ACCController))
            Else
                Me.ShowStationLog(Nothing)
            End If


        Catch ex As Exception
            ExceptionHandling.HandleException(ex, True)
        End Try
    End Sub
#End Region

#Region "Resizing"
    Private Sub ctlHomeScreenStatusPanel_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        ' Every resize puts all four splitters back at fixed positions. ResumeLayout sits in
        ' Finally, so layout always resumes even if an assignment throws.
        Try
            Me.SuspendLayout()

            ' Controls.
            Me.spl1.SplitPosition = 240
            Me.spl2.SplitPosition = 255
            Me.spl3.SplitPosition = 197
            Me.spl4.SplitPosition = 223

        Catch ex As Exception
            ExceptionHandling.HandleException(ex, True)
        Finally
            Me.ResumeLayout()
        End Try
    End Sub
#End Region

#Region "Splitters"
    Private Sub spl1_SplitterMoved(ByVal sender As Object, ByVal e As System.Windows.Forms.SplitterEventArgs) Handles spl1.SplitterMoved
        Try
            ' When lblProp1 shrinks below 180 pixels, the selected-object panel is resized to the
            ' control width minus 435. For example, a width of 1000 gives 565.
            If (Me.lblProp1.Width < 180) Then
                Me.pnlSelectedObject.Width = Me.Width - 435
            End If
        Catch ex As Exception
            ExceptionHandling.HandleException(ex, True)
        End Try
    End Sub

    Private Sub spl3_SplitterMoved(ByVal sender As Object, ByVal e As System.Windows.Forms.SplitterEventArgs) Handles spl3.SplitterMoved
        Try
            ' When the middle bottom panel is narrower than 300, the left bottom panel takes the
            ' control width minus 555. For example, a width of 900 gives 345.
            If (Me.pnlBottomMiddle.Width < 300) Then
                Me.pnlBottomLeft.Width = Me.Width - 555
            End If
        Catch ex As Exception
            ExceptionHandling.HandleException(ex, True)
        End Try
    End Sub

#End Region

#Region "Events"

    'NEW COMM ENABLEMENT
    Private Sub _selectedController_CommEnablementChanged(ByVal sender As Object) Handles _selectedController.CommEnablementChanged
        Try
            ' Ignores null senders and senders that are not controllers. Otherwise it hands the
            ' sender back to CtlCommEnabled1 so that control shows the new enablement.
            If (sender Is Nothing) Then
                Return
            End If

            If (Not (TypeOf sender Is ControllerBase)) Then
                Return
            End If

            Me.CtlCommEnabled1.SelectedObject = CType(sender, ISystemDevice)

        Catch ex As Exception
            ExceptionHandling.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' The site counterpart of the controller handler: only a SiteBase sender is passed on to the
    ''' comm-enable control.
    ''' </summary>
    Private Sub _selectedSite_CommEnablementChanged(ByVal sender As Object) Handles _selectedSite.CommEnablementChanged
        Try
            If (sender Is Nothing) Then
                Return
            End If

            If (Not (TypeOf sender Is SiteBase)) Then
                Return
            End If

            Me.CtlCommEnabled1.SelectedObject = CType(sender, ISystemDevice)

        Catch ex As Exception
            ExceptionHandling.HandleException(ex, True)
        End Try
    End Sub
#End Region

End Class
