' Abstract model of a site: its identity, communication settings, water-flow limit, controllers
' and non-water windows, exposed through system, verification, emulation and map-linking
' interfaces. Most editable setters mark the site eModified unless the shared load flag is set.
' The DataStatus setter then passes any added, modified or deleted status up to the owning
' IMMSSystem, so values filled in while loading from the database leave both site and system
' unchanged. WriteToDB reads the site's status to decide whether to insert, delete or update the
' site together with its windows and controllers. StartTimeIMMS at the end uses the same load gate
' to flag its parent program when a start time changes.
Imports IMSCore.BaseClasses
Imports IMSCore.ErrorDefinitions

Imports L337Toolkit
Imports Microsoft.VisualBasic
Imports System
Imports System.Windows.Forms

Imports System.Data
Imports System.Collections.ObjectModel

Imports GenericCommManager.mdlDeclarations
Imports GenericCommManager
Imports Fenlazo.Surveyor.SurveyorGraphics.Tools
Imports IMSCore.CoreFramework.Enumerations

Imports IMSCore.CoreFramework.Statics


Namespace CoreFramework
''' <summary>
''' The class is serializable, but the unexpected-exception handler field is excluded, so a
''' deserialized site does not carry that handler over.
''' </summary>
<Serializable()> _
Public MustInherit Class SiteBase
    Implements IIMMSCommander
    Implements IComparable
    Implements ISystemDevice
    Implements IVerify
    Implements ControllerEmulation.IETSite
    Implements ControllerEmulation.SharedLib.IDataObject

    Implements ILinkableLocationGroupObject
    Implements IMapReference


#Region "Variables"
    ''' <summary>
    ''' The field is not typed as EmuRectangleGraphic; the GraphicObject getter converts it with
    ''' CType each time it is read.
    ''' </summary>
    Private m_SiteGraphicObject As ControllerEmulation.BrivanixGraphicObject
    <NonSerialized()> _
    Private m_UnexpectedErrorHandler As UnexpectedExceptionHandler
    Private m_SiteID As Integer
    ''' <summary>
    ''' Starts at -1 until assigned, and is the first sort key in CompareTo, ahead of SiteID.
    ''' </summary>
    Private m_LocalID As Integer = -1
    Private m_SiteName As String
    Private m_RFID As Integer = -1
    Private m_Desc As String
    ''' <summary>
    ''' The type of communication this site uses to talk to the control hub or any other communication device like the controllers
    ''' </summary>
    ''' <remarks></remarks>
    Private m_CType As IMMSEnums.CommType_e
    ''' <summary>
    ''' Live and removed controllers are kept in separate collections so that the modified branch of
    ''' WriteToDB can write both of them.
    ''' </summary>
    Private m_SiteControllers As New Controllers
    Private m_DeletedControllers As New Controllers
    ''' <summary>
    ''' Non-water windows follow the same pattern: a live collection plus a collection of removed
    ''' windows, both written by WriteToDB when the site is modified.
    ''' </summary>
    Private m_SiteNonWaterWindows As New NonWaterWindows
    Private m_DeletedNonWaterWindows As New NonWaterWindows
    ''' <summary>
    ''' Stored in the unit held by m_WFU; Ver_WaterFlow converts it before verification reads it.
    ''' </summary>
    Private m_MaxWaterFlow As Single
    Private m_PhoneNumber As String
    Private m_RepairFlag As Boolean
    ''' <summary>
    ''' The verification fields from here through m_IsRunning are read and written only through the
    ''' Ver_ properties, and none of those setters marks the site modified.
    ''' </summary>
    Private m_SimFlow As Single
    Private m_FlowVerExclude As Boolean
    Private m_FlowViolation As Boolean
    Private m_FlowViolationStart As DateTime
    Private m_FlowViolationEnd As DateTime
    Private m_WindowViolation As Boolean
    Private m_WindowViolationStart As DateTime
    Private m_WindowViolationEnd As DateTime
    Private m_IsRunning As Boolean
    Private m_DamageDate As DateTime
    Private m_DamageTime As DateTime
    Private m_StartFlag As Boolean ' used to send a start command to the HUB object when the enable button is clicked. 
    Private m_AlarmsRetrieved As Boolean

    Private m_WFU As ControllerEmulation.WaterFlowSetting_e
    Private m_dataStatus As ControllerEmulation.SharedLib.DataStatus_e
    Private m_VerViolations As VerificationViolations
    Private m_System As IMMSSystem
    Private m_LastCommTime As String
    ''' <summary>
    ''' Created empty, so ETSources returns an empty collection rather than Nothing until it is
    ''' replaced.
    ''' </summary>
    Private m_ETSources As New Collection(Of ControllerEmulation.IETController)
    Private m_HubInterface As Object
    Private m_isLoading As Boolean
    Private m_commEnabled As Boolean

    ''' <summary>
    ''' While True, only SiteName and CommType skip marking the site modified; the other setters
    ''' check only the load flag.
    ''' </summary>
    Private m_isInitializing As Boolean
    Private m_TreeAction As TreeViewAction
    Protected m_MapReference As SMMapReference

    ''' <summary>
    ''' Shared by every site instance. Note that the setters check the shared
    ''' LoadStatusManager.IsLoading member, not this stored instance.
    ''' </summary>
    Private Shared m_MainDBStatus As ControllerEmulation.SharedLib.LoadStatusManager = New ControllerEmulation.SharedLib.LoadStatusManager


    Public Event CommEnablementChanged(ByVal sender As Object)

    ''' <summary>
    ''' DisplayText, GetName and GetMapText all return this, so each derived site type controls how
    ''' it appears in commands and on the map.
    ''' </summary>
    Public MustOverride ReadOnly Property FullName() As String

