' A Windows Forms dialog that links the graphic object selected on the map to a database entity
' that the user picks from a list. The constructor stores the database, which translates the
' captions. It takes the first item of the selection as the graphic object to link, then fills the
' list view either with the controllers of one site or through SetForm for the requested link
' type. Picking a list item records that entity and its key. Save, or Cancel after a Yes to the
' prompt, passes the graphic object to SMDeclarations.LinkGraphicObjectsToDB. Option Compare Text
' makes every string comparison in this file case-insensitive.
Option Compare Text

Imports Fenlazo.Surveyor.SurveyorGraphics.GraphicObjects
Imports Fenlazo.Surveyor.SurveyorGraphics.Tools
Imports L337Toolkit

<System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Naming", "CA1726")> _
Partial Public Class frmLinkMapObjectOrEntity
    Implements IMapTranslation

    ''' <summary>
    ''' Holds a collection of weak references to instances of frmLinkMapObjectOrEntity
    ''' </summary>
    ''' <remarks></remarks>
    Private Shared _instances As New List(Of WeakReference)
    Private _db As IFenlazoCentralDatabase
    Private _selectedGraphicType As eGraphicsLinkObjectType
    ''' <summary>
    ''' Backing field for CurrentGraphicObject: the map object being linked, taken by InitForm from
    ''' the first item of the selection, or Nothing.
    ''' </summary>
    Private _currentobject As SMGraphicObject
    ''' <summary>
    ''' The entity picked in the list view, set only when the picked item's Tag implements
    ''' ILinkableClientObject; SaveChanges links to this object.
    ''' </summary>
    Private _currentLinkableEntity As ILinkableClientObject
    ''' <summary>
    ''' Key of the picked entity, reset to an empty string when the selection is cleared;
    ''' SaveChanges does nothing while it is empty or Nothing.
    ''' </summary>
    Private _currentKey As String
    ''' <summary>
    ''' Set to True on any list selection and never reset, so Cancel asks about saving once anything
    ''' has been picked.
    ''' </summary>
    Private _dirty As Boolean
    ''' <summary>
    ''' Read by the Load handler; the list and Save button stay usable only if a fill path set this
    ''' to True before the form loads.
    ''' </summary>
    Private _isLinkable As Boolean
    ''' <summary>
    ''' The linkable the database reports as selected, which is separate from _currentobject; it
    ''' decides whether the controller list is narrowed to one site.
    ''' </summary>
    Private _currGraphicObject As ILinkableClientObject
    Private _exHandler As UnexpectedExceptionHandler


    ''' <summary>
    ''' The order of steps matters. _exHandler must exist before the ClientDB assignment, because
    ''' that setter calls InitializeInternationalText, which uses _exHandler directly.
    ''' InitializeComponent must also run first so the controls whose captions are translated
    ''' already exist.
    ''' </summary>
    Public Sub New(ByRef db As IFenlazoCentralDatabase, _
                   ByRef selset As SMSelection, ByVal lot As eGraphicsLinkObjectType)

        ' This call adds this instance to the instance collection.
        SyncLock _instances
            ' A weak reference lets the shared list note this instance without keeping the form
            ' alive after it is closed.
            _instances.Add(New WeakReference(Me))
        End SyncLock

        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        ' Initialize Class Members
        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        _dirty = False
        _isLinkable = False
        _exHandler = New UnexpectedExceptionHandler("frmLinkMapObjectOrEntity")

        ''''''''''''''''''''''''''''''''''''''''''''''''''
        ' Default Initialization
        ''''''''''''''''''''''''''''''''''''''''''''''''''
        InitializeComponent()

        Try
            ' Assigning through the property, not the field, translates the form and button
            ' captions whenever db is not Nothing.
            Me.ClientDB = db

            ''''''''''''''''''''''''''''''''''''''''''''''''''
            ' Store references to the object currently selected
            ' in the graphics window.
            ''''''''''''''''''''''''''''''''''''''''''''''''''
            If Not (db Is Nothing) Then
                ' Read before the list is filled, because the Controller and Detector paths below
                ' branch on the type of this object.
                _currGraphicObject = db.GetSelectedLinkable()
            End If

            Me.SelectedObjectType = lot
            lstViewTargetObjects.View = View.SmallIcon

            ''''''''''''''''''''''''''''''''''''''''''''''''''
            ' Initialize the form
            ''''''''''''''''''''''''''''''''''''''''''''''''''
            InitForm(selset, lot)

            ' With no graphic object (empty selection or an Undefined type), nothing is listed and
            ' IsLinkable stays False, so the Load handler disables the list and Save.
            If Not Me.CurrentGraphicObject Is Nothing Then
                ' Undefined already leaves CurrentGraphicObject Nothing in InitForm, so this check
                ' repeats that condition.
                If SelectedObjectType <> eGraphicsLinkObjectType.Undefined Then
                    Select Case lot
                        Case eGraphicsLinkObjectType.Controller, eGraphicsLinkObjectType.Detector

                            If Not (_currGraphicObject Is Nothing) Then
                                ' When the selected linkable is a location group, only the
                                ' controllers of that site are offered. For example, a group with
                                ' Key "S1" lists only what GetControllersBySite("S1") returns,
                                ' instead of every controller listed by SetForm.
                                If TypeOf _currGraphicObject Is ILinkableLocationGroupObject Then
                                    Dim lKey As String = _currGraphicObject.Key
                                    Dim LinkableEntities2 As ICollection = db.GetControllersBySite(lKey)
                                    Dim newItem2 As ListViewItem
                                    Dim c As ILinkableControllerObject

                                    ' Cleared first because the view may already hold items from
                                    ' the designer or an earlier fill.
                                    lstViewTargetObjects.Items.Clear()

                                    For Each c In LinkableEntities2
                                        newItem2 = New ListViewItem(c.SitePlusControllerName)
                                        newItem2.Tag = c
                                        ' Image index 2 is the same controller icon that SetForm
                                        ' uses, so both controller lists look alike.
                                        newItem2.ImageIndex = 2
                                        lstViewTargetObjects.Items.Add(newItem2)
                                    Next

                                    lstViewTargetObjects.Visible = True
                                    ' SetForm is not called on this path, so IsLinkable has to be
                                    ' set here for the Load handler to leave the list enabled.
                                    IsLinkable = True
                                ElseIf TypeOf _currGraphicObject Is ILinkableControllerObject Then
                                    SetForm(SelectedObjectType)
                                Else
                                    SetForm(SelectedObjectType)
                                End If
                            Else
                                SetForm(SelectedObjectType)
                            End If


                        ' Every inner branch here calls SetForm with the same type, so the type of
                        ' the selected linkable makes no difference for these link types.
                        Case eGraphicsLinkObjectType.LocationGroup, eGraphicsLinkObjectType.WaterDetector
                            If Not (_currGraphicObject Is Nothing) Then
                                If TypeOf _currGraphicObject Is ILinkableLocationGroupObject Then
                                    SetForm(SelectedObjectType)
                                ElseIf TypeOf _currGraphicObject Is ILinkableControllerObject Then
                                    SetForm(SelectedObjectType)
                                Else
                                    SetForm(SelectedObjectType)
                                End If
                            Else
                                SetForm(SelectedObjectType)
                            End If

                        Case Else
                            SetForm(SelectedObjectType)
                    End Select
                End If
            End If

        Catch ex As Exception
            Call Me.ExHandler.HandleException(ex, True)
        End Try

    End Sub


    Protected Property IsLinkable() As Boolean
        Get
            Return _IsLinkable
        End Get
        Set(ByVal value As Boolean)
            _islinkable = value
        End Set
    End Property


    ''' <summary>
    ''' True only when at least one target was listed, so a caller can skip showing a dialog with
    ''' nothing to choose. Items.Count is never negative, so 0 gives False.
    ''' </summary>
    Public Function IsOKToShow() As Boolean
        Try


            If lstViewTargetObjects.Items.Count > 0 Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            Call Me.ExHandler.HandleException(ex, True)
        End Try
    End Function

    Public Property SelectedObjectType() As Tools.eGraphicsLinkObjectType
        Get
            Return _selectedGraphicType
        End Get
        Set(ByVal value As Tools.eGraphicsLinkObjectType)
            _selectedGraphicType = value
        End Set
    End Property

    Public Property ExHandler() As L337Toolkit.UnexpectedExceptionHandler
        Get
            Return _exHandler
        End Get
        Set(ByVal value As L337Toolkit.UnexpectedExceptionHandler)
            _exHandler = value
        End Set
    End Property

    ''' <summary>
    ''' Only the first item of the selection is used; an empty selection or an Undefined link type
    ''' leaves CurrentGraphicObject as Nothing.
    ''' </summary>
    Public Sub InitForm(ByRef selset As SMSelection, ByVal lot As eGraphicsLinkObjectType)
        Try
            If lot <> eGraphicsLinkObjectType.Undefined Then
                If selset.Count > 0 Then
                    Dim o As SMGraphicObject = selset.Item(0)
                    Me.CurrentGraphicObject = o
                Else
                    Me.CurrentGraphicObject = Nothing
                End If
            Else
                Me.CurrentGraphicObject = Nothing
            End If
        Catch ex As Exception
            Call Me.ExHandler.HandleException(ex, True)
        End Try

    End Sub

    Public Property CurrentGraphicObject() As Fenlazo.Surveyor.SurveyorGraphics.GraphicObjects.SMGraphicObject
        Get
            Return _currentobject
        End Get
        Set(ByVal value As Fenlazo.Surveyor.SurveyorGraphics.GraphicObjects.SMGraphicObject)
            _currentobject = value
        End Set
    End Property

    ''' <summary>
    ''' Each case makes the list visible, clears it and adds one item per entity, with the entity
    ''' stored in Tag so the selection handler can read its Key. Image indices by kind: 0 location
    ''' groups, 1 sub groups, 2 controllers, 3 heads data, 4 DRUs and water sources.
    ''' </summary>
    Private Sub SetForm(ByVal GraphicType As eGraphicsLinkObjectType)
        Try
            If Not Me.ClientDB Is Nothing Then
                Dim db As IFenlazoCentralDatabase = Me.ClientDB
                Dim controlleritems As ArrayList
                Dim itm As ListViewItem
                Dim controller As ILinkableControllerObject
                Dim clientItem As ILinkableClientObject
                Dim clientItems As ArrayList


                ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
                ' Fill the list view based on the graphic type
                ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
                Select Case GraphicType
                    Case eGraphicsLinkObjectType.Controller
                        Me.lstViewTargetObjects.Visible = True
                        Me.lstViewTargetObjects.Items.Clear()

                        controlleritems = db.GetControllersColl()
                        ' The typed loop variable casts each element, so an element that is not an
                        ' ILinkableControllerObject raises InvalidCastException, which ends the
                        ' fill and goes to the exception handler.
                        For Each controller In controlleritems
                            itm = Me.lstViewTargetObjects.Items.Add(controller.SitePlusControllerName)
                            itm.ImageIndex = 2
                            itm.Tag = controller
                        Next
                    Case eGraphicsLinkObjectType.Detector
                        Me.lstViewTargetObjects.Visible = True
                        Me.lstViewTargetObjects.Items.Clear()

                        ' Detectors are offered the same controller list as controllers.
                        Dim detectors As ArrayList = db.GetControllersColl
                        For Each controller In detectors
                            Dim detector As New ListViewItem(controller.SitePlusControllerName)
                            detector.Tag = controller
                            detector.ImageIndex = 2
                            Me.lstViewTargetObjects.Items.Add(detector)
                        Next
                    Case eGraphicsLinkObjectType.DRU
                        Me.lstViewTargetObjects.Visible = True
                        Me.lstViewTargetObjects.Items.Clear()

                        clientItems = db.GetDRUsColl()
                        For Each clientItem In clientItems
                            Dim li As New ListViewItem(clientItem.ToString())
                            li.Tag = clientItem
                            li.ImageIndex = 4
                            Me.lstViewTargetObjects.Items.Add(li)
                        Next
                    ' These three link types share the heads data list, labelled by each entity's
                    ' ToString.
                    Case eGraphicsLinkObjectType.Station, eGraphicsLinkObjectType.MultipointRise, eGraphicsLinkObjectType.MultipointRiseLog
                        Me.lstViewTargetObjects.Visible = True
                        Me.lstViewTargetObjects.Items.Clear()

                        clientItems = db.GetHeadsDataColl()
                        For Each clientItem In clientItems
                            Dim nn As New ListViewItem(clientItem.ToString())
                            nn.Tag = clientItem
                            nn.ImageIndex = 3
                            Me.lstViewTargetObjects.Items.Add(nn)
                        Next
                    Case eGraphicsLinkObjectType.LocationGroup
                        Me.lstViewTargetObjects.Visible = True
                        Me.lstViewTargetObjects.Items.Clear()

                        clientItems = db.GetLocationGroupsColl
                        ' Location groups and sub groups below are labelled by GetName rather than
                        ' ToString.
                        For Each Locationobj As ILinkableLocationGroupObject In clientItems
                            Dim nn As New ListViewItem(Locationobj.GetName)
                            nn.Tag = Locationobj
                            nn.ImageIndex = 0
                            Me.lstViewTargetObjects.Items.Add(nn)
                        Next
                    Case eGraphicsLinkObjectType.SubGroup
                        Me.lstViewTargetObjects.Visible = True
                        Me.lstViewTargetObjects.Items.Clear()

                        clientItems = db.GetSubGroupsColl
                        For Each sgi As ILinkableSubGroupObject In clientItems
                            Dim nn As New ListViewItem(sgi.GetName)
                            nn.Tag = sgi
                            nn.ImageIndex = 1
                            Me.lstViewTargetObjects.Items.Add(nn)
                        Next
                    Case eGraphicsLinkObjectType.WaterSource
                        Me.lstViewTargetObjects.Visible = True
                        Me.lstViewTargetObjects.Items.Clear()

                        clientItems = db.GetWaterSourcesColl()
                        For Each clientItem In clientItems
                            Dim li As New ListViewItem(clientItem.GetName())
                            li.Tag = clientItem
                            li.ImageIndex = 4
                            Me.lstViewTargetObjects.Items.Add(li)
                        Next
                    Case eGraphicsLinkObjectType.DataLogger

                End Select
            End If

            ' Runs after the Select whatever case matched, and also when ClientDB is Nothing.
            IsLinkable = True
        Catch ex As Exception
            Call Me.ExHandler.HandleException(ex, True)

        End Try
    End Sub


    Private Property CurrentKey() As String
        Get
            Return Me._currentKey
        End Get
        Set(ByVal value As String)
            Me._currentKey = value
        End Set
    End Property


    Private Property CurrentLinkableObject() As ILinkableClientObject
        Get
            Return _currentLinkableEntity
        End Get
        Set(ByVal value As ILinkableClientObject)
            _currentLinkableEntity = value
        End Set
    End Property

    Private Sub btnSave_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSave.Click
        Try
            Me.SaveChanges()
            Me.Close()
        Catch ex As Exception
            Call Me.ExHandler.HandleException(ex, True)

        End Try
    End Sub

    ''' <summary>
    ''' Any selection marks the form dirty and enables Save. The key and entity are replaced only
    ''' when the Tag is an ILinkableClientObject, so a Tag of another type leaves the earlier choice
    ''' in place. Clearing the selection empties the key but keeps CurrentLinkableObject.
    ''' </summary>
    Private Sub lstViewTargetObjects_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles lstViewTargetObjects.SelectedIndexChanged
        Try
            If Me.lstViewTargetObjects.SelectedItems.Count > 0 Then
                Me._dirty = True
                Me.btnSave.Enabled = True

                Dim itm As ListViewItem = Me.lstViewTargetObjects.SelectedItems(0)
                Dim hasValue As Integer
                If Not itm.Tag Is Nothing AndAlso TypeOf (itm.Tag) Is ILinkableClientObject Then
                    hasValue = 1
                Else
                    hasValue = 0
                End If
                ' VB converts the Integer to Boolean here: 1 is True and 0 is False.
                If hasValue Then
                    Me.CurrentKey = CType(itm.Tag, ILinkableClientObject).Key
                    Me.CurrentLinkableObject = CType(itm.Tag, ILinkableClientObject)
                End If
            Else
                Me.CurrentKey = ""
                Me.btnSave.Enabled = False
            End If
        Catch ex As Exception
            Call Me.ExHandler.HandleException(ex, True)

        End Try
    End Sub

    ''' <summary>
    ''' Links only when there is a graphic object and a non-empty key. Len returns 0 for Nothing, so
    ''' a key that was never set also skips the link.
    ''' </summary>
    Private Sub SaveChanges()
        Try
            If Not Me.CurrentGraphicObject Is Nothing Then
                If Len(CurrentKey) > 0 Then
                    Dim lobj As ILinkableClientObject
                    Dim primaryLinkable As ILinkableClientObject

                    lobj = Me.CurrentLinkableObject

                    Dim ary As ArrayList = Nothing

                    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
                    ' Remove the current graphic object in the case that the link
                    ' object is currently linked to another object
                    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
                    ary = New ArrayList
                    ' The link call takes a list of graphic objects; this dialog always passes
                    ' exactly one.
                    ary.Add(Me.CurrentGraphicObject)

                    ' lobj is already an ILinkableClientObject, so this cast returns the same
                    ' reference.
                    primaryLinkable = CType(lobj, ILinkableClientObject)
                    SMDeclarations.LinkGraphicObjectsToDB(primaryLinkable, ary)
                End If
            End If
        Catch ex As Exception
            Call Me.ExHandler.HandleException(ex, True)

        End Try
    End Sub

    ''' <summary>
    ''' The prompt appears only after a list selection has set _dirty; both answers close the form.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCancel.Click

        Try
            ' Closing runs even when the user declines to save, so declining discards the choice.
            If Me._dirty = True Then
                If MsgBox("Would you like to save changes?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                    Me.SaveChanges()
                End If
            End If
            Me.Close()
        Catch ex As Exception
            Call Me.ExHandler.HandleException(ex, True)

        End Try
    End Sub

    Private Sub lstViewTargetObjects_DoubleClick(ByVal sender As Object, ByVal e As EventArgs)
    End Sub

    ''' <summary>
    ''' The constructor has already run by the time Load fires, so IsLinkable reflects whether any
    ''' fill path ran.
    ''' </summary>
    Private Sub frmLinkMapObjectOrEntity_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        Try
            If Not IsLinkable Then
                Me.lstViewTargetObjects.Enabled = False
                Me.btnSave.Enabled = False
            End If

        Catch ex As Exception
            Call Me.ExHandler.HandleException(ex, True)

        End Try
    End Sub

    Private _clientDB As IFenlazoCentralDatabase

    ''' <summary>
    ''' Each non-Nothing assignment translates the captions again through
    ''' InitializeInternationalText.
    ''' </summary>
    Public Property ClientDB() As IFenlazoCentralDatabase
        Get
            Return _clientDB
        End Get
        Set(ByVal value As IFenlazoCentralDatabase)
            _clientDB = value
            If Not value Is Nothing Then
                Me.InitializeInternationalText()
            End If
        End Set
    End Property

    Private Sub InitializeInternationalText()
        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        ' This function translates the labels and formats held on the
        ' form into the appropriate language for the end user.
        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        Try
            'SMAP_LINKOBJ_139 = Link Object
            'SMGP_CAN_129 = Cancel

            With Me
                .Text = Me.TranslateMapItem("SMAP_LINKOBJ_139")
                Me.btnCancel.Text = Me.TranslateMapItem("SMGP_CAN_129")
                ' The save button caption uses its own translation key, alongside the two keys
                ' noted above.
                Me.btnSave.Text = Me.TranslateMapItem("LINK_SAVE_181")
            End With
        Catch ex As Exception
            Call _exHandler.HandleException(ex, True)

        End Try
    End Sub

    ''' <summary>
    ''' With no database, the key itself is returned. For example, TranslateMapItem("SMGP_CAN_129")
    ''' gives "SMGP_CAN_129", so the captions show raw keys. Any exception from the lookup yields an
    ''' empty string instead.
    ''' </summary>
    Public Function TranslateMapItem(ByVal key As String) As String Implements Tools.IMapTranslation.TranslateMapItem

        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        ' This function accepts a key value and returns a translated
        ' string representing how the key value should appear
        ' in the user interface.
        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        Try
            If Not (Me.ClientDB Is Nothing) Then
                Return Me.ClientDB.TranslateMapItem(key)
            Else
                Return key
            End If
        Catch ex As Exception
            Return ""
        End Try
    End Function
End Class
