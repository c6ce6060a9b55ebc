' Provides a Windows Forms dialog that links one drawing shape to a location group, sub group,
' controller or station/head record in the central database. The constructor stores the database
' through ClientDB, which translates the captions. It then calls InitForm, which inspects the
' first selected shape to set SelectedObjectType, CurrentGraphicObject and the label, and the
' constructor fills and shows exactly one of the four list views. Picking an item in the visible
' list stores its key, its Tag object and sometimes the linkable object in fields and sets
' ValueChanged. Save, or Cancel with a Yes answer, then calls SaveChanges, which writes those
' values onto the shape and adds the shape to the matching database object's GraphicObjectRefs.
' ClientDB must be set before InitForm runs, because InitForm reads CentralType and setting
' ClientDB again clears the label.
Option Compare Text

Imports L337Toolkit
Imports Fenlazo.Surveyor.SurveyorGraphics.Tools
Imports Fenlazo.Surveyor.SurveyorGraphics.GraphicObjects


Partial Public Class frmLinkToControlZone : Inherits System.Windows.Forms.Form : Implements Fenlazo.Surveyor.SurveyorGraphics.Tools.IMapTranslation

    Private m_ClientDB As IFenlazoCentralDatabase

    ''' <summary>
    ''' Holds the Tag of the selected list item; SaveChanges copies it to the shape's
    ''' ClientObjectRef.
    ''' </summary>
    Private m_HostDataobject As Object
    ''' <summary>
    ''' Set by InitForm from the shape's type; it decides which list the constructor fills and which
    ''' selection handler acts.
    ''' </summary>
    Private m_SelectedObjectType As eGraphicsLinkObjectType
    ''' <summary>
    ''' The shape being linked. It is Nothing when the selection is empty or a block reference has
    ''' an unsupported link type.
    ''' </summary>
    Private m_CurrentGraphicObject As SMGraphicObject

    Private m_CurrentObjectName As String
    Private m_CurrentKey As String
    ''' <summary>
    ''' Backing store of the CurrentKey property, despite its name; the selection handlers fill it
    ''' with the chosen object's key.
    ''' </summary>
    Private CurrentPropertyName As String
    ''' <summary>
    ''' Backing store of the CurrentObjectName property; SaveChanges renames the shape only when
    ''' this is non-empty.
    ''' </summary>
    Private CurrentName As String

    Private m_IsLinkable As Boolean
    ''' <summary>
    ''' Set True by any selection handler that sees a non-empty selection; Save and Cancel call
    ''' SaveChanges only when it is True.
    ''' </summary>
    Private ValueChanged As Boolean

    ''' <summary>
    ''' The location group, sub group or controller picked in a list; its interface type chooses
    ''' which database lookup SaveChanges uses.
    ''' </summary>
    Private m_CurrentLinkableClientObject As ILinkableClientObject
    ''' <summary>
    ''' Filled in the constructor from the database's selected linkable, but only when aObject is
    ''' not Nothing.
    ''' </summary>
    Private CurrentLinkableHeadObject As ILinkableClientObject

    ''' <summary>
    ''' Created in the constructor before anything that can throw, so every Catch block can report
    ''' through it.
    ''' </summary>
    Private m_ExHandler As UnexpectedExceptionHandler

    ''' <summary>
    ''' Builds the dialog for the first shape in selset. aObject is the central database and must
    ''' implement IFenlazoCentralDatabase; otherwise the cast throws and the handler skips the rest
    ''' of setup.
    ''' </summary>
    Public Sub New(ByRef aObject As Object, ByRef selset As SMSelection)

        MyBase.New()
        m_IsLinkable = False
        ValueChanged = False

        ' The handler must exist before the Try below, whose Catch uses ExHandler.
        m_ExHandler = New UnexpectedExceptionHandler("frmLinkControlZone")

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Assigning ClientDB translates the captions through its setter. A null aObject casts to
        ' Nothing, so the setter skips translation and TranslateMapItem later returns raw keys.
        Try

            'Add any initialization after the InitForm call

            ClientDB = CType(aObject, IFenlazoCentralDatabase)

            CurrentLinkableHeadObject = Nothing

            If Not aObject Is Nothing Then

                ' Late-bound call on the Object parameter, resolved at run time against whatever
                ' database object was passed.
                CurrentLinkableHeadObject = aObject.GetSelectedLinkable()

            End If
            ' InitForm must run before the Select below, which reads the m_SelectedObjectType and
            ' CurrentGraphicObject it sets.
            InitForm(selset)

            ' All lists share one image list; the populate methods use index 0 for location
            ' groups, 1 for sub groups, 2 for controllers and 3 for stations and heads.
            Me.lstViewStations.SmallImageList = imgList
            Me.lstViewSubGroups.SmallImageList = imgList
            Me.lstViewLGs.SmallImageList = imgList
            Me.lstViewControllers.SmallImageList = imgList
            Me.lstViewControllers.View = System.Windows.Forms.View.SmallIcon
            Me.lstViewLGs.View = System.Windows.Forms.View.SmallIcon
            Me.lstViewSubGroups.View = System.Windows.Forms.View.SmallIcon
            Me.lstViewStations.View = System.Windows.Forms.View.SmallIcon

            ' Each Case shows exactly one list, matching the selection handler that accepts that
            ' object type.
            If Not CurrentGraphicObject Is Nothing Then

                Select Case m_SelectedObjectType
                    Case eGraphicsLinkObjectType.eLocationGroupObject
                        If Not ClientDB Is Nothing Then

                            Me.PopulateLGs()

                            Me.lstViewLGs.Visible = True

                            Me.lstViewControllers.Visible = False
                            Me.lstViewSubGroups.Visible = False
                            Me.lstViewStations.Visible = False
                        Else
                            ' Without a database the location group list is still shown, but it
                            ' stays empty.
                            Me.lstViewLGs.Visible = True

                            Me.lstViewControllers.Visible = False
                            Me.lstViewSubGroups.Visible = False
                            Me.lstViewStations.Visible = False

                        End If
                    ' Controller blocks and controller boundaries both pick from the controller
                    ' list.
                    Case eGraphicsLinkObjectType.eSMControllerObject, _
                                eGraphicsLinkObjectType.eControllerGroupObject
                        If Not ClientDB Is Nothing Then

                            Me.PopulateControllers()

                        End If

                        'load the controllers objects and display them
                        Me.lstViewControllers.Visible = True
                        Me.lstViewLGs.Visible = False
                        Me.lstViewSubGroups.Visible = False
                        Me.lstViewStations.Visible = False
                    Case eGraphicsLinkObjectType.eSubGroupObject
                        If Not ClientDB Is Nothing Then

                            Me.PopulateSubGroups()

                        End If

                        Me.lstViewSubGroups.Visible = True
                        Me.lstViewLGs.Visible = False
                        Me.lstViewControllers.Visible = False
                        Me.lstViewStations.Visible = False

                    ' Stations, plot sites and points in site all pick from the combined station
                    ' and head list.
                    Case eGraphicsLinkObjectType.eSMStationObject, _
                                eGraphicsLinkObjectType.ePlotSite, _
                                eGraphicsLinkObjectType.ePointInSite

                        If Not ClientDB Is Nothing Then

                            Me.PopulateStationsAndHeads()

                        End If

                        Me.lstViewSubGroups.Visible = False
                        Me.lstViewLGs.Visible = False
                        Me.lstViewControllers.Visible = False
                        Me.lstViewStations.Visible = True

                End Select

                If TypeOf (Me.CurrentGraphicObject) Is SMLocationBoundaryGraphic = True Or _
                            TypeOf (Me.CurrentGraphicObject) Is SMSubGroupBoundaryGraphic = True Then

                ElseIf TypeOf (Me.CurrentGraphicObject) Is SMControllerBoundaryGraphic = True Then

                End If

            Else
                ' With no linkable shape, the location group list is shown but disabled, so no
                ' link can be chosen.
                Me.lstViewSubGroups.Enabled = False
                Me.lstViewLGs.Enabled = False
                Me.lstViewLGs.Visible = True

                Me.lstViewControllers.Visible = False

            End If

        Catch e As Exception
            ExHandler.HandleException(e, True)
        End Try

    End Sub

    Protected Property IsLinkable() As Boolean
        Set(ByVal setvalue As Boolean)
            Me.m_IsLinkable = setvalue
        End Set
        Get
            Return Me.m_IsLinkable
        End Get
    End Property

    ''' <summary>
    ''' Unlike the other populate methods, this does not clear the list first, so each call appends
    ''' another copy of the controllers.
    ''' </summary>
    Public Sub PopulateControllers()

        Try
            Dim hcDB As IFenlazoCentralDatabase = ClientDB
            Dim conCol As ArrayList = ClientDB.GetControllersColl()

            Dim aClientObj As Object
            Dim anItem As System.Windows.Forms.ListViewItem


            For Each aClientObj In conCol
                ' Only objects implementing both ILinkableClientObject and
                ' ILinkableControllerObject are listed; others are skipped silently. The Tag keeps
                ' the object so the selection handler can read its Key.
                If TypeOf (aClientObj) Is ILinkableClientObject Then
                    If TypeOf (aClientObj) Is ILinkableControllerObject Then

                        anItem = Me.lstViewControllers.Items.Add(CType(aClientObj, ILinkableControllerObject).SitePlusControllerName)
                        anItem.ImageIndex = 2
                        anItem.Tag = aClientObj
                    End If
                End If
            Next

        Catch e As Exception
            m_ExHandler.HandleException(e, True)
        End Try

    End Sub

    ''' <summary>
    ''' Rebuilds the station list from every controller. A station implementing ILinkableHeadObjects
    ''' is replaced by its heads when it has any, and is listed itself when it has none. For
    ''' example, station A with 2 heads and station B with 0 heads give 3 rows: A's two heads, then
    ''' B.
    ''' </summary>
    Public Sub PopulateStationsAndHeads()

        Try
            Dim hcDB As IFenlazoCentralDatabase = ClientDB

            Dim stnCol As ArrayList
            Dim anItem As System.Windows.Forms.ListViewItem


            Me.lstViewStations.Items.Clear()

            Dim conCol As ArrayList = ClientDB.GetControllersColl()
            Dim conObj As ILinkableControllerObject
            ' The typed loop variable casts each element; a non-controller element throws
            ' InvalidCastException, which the handler reports, and the rows added so far stay in
            ' the list.
            For Each conObj In conCol

                stnCol = conObj.GetStationsColl()
                Dim aClientObj As ILinkableClientObject

                For Each aClientObj In stnCol

                    ' Stations that do not implement ILinkableHeadObjects are not listed at all.
                    If TypeOf (aClientObj) Is ILinkableHeadObjects Then

                        Dim headCol As ArrayList = CType(aClientObj, ILinkableHeadObjects).GetHeadsColl

                        If headCol.Count > 0 Then
                            Dim headObj As ILinkableClientObject

                            For Each headObj In headCol
                                ' The row text is the head's ToString, which the station selection
                                ' handler later reuses as the link key.
                                anItem = New System.Windows.Forms.ListViewItem(headObj.ToString)
                                anItem.Tag = headObj
                                anItem.ImageIndex = 3

                                lstViewStations.Items.Add(anItem)

                            Next
                        Else
                            anItem = New System.Windows.Forms.ListViewItem(aClientObj.ToString)
                            anItem.Tag = aClientObj
                            anItem.ImageIndex = 3

                            lstViewStations.Items.Add(anItem)
                        End If
                    End If
                Next
            Next

        Catch e As Exception
            ExHandler.HandleException(e, True)
        End Try


    End Sub

    ''' <summary>
    ''' Lists every sub group as its ToString text with image 1, keeping the object in Tag.
    ''' </summary>
    Public Sub PopulateSubGroups()

        Try
            Dim hcDB As IFenlazoCentralDatabase = ClientDB
            Dim sgCol As ArrayList

            Dim anItem As System.Windows.Forms.ListViewItem
            Dim aClientObj As ILinkableClientObject

            Me.lstViewSubGroups.Items.Clear()

            ' The returned location group collection is discarded; only the sub group collection
            ' is used.
            hcDB.GetLocationGroupsColl()
            sgCol = hcDB.GetSubGroupsColl()

            For Each aClientObj In sgCol
                anItem = New System.Windows.Forms.ListViewItem(aClientObj.ToString)
                anItem.Tag = aClientObj
                anItem.ImageIndex = 1
                Me.lstViewSubGroups.Items.Add(anItem)
            Next

        Catch e As Exception
            ExHandler.HandleException(e, True)
        End Try

    End Sub
    Public Sub PopulateLGs()

        Try
            Dim hcDB As IFenlazoCentralDatabase = ClientDB

            Dim lgCol As ArrayList

            Dim anItem As System.Windows.Forms.ListViewItem
            Dim aClientObj As ILinkableClientObject


            Me.lstViewLGs.Items.Clear()

            ' Row text starts as ToString and is replaced by GetName for items that are
            ' ILinkableLocationGroupObject; image 0.
            lgCol = hcDB.GetLocationGroupsColl()

            For Each aClientObj In lgCol

                anItem = New System.Windows.Forms.ListViewItem(aClientObj.ToString)
                If TypeOf (aClientObj) Is ILinkableLocationGroupObject Then
                    anItem.Text = DirectCast(aClientObj, ILinkableLocationGroupObject).GetName
                End If
                anItem.Tag = aClientObj
                anItem.ImageIndex = 0
                Me.lstViewLGs.Items.Add(anItem)
            Next

        Catch e As Exception
            m_ExHandler.HandleException(e, True)
        End Try

    End Sub

    Public Property SelectedObjectType() As eGraphicsLinkObjectType
        Get
            Return Me.m_SelectedObjectType
        End Get
        Set(ByVal Value As Fenlazo.Surveyor.SurveyorGraphics.Tools.eGraphicsLinkObjectType)
            Me.m_SelectedObjectType = Value
        End Set
    End Property

    Public Property ExHandler() As UnexpectedExceptionHandler
        Get
            Return Me.m_ExHandler
        End Get
        Set(ByVal Value As UnexpectedExceptionHandler)
            Me.m_ExHandler = Value
        End Set
    End Property

    Public Property CurrentGraphicObject() As SMGraphicObject
        Get
            Return Me.m_CurrentGraphicObject
        End Get
        Set(ByVal Value As Fenlazo.Surveyor.SurveyorGraphics.GraphicObjects.SMGraphicObject)
            Me.m_CurrentGraphicObject = Value
        End Set
    End Property

    ''' <summary>
    ''' Only the first item of the selection is examined. An empty or Nothing selection clears the
    ''' label and CurrentGraphicObject, and the constructor then takes its disabled path.
    ''' </summary>
    Public Sub InitForm(ByRef selset As SMSelection)

        Try

            Dim graphicObj As SMGraphicObject
            Dim eFenlazoCentralTyp As eFenlazoCentralTypes

            If Not selset Is Nothing AndAlso selset.Count > 0 Then
                graphicObj = selset.Item(0)
                ' Location boundaries use the location group caption for SMP centrals and the site
                ' caption for every other central type.
                If TypeOf (graphicObj) Is SMLocationBoundaryGraphic = True Then
                    SelectedObjectType = eGraphicsLinkObjectType.eLocationGroupObject
                    CurrentGraphicObject = graphicObj
                    ' Reading CentralType throws when ClientDB is Nothing; the handler then
                    ' reports it and the rest of InitForm is skipped.
                    eFenlazoCentralTyp = ClientDB.CentralType
                    If eFenlazoCentralTyp = eFenlazoCentralTypes.SMP Then
                        lblLinkToObject.Text = TranslateMapItem("LINK_LG_177")
                    Else
                        lblLinkToObject.Text = TranslateMapItem("LINK_SITE_176")
                    End If
                ElseIf TypeOf (graphicObj) Is SMSubGroupBoundaryGraphic = True _
                        Or TypeOf (graphicObj) Is SMManagementGroupGraphic = True Then
                    ' Sub group boundaries and management group shapes both link to sub groups.
                    SelectedObjectType = eGraphicsLinkObjectType.eSubGroupObject
                    CurrentGraphicObject = graphicObj

                    eFenlazoCentralTyp = ClientDB.CentralType
                    If eFenlazoCentralTyp = eFenlazoCentralTypes.SMP Then
                        lblLinkToObject.Text = TranslateMapItem("LINK_SG_178")
                    Else
                        lblLinkToObject.Text = TranslateMapItem("LINK_SG_178")
                    End If
                ElseIf TypeOf (graphicObj) Is SMControllerBoundaryGraphic = True Then
                    ' Controller boundaries link to controllers in the same way as controller
                    ' blocks.
                    SelectedObjectType = eGraphicsLinkObjectType.eControllerGroupObject
                    CurrentGraphicObject = graphicObj
                    lblLinkToObject.Text = TranslateMapItem("LINK_CTLR_179")
                ElseIf TypeOf (graphicObj) Is SMBlockReference = True Then
                    ' A block reference with no BlockDef sets nothing, so the type and shape keep
                    ' their earlier values.
                    Dim bDef As SMBasicBlockDefinition = CType(graphicObj, SMBlockReference).BlockDef
                    If Not bDef Is Nothing Then
                        Dim gLinkObjType As eGraphicsLinkObjectType

                        ' The link type of a block comes from the block reference itself; only the
                        ' four types below are accepted.
                        gLinkObjType = Fenlazo.Surveyor.SurveyorGraphics.Tools.SMDeclarations.GetLinkableObjectTypeFromBlockRef(CType(graphicObj, SMBlockReference))

                        Select Case gLinkObjType
                            Case eGraphicsLinkObjectType.eSMControllerObject
                                SelectedObjectType = eGraphicsLinkObjectType.eSMControllerObject
                                CurrentGraphicObject = graphicObj
                                lblLinkToObject.Text = TranslateMapItem("LINK_CTLR_179")
                            Case eGraphicsLinkObjectType.eSMStationObject
                                SelectedObjectType = eGraphicsLinkObjectType.eSMStationObject
                                CurrentGraphicObject = graphicObj
                                lblLinkToObject.Text = TranslateMapItem("LINK_STA_180")
                            Case eGraphicsLinkObjectType.ePlotSite
                                SelectedObjectType = eGraphicsLinkObjectType.ePlotSite
                                CurrentGraphicObject = graphicObj
                                lblLinkToObject.Text = TranslateMapItem("LINK_STA_180")
                            Case eGraphicsLinkObjectType.ePointInSite
                                SelectedObjectType = eGraphicsLinkObjectType.ePointInSite
                                CurrentGraphicObject = graphicObj
                                lblLinkToObject.Text = TranslateMapItem("LINK_STA_180")
                            Case Else
                                ' Any other block type clears the shape, so the constructor shows
                                ' the disabled list.
                                SelectedObjectType = eGraphicsLinkObjectType.eNoType
                                CurrentGraphicObject = Nothing
                                lblLinkToObject.Text = ""
                        End Select
                    End If
                Else
                    ' An unsupported shape only blanks the label; SelectedObjectType and
                    ' CurrentGraphicObject keep their earlier values.
                    lblLinkToObject.Text = ""
                End If
            Else
                lblLinkToObject.Text = ""
                Me.CurrentGraphicObject = Nothing
            End If

        Catch e As Exception
            ExHandler.HandleException(e, True)
        End Try

    End Sub

    Private Property HostDataobject() As Object
        Get
            Return Me.m_HostDataobject
        End Get
        Set(ByVal setvalue As Object)
            Me.m_HostDataobject = setvalue
        End Set
    End Property

    Private Property CurrentObjectName() As String
        Get
            Return Me.CurrentName
        End Get
        Set(ByVal setvalue As String)
            Me.CurrentName = setvalue
        End Set
    End Property

    Private Property CurrentKey() As String
        Get
            Return Me.CurrentPropertyName
        End Get
        Set(ByVal setvalue As String)
            Me.CurrentPropertyName = setvalue
        End Set
    End Property

    ''' <summary>
    ''' Does nothing unless a shape is set and CurrentKey is non-empty; Len treats Nothing as 0. The
    ''' shape's own fields are written before any database lookup, so they stay set even when the
    ''' lookup finds nothing or throws.
    ''' </summary>
    Private Sub SaveChanges()

        Try

            Dim linkableClient As ILinkableClientObject

            If Not CurrentGraphicObject Is Nothing Then

                If Len(CurrentKey) > 0 Then

                    ' The trimmed key is stored first because every lookup below reads it back
                    ' from the shape rather than from CurrentKey.
                    CurrentGraphicObject.ClientKey = Trim(Me.CurrentKey)
                    If Len(Me.CurrentObjectName) > 0 Then CurrentGraphicObject.Name = Trim(Me.CurrentObjectName)
                    CurrentGraphicObject.ClientObjectRef = Me.HostDataobject

                    linkableClient = Nothing
                    ' The station handler never assigns m_CurrentLinkableClientObject, so unless
                    ' it was set earlier a station link stops after the shape's fields are
                    ' written.
                    If Not m_CurrentLinkableClientObject Is Nothing Then

                        If TypeOf m_CurrentLinkableClientObject Is ILinkableLocationGroupObject Then

                            ' The database object is looked up by key instead of using
                            ' m_CurrentLinkableClientObject directly, and the shape is added to
                            ' that object's references.
                            linkableClient = ClientDB.GetLocationGroupByKey(CurrentGraphicObject.ClientKey)

                            If Not linkableClient Is Nothing Then
                                linkableClient.GraphicObjectRefs().Add(CurrentGraphicObject)
                            End If
                        ElseIf TypeOf m_CurrentLinkableClientObject Is ILinkableSubGroupObject Then
                            linkableClient = ClientDB.GetSubGroupByKey(CurrentGraphicObject.ClientKey)

                            If Not linkableClient Is Nothing Then
                                linkableClient.GraphicObjectRefs().Add(CurrentGraphicObject)
                            End If

                        ElseIf TypeOf m_CurrentLinkableClientObject Is ILinkableControllerObject Then
                            ' The central types listed, the program's own among them, find the controller; others leave
                            ' linkableClient Nothing, so the shape is not registered.
                            Select Case ClientDB.CentralType()
                                Case eFenlazoCentralTypes.SMM, eFenlazoCentralTypes.Central_Type
                                    linkableClient = ClientDB.GetControllerByKey(CurrentGraphicObject.ClientKey, "")
                                Case eFenlazoCentralTypes.SMP
                                    linkableClient = ClientDB.GetControllerByKey(CurrentGraphicObject.ClientKey, "")
                                Case eFenlazoCentralTypes.SMS
                                    linkableClient = ClientDB.GetControllerByKey(CurrentGraphicObject.ClientKey, "")
                                Case eFenlazoCentralTypes.SMD
                                    linkableClient = ClientDB.GetControllerByKey(CurrentGraphicObject.ClientKey, "")
                            End Select

                            ' A central type outside the listed cases, or a key that is not found,
                            ' leaves the shape keyed but not registered with any controller.
                            If Not linkableClient Is Nothing Then
                                linkableClient.GraphicObjectRefs().Add(CurrentGraphicObject)
                            End If

                        End If

                    End If
                End If
            End If

        Catch e As Exception
            ExHandler.HandleException(e, True)
        End Try

    End Sub

    ''' <summary>
    ''' The user is asked to save only when a selection was made; the dialog closes on either
    ''' answer.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click

        Try
            If Me.ValueChanged Then

                If MsgBox("Would you like to save changes?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then

                    'Call the save sub
                    SaveChanges()

                End If

            End If

            ' Close is inside the Try, so an exception while saving is reported and the dialog
            ' stays open.
            Me.Close()

        Catch ex As Exception
            ExHandler.HandleException(ex, True)
        End Try

    End Sub

    ''' <summary>
    ''' There is no Try here; SaveChanges handles its own exceptions, so Close is always reached.
    ''' </summary>
    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click

        'Call link sub
        If Me.ValueChanged Then
            SaveChanges()
        End If

        Me.Close()

    End Sub

    ''' <summary>
    ''' Events are ignored unless the shape is a controller type. SelectedIndexChanged also fires
    ''' when the selection is cleared, with Count 0, and that disables Save.
    ''' </summary>
    Private Sub lstViewControllers_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstViewControllers.SelectedIndexChanged

        Try
            If SelectedObjectType = eGraphicsLinkObjectType.eSMControllerObject Or _
                       SelectedObjectType = eGraphicsLinkObjectType.eControllerGroupObject Then

                If Me.lstViewControllers.SelectedItems.Count > 0 Then
                    Me.ValueChanged = True

                    Dim selItem As System.Windows.Forms.ListViewItem
                    selItem = Me.lstViewControllers.SelectedItems.Item(0)

                    Dim linkableCont As ILinkableControllerObject
                    ' Assigning the Tag to the typed variable casts implicitly; a Tag of another
                    ' type throws and is reported.
                    linkableCont = selItem.Tag
                    Me.CurrentKey = linkableCont.Key
                    Me.HostDataobject = selItem.Tag
                    m_CurrentLinkableClientObject = linkableCont
                    Me.btnSave.Enabled = True
                Else
                    Me.btnSave.Enabled = False
                End If
            End If

        Catch ex As Exception
            ExHandler.HandleException(ex, True)
        End Try

    End Sub
    ''' <summary>
    ''' Acts only for location group shapes; an empty selection disables Save.
    ''' </summary>
    Private Sub lstViewLGs_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstViewLGs.SelectedIndexChanged

        Try
            If SelectedObjectType = eGraphicsLinkObjectType.eLocationGroupObject Then

                If Me.lstViewLGs.SelectedItems.Count > 0 Then
                    Me.ValueChanged = True

                    Dim selItem As System.Windows.Forms.ListViewItem
                    selItem = Me.lstViewLGs.SelectedItems.Item(0)

                    Dim linkableLg As ILinkableLocationGroupObject
                    ' Implicit cast of the Tag. The key and the object are both kept so that
                    ' SaveChanges can write the key and choose the location group lookup.
                    linkableLg = selItem.Tag
                    Me.CurrentKey = linkableLg.Key
                    m_CurrentLinkableClientObject = linkableLg
                    Me.HostDataobject = selItem.Tag
                    Me.btnSave.Enabled = True
                Else
                    Me.btnSave.Enabled = False
                End If
            End If

        Catch ex As Exception
            ExHandler.HandleException(ex, True)
        End Try

    End Sub


    ''' <summary>
    ''' Acts only for sub group shapes. SMItemNotFoundException is swallowed without a report, while
    ''' any other exception is reported.
    ''' </summary>
    Private Sub lstViewSubGroups_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstViewSubGroups.SelectedIndexChanged

        Try
            If SelectedObjectType = eGraphicsLinkObjectType.eSubGroupObject Then

                If Me.lstViewSubGroups.SelectedItems.Count > 0 Then

                    Me.ValueChanged = True

                    Dim selItem As System.Windows.Forms.ListViewItem
                    selItem = Me.lstViewSubGroups.SelectedItems.Item(0)


                    Dim linkableSGObj As ILinkableSubGroupObject
                    linkableSGObj = selItem.Tag
                    Me.CurrentKey = linkableSGObj.Key
                    m_CurrentLinkableClientObject = linkableSGObj
                    Me.HostDataobject = selItem.Tag
                    Me.btnSave.Enabled = True
                Else
                    Me.btnSave.Enabled = False
                End If

            End If
        Catch ex As SMItemNotFoundException
            'no selection or invalid selection index

        Catch ex As Exception
            ExHandler.HandleException(ex, True)
        End Try

    End Sub

    ''' <summary>
    ''' Acts for station, plot site and point in site shapes; an empty selection disables Save.
    ''' </summary>
    Private Sub lstViewStations_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstViewStations.SelectedIndexChanged

        Try
            If SelectedObjectType = eGraphicsLinkObjectType.eSMStationObject _
                        Or SelectedObjectType = eGraphicsLinkObjectType.ePlotSite Or _
                        SelectedObjectType = eGraphicsLinkObjectType.ePointInSite Then

                If Me.lstViewStations.SelectedItems.Count > 0 Then
                    Me.ValueChanged = True
                    Dim selItem As System.Windows.Forms.ListViewItem
                    selItem = Me.lstViewStations.SelectedItems.Item(0)

                    ' The key is the Tag's ToString, the same text shown in the row, and no
                    ' linkable object is recorded.
                    Me.CurrentKey = selItem.Tag.ToString
                    Me.HostDataobject = selItem.Tag
                    Me.btnSave.Enabled = True
                Else
                    Me.btnSave.Enabled = False
                End If
            End If

        Catch ex As Exception
            ExHandler.HandleException(ex, True)
        End Try

    End Sub

    ''' <summary>
    ''' Backing field of ClientDB.
    ''' </summary>
    Private m_CentralDB As IFenlazoCentralDatabase

    Public Property ClientDB() As IFenlazoCentralDatabase
        Get
            Return m_CentralDB
        End Get
        Set(ByVal newDB As IFenlazoCentralDatabase)
            ' Setting a non-Nothing database retranslates the captions and blanks the label, so a
            ' label set by InitForm is lost if ClientDB is assigned again afterwards.
            m_CentralDB = newDB
            If Not newDB Is Nothing Then
                Me.SetMapObjectTranslationText()
            End If

        End Set
    End Property

    Private Sub SetMapObjectTranslationText()
        Try
            ' Caption keys are resolved through TranslateMapItem, which falls back to the key
            ' itself when there is no database.
            Me.Text = TranslateMapItem("SMAP_LINKOBJ_139")
            Me.btnCancel.Text = TranslateMapItem("SMGP_CAN_129")
            Me.btnSave.Text = TranslateMapItem("LINK_SAVE_181")

            Me.lblLinkToObject.Text = ""

        Catch e As Exception
            m_ExHandler.HandleException(e, True)
        End Try

    End Sub

    'translate map string
    Public Function TranslateMapItem(ByVal key As String) As String Implements Fenlazo.Surveyor.SurveyorGraphics.Tools.IMapTranslation.TranslateMapItem
        'call into client object model to get translation
        Try
            ' Without a database the key is returned unchanged, so
            ' TranslateMapItem("LINK_SAVE_181") yields "LINK_SAVE_181". Any exception from the
            ' database returns "" instead.
            If Not Me.ClientDB Is Nothing Then
                Return Me.ClientDB.TranslateMapItem(key)
            Else
                Return key
            End If
        Catch e As Exception
            Return ""
        End Try
    End Function

End Class