#End Region

#Region "Overrides"

    ''' <summary>
    ''' Returns only the bare site name, not FullName, so list text can differ from DisplayText.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return m_SiteName
    End Function

#End Region

#Region "Properties"



    ''' <summary>
    ''' Setting this never changes DataStatus; it only notifies listeners, and that notification is
    ''' also skipped while loading.
    ''' </summary>
    Public Property CommEnabled() As Boolean
        Get
            Return m_commEnabled
        End Get
        Set(ByVal value As Boolean)
            m_commEnabled = value

            ' Suppresses the event during a load, so handlers see only changes made after the data
            ' is in place.
            If ControllerEmulation.SharedLib.LoadStatusManager.IsLoading = False Then
                RaiseEvent CommEnablementChanged(Me)
            End If
        End Set
    End Property

    Public Property HubInterface() As Object
        Get
            Return m_HubInterface
        End Get
        Set(ByVal value As Object)
            m_HubInterface = value
        End Set
    End Property

    ''' <summary>
    ''' The DB object containing information about the system and sites loading.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Property MainDBStatus() As ControllerEmulation.SharedLib.LoadStatusManager
        Get
            Return m_MainDBStatus
        End Get
        Set(ByVal value As ControllerEmulation.SharedLib.LoadStatusManager)
            m_MainDBStatus = value
        End Set
    End Property

    Public Property LastCommTime() As String
        Get
            Return m_LastCommTime
        End Get
        Set(ByVal Value As String)
            m_LastCommTime = Value
        End Set
    End Property

    Public Property AlarmsRetrieved() As Boolean
        Get
            Return m_AlarmsRetrieved
        End Get
        Set(ByVal value As Boolean)
            m_AlarmsRetrieved = value
        End Set
    End Property

    Public Property DamagedDate() As DateTime
        Get
            Return m_DamageDate
        End Get
        Set(ByVal value As DateTime)
            m_DamageDate = value

            ' Setters that follow this pattern mark the site dirty only outside a database load,
            ' so values read back from storage do not trigger a save.
            If ControllerEmulation.SharedLib.LoadStatusManager.IsLoading = False Then
                DataStatus = ControllerEmulation.SharedLib.DataStatus_e.eModified
            End If
        End Set
    End Property

    Public Property DamagedTime() As DateTime
        Get
            Return m_DamageTime
        End Get
        Set(ByVal value As DateTime)
            m_DamageTime = value
            If ControllerEmulation.SharedLib.LoadStatusManager.IsLoading = False Then
                DataStatus = ControllerEmulation.SharedLib.DataStatus_e.eModified
            End If
        End Set
    End Property

    Public Property RepairFlag() As Boolean
        Get
            Return m_RepairFlag
        End Get
        Set(ByVal value As Boolean)
            m_RepairFlag = value
            If ControllerEmulation.SharedLib.LoadStatusManager.IsLoading = False Then
                DataStatus = ControllerEmulation.SharedLib.DataStatus_e.eModified
            End If
        End Set
    End Property

    ''' <summary>
    ''' The owning system. SystemID, the DataStatus setter, GetFlowUnits and the MapReference
    ''' fallback all dereference it, so it needs to be set before those are used.
    ''' </summary>
    Public Property System() As IMMSSystem
        Get
            Return m_System
        End Get
        Set(ByVal Value As IMMSSystem)
            m_System = Value
        End Set
    End Property

    Public Property WaterFlowUnits() As ControllerEmulation.WaterFlowSetting_e
        Get
            Return m_WFU
        End Get
        Set(ByVal value As ControllerEmulation.WaterFlowSetting_e)
            m_WFU = value
            If ControllerEmulation.SharedLib.LoadStatusManager.IsLoading = False Then
                DataStatus = ControllerEmulation.SharedLib.DataStatus_e.eModified
            End If
        End Set
    End Property

    Public Property StartFlag() As Boolean
        Get
            Return m_StartFlag
        End Get
        Set(ByVal value As Boolean)
            m_StartFlag = value
        End Set
    End Property

    ''' <summary>
    ''' Keeps a trimmed copy of the value, so " 12 " is stored as "12".
    ''' </summary>
    Public Property PhoneNumber() As String
        Get
            Return m_PhoneNumber
        End Get
        Set(ByVal value As String)
            If Not String.IsNullOrEmpty(value) Then
                m_PhoneNumber = Trim(value)
            Else
                ' Nothing and empty input are both stored as an empty string, so after any
                ' assignment the getter does not return Nothing.
                m_PhoneNumber = ""
            End If

            If ControllerEmulation.SharedLib.LoadStatusManager.IsLoading = False Then
                DataStatus = ControllerEmulation.SharedLib.DataStatus_e.eModified
            End If
        End Set
    End Property

    Public Property MaxWaterFlow() As Single
        Get
            Return m_MaxWaterFlow
        End Get
        Set(ByVal value As Single)
            m_MaxWaterFlow = value
            If ControllerEmulation.SharedLib.LoadStatusManager.IsLoading = False Then
                DataStatus = ControllerEmulation.SharedLib.DataStatus_e.eModified
            End If
        End Set
    End Property

    ''' <summary>
    ''' Replacing this collection, or the other collections below, does not change DataStatus; only
    ''' edits to scalar fields mark the site modified.
    ''' </summary>
    Public Property DeletedSiteNonWaterWindows() As NonWaterWindows
        Get
            Return m_DeletedNonWaterWindows
        End Get
        Set(ByVal togo As NonWaterWindows)
            m_DeletedNonWaterWindows = togo
        End Set
    End Property

    Public Property SiteNonWaterWindows() As NonWaterWindows
        Get
            Return m_SiteNonWaterWindows
        End Get

        Set(ByVal Newset As NonWaterWindows)
            m_SiteNonWaterWindows = Newset
        End Set
    End Property

    Public ReadOnly Property DisplayText() As String Implements IIMMSCommander.DisplayText
        Get
            Return FullName
        End Get
    End Property

    Public ReadOnly Property IMMSType() As ControllerEmulation.SharedLib.IMMSCommandType_e Implements IIMMSCommander.IMMSType
        Get
            Return IMMSEnums.IMMSCommandType_e.Site_e
        End Get
    End Property

    Public Property DeletedControllers() As Controllers
        Get
            Return m_DeletedControllers
        End Get
        Set(ByVal value As Controllers)
            m_DeletedControllers = value
        End Set
    End Property

    Public Property SiteControllers() As Controllers
        Get
            Return m_SiteControllers
        End Get
        Set(ByVal value As Controllers)
            m_SiteControllers = value
        End Set
    End Property

    ''' <summary>
    ''' Feeds DeviceID, LocationGroupID_Readonly and Key, and breaks ties in CompareTo.
    ''' </summary>
    Public Property SiteID() As Integer Implements ControllerEmulation.IETSite.SiteID
        Get
            Return m_SiteID
        End Get
        Set(ByVal Value As Integer)
            m_SiteID = Value
        End Set
    End Property

    Public Property LocalID() As Integer
        Get
            Return m_LocalID
        End Get
        Set(ByVal Value As Integer)
            m_LocalID = Value
        End Set
    End Property

    Public ReadOnly Property SystemID() As Integer
        Get
            Return System.SystemID
        End Get
    End Property


    Public Property SiteName() As String
        Get
            Return m_SiteName
        End Get
        Set(ByVal Value As String)
            m_SiteName = Value
            ' The empty branch means a rename during initialization leaves DataStatus unchanged
            ' even when no load is in progress.
            If m_isInitializing = True Then
            Else

                If ControllerEmulation.SharedLib.LoadStatusManager.IsLoading = False Then
                    DataStatus = ControllerEmulation.SharedLib.DataStatus_e.eModified
                End If
            End If
        End Set
    End Property

    Public Property RFID() As Integer
        Get
            Return m_RFID
        End Get
        Set(ByVal Value As Integer)
            m_RFID = Value
            If ControllerEmulation.SharedLib.LoadStatusManager.IsLoading = False Then
                DataStatus = ControllerEmulation.SharedLib.DataStatus_e.eModified
            End If
        End Set
    End Property

    Public Property Description() As String
        Get
            Return m_Desc
        End Get
        Set(ByVal Value As String)
            m_Desc = Value

            If ControllerEmulation.SharedLib.LoadStatusManager.IsLoading = False Then
                DataStatus = ControllerEmulation.SharedLib.DataStatus_e.eModified
            End If
        End Set
    End Property

    ''' <summary>
    '''  The type of communication this site uses to talk to the control hub or any other communication device like the controllers
    ''' </summary>
    ''' <value></value>
    ''' <returns>The communication type object</returns>
    ''' <remarks></remarks>
    Public Property CommType() As IMMSEnums.CommType_e
        Get
            Return m_CType
        End Get
        Set(ByVal Value As IMMSEnums.CommType_e)
            m_CType = Value
            If m_isInitializing = True Then
            Else

                If ControllerEmulation.SharedLib.LoadStatusManager.IsLoading = False Then
                    DataStatus = ControllerEmulation.SharedLib.DataStatus_e.eModified
                End If
            End If

        End Set
    End Property

