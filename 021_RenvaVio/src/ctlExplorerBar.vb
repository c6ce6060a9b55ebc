' Hosts an explorer bar that shows the properties of the currently selected system, controller or
' site, next to a map group. A selection enters through the SelectedObject setter, which stores it
' and calls ControllerAttributes; that method moves the work onto the UI thread, shows or hides
' the child panels and pushes the item's map reference into the map group. The SystemReference
' setter hands the system to three child controls and then translates the captions. Events from
' the child panels are raised again as this control's own events, and some of them swap in Me as
' the sender. Option Compare Text makes string comparisons in this file case-insensitive.
Option Compare Text

Imports System.ComponentModel
Imports Infragistics.Win.UltraWinExplorerBar
Imports IMSCore.CoreFramework
Imports GenericCommManager
Imports Fenlazo.Surveyor.SurveyorGraphics.SMapControls
Imports Fenlazo.Surveyor.SurveyorGraphics.Tools
Imports Fenlazo.Surveyor.SurveyorGraphics.GraphicObjects
Imports MapComponentsInitializer.MapsInit

Public Class ctlExplorerBar
#Region "Constructor"

    ''' <summary>
    ''' The Map group is looked up by its key and hidden when graphics are disabled. Because it is
    ''' hidden, the rest of the class only fetches map references when graphics are enabled.
    ''' </summary>
    Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        Try
            If Not GenericCommManager.mdlApplicationFeatures.ApplicationFeaturesManager.GraphicsEnabled Then
                Me.UltraExplorerBar1.Groups("Map").Visible = False
            End If

        Catch ex As Exception
            Me.m_ExceptionHandler.HandleException(ex, True)

        End Try

    End Sub

#End Region

#Region "     DECLARATIONS     "

    ''' <summary>
    ''' VB runs field initializers before the constructor body, so this handler already exists when
    ''' the constructor's Catch needs it. It is created once per instance and is tagged with the
    ''' class name.
    ''' </summary>
    Private m_ExceptionHandler As New L337Toolkit.UnexpectedExceptionHandler("ctlExplorerBar")

#End Region

#Region "     EVENTS     "
    ''' <summary>
    ''' Event triggered when the user clicks the Controller's event trigger emlator button
    ''' </summary>
    Public Event TriggerEmulator(ByVal ctlr As IMSCore.CoreFramework.ControllerBase)
    ''' <summary>
    ''' These events are raised only by forwarding events from the child controls or from the
    ''' hardware button, so nothing here originates a change itself.
    ''' </summary>
    Public Event ControllerModeChanged(ByVal sender As Object)
    Public Event GlobalSeasonAdjustChanged(ByVal sender As Object)
    Public Event SmartStackValueChanged(ByVal sender As Object)
    Public Event StationDelayValueChanged(ByVal sender As Object)
    Public Event RefreshTreeView(ByVal sender As Object, ByRef ctlr As ControllerBase)
    Public Event ConfigureComPorts(ByVal sender As Object)
    Public Event GroupBoxChanged(ByVal sender As Object, ByVal effectiveHt As Single)

#End Region