#End Region

#Region "Functions"

    ''' <summary>
    ''' Compares this site to another site to determine if it should come before or after the other site.
    ''' </summary>
    ''' <param name="obj">The site to compare to this site</param>
    ''' <returns>This site comes before (-1), same as (0) or after (1) the other site or an error occurs()</returns>
    ''' <remarks></remarks>
    Public Function CompareTo(ByVal obj As Object) As Integer Implements IComparable.CompareTo
        ' A Nothing argument or a non-site argument throws inside the Try, through the failed cast
        ' or the null member access, and goes to the handler below.
        Try
            Dim otherObj As SiteBase = CType(obj, SiteBase)
            ' Sites are ordered by LocalID first. For example, LocalID 2 against 5 returns -1.
            If (Me.LocalID < otherObj.LocalID) Then
                Return -1
            ElseIf (Me.LocalID = otherObj.LocalID) Then
                ' Equal LocalIDs fall back to the SiteID difference, and only its sign matters to
                ' sorters. For example, SiteIDs 10 and 7 give 3, which places this site after the
                ' other one.
                Return Me.SiteID - otherObj.SiteID
            Else
                Return 1
            End If
        Catch ex As Exception
            Dim uho As New UnexpectedExceptionHandler("IMMSSystem")
            uho.HandleException(ex, True)
        End Try

    End Function


    Public ReadOnly Property DeviceID() As Integer Implements mdlDeclarations.ISystemDevice.DeviceID
        Get
            Return SiteID
        End Get
    End Property

    Public ReadOnly Property DeviceType() As mdlDeclarations.DeviceType_e Implements mdlDeclarations.ISystemDevice.DeviceType
        Get
            ' A derived SiteACC reports its own device type; every other site subclass reports the
            ' generic site type.
            If TypeOf Me Is SiteACC Then
                Return DeviceType_e.Site_ACC
            Else
                Return DeviceType_e.Site_e
            End If
        End Get
    End Property

#End Region

#Region "IVerify Implementations"

    Public Function AddViolation(ByVal EntityType As String, ByVal entityID As Long, ByVal ViolationLevel As ViolationLevel_e, ByVal ViolationType As ViolationType_e, ByVal ViolationStart As Date, ByVal ViolationEnd As Date) As Object Implements IVerify.AddViolation

        ' Each call builds a new violation object, so repeated calls with the same data add
        ' duplicate entries.
        Dim VV As New VerificationViolation
        VV.EntityName = EntityType
        VV.ViolationLevel = ViolationLevel
        VV.ViolationStart = ViolationStart
        VV.ViolationEnd = ViolationEnd
        VV.ViolationType = ViolationType
        ' m_VerViolations has no initializer in this class, so a collection must be assigned
        ' through Violations before this Add can succeed.
        m_VerViolations.Add(VV)

        Return VV
    End Function

    ''' <summary>
    ''' Empties the shared list in place, so a caller holding the Violations reference sees it
    ''' cleared; the return value is always Nothing.
    ''' </summary>
    Public Function ClearViolationData() As Object Implements IVerify.ClearViolationData
        m_VerViolations.Clear()
        Return Nothing
    End Function

    Public Property Violations() As VerificationViolations Implements IVerify.Violations
        Get
            Return m_VerViolations
        End Get
        Set(ByVal Value As VerificationViolations)
            m_VerViolations = Value
        End Set
    End Property

    Public Property DataStatus() As ControllerEmulation.SharedLib.DataStatus_e Implements ControllerEmulation.SharedLib.IDataObject.DataStatus
        Get
            Return m_dataStatus
        End Get
        Set(ByVal Value As ControllerEmulation.SharedLib.DataStatus_e)
            ' IMMSTools.IsNewstatusValid judges the transition from the current status. A rejected
            ' value leaves the status and the owning system untouched.
            If IMMSTools.IsNewstatusValid(m_dataStatus, Value) Then
                m_dataStatus = Value
                ' Added, modified and deleted sites all make the system modified. eNeutral does
                ' not propagate, so resetting a site after a save leaves the system's status as it
                ' was.
                Select Case m_dataStatus
                    Case ControllerEmulation.SharedLib.DataStatus_e.eAdded, ControllerEmulation.SharedLib.DataStatus_e.eModified, ControllerEmulation.SharedLib.DataStatus_e.eDeleted
                        System.DataStatus = ControllerEmulation.SharedLib.DataStatus_e.eModified
                End Select
            End If

        End Set
    End Property

    ''' <summary>
    ''' Gets the system water flow units
    ''' </summary>
    ''' <returns>ControllerEmulation.FlowUnit_e</returns>
    ''' <remarks></remarks>
    Public Function GetFlowUnits() As ControllerEmulation.FlowUnit_e Implements ISystemDevice.GetFlowUnits

        Try
            ' Returns the system-wide unit, not this site's WaterFlowUnits.
            Return Me.System.WaterFlowUnit
        Catch ex As Exception

        End Try
    End Function

#End Region

#Region "Database functions"

    Public Function RefreshFromDB(ByRef conn As IDbConnection) As Boolean Implements ControllerEmulation.SharedLib.IDataObject.RefreshFromDB

        Return False
    End Function

    Public Function RefreshFromDB(ByRef conn As IDbConnection, ByVal getParam As Object) As Boolean Implements ControllerEmulation.SharedLib.IDataObject.RefreshFromDB

        Return False
    End Function

    Public Function WriteToDB(ByRef Conn As IDbConnection) As Boolean Implements ControllerEmulation.SharedLib.IDataObject.WriteToDB

        Try

            ' The branch depends on the site's own status; a status not listed here writes nothing
            ' but still returns True.
            Select Case m_dataStatus
                Case ControllerEmulation.SharedLib.DataStatus_e.eAdded
                    ' Only the insert path casts to SqlConnection, so adding a site needs a SQL
                    ' Server connection, while the other paths pass the connection through as an
                    ' interface.
                    Dim sqlConn As SqlClient.SqlConnection = CType(Conn, SqlClient.SqlConnection)
                    ' Windows are inserted only when the site row was added successfully, because
                    ' they belong to that row.
                    If IMMSSQLDBAccess.IMMSSQL2005DBAccess.AddSite(sqlConn, Me, False) Then
                        'save the rest. 
                        If SiteNonWaterWindows.Count > 0 Then
                            For Each elm As NonWaterWindow In SiteNonWaterWindows
                                IMMSSQLDBAccess.IMMSSQL2005DBAccess.AddNonWaterWindow(CType(Conn, SqlClient.SqlConnection), elm, False)
                            Next
                        End If


                    End If

                    ' Each controller's WriteToDB runs on the controller's own status.
                    If SiteControllers.Count > 0 Then
                        For Each elm As ControllerBase In SiteControllers
                            elm.WriteToDB(Conn)
                        Next
                    End If

                Case ControllerEmulation.SharedLib.DataStatus_e.eDeleted
                    ' Child rows go first: windows are deleted, then each controller, and the site
                    ' row last.
                    For Each elm As NonWaterWindow In SiteNonWaterWindows
                        IMMSSQLDBAccess.IMMSSQL2005DBAccess.DeleteNonWaterWindow(Conn, elm)
                    Next

                    ' First delete all the controllers. 
                    If SiteControllers.Count > 0 Then
                        For Each elm As ControllerBase In SiteControllers
                            ' Forces each controller into its delete path before it writes,
                            ' whatever status it had.
                            elm.DataStatus = ControllerEmulation.SharedLib.DataStatus_e.eDeleted
                            elm.WriteToDB(Conn)
                        Next
                    End If

                    'Then, delete the site. 
                    IMMSSQLDBAccess.IMMSSQL2005DBAccess.DeleteSite(Conn, Me)
                ' A neutral site is rewritten as well, so saving an unchanged site still sends an
                ' update for its row and its collections.
                Case ControllerEmulation.SharedLib.DataStatus_e.eNeutral, ControllerEmulation.SharedLib.DataStatus_e.eModified
                    IMMSSQLDBAccess.IMMSSQL2005DBAccess.ModifySite(Conn, Me)

                    ' write the non-water windows and controllers
                    If SiteNonWaterWindows.Count > 0 Then
                        SiteNonWaterWindows.WriteToDB(Conn)
                    End If

                    If DeletedSiteNonWaterWindows.Count > 0 Then
                        DeletedSiteNonWaterWindows.WriteToDB(Conn)
                    End If

                    If SiteControllers.Count > 0 Then
                        SiteControllers.WriteToDB(Conn)
                    End If

                    If DeletedControllers.Count > 0 Then
                        DeletedControllers.WriteToDB(Conn)
                    End If
                    'set data status to neutral. 
                    Me.DataStatus = ControllerEmulation.SharedLib.DataStatus_e.eNeutral

            End Select
            Return True
        Catch ex As Exception
            ' Uses the instance handler field rather than creating a handler as CompareTo does.
            m_UnexpectedErrorHandler.HandleException(ex, True)
        End Try

    End Function
#End Region

#Region "IMMSGraphicInterface Implementation"

    Public Property GraphicObject() As ControllerEmulation.EmuRectangleGraphic Implements ControllerEmulation.IETSite.GraphicObject
        Get
            Return CType(m_SiteGraphicObject, ControllerEmulation.EmuRectangleGraphic)
        End Get
        Set(ByVal value As ControllerEmulation.EmuRectangleGraphic)
            m_SiteGraphicObject = value
        End Set
    End Property

    Public Function GetPosition() As System.Drawing.PointF Implements ControllerEmulation.IDrawableItem.GetPosition

        ' With no graphic attached, the position is a default PointF at (0, 0).
        If m_SiteGraphicObject IsNot Nothing Then
            Return m_SiteGraphicObject.GetPosition
        Else
            Dim temp As New Drawing.PointF
            Return temp
        End If
    End Function

    ''' <summary>
    ''' Function to get the list of controllers for a site
    ''' </summary>
    ''' <returns>Collection of controllers for a site</returns>
    ''' <remarks></remarks>
    Public Function GetControllers() As ObjectModel.Collection(Of ControllerEmulation.IETController) Implements ControllerEmulation.IETSite.GetControllers
        Try
            ' Copies the controllers into a new collection, so adding to or removing from the
            ' result does not change SiteControllers. When SiteControllers is Nothing, Nothing is
            ' returned.
            If Not SiteControllers Is Nothing Then
                Dim panellist As New ObjectModel.Collection(Of ControllerEmulation.IETController)
                For Each panel As ControllerBase In SiteControllers
                    panellist.Add(panel)
                Next
                Return panellist
            End If
        Catch ex As Exception
            ' no need to handle exception.

        End Try
    End Function