#Region "     PROPERTIES     "
    ''' <summary>
    ''' WithEvents lets PublishMapEditMode from this manager reach the handler below.
    ''' </summary>
    Private WithEvents m_MapEditModeMGR As New MapEditModeMGR()
    Private Sub m_MapEditModeMGR_PublishMapEditMode(ByVal eMode As Fenlazo.Surveyor.SurveyorGraphics.Tools.eMapHostApplicationMode) Handles m_MapEditModeMGR.PublishMapEditMode

        Try
            Select Case eMode

                Case eMapHostApplicationMode.MapEditCreatePolygonStatus

            End Select


        Catch ex As Exception
            Me.m_ExceptionHandler.HandleException(ex, True)

        End Try

    End Sub

    '06/16/10 - Changed from a callback as it is not re-called by the Main form
    Public Sub Populate()
        Try
            ' Assigns the stored selection back through the setter, so the panels and the map
            ' group are rebuilt against the current state, for example after a load has finished.
            ' Any exception is silently swallowed.
            Me.SelectedObject = Me.m_SelectedObject
        Catch ex As Exception

        End Try

    End Sub
    '06/16/10 Changes from a Parameterized Sub to a Property to make it easier to access
    Public Property MapSurface1() As MapSurface
        Get
            Return Me.m_MapSurface
        End Get
        Set(ByVal Value As MapSurface)
            ' There is no null check, so Nothing is stored here and also forwarded to the map
            ' group.
            Me.m_MapSurface = Value

            'We need to enable the toolstrip within the Map Explorer bar so we pass the Mapsurface reference into its map explorer bar group object.  
            CtlExplorerBarMapGroup1.MapSurface1 = Value
        End Set
    End Property

    '1/25/10 Chnaged from Sub to Property
    Public Property SystemReference() As IMMSSystem
        Get
            Return Me._system
        End Get
        Set(ByVal Value As IMMSSystem)
            Me._system = Value
            ' The system is handed to all three child controls before translation, so each child
            ' holds the same reference.
            Me.CtlExplorerBarMapGroup1.SystemReference = _system
            Me.CtlSiteGlobals1.SystemReference = Me._system
            Me.CtlControllerGlobals1.SystemReference = Me._system
            ' Captions are translated only when a system is set; setting Nothing clears the
            ' children but leaves the existing captions in place.
            If Not Value Is Nothing Then
                Translate()
            End If
        End Set
    End Property
    Public Sub PopulateMapRef(ByVal mr As SMMapReference)

        Try
            ' Only delegates to the map group; a failure goes to the exception handler instead of
            ' reaching the caller.
            Me.CtlExplorerBarMapGroup1.PopulateMapRef(mr)


        Catch ex As Exception
            Me.m_ExceptionHandler.HandleException(ex, True)

        End Try

    End Sub


#End Region

#Region "     FUNCTIONS AND SUBROUTINES     "
    ''' <summary>
    ''' Backing field of SelectedObject. Populate also reads it to reapply the selection.
    ''' </summary>
    Private m_SelectedObject As GenericCommManager.mdlDeclarations.ISystemDevice
    ''' <summary>
    ''' Sets and returns the selected object that has focus in the map form's Explorerbar
    ''' </summary>
    Public Property SelectedObject() As GenericCommManager.mdlDeclarations.ISystemDevice
        Get
            Return Me.m_SelectedObject
        End Get
        Set(ByVal Value As GenericCommManager.mdlDeclarations.ISystemDevice)
            ' The field is written before the Try, so the new selection is kept even if updating
            ' the panels throws, and a later Populate can retry with it. The panels are updated
            ' first and the map group second.
            Me.m_SelectedObject = Value
            Try
                Me.ControllerAttributes(Value)
                Me.CtlExplorerBarMapGroup1.SelectedObject = Value
            Catch ex As Exception
                Me.m_ExceptionHandler.HandleException(ex, True)

            End Try
        End Set
    End Property

#End Region

#Region "     EVENT HANDLERS     "

    Private Sub CtlControllerGlobals1_ControllerModeChanged(ByVal sender As Object) Handles CtlControllerGlobals1.ControllerModeChanged
        Try
            ' The child's sender passes through unchanged here. RefreshTreeView and
            ' ConfigureComPorts substitute Me instead.
            RaiseEvent ControllerModeChanged(sender)
        Catch ex As Exception
            Me.m_ExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    Private Sub CtlControllerGlobals1_GlobalSeasonAdjustChanged(ByVal sender As Object) Handles CtlControllerGlobals1.GlobalSeasonAdjustChanged
        Try
            RaiseEvent GlobalSeasonAdjustChanged(sender)
        Catch ex As Exception
            Me.m_ExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    Private Sub CtlControllerGlobals1_RefreshTreeView(ByVal sender As Object, ByRef ctlr As ControllerBase) Handles CtlControllerGlobals1.RefreshTreeView
        Try
            ' The controller is passed ByRef, so a listener that reassigns it changes the variable
            ' the child control passed in.
            RaiseEvent RefreshTreeView(Me, ctlr)
        Catch ex As Exception
            Me.m_ExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    '09/14/07
    Private Sub CtlControllerGlobals1_SmartStackValueChanged(ByVal sender As Object) Handles CtlControllerGlobals1.SmartStackValueChanged
        Try
            RaiseEvent SmartStackValueChanged(sender)
        Catch ex As Exception
            Me.m_ExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    '09/14/07
    Private Sub CtlControllerGlobals1_StationDelayValueChanged(ByVal sender As Object) Handles CtlControllerGlobals1.StationDelayValueChanged
        Try
            RaiseEvent StationDelayValueChanged(sender)
        Catch ex As Exception
            Me.m_ExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    '04/27/07
    Private Sub CtlControllerGlobals1_TriggerEmulator(ByVal ctlr As IMSCore.CoreFramework.ControllerBase) Handles CtlControllerGlobals1.TriggerEmulator
        Try
            RaiseEvent TriggerEmulator(ctlr)

        Catch ex As Exception
            Me.m_ExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    Private Sub CtlSiteGlobals1_ConfigureComPorts(ByVal sender As Object) Handles CtlSiteGlobals1.ConfigureComPorts
        Try
            ' The site panel's request is raised with this control as sender, the same event that
            ' the hardware button raises.
            RaiseEvent ConfigureComPorts(Me)
        Catch ex As Exception
            Me.m_ExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    '02/21/07
    Private Sub CtlExplorerBarMapGroup1_ToolbarVisibilityChanged(ByVal sender As Object, ByVal mres As Fenlazo.Surveyor.SurveyorGraphics.Tools.SMToolbarEntry) Handles CtlExplorerBarMapGroup1.ToolbarVisibilityChanged
        Try
            ' A Nothing toolbar entry is ignored.
            If Not mres Is Nothing Then
                If Not Me.SystemReference Is Nothing Then
                    ' Only the Legends, LinksAndMonuments, Irrigation, Select and Layers toolbars are
                    ' signalled to the system. Columns and any other type are ignored, as is every
                    ' change while no system is set.
                    Select Case mres.ToolbarType
                        Case SMDeclarations.eToolbarTypes.Legends
                            Me.SystemReference.SignalMapToolbarChanged(mres)
                        Case SMDeclarations.eToolbarTypes.LinksAndMonuments
                            Me.SystemReference.SignalMapToolbarChanged(mres)
                        Case SMDeclarations.eToolbarTypes.Irrigation
                            Me.SystemReference.SignalMapToolbarChanged(mres)
                        Case SMDeclarations.eToolbarTypes.Select
                            Me.SystemReference.SignalMapToolbarChanged(mres)
                        Case SMDeclarations.eToolbarTypes.Layers
                            Me.SystemReference.SignalMapToolbarChanged(mres)
                        Case SMDeclarations.eToolbarTypes.Columns
                        Case Else
                    End Select
                End If
            End If
        Catch ex As Exception
            Me.m_ExceptionHandler.HandleException(ex, True)

        End Try
    End Sub

#End Region

    ''' <summary>
    ''' The signature matches ControllerAttributes, so the method can call itself again on the UI
    ''' thread.
    ''' </summary>
    Private Delegate Sub ControllerAttributes_cb(ByVal value As GenericCommManager.mdlDeclarations.ISystemDevice)

    Private Sub ControllerAttributes(ByVal value As GenericCommManager.mdlDeclarations.ISystemDevice)
        Try
            'Access a form control
            If Me.InvokeRequired Then
                Dim d As New ControllerAttributes_cb(AddressOf ControllerAttributes)
                ' Invoke is synchronous, so this call blocks until the UI thread has rerun the
                ' method, where InvokeRequired is False.
                Me.Invoke(d, New Object() {value})
            Else
                ' While a load is in progress the panels keep their previous state, even though
                ' SelectedObject has already stored the new value.
                If ControllerEmulation.SharedLib.LoadStatusManager.IsLoading Then
                    Return
                End If
                ' Or evaluates all three TypeOf tests. Nothing, or any device that is none of
                ' these types, hides both panels and the button and blanks the caption. The map
                ' group's map reference is not updated on this path.
                If value Is Nothing OrElse Not (TypeOf value Is ControllerBase Or TypeOf value Is SiteBase Or TypeOf value Is IMMSSystem) Then
                    Me.CtlControllerGlobals1.Controller = Nothing
                    Me.CtlControllerGlobals1.Visible = False
                    Me.btnConfigureHardware.Visible = False
                    Me.CtlSiteGlobals1.SiteReference = Nothing
                    Me.CtlSiteGlobals1.Visible = False
                    Try
                        ' Any failure while setting the caption is ignored, so the rest of the
                        ' panel update still runs.
                        Me.UltraExplorerBar1.Groups("SelectedProperties").Text = ""
                    Catch
                    End Try
                Else
                    Try
                        ' The group caption is set from the localized string before the branch for
                        ' the specific type runs.
                        Me.UltraExplorerBar1.Groups("SelectedProperties").Text = I18n.GetString("CTEXPL_MAPPROPS_2338")
                    Catch
                    End Try

                    ' Types are tested in this order: system, then controller, then site. An
                    ' object matching more than one gets only the first branch. A system shows
                    ' just the hardware button and neither property panel.
                    If TypeOf value Is IMMSSystem Then
                        Me.CtlControllerGlobals1.Controller = Nothing
                        Me.CtlSiteGlobals1.SiteReference = Nothing
                        Me.CtlControllerGlobals1.Visible = False
                        Me.CtlSiteGlobals1.Visible = False
                        Me.btnConfigureHardware.Visible = True
                        If GenericCommManager.mdlApplicationFeatures.ApplicationFeaturesManager.GraphicsEnabled Then
                            ' The map reference is fetched only when graphics are enabled, which
                            ' matches the constructor hiding the Map group otherwise.
                            Me.CtlExplorerBarMapGroup1.PopulateMapRef(CType(value, IMMSSystem).GetMapRef)
                        End If

                    ElseIf TypeOf value Is ControllerBase Then
                        ' Each branch also clears the reference held by the hidden panel, so a
                        ' hidden panel never keeps a stale object.
                        Me.CtlControllerGlobals1.Controller = CType(value, ControllerBase)
                        Me.CtlSiteGlobals1.SiteReference = Nothing
                        Me.CtlControllerGlobals1.Visible = True
                        Me.CtlSiteGlobals1.Visible = False
                        Me.btnConfigureHardware.Visible = False
                        If GenericCommManager.mdlApplicationFeatures.ApplicationFeaturesManager.GraphicsEnabled Then
                            Me.CtlExplorerBarMapGroup1.PopulateMapRef(CType(value, ControllerBase).GetMapRef)
                        End If


                    ElseIf TypeOf value Is SiteBase Then
                        ' A site shows only the site panel. The controller panel is emptied and
                        ' the hardware button is hidden.
                        Me.CtlSiteGlobals1.SiteReference = CType(value, SiteBase)
                        Me.CtlControllerGlobals1.Controller = Nothing
                        Me.CtlControllerGlobals1.Visible = False
                        Me.CtlSiteGlobals1.Visible = True
                        Me.btnConfigureHardware.Visible = False
                        If GenericCommManager.mdlApplicationFeatures.ApplicationFeaturesManager.GraphicsEnabled Then
                            Me.CtlExplorerBarMapGroup1.PopulateMapRef(CType(value, SiteBase).GetMapRef)
                        End If

                    End If
                End If

            End If
        Catch ex As Exception
            Me.m_ExceptionHandler.HandleException(ex, True)

        End Try


    End Sub

    '06/17/10 This system system is sutposed to load languages so, no need for a separate language
    'object for language translation.

    Private Sub Translate()
        ' Sets the Map group and button captions from localized strings. It runs from the
        ' SystemReference setter each time a non-Nothing system is assigned.
        Try
            Me.UltraExplorerBar1.Groups("Map").Text = I18n.GetString("EXPB_MAP_2334")
            Me.btnConfigureHardware.Text = I18n.GetString("GUIS_CONFIGU_2047")


        Catch ex As Exception
            Me.m_ExceptionHandler.HandleException(ex, True)

        End Try

    End Sub

    Private Sub btnConfigureHardware_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnConfigureHardware.Click
        Try
            ' Raises the same event as the site panel's request, with Me as sender. Unlike the
            ' other handlers, exceptions here are swallowed without reaching the handler.
            RaiseEvent ConfigureComPorts(Me)
        Catch
        End Try

    End Sub
    ''' <summary>
    ''' Backing field of SystemReference; only its setter assigns it.
    ''' </summary>
    Private WithEvents _system As IMSCore.CoreFramework.IMMSSystem
    ''' <summary>
    ''' Backing field of MapSurface1; the surface is also passed on to the map group.
    ''' </summary>
    Private m_MapSurface As Fenlazo.Surveyor.SurveyorGraphics.SMapControls.MapSurface
End Class