#End Region

#Region "Flow Verification"

    Public Property Ver_SimFlow() As Single Implements IVerify.Ver_SimFlow
        Get
            Return m_SimFlow
        End Get
        Set(ByVal Value As Single)
            m_SimFlow = Value
        End Set
    End Property

    Public Property Ver_Exclude() As Boolean Implements IVerify.Ver_Exclude
        Get
            Return m_FlowVerExclude
        End Get
        Set(ByVal Value As Boolean)
            m_FlowVerExclude = Value
        End Set
    End Property

    Public Property Ver_FlowViolation() As Boolean Implements IVerify.Ver_FlowViolation
        Get
            Return m_FlowViolation
        End Get
        Set(ByVal Value As Boolean)
            m_FlowViolation = Value
        End Set
    End Property

    Public Property Ver_FlowViolationStart() As DateTime Implements IVerify.Ver_FlowViolationStart
        Get
            Return m_FlowViolationStart
        End Get
        Set(ByVal Value As DateTime)
            m_FlowViolationStart = Value
        End Set
    End Property

    Public Property Ver_FlowViolationEnd() As DateTime Implements IVerify.Ver_FlowViolationEnd
        Get
            Return m_FlowViolationEnd
        End Get
        Set(ByVal Value As DateTime)
            m_FlowViolationEnd = Value
        End Set
    End Property

    Public ReadOnly Property Ver_WaterFlow() As Single Implements IVerify.Ver_WaterFlow
        Get
            Try
                ' Converts MaxWaterFlow into gallons per minute. For example, 120 GPH gives 2,
                ' 37.85 LPM gives about 10, and 1 cubic metre per hour gives about 4.40.
                Dim convRate As Double = 1
                ' A unit not listed here keeps a factor of 1, so its value passes through
                ' unchanged.
                Select Case Me.WaterFlowUnits
                    Case ControllerEmulation.WaterFlowSetting_e.GPH
                        convRate = 1 / 60.0
                    Case ControllerEmulation.WaterFlowSetting_e.GPM
                        convRate = 1
                    Case ControllerEmulation.WaterFlowSetting_e.LPM
                        convRate = 1 / 3.785
                    Case ControllerEmulation.WaterFlowSetting_e.M3PH
                        ' One cubic metre is about 264.17 US gallons, and dividing by 60 minutes
                        ' gives this per-minute factor.
                        convRate = 4.40286753930247
                End Select


                Return CSng(Me.MaxWaterFlow * convRate)
            Catch ex As Exception

            End Try
        End Get
    End Property

    Public Property Ver_WindowViolation() As Boolean Implements IVerify.Ver_WindowViolation
        Get
            Return m_WindowViolation
        End Get
        Set(ByVal Value As Boolean)
            m_WindowViolation = Value
        End Set
    End Property

    Public Property Ver_WindowViolationEnd() As DateTime Implements IVerify.Ver_WindowViolationEnd
        Get
            Return m_WindowViolationEnd
        End Get
        Set(ByVal Value As DateTime)
            m_WindowViolationEnd = Value
        End Set
    End Property

    Public Property Ver_WindowViolationStart() As DateTime Implements IVerify.Ver_WindowViolationStart
        Get
            Return m_WindowViolationStart
        End Get
        Set(ByVal Value As DateTime)
            m_WindowViolationStart = Value
        End Set
    End Property

    Public Property Ver_IsRunning() As Boolean Implements IVerify.Ver_IsRunning
        Get
            Return m_IsRunning
        End Get
        Set(ByVal Value As Boolean)
            m_IsRunning = Value
        End Set
    End Property

#End Region

#Region "ILinkableLocationGroupObject/INamedEntity Implementation"

    ''' <summary>
    ''' Gets the system entity/location group name of the site
    ''' </summary>
    ''' <returns>String</returns>
    ''' <remarks></remarks>
    Public Function GetName() As String Implements ILinkableLocationGroupObject.GetName
        Return FullName
    End Function

    ''' <summary>
    ''' Gets the text used in map window representation for a site
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetMapText() As String Implements ILinkableLocationGroupObject.GetMapText
        Try
            ' Returns the same text as GetName, which is FullName.
            Return GetName()
        Catch ex As Exception

        End Try
    End Function


    Public ReadOnly Property GraphicObjectRef() As Object Implements ILinkableLocationGroupObject.GraphicObjectRef
        Get
            ' Returns the most recently added graphic link, not the full set.
            Return GraphicObjectRefs.LastObject
        End Get
    End Property

    Public Property GraphicObjectRefs() As Fenlazo.Surveyor.SurveyorGraphics.Tools.SMKeyedGraphicItemsCollection Implements ILinkableLocationGroupObject.GraphicObjectRefs
        Get
            Return m_SMGraphicObjects
        End Get
        Set(ByVal Value As Fenlazo.Surveyor.SurveyorGraphics.Tools.SMKeyedGraphicItemsCollection)
            m_SMGraphicObjects = Value
        End Set
    End Property


    Public Function GetMapURI() As String Implements IMapReference.GetMapURI
        ' Goes through the MapReference property, so a site with no map of its own reports the
        ' system's map URI; with no map at either level it returns an empty string.
        If Not Me.MapReference Is Nothing Then
            Return MapReference.MapURI
        End If

        Return ""
    End Function

    Public Function GetMapRef() As SMMapReference Implements IMapReference.GetMapRef
        Return MapReference
    End Function

    Public ReadOnly Property Key() As String Implements ILinkableLocationGroupObject.Key
        Get
            ' Joins the location-group prefix with the site ID, so site 42 gets the prefix
            ' followed by "42". Keys are unique only as long as SiteIDs are unique.
            Return CentralObjectKeys.LocationGroupKey & CStr(SiteID)
        End Get
    End Property

    Public ReadOnly Property LinkStatus() As Boolean
        Get
            ' A site counts as linked once at least one graphic item refers to it.
            Return Me.GraphicObjectRefs.Count > 0
        End Get
    End Property

    Public Property MapTreeNode() As TreeNode
        Get
            Return m_TreeNode
        End Get
        Set(ByVal Value As TreeNode)
            m_TreeNode = Value
        End Set
    End Property

    Public ReadOnly Property LocationGroupID_Readonly() As Integer Implements Fenlazo.Surveyor.SurveyorGraphics.Tools.ILinkableLocationGroupObject.LocationGroupID_Readonly
        Get
            Return SiteID
        End Get
    End Property

    Public Function GetCentralObjectType() As SMDeclarations.CentralObjectTypes
        Return SMDeclarations.CentralObjectTypes.LocationGroup
    End Function

#End Region

#Region "IMapReference"

    Public Property IPAddress As String
        Get
            Return m_IPAddress
        End Get
        Set(value As String)
            ' Stores the address trimmed, and outside a load marks the site modified.
            m_IPAddress = Trim(value)
            If ControllerEmulation.SharedLib.LoadStatusManager.IsLoading = False Then
                DataStatus = ControllerEmulation.SharedLib.DataStatus_e.eModified
            End If
        End Set
    End Property

    Public Property IPPort As Integer
        Get
            Return m_IPPort
        End Get
        Set(value As Integer)
            m_IPPort = value
            If ControllerEmulation.SharedLib.LoadStatusManager.IsLoading = False Then
                DataStatus = ControllerEmulation.SharedLib.DataStatus_e.eModified
            End If
        End Set
    End Property

    Public Property ComPort As Short
        Get
            Return m_ComPort
        End Get
        Set(value As Short)
            m_ComPort = value
            If ControllerEmulation.SharedLib.LoadStatusManager.IsLoading = False Then
                DataStatus = ControllerEmulation.SharedLib.DataStatus_e.eModified
            End If
        End Set
    End Property

    ''' <summary>
    ''' Sets the status directly, skipping both the transition check and the push to the owning
    ''' system that the DataStatus setter performs.
    ''' </summary>
    Public Sub SetDataStatus(ds As ControllerEmulation.SharedLib.DataStatus_e)
        m_dataStatus = ds
    End Sub

#Region "ETController Implementation"


    ''' <summary>
    ''' Replacing this collection does not mark the site modified.
    ''' </summary>
    Public Property ETSources As Collections.ObjectModel.Collection(Of ControllerEmulation.IETController) Implements ControllerEmulation.IETSite.ETSources
        Get
            Return m_ETSources
        End Get
        Set(value As Collections.ObjectModel.Collection(Of ControllerEmulation.IETController))
            m_ETSources = value
        End Set
    End Property

    ''' <summary>
    ''' SiteName and CommType read this to skip dirty marking while a new site is being set up.
    ''' </summary>
    Public Property IsInitializing As Boolean
        Get
            Return m_isInitializing
        End Get
        Set(value As Boolean)
            m_isInitializing = value
        End Set
    End Property
#End Region

    Public Property MapReference As SMMapReference
        Get

            ' Falls back to the system's map reference when the site has none of its own.
            If m_MapReference Is Nothing Then
                Return System.MapReference
            Else
                Return m_MapReference
            End If

        End Get
        Set(value As SMMapReference)

            m_MapReference = value
            If ControllerEmulation.SharedLib.LoadStatusManager.IsLoading = False Then
                DataStatus = ControllerEmulation.SharedLib.DataStatus_e.eModified
            End If
        End Set
    End Property

    Public ReadOnly Property MapID As Integer
        Get
            ' Reads only the site's own reference. A site that shows the system map through
            ' MapReference still reports -1 here.
            If m_MapReference Is Nothing Then
                Return -1
            Else
                Return m_MapReference.MapID
            End If
        End Get
    End Property

#End Region

    ''' <summary>
    ''' Index for the command failed.
    ''' </summary>
    ''' <remarks></remarks>
    Public CommandFailureCount As Integer

    ''' <summary>
    ''' These fields back MapTreeNode, GraphicObjectRefs and the IP and COM settings declared above.
    ''' m_SMGraphicObjects is created empty, so LinkStatus can count it without a null check.
    ''' </summary>
    Protected m_TreeNode As TreeNode
    Protected m_LinkedObject As Object
    Protected m_SMGraphicObjects As New Fenlazo.Surveyor.SurveyorGraphics.Tools.SMKeyedGraphicItemsCollection
    Protected m_userSet As Boolean
    Protected m_MapIndex As Integer
    Private m_Notes As String
    Private m_IPAddress As String
    Private m_IPPort As Integer
    Private m_ComPort As Short
    ''' <summary>
    ''' Keeps track of the map ID of initial map load.
    ''' If the map ID matches this, we don't need to generate a load command when the map loads. 
    ''' </summary>
    ''' <remarks></remarks>
    Public MapIDForStartup As Integer

End Class

''' <summary>
''' Start time that notifies its parent program when changed, so the program's header is sent again
''' after an edit.
''' </summary>
Public Class StartTimeIMMS
    Inherits ControllerEmulation.StartTime

    ''' <summary>
    ''' The parameterless constructor leaves every base field at its default.
    ''' </summary>
    Public Sub New()
    End Sub

    Public Sub New(ByVal start As String, ByVal id As Integer, ByVal ilocID As Integer, ByVal prog As ControllerEmulation.IProgram)
        MyBase.New(start, id, ilocID, prog)
    End Sub

    Public Overrides Property StartTime As String
        Get
            Return MyBase.StartTime
        End Get
        Set(value As String)
            MyBase.StartTime = value

            ' AndAlso evaluates left to right, so loading skips the notification, and the null and
            ' type checks run before the cast to ProgramBase.
            If ControllerEmulation.SharedLib.LoadStatusManager.IsLoading = False AndAlso ParentProgram IsNot Nothing AndAlso TypeOf ParentProgram Is ProgramBase Then
                CType(ParentProgram, ProgramBase).SendHeader = True
            End If
        End Set
    End Property
End Class
End Namespace
