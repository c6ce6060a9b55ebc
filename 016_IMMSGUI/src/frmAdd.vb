' Gathers what to add under a tree node (a site, a controller or a batch of stations) and packs
' the user's choices into an IMMSAddData object, which callers read through AddData after checking
' Cancelled. The constructor resolves Site and Controller from the node and fills the free-address
' list. Load then shows one group box and, based on the node item's class and AddType, fills the
' controller-type and station lists. Changing the type combo resets the station spinner's range
' and default through SetDefaultControllerType, and each spinner change is rounded to whole
' modules and written into AddData's station data. Types are recognised by comparing combo text
' with translated strings, so the combo entries and those strings must agree.
Imports IMSCore
Imports GenericCommManager

Public Class frmAdd

    ''' <summary>
    ''' Chooses the group box, the title and the AddItems branch. The constructor overwrites this
    ''' default, and AddItems temporarily switches it to Station while it shows the form a second
    ''' time.
    ''' </summary>
    Private mAddType As IMMSEnums.IMMSAddType = IMMSEnums.IMMSAddType.Site
    ''' <summary>
    ''' Site that new controllers belong to. The constructor takes it from the node, or from the
    ''' node controller's Site. The free-address list and the generated controller name are built
    ''' from it.
    ''' </summary>
    Private mSite As CoreFramework.SiteBase
    ''' <summary>
    ''' Controller from the node when a controller was selected. SetDefaultControllerModuleCount,
    ''' PopulateStationCountCombo and FindAddress read it, and cboAddresses_SelectedIndexChanged
    ''' only records an address while it is set.
    ''' </summary>
    Private mController As CoreFramework.ControllerBase
    ''' <summary>
    ''' Result object that AddItems and the station handlers fill. It stays Nothing until late in
    ''' the constructor, so any handler that writes to it depends on no such event firing earlier.
    ''' </summary>
    Private mAddData As CoreFramework.IMMSAddData
    Private mExcH As New L337Toolkit.UnexpectedExceptionHandler("frmAdd")

    ''' <summary>
    ''' Runs the designer setup, then resolves Site and Controller from the node before building the
    ''' address list, which reads Site's controllers. A node holding a site sets only Site. A node
    ''' holding a controller sets Controller and takes Site from that controller. Any other item
    ''' leaves both Nothing.
    ''' </summary>
    Sub New(ByVal addTyp As IMMSEnums.IMMSAddType, ByVal cmdTN As CoreFramework.CommanderTreenode)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        Try
            Me.InitializeComponent()
            ' If zeroing the spinner changes its value, the ValueChanged handler finds the type
            ' combo still empty, so validation returns False and no station data is written; the
            ' handler still clears mLoadSiteType.
            Me.udStationCount.Value = 0
            Me.AddType = addTyp
            ' Kept for Load, where CustomizeControls decides from the node's item which lists to
            ' build.
            mCommanderTN = CType(cmdTN, CoreFramework.CommanderTreenode)
            If Not cmdTN Is Nothing AndAlso Not cmdTN.IMMSItem Is Nothing Then
                If TypeOf cmdTN.IMMSItem Is CoreFramework.SiteBase Then
                    Me.Site = CType(cmdTN.IMMSItem, CoreFramework.SiteBase)
                ElseIf TypeOf cmdTN.IMMSItem Is CoreFramework.ControllerBase Then
                    Me.Controller = CType(cmdTN.IMMSItem, CoreFramework.ControllerBase)
                    Me.Site = Me.Controller.Site
                End If

            End If
            ' Created for the add type passed in, after AddType is set. AddItems and the station
            ' handlers later fill its SiteData, ControllerData and StationData.
            mAddData = New CoreFramework.IMMSAddData(addTyp)
            ' This runs even when Site is Nothing. The resulting exception is swallowed inside,
            ' leaving the address list empty and mAddress at 0.
            Me.PopulateControllerAddressCombo(Me.Site)
            Try
                Me.SetTranslation()
            Catch ex As Exception
                mExcH.HandleException(ex, True)
            End Try
        Catch ex As Exception
            mExcH.HandleException(ex, True)
        End Try

    End Sub

    ''' <summary>
    ''' Sets captions from translation keys. The form title set here is replaced in Load by
    ''' SetFormButtonLayout, which picks a title for each add type.
    ''' </summary>
    Private Sub SetTranslation()
        Try

            'set translation strings here
            btnOK.Text = I18n.GetString("FRMA_OK_150")
            btnCancel.Text = I18n.GetString("FRMA_CANCEL_149")

            optConventionalSite.Text = I18n.GetString("FRMA_TRADITI_852")
            optACCSite.Text = I18n.GetString("FRMA_ACCSITE_853")
            chkDecoder.Text = I18n.GetString("FRMA_DECODER_854")
            lblAddress.Text = I18n.GetString("FRMA_ADDRESS_855")
            lblControllerType.Text = I18n.GetString("FRMA_CONTROL_856")
            lblStationCount.Text = I18n.GetString("FRMA_STATION_857")
            lblStationsToAdd.Text = I18n.GetString("FRMA_ENTERTH_858")
            Me.Text = I18n.GetString("FRMA_FRMADD_2076")
        Catch ex As Exception
            mExcH.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Lists each free controller address on the given site and preselects the lowest one.
    ''' Selecting index 0 raises cboAddresses_SelectedIndexChanged, which records the address only
    ''' when Controller is set, so mAddress is assigned directly afterwards. The work is 999 passes
    ''' over the site's controller list. Errors are swallowed by the empty catch and leave mAddress
    ''' unchanged; these include a Nothing site and all 999 addresses being taken, since selecting
    ''' index 0 of an empty list throws.
    ''' </summary>
    Private Sub PopulateControllerAddressCombo(ByVal e As CoreFramework.SiteBase)
        Try

            Me.cboAddresses.Items.Clear()


            ' Here you will add the valid address to the combobox
            '    and ignore the ones that are already assigned

            Dim i As Integer = 1
            Dim SCont As CoreFramework.ControllerBase
            ' Each address from 1 to 999 is listed unless a controller on the site already holds
            ' it, whatever the collection order. With controllers at 1 and 2, the list starts
            ' 3, 4, 5. With no controllers the list runs from 1 to 999.
            While i <= 999
                Dim used As Boolean = False
                For Each SCont In e.SiteControllers
                    If SCont.ControllerAddress = i Then
                        used = True
                    End If
                Next
                If Not used Then
                    Me.cboAddresses.Items.Add(i)
                End If
                i = i + 1
            End While

            Me.cboAddresses.SelectedIndex = 0
            Me.mAddress = CInt(Me.cboAddresses.SelectedItem)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Shared rule set whose ACC, ACCDecoder, ICC, PROC and SRC members give each type's
    ''' MaxStations, MinStations and StationModuleSize. The spinner setup and rounding read it. The
    ''' station list and the clamping in AddItems build fresh per-type rule objects instead.
    ''' </summary>
    Private mType_e As ControllerEmulation.IMMSControllerRules.ControllerRules = _
        New ControllerEmulation.IMMSControllerRules.ControllerRules()
    ''' <summary>
    ''' Controller address written into the controller record. A value of 0 means none chosen yet,
    ''' which makes AddItems fall back to the address combo's selection.
    ''' </summary>
    Private mAddress As Int32
    ''' <summary>
    ''' Set only by CustomizeControls_SiteACC and never cleared. While it is False,
    ''' chkDecoder_CheckedChanged ignores the checkbox.
    ''' </summary>
    Private mAddr As Boolean
    ''' <summary>
    ''' Controller type used for the station list and for the record built on AddItems'
    ''' second-dialog path. Only the ControllerT property sets it, so it must be assigned before
    ''' Load for the station list to reflect it.
    ''' </summary>
    Private mControllerT As IMMSEnums.ControllerType_e
    ''' <summary>
    ''' Exposed through NumberStationAdd; nothing else in this class reads or writes it.
    ''' </summary>
    Private mNumStAdd As Boolean
#Region " Public Properties"


    Public Property NumberStationAdd() As Boolean
        Get
            Return mNumStAdd
        End Get
        Set(ByVal Value As Boolean)
            mNumStAdd = Value
        End Set
    End Property

    Public Property ControllerT() As IMMSEnums.ControllerType_e
        Get
            Return mControllerT
        End Get
        Set(ByVal Value As IMMSEnums.ControllerType_e)
            mControllerT = Value
        End Set
    End Property


    ''' <summary>
    ''' Starts True, so closing the form any way other than OK reports a cancel; btnOK_Click clears
    ''' it. cboAddresses_Validating only complains about an empty address once it is False.
    ''' </summary>
    Private mCancelled As Boolean = True
    Public Property Cancelled() As Boolean
        Get
            Return mCancelled
        End Get
        Set(ByVal Value As Boolean)
            mCancelled = Value
        End Set
    End Property

    Public Property Site() As CoreFramework.SiteBase
        Get
            Return Me.mSite
        End Get
        Set(ByVal Value As CoreFramework.SiteBase)
            Me.mSite = Value

        End Set
    End Property

    ''' <summary>
    ''' Setting Controller does not change Site; the constructor assigns Site from the controller
    ''' separately.
    ''' </summary>
    Public Property Controller() As CoreFramework.ControllerBase
        Get
            Return Me.mController
        End Get
        Set(ByVal Value As CoreFramework.ControllerBase)
            Me.mController = Value
            If Not (Value Is Nothing) Then
                Select Case Value.ControllerType
                    Case IMMSEnums.ControllerType_e.SRC
                    Case IMMSEnums.ControllerType_e.ACC

                    Case IMMSEnums.ControllerType_e.ACCDecoder

                    Case IMMSEnums.ControllerType_e.ICC

                End Select
            End If

        End Set
    End Property

#End Region

#Region " Private Methods"
    ''' <summary>
    ''' Fills the stations combo from a type's maximum down to its minimum in steps of one module,
    ''' using ControllerT to choose the rules. For example, a maximum of 48, a minimum of 12 and a
    ''' module size of 12 give 48, 36, 24, 12. A maximum below the minimum gives an empty list, and
    ''' the loop needs a positive module size to end. ACCDecoder, SRRCommander and any unlisted type
    ''' leave the combo empty.
    ''' </summary>
    Private Sub CustomizeControls_Controller()
        Try
            Dim maxStations As Integer
            Dim minStations As Integer
            Me.cboStationsToAdd.Items.Clear()

            Select Case Me.ControllerT
                Case IMMSEnums.ControllerType_e.ICC
                    Dim t As ControllerEmulation.IMMSControllerRules.ICCRules = New ControllerEmulation.IMMSControllerRules.ICCRules()
                    maxStations = t.MaxStations
                    minStations = t.MinStations
                    Dim i As Integer
                    ' The negative step lists the largest count first, and the site setups
                    ' preselect that first entry.
                    For i = maxStations To minStations Step -t.StationModuleSize
                        Me.cboStationsToAdd.Items.Add(i)
                    Next
                Case IMMSEnums.ControllerType_e.PROC

                    '    if we have a mix of types in the system then this will be wrong 
                    '   we need to send to this fcn the type of controller it needs to work on
                    Dim t As ControllerEmulation.IMMSControllerRules.PROCRules = New ControllerEmulation.IMMSControllerRules.PROCRules()


                    maxStations = t.MaxStations
                    minStations = t.MinStations
                    Dim i As Integer
                    For i = maxStations To minStations Step -t.StationModuleSize
                        Me.cboStationsToAdd.Items.Add(i)
                    Next
                    '    'add a whole module at a time only


                Case IMMSEnums.ControllerType_e.ACCDecoder

                Case IMMSEnums.ControllerType_e.SRC

                    '    if we have a mix of types in the system then this will be wrong 
                    '   we need to send to this fcn the type of controller it needs to work on
                    Dim t As ControllerEmulation.IMMSControllerRules.SRCRules = _
                                    New ControllerEmulation.IMMSControllerRules.SRCRules()


                    maxStations = t.MaxStations
                    minStations = t.MinStations
                    Dim i As Integer
                    For i = maxStations To minStations Step -t.StationModuleSize
                        Me.cboStationsToAdd.Items.Add(i)
                    Next
                    '    'add a whole module at a time only

                Case IMMSEnums.ControllerType_e.ACC
                    Dim t As ControllerEmulation.IMMSControllerRules.ACCRules = New ControllerEmulation.IMMSControllerRules.ACCRules()
                    maxStations = t.MaxStations
                    minStations = t.MinStations
                    Dim i As Integer
                    For i = maxStations To minStations Step -t.StationModuleSize
                        Me.cboStationsToAdd.Items.Add(i)
                    Next

                Case IMMSEnums.ControllerType_e.SRRCommander
            End Select

        Catch ex As Exception
            mExcH.HandleException(ex, True)
        End Try
    End Sub
    ''' <summary>
    ''' Sets up the controller choices for a conventional site. The decoder checkbox is hidden, and
    ''' only ICC, PROC and SRC are offered, each entry being a ControllerTypeWrapper's text. That
    ''' text must equal the translated names that SetSelectedControllerType, udStationCount_Validate
    ''' and AddItems compare against, or no type is recognised.
    ''' </summary>
    Private Sub CustomizeControls_ConvSite()
        Try
            Me.chkDecoder.Visible = False

            Me.cboControllerType.Items.Clear()

            Dim listControllerTypes As IMMSEnums.ControllerType_e() = _
                                Nothing


            'SRR Stuff not supported at all in IMMS 2000


            Dim t As IMMSEnums.ControllerType_e() = {IMMSEnums.ControllerType_e.ICC, IMMSEnums.ControllerType_e.PROC, _
                                                        IMMSEnums.ControllerType_e.SRC}
            listControllerTypes = t
            Me.cboControllerType.DisplayMember = "DisplayMember"
            Me.cboControllerType.ValueMember = I18n.GetString("FRMA_VALUE_859")
            For Each itm As IMMSEnums.ControllerType_e In listControllerTypes

                Dim lVar As CoreFramework.ControllerTypeWrapper = _
                        New CoreFramework.ControllerTypeWrapper(itm)

                Me.cboControllerType.Items.Add(lVar.ToString)


            Next


            ' In both branches, selecting index 0 comes after the module-count call. Because the
            ' combo was just cleared, this changes the index and raises
            ' cboControllerType_SelectedIndexChanged. That applies SetDefaultControllerType for
            ' the first entry, replacing any range the module-count call set from the controller.
            ' With no controller, the module-count call returns at once.
            If Me.Controller Is Nothing Then
                Me.CustomizeControls_Controller()
                Me.SetDefaultControllerModuleCount(Me.Controller)
                Me.cboControllerType.SelectedIndex = 0
                ' The stations list can be empty, for example when ControllerT names a type
                ' without a station-list branch, so the selection is guarded.
                If Me.cboStationsToAdd.Items.Count > 0 Then
                    Me.cboStationsToAdd.SelectedIndex = 0
                End If
            Else
                Me.SetDefaultControllerModuleCount(Me.Controller)
                Me.cboControllerType.SelectedIndex = 0
            End If
        Catch ex As Exception
            mExcH.HandleException(ex, True)
        End Try
    End Sub
    ''' <summary>
    ''' Gives the spinner the range, step and starting value for a controller type. Value is set
    ''' last so it is checked against the new limits; NumericUpDown throws when Value lies outside
    ''' Minimum to Maximum, and the handler reports that. Each Value assignment can raise
    ''' ValueChanged, which rounds the value to whole modules and writes station data. SRRCommander
    ''' and other types leave the spinner as it was.
    ''' </summary>
    Private Sub SetDefaultControllerType(ByVal ct As IMMSEnums.ControllerType_e)
        Try

            Select Case ct
                Case IMMSEnums.ControllerType_e.ACC
                    Me.udStationCount.Maximum = CType(Me.mType_e.ACC.MaxStations, Decimal)
                    Me.udStationCount.Minimum = CType(Me.mType_e.ACC.MinStations, Decimal)
                    Me.udStationCount.Increment = CType(Me.mType_e.ACC.StationModuleSize, Decimal)
                    ' ACC starts at a fixed 12 stations rather than at the rules' minimum, so 12
                    ' has to lie inside the ACC range.
                    Me.udStationCount.Value = CType(12, Decimal)


                Case IMMSEnums.ControllerType_e.ACCDecoder

                    Me.udStationCount.Maximum = CType(Me.mType_e.ACCDecoder.MaxStations, Decimal)
                    Me.udStationCount.Minimum = CType(Me.mType_e.ACCDecoder.MinStations, Decimal)
                    ' Decoders step one station at a time and start at a fixed 99.
                    Me.udStationCount.Increment = CType(1, Decimal)
                    Me.udStationCount.Value = CType(99, Decimal)

                Case IMMSEnums.ControllerType_e.ICC

                    Me.udStationCount.Maximum = CType(Me.mType_e.ICC.MaxStations, Decimal)
                    Me.udStationCount.Minimum = CType(Me.mType_e.ICC.MinStations, Decimal)
                    ' For ICC the step is MinStations and the starting value is StationModuleSize,
                    ' the reverse of the pairing used for PROC and SRC. udStationCount_Validate
                    ' likewise rounds ICC to multiples of MinStations.
                    Me.udStationCount.Increment = CType(Me.mType_e.ICC.MinStations, Decimal)
                    Me.udStationCount.Value = CType(Me.mType_e.ICC.StationModuleSize, Decimal)


                Case IMMSEnums.ControllerType_e.PROC

                    Me.udStationCount.Maximum = CType(Me.mType_e.PROC.MaxStations, Decimal)
                    Me.udStationCount.Minimum = CType(Me.mType_e.PROC.MinStations, Decimal)
                    Me.udStationCount.Increment = CType(Me.mType_e.PROC.StationModuleSize, Decimal)
                    ' PROC and SRC both start at their minimum station count.
                    Me.udStationCount.Value = Me.mType_e.PROC.MinStations

                Case IMMSEnums.ControllerType_e.SRC
                    Me.udStationCount.Maximum = CType(Me.mType_e.SRC.MaxStations, Decimal)
                    Me.udStationCount.Minimum = CType(Me.mType_e.SRC.MinStations, Decimal)
                    Me.udStationCount.Increment = CType(Me.mType_e.SRC.StationModuleSize, Decimal)
                    Me.udStationCount.Value = CType(Me.mType_e.SRC.MinStations, Decimal)


                Case IMMSEnums.ControllerType_e.SRRCommander

            End Select

        Catch ex As Exception
            mExcH.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Sets the spinner from an existing controller's kind rather than from the type combo. Only
    ''' the Nothing test uses the argument; the rest reads Me.Controller, which is what each caller
    ''' here passes. A decoder ACC gets the decoder range, another ACC gets the ACC range starting
    ''' at 12, and a BController gets the range of its ControllerType. A controller of neither class
    ''' leaves the spinner untouched.
    ''' </summary>
    Private Sub SetDefaultControllerModuleCount(ByVal e As CoreFramework.ControllerBase)
        Dim maxModules As Integer
        Dim increment As Integer
        Dim minModules As Integer

        Try

            If e Is Nothing Then
                Exit Sub
            End If

            If TypeOf e Is CoreFramework.ACCController Then
                If CType(Me.Controller, CoreFramework.ACCController).IsDecoder() Then
                    Me.udStationCount.Maximum = CType(Me.mType_e.ACCDecoder.MaxStations, Decimal)
                    Me.udStationCount.Minimum = CType(Me.mType_e.ACCDecoder.MinStations, Decimal)
                    Me.udStationCount.Value = CType(99, Decimal)
                    Me.udStationCount.Increment = CType(1, Decimal)
                Else
                    Me.udStationCount.Maximum = CType(Me.mType_e.ACC.MaxStations, Decimal)
                    Me.udStationCount.Minimum = CType(Me.mType_e.ACC.MinStations, Decimal)
                    Me.udStationCount.Value = CType(12, Decimal)
                    Me.udStationCount.Increment = CType(Me.mType_e.ACC.StationModuleSize, Decimal)
                End If

            ElseIf TypeOf Me.Controller Is CoreFramework.BController Then
                ' A BController whose type is not ICC, PROC or SRC leaves all three locals at 0,
                ' giving a spinner fixed at 0 with a step of 0.
                Select Case Me.Controller.ControllerType
                    Case IMMSEnums.ControllerType_e.ICC

                        maxModules = Me.mType_e.ICC.MaxStations
                        minModules = Me.mType_e.ICC.MinStations
                        increment = Me.mType_e.ICC.MinStations


                    Case IMMSEnums.ControllerType_e.PROC
                        maxModules = Me.mType_e.PROC.MaxStations
                        minModules = Me.mType_e.PROC.MinStations
                        increment = Me.mType_e.PROC.StationModuleSize

                    Case IMMSEnums.ControllerType_e.SRC
                        maxModules = Me.mType_e.SRC.MaxStations
                        minModules = Me.mType_e.SRC.MinStations
                        increment = Me.mType_e.SRC.StationModuleSize

                End Select

                ' Every BController type starts at its minimum here, including ICC, which
                ' SetDefaultControllerType starts at StationModuleSize instead.
                Me.udStationCount.Maximum = CType(maxModules, Decimal)
                Me.udStationCount.Minimum = CType(minModules, Decimal)
                Me.udStationCount.Value = CType(minModules, Decimal)
                Me.udStationCount.Increment = CType(increment, Decimal)

            End If

        Catch ex As Exception
            mExcH.HandleException(ex, True)
        End Try

    End Sub

    ''' <summary>
    ''' Sets up an ACC site. It shows the address combo and decoder checkbox that CustomizeControls
    ''' hid, and offers ACC at index 0 and ACCDecoder at index 1; chkDecoder_CheckedChanged relies
    ''' on that order. Setting mAddr lets the checkbox drive the type combo from then on. Selecting
    ''' index 0 at the end applies the ACC defaults (range, step and a value of 12) through the
    ''' type-change handler.
    ''' </summary>
    Private Sub CustomizeControls_SiteACC()
        Try
            mAddr = True
            Me.cboAddresses.Visible = True
            Me.lblAddress.Visible = True
            Me.chkDecoder.Visible = True
            Me.cboControllerType.Items.Clear()


            Dim t As IMMSEnums.ControllerType_e() = {IMMSEnums.ControllerType_e.ACC, IMMSEnums.ControllerType_e.ACCDecoder}

            Me.cboControllerType.DisplayMember = "DisplayMember"
            Me.cboControllerType.ValueMember = I18n.GetString("FRMA_VALUE_859")
            For Each itm As IMMSEnums.ControllerType_e In t

                Dim lVar As CoreFramework.ControllerTypeWrapper = _
                        New CoreFramework.ControllerTypeWrapper(itm)

                Me.cboControllerType.Items.Add(lVar.ToString)

            Next

            If Me.Controller Is Nothing Then

                Me.CustomizeControls_Controller()
                Me.SetDefaultControllerModuleCount(Me.Controller)
                Me.cboControllerType.SelectedIndex = 0
                If Me.cboStationsToAdd.Items.Count > 0 Then
                    Me.cboStationsToAdd.SelectedIndex = 0
                End If
            Else
                Me.SetDefaultControllerModuleCount(Me.Controller)
                If Not Me.Site Is Nothing Then
                    Dim str As String
                    str = App.Irrigation.CommandHandlers.GetControllerCountText(Me.Site)
                End If

                Me.cboControllerType.SelectedIndex = 0

            End If
        Catch ex As Exception
            mExcH.HandleException(ex, True)
        End Try
    End Sub
    ''' <summary>
    ''' Fills the stations combo for the node's existing controller through IMMSTools. With no
    ''' controller it leaves the combo as it is. CustomizeControls, its only caller here, does not
    ''' read the result.
    ''' </summary>
    Private Function PopulateStationCountCombo(ByVal type_e As IMMSEnums.ControllerType_e) As Boolean

        Try
            If (Me.Controller Is Nothing) Then
                Return False
            End If

            IMMSTools.PopulateControllerStationCountCombo(Me.cboStationsToAdd, Me.Controller)


        Catch ex As Exception
            mExcH.HandleException(ex, True)
        End Try


    End Function
    ''' <summary>
    ''' Builds the lists for the selected node. It first hides the address controls, then picks a
    ''' setup by the class of the node's item. Site nodes go straight to the matching site setup.
    ''' Controller nodes go to their family's site setup when adding a controller, or to the station
    ''' list when adding stations. An IMMSSystem node, a site add under a controller, or a node
    ''' without an item leaves the lists empty. AddType is read from the property, and Load passes
    ''' that same value as the argument.
    ''' </summary>
    Public Sub CustomizeControls(ByVal addTyp As IMMSEnums.IMMSAddType)
        'based on the passed controller only 
        Try


            'check the type of selected object
            'if site - build the list of controllers available
            'for the object and not give any choice other than Add to controller
            'on the site
            'if controller build the list of stations available for the controller
            'and give no choice other than Add Stations

            'if we are loading a controller or stations we display site controllers or 
            'stations available
            Me.cboAddresses.Visible = False
            Me.lblAddress.Visible = False

            If Not Me.mCommanderTN Is Nothing _
                    AndAlso Not Me.mCommanderTN.IMMSItem Is Nothing Then

                If TypeOf Me.mCommanderTN.IMMSItem Is CoreFramework.IMMSSystem Then

                ElseIf TypeOf Me.mCommanderTN.IMMSItem Is CoreFramework.SiteConventional Then
                    Me.CustomizeControls_ConvSite()
                ElseIf TypeOf Me.mCommanderTN.IMMSItem Is CoreFramework.SiteACC Then
                    Me.CustomizeControls_SiteACC()

                ElseIf TypeOf Me.mCommanderTN.IMMSItem Is CoreFramework.BController Then
                    Select Case Me.AddType
                        Case IMMSEnums.IMMSAddType.Site
                        Case IMMSEnums.IMMSAddType.Controller
                            Me.CustomizeControls_ConvSite()

                        Case IMMSEnums.IMMSAddType.Station
                            Me.PopulateStationCountCombo(CType(Me.mCommanderTN.IMMSItem, CoreFramework.BController).ControllerType)
                    End Select


                ElseIf TypeOf Me.mCommanderTN.IMMSItem Is CoreFramework.ACCController Then
                    Select Case Me.AddType
                        Case IMMSEnums.IMMSAddType.Site
                        Case IMMSEnums.IMMSAddType.Controller
                            Me.CustomizeControls_SiteACC()
                        Case IMMSEnums.IMMSAddType.Station
                            Me.PopulateStationCountCombo(CType(Me.mCommanderTN.IMMSItem, CoreFramework.ACCController).ControllerType)
                    End Select

                End If
            End If
        Catch ex As Exception
            mExcH.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Shows only the group box for AddType and moves it to the site box's position, so each mode
    ''' appears in the same place. The title chosen here replaces the one from SetTranslation. Any
    ''' other AddType leaves visibility as the designer set it.
    ''' </summary>
    Private Sub SetFormButtonLayout()
        Try

            Select Case Me.AddType
                Case IMMSEnums.IMMSAddType.Site
                    Me.grpBoxAddSite.Visible = True

                    Me.grpBoxAddController.Visible = False
                    Me.grpBoxAddStations.Visible = False
                    Me.Text = I18n.GetString("FRMA_ADDSITE_860")

                Case IMMSEnums.IMMSAddType.Controller
                    Me.grpBoxAddController.Visible = True
                    Me.grpBoxAddController.Location = grpBoxAddSite.Location
                    Me.grpBoxAddSite.Visible = False
                    Me.grpBoxAddStations.Visible = False
                    Me.Text = I18n.GetString("FRMA_ADDCONT_861")

                Case IMMSEnums.IMMSAddType.Station
                    Me.grpBoxAddStations.Visible = True
                    Me.grpBoxAddStations.Location = grpBoxAddSite.Location
                    Me.grpBoxAddController.Visible = False
                    Me.grpBoxAddSite.Visible = False
                    Me.Text = I18n.GetString("FRMA_ADDSTAT_862")

            End Select
        Catch ex As Exception
            mExcH.HandleException(ex, True)
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Read by Load to pick the layout and lists, and by AddItems to pick which record to build.
    ''' </summary>
    Public Property AddType() As IMMSEnums.IMMSAddType
        Get
            Return mAddType
        End Get
        Set(ByVal Value As IMMSEnums.IMMSAddType)
            mAddType = Value
        End Set
    End Property

    ''' <summary>
    ''' Written by callers or through AddItems' addr argument. The second-dialog path in AddItems
    ''' reads it when building its controller record.
    ''' </summary>
    Public Property ControllerAddress() As Int32
        Get
            Return mAddress
        End Get
        Set(ByVal Value As Int32)
            mAddress = Value
        End Set
    End Property

    ''' <summary>
    ''' Callers read this after the dialog closes. Which of its members are filled depends on
    ''' AddType and on which handlers ran.
    ''' </summary>
    Public Property AddData() As CoreFramework.IMMSAddData
        Get
            Return mAddData
        End Get
        Set(ByVal Value As CoreFramework.IMMSAddData)
            mAddData = Value
        End Set
    End Property

    ''' <summary>
    ''' Marks Delete and Backspace as handled in the spinner's key-down event. Both branches have
    ''' the same effect; the Exit Sub only skips the end of the If.
    ''' </summary>
    Private Sub UlnPrevention(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles udStationCount.KeyDown
        Try
            If e.KeyCode = Keys.Delete Then
                e.Handled = True
                Exit Sub
            ElseIf e.KeyCode = Keys.Back Then
                e.Handled = True

            End If
        Catch ex As Exception
            mExcH.HandleException(ex, True)
        End Try
    End Sub
    ''' <summary>
    ''' Overloads the key-down handler by event-argument type. It rejects character codes 46 and 8,
    ''' the period and backspace characters in ASCII, so no decimal point can be typed into the
    ''' spinner.
    ''' </summary>
    Private Sub UlnPrevention(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles udStationCount.KeyPress
        Try
            If Asc(e.KeyChar) = 46 Then
                e.Handled = True
            ElseIf Asc(e.KeyChar) = 8 Then
                e.Handled = True
            End If
        Catch ex As Exception
            mExcH.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Node the dialog was opened for. Only the constructor sets it, and CustomizeControls reads
    ''' it.
    ''' </summary>
    Private mCommanderTN As CoreFramework.CommanderTreenode


    ''' <summary>
    ''' Shows the right group box and title, then fills the lists for the node, then fixes the size
    ''' at 400 by 186 pixels.
    ''' </summary>
    Private Sub frmAdd_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Try
            Me.SetFormButtonLayout()
            Me.CustomizeControls(Me.AddType)

            'Now restore the form size (FYI - changes after customization).
            Me.Size = New Drawing.Size(400, 186)

        Catch ex As Exception
            mExcH.HandleException(ex, True)
        End Try
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Try
            Me.Cancelled = True
            CloseForm()
        Catch ex As Exception
            mExcH.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Matches Close's parameterless signature so that Close can be queued through BeginInvoke.
    ''' </summary>
    Private Delegate Sub CloseHandler()

    ''' <summary>
    ''' Posts Close to the form's message queue instead of calling it directly, so the form closes
    ''' after the current click handler returns. BeginInvoke needs the form's window handle to
    ''' exist.
    ''' </summary>
    Private Sub CloseForm()
        Try
            Me.BeginInvoke(New CloseHandler(AddressOf Me.Close))

        Catch ex As Exception
            mExcH.HandleException(ex, True)
        End Try
    End Sub
    ''' <summary>
    ''' AddItems catches its own exceptions, so Cancelled is cleared and the form closes even when
    ''' building the record failed.
    ''' </summary>
    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Try
            Me.AddItems(True, "", 0)
            Me.Cancelled = False
            Me.CloseForm()
        Catch ex As Exception
            mExcH.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Builds the record for AddType into AddData. With UseComboxSelectedItem True it reads the
    ''' controls as they stand. With False, on the controller path, it shows this form again as a
    ''' station picker and builds the controller from that choice, strName and ControllerT. A
    ''' non-zero addr overrides ControllerAddress first; 0 keeps the current address.
    ''' </summary>
    Public Sub AddItems(Optional ByVal UseComboxSelectedItem As Boolean = True, Optional ByVal strName As String = "", Optional ByVal addr As Int32 = 0)
        Try
            Dim sType As IMMSEnums.ControllerType_e

            ' Puts OK directly left of Cancel and shows Cancel; the controller branches below hide
            ' Cancel again.
            Me.btnOK.Location = New Point(Me.btnCancel.Location.X - Me.btnOK.Width, Me.btnCancel.Location.Y)
            Me.btnCancel.Visible = True
            If addr <> 0 Then
                Me.ControllerAddress = addr
            End If



            Select Case Me.AddType


                Case IMMSEnums.IMMSAddType.Site
                    ' If neither option is checked, siteType keeps its default enum value.
                    Dim siteType As IMMSEnums.SiteType_e
                    If Me.optACCSite.Checked Then
                        siteType = IMMSEnums.SiteType_e.ACC
                    ElseIf Me.optConventionalSite.Checked Then
                        siteType = IMMSEnums.SiteType_e.Conventional
                    End If
                    ' The site record carries only the site type.
                    Me.mAddData.SiteData = New IMMSStructures.SiteData_Add(siteType)
                Case IMMSEnums.IMMSAddType.Controller


                    If UseComboxSelectedItem Then
                        Me.btnCancel.Visible = False
                        ' With no type selected, nothing is written to ControllerData.
                        If Not Me.cboControllerType.SelectedItem Is Nothing Then
                            ' Maps the selected text back to a type by comparing it with each
                            ' translated name. Text that matches none leaves sType at its default
                            ' value.
                            If I18n.GetString("CTLC_ACC_2132") = Me.cboControllerType.SelectedItem Then
                                sType = IMMSEnums.ControllerType_e.ACC

                            ElseIf I18n.GetString("CTLC_ACCDECO_1343") = Me.cboControllerType.SelectedItem Then
                                sType = IMMSEnums.ControllerType_e.ACCDecoder

                            ElseIf I18n.GetString("CTLC_ICC_1344") = Me.cboControllerType.SelectedItem Then
                                sType = IMMSEnums.ControllerType_e.ICC

                            ElseIf I18n.GetString("IMMS_NOCONTR_2133") = Me.cboControllerType.SelectedItem Then
                                sType = IMMSEnums.ControllerType_e.None
                            ElseIf I18n.GetString("IMMS_OTHERCO_2134") = Me.cboControllerType.SelectedItem Then
                                sType = IMMSEnums.ControllerType_e.Other

                            ElseIf I18n.GetString("CTLC_PROC_1345") = Me.cboControllerType.SelectedItem Then
                                sType = IMMSEnums.ControllerType_e.PROC
                            ElseIf I18n.GetString("CTLC_SRC_1346") = Me.cboControllerType.SelectedItem Then
                                sType = IMMSEnums.ControllerType_e.SRC

                            ElseIf I18n.GetString("IMMS_SRRCOMM_2135") = Me.cboControllerType.SelectedItem Then
                                sType = IMMSEnums.ControllerType_e.SRRCommander

                            End If

                            ' A checked decoder box takes precedence over the combo, so an ACC
                            ' entry with the box ticked is recorded as ACCDecoder.
                            If Me.chkDecoder.Checked Then
                                sType = IMMSEnums.ControllerType_e.ACCDecoder
                            End If

                            Dim nmae As String = ""


                            ' The controller's name is the site's controller-count text from the
                            ' command handlers, computed from Site.
                            nmae = App.Irrigation.CommandHandlers.GetControllerCountText(Me.Site)

                            ' An address of 0 means none has been recorded yet, so the current
                            ' combo selection is used. Val reads it as a number, and an empty
                            ' selection leaves 0.
                            If Me.mAddress = 0 Then
                                If Me.cboAddresses.SelectedIndex <> -1 AndAlso Not Me.cboAddresses.SelectedItem Is Nothing Then
                                    Me.mAddress = CType(Val(Me.cboAddresses.SelectedItem), Int32)
                                End If
                            End If
                            ' Converting the Decimal spinner value to Int32 rounds it to the
                            ' nearest integer.
                            Dim stnCount As Int32 = CType(Me.udStationCount.Value, Int32)

                            'now eliminate extra stations or controllers 
                            'from being added
                            Select Case sType
                                Case IMMSEnums.ControllerType_e.ACC
                                    Dim cRule As ControllerEmulation.IMMSControllerRules.ACCRules = New ControllerEmulation.IMMSControllerRules.ACCRules()
                                    If stnCount > cRule.MaxStations Then
                                        stnCount = cRule.MaxStations
                                    ElseIf stnCount < cRule.MinStations Then
                                        stnCount = cRule.MinStations
                                    End If
                                Case IMMSEnums.ControllerType_e.ACCDecoder
                                    Dim cRule As ControllerEmulation.IMMSControllerRules.ACCDecoderRules = New ControllerEmulation.IMMSControllerRules.ACCDecoderRules()
                                    If stnCount > cRule.MaxStations Then
                                        stnCount = cRule.MaxStations
                                    ElseIf stnCount < cRule.MinStations Then
                                        stnCount = cRule.MinStations
                                    End If

                                Case IMMSEnums.ControllerType_e.SRC
                                    Dim cRule As ControllerEmulation.IMMSControllerRules.SRCRules = New ControllerEmulation.IMMSControllerRules.SRCRules()
                                    If stnCount > cRule.MaxStations Then
                                        stnCount = cRule.MaxStations
                                    ElseIf stnCount < cRule.MinStations Then
                                        stnCount = cRule.MinStations
                                    End If
                                Case IMMSEnums.ControllerType_e.PROC
                                    Dim cRule As ControllerEmulation.IMMSControllerRules.PROCRules = New ControllerEmulation.IMMSControllerRules.PROCRules()
                                    If stnCount > cRule.MaxStations Then
                                        stnCount = cRule.MaxStations
                                    ElseIf stnCount < cRule.MinStations Then
                                        stnCount = cRule.MinStations
                                    End If

                                Case IMMSEnums.ControllerType_e.ICC
                                    Dim cRule As ControllerEmulation.IMMSControllerRules.ICCRules = New ControllerEmulation.IMMSControllerRules.ICCRules()
                                    If stnCount > cRule.MaxStations Then
                                        stnCount = cRule.MaxStations
                                    ElseIf stnCount < cRule.MinStations Then
                                        stnCount = cRule.MinStations
                                    End If
                            End Select
                            'handles the addition of stations or controllers to a size thats over what is allowable. 

                            Me.mAddData.ControllerData = New IMMSStructures.ControllerData_Add(sType, stnCount, _
                                                                                                     nmae, Me.mAddress)
                        End If
                    Else
                        ' Second-dialog path: OK takes Cancel's place and Cancel is hidden, so the
                        ' user can only confirm. AddType switches to Station and the form is shown
                        ' modally, which requires that it is not already visible. Pressing OK in
                        ' that dialog runs AddItems again on the Station branch.
                        Me.btnOK.Location = Me.btnCancel.Location
                        Me.btnCancel.Visible = False
                        Me.mAddType = IMMSEnums.IMMSAddType.Station
                        Me.ShowDialog()
                        ' If no station count was picked, the method returns here with AddType
                        ' still set to Station and ControllerData untouched.
                        If Me.cboStationsToAdd.SelectedItem Is Nothing Then
                            Exit Sub
                        End If


                        ' The Object item converts to Int16 by late binding; AddType is then put
                        ' back to Controller before the record is built.
                        Dim tmp As Int16 = Me.cboStationsToAdd.SelectedItem
                        Me.mAddType = IMMSEnums.IMMSAddType.Controller

                        Dim iotmp As Int32 = tmp
                        'now eliminate extra stations or controllers 
                        'from being added
                        Select Case sType
                            Case IMMSEnums.ControllerType_e.ACC
                                Dim cRule As ControllerEmulation.IMMSControllerRules.ACCRules = New ControllerEmulation.IMMSControllerRules.ACCRules()
                                If iotmp > cRule.MaxStations Then
                                    iotmp = cRule.MaxStations
                                ElseIf iotmp < cRule.MinStations Then
                                    iotmp = cRule.MinStations
                                End If
                            Case IMMSEnums.ControllerType_e.ACCDecoder
                                Dim cRule As ControllerEmulation.IMMSControllerRules.ACCDecoderRules = New ControllerEmulation.IMMSControllerRules.ACCDecoderRules()
                                If iotmp > cRule.MaxStations Then
                                    iotmp = cRule.MaxStations
                                ElseIf iotmp < cRule.MinStations Then
                                    iotmp = cRule.MinStations
                                End If

                            Case IMMSEnums.ControllerType_e.SRC
                                Dim cRule As ControllerEmulation.IMMSControllerRules.SRCRules = New ControllerEmulation.IMMSControllerRules.SRCRules()
                                If iotmp > cRule.MaxStations Then
                                    iotmp = cRule.MaxStations
                                ElseIf iotmp < cRule.MinStations Then
                                    iotmp = cRule.MinStations
                                End If
                            Case IMMSEnums.ControllerType_e.PROC
                                Dim cRule As ControllerEmulation.IMMSControllerRules.PROCRules = New ControllerEmulation.IMMSControllerRules.PROCRules()
                                If iotmp > cRule.MaxStations Then
                                    iotmp = cRule.MaxStations
                                ElseIf iotmp < cRule.MinStations Then
                                    iotmp = cRule.MinStations
                                End If

                            Case IMMSEnums.ControllerType_e.ICC
                                Dim cRule As ControllerEmulation.IMMSControllerRules.ICCRules = New ControllerEmulation.IMMSControllerRules.ICCRules()
                                If iotmp > cRule.MaxStations Then
                                    iotmp = cRule.MaxStations
                                ElseIf iotmp < cRule.MinStations Then
                                    iotmp = cRule.MinStations
                                End If


                        End Select
                        'handles the addition of stations or controllers to a size thats over what is allowable. 

                        Me.mAddData.ControllerData = New IMMSStructures.ControllerData_Add(Me.mControllerT, CType(iotmp, Int16), strName, Me.ControllerAddress)
                    End If

                ' Adding stations records the selected list entry. With nothing selected,
                ' StationData keeps whatever the station handlers last wrote.
                Case IMMSEnums.IMMSAddType.Station
                    If Not Me.cboStationsToAdd.SelectedItem Is Nothing Then
                        Dim count As Int16 = CType(Me.cboStationsToAdd.SelectedItem, Int16)
                        Me.mAddData.StationData = New IMMSStructures.StationData_Add(count)
                    End If
            End Select
        Catch ex As Exception
            mExcH.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Keeps StationData in step with the stations list: a numeric selection becomes a station
    ''' record, and anything else clears it. The count is parsed from the combo's Text, and any
    ''' error is swallowed.
    ''' </summary>
    Private Sub cboStationsToAdd_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboStationsToAdd.SelectedIndexChanged
        Try

            If Not Me.cboStationsToAdd.SelectedItem Is Nothing AndAlso IsNumeric(Me.cboStationsToAdd.SelectedItem) Then
                Dim count As Int16 = CType(Me.cboStationsToAdd.Text, Int16)

                Me.AddData.StationData = New IMMSStructures.StationData_Add(count)
            Else
                mAddData.StationData = Nothing
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' The local ct stays at its default because SetSelectedControllerType recomputes it from the
    ''' combo text when sel is True.
    ''' </summary>
    Private Sub cboControllerType_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboControllerType.SelectedIndexChanged
        Try
            Dim ct As IMMSEnums.ControllerType_e
            Me.SetSelectedControllerType(ct, True)
        Catch ex As Exception
            mExcH.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Applies the spinner defaults for a controller type. With sel True, the type comes from the
    ''' combo's selected text, and ct's incoming value survives only if that text matches no known
    ''' name. With sel False, the caller's ct is used as given. Only ACC, ACCDecoder, ICC, PROC and
    ''' SRC change anything.
    ''' </summary>
    Public Sub SetSelectedControllerType( _
                        ByVal ct As IMMSEnums.ControllerType_e, Optional ByVal sel As Boolean = True)
        Try
            'get the size fromt he type
            'populate stations
            If sel Then

                If Not Me.cboControllerType.SelectedItem Is Nothing Then

                    If I18n.GetString("CTLC_ACC_2132") = Me.cboControllerType.SelectedItem Then
                        ct = IMMSEnums.ControllerType_e.ACC

                    ElseIf I18n.GetString("CTLC_ACCDECO_1343") = Me.cboControllerType.SelectedItem Then
                        ct = IMMSEnums.ControllerType_e.ACCDecoder

                    ElseIf I18n.GetString("CTLC_ICC_1344") = Me.cboControllerType.SelectedItem Then
                        ct = IMMSEnums.ControllerType_e.ICC

                    ElseIf I18n.GetString("IMMS_NOCONTR_2133") = Me.cboControllerType.SelectedItem Then
                        ct = IMMSEnums.ControllerType_e.None
                    ElseIf I18n.GetString("IMMS_OTHERCO_2134") = Me.cboControllerType.SelectedItem Then
                        ct = IMMSEnums.ControllerType_e.Other

                    ElseIf I18n.GetString("CTLC_PROC_1345") = Me.cboControllerType.SelectedItem Then
                        ct = IMMSEnums.ControllerType_e.PROC
                    ElseIf I18n.GetString("CTLC_SRC_1346") = Me.cboControllerType.SelectedItem Then

                        ct = IMMSEnums.ControllerType_e.SRC

                    ElseIf I18n.GetString("IMMS_SRRCOMM_2135") = Me.cboControllerType.SelectedItem Then
                        ct = IMMSEnums.ControllerType_e.SRRCommander

                    End If

                    Select Case ct
                        Case IMMSEnums.ControllerType_e.ACC
                            Me.SetDefaultControllerType(IMMSEnums.ControllerType_e.ACC)
                            ' Brings the decoder checkbox in line with the selection. Its
                            ' CheckedChanged handler then selects the index already chosen (ACC at
                            ' 0, decoder at 1 on an ACC site), so no second type change follows.
                            Me.chkDecoder.Checked = False
                        Case IMMSEnums.ControllerType_e.ACCDecoder
                            Me.SetDefaultControllerType(IMMSEnums.ControllerType_e.ACCDecoder)
                            Me.chkDecoder.Checked = True
                        Case IMMSEnums.ControllerType_e.ICC
                            Me.SetDefaultControllerType(IMMSEnums.ControllerType_e.ICC)

                        Case IMMSEnums.ControllerType_e.PROC
                            Me.SetDefaultControllerType(IMMSEnums.ControllerType_e.PROC)

                        Case IMMSEnums.ControllerType_e.SRC
                            Me.SetDefaultControllerType(IMMSEnums.ControllerType_e.SRC)

                    End Select

                End If
            Else
                Select Case ct
                    Case IMMSEnums.ControllerType_e.ACC
                        Me.SetDefaultControllerType(IMMSEnums.ControllerType_e.ACC)

                    Case IMMSEnums.ControllerType_e.ACCDecoder
                        Me.SetDefaultControllerType(IMMSEnums.ControllerType_e.ACCDecoder)

                    Case IMMSEnums.ControllerType_e.ICC
                        Me.SetDefaultControllerType(IMMSEnums.ControllerType_e.ICC)

                    Case IMMSEnums.ControllerType_e.PROC
                        Me.SetDefaultControllerType(IMMSEnums.ControllerType_e.PROC)

                    Case IMMSEnums.ControllerType_e.SRC
                        Me.SetDefaultControllerType(IMMSEnums.ControllerType_e.SRC)

                End Select
            End If
        Catch ex As Exception
            mExcH.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Each spinner change is rounded by udStationCount_Validate and, when a type is selected,
    ''' stored as StationData. The rounding may set Value again and re-enter this handler. The
    ''' nested pass rounds an already rounded number to itself, so Value stops changing and the
    ''' nesting ends. Whatever the outcome, the first call clears mLoadSiteType.
    ''' </summary>
    Private Sub udStationCount_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles udStationCount.ValueChanged
        'this fcn does the following
        '1.) make sure that the value entered is within range of the selected Controller type                
        'find out why validate has to be called explicitly here
        Dim bval As Boolean = Me.udStationCount_Validate()
        If bval Then
            Me.mAddData.StationData = New IMMSStructures.StationData_Add(CType((Me.udStationCount.Value), Int16))
        End If
        Me.mLoadSiteType = False
    End Sub
    ''' <summary>
    ''' True only until the first spinner change. While it is True, udStationCount_Validate forces
    ''' an ACC selection to 12 stations.
    ''' </summary>
    Private mLoadSiteType As Boolean = True

    ''' <summary>
    ''' Rounds the spinner down to a whole number of modules for the selected type and returns True;
    ''' it returns False only when no type is selected. Integer division does the rounding: with a
    ''' module size of 12, a value of 30 gives 30 \ 12 = 2, and 2 * 12 = 24. ICC rounds to multiples
    ''' of MinStations, decoders are left alone, and unmatched text leaves sType at its default. The
    ''' divisors must be non-zero, and each assignment relies on the rounded value staying within
    ''' the spinner's range.
    ''' </summary>
    Private Function udStationCount_Validate() As Boolean

        If (Me.cboControllerType.Items.Count = 0 Or (Me.cboControllerType.SelectedItem Is Nothing)) Then
            Return False
        End If
        Dim sType As IMMSEnums.ControllerType_e
        If I18n.GetString("CTLC_ACC_2132") = Me.cboControllerType.SelectedItem Then
            sType = IMMSEnums.ControllerType_e.ACC

        ElseIf I18n.GetString("CTLC_ACCDECO_1343") = Me.cboControllerType.SelectedItem Then
            sType = IMMSEnums.ControllerType_e.ACCDecoder

        ElseIf I18n.GetString("CTLC_ICC_1344") = Me.cboControllerType.SelectedItem Then
            sType = IMMSEnums.ControllerType_e.ICC

        ElseIf I18n.GetString("IMMS_NOCONTR_2133") = Me.cboControllerType.SelectedItem Then
            sType = IMMSEnums.ControllerType_e.None
        ElseIf I18n.GetString("IMMS_OTHERCO_2134") = Me.cboControllerType.SelectedItem Then
            sType = IMMSEnums.ControllerType_e.Other

        ElseIf I18n.GetString("CTLC_PROC_1345") = Me.cboControllerType.SelectedItem Then
            sType = IMMSEnums.ControllerType_e.PROC
        ElseIf I18n.GetString("CTLC_SRC_1346") = Me.cboControllerType.SelectedItem Then

            sType = IMMSEnums.ControllerType_e.SRC

        ElseIf I18n.GetString("IMMS_SRRCOMM_2135") = Me.cboControllerType.SelectedItem Then
            sType = IMMSEnums.ControllerType_e.SRRCommander

        End If


        Select Case sType
            Case IMMSEnums.ControllerType_e.ACC
                Dim nmbrStas As Int32
                ' On the first change after loading, an ACC selection is set to 12 whatever the
                ' rounded value; later changes round ACC like PROC and SRC.
                If Me.mLoadSiteType Then
                    nmbrStas = ((CType(Me.udStationCount.Value, Int32) \ Me.mType_e.ACC.StationModuleSize) * Me.mType_e.ACC.StationModuleSize)
                    'text of the combobox is still empty when loading so we set it manually here
                    Me.udStationCount.Value = CType(12, Decimal)
                Else
                    nmbrStas = ((CType(Me.udStationCount.Value, Int32) \ Me.mType_e.ACC.StationModuleSize) * Me.mType_e.ACC.StationModuleSize)
                    Me.udStationCount.Value = CType(nmbrStas, Decimal)
                End If

            Case IMMSEnums.ControllerType_e.ACCDecoder
                'no need to do anything because we increment one stations at a time
            Case IMMSEnums.ControllerType_e.ICC
                Dim nmbrStas As Int32 = ((CType(Me.udStationCount.Value, Int32) \ Me.mType_e.ICC.MinStations) * Me.mType_e.ICC.MinStations)

                Me.udStationCount.Value = CType(nmbrStas, Decimal)
            Case IMMSEnums.ControllerType_e.PROC
                Dim nmbrStas As Int32 = ((CType(Me.udStationCount.Value, Int32) \ Me.mType_e.PROC.StationModuleSize) * Me.mType_e.PROC.StationModuleSize)
                Me.udStationCount.Value = CType(nmbrStas, Decimal)
            Case IMMSEnums.ControllerType_e.SRC
                Dim nmbrStas As Int32 = ((CType(Me.udStationCount.Value, Int32) \ Me.mType_e.SRC.StationModuleSize) * Me.mType_e.SRC.StationModuleSize)
                Me.udStationCount.Value = CType(nmbrStas, Decimal)
        End Select
        Return True
    End Function
    ''' <summary>
    ''' Cancelling keeps focus in the spinner. That happens only when no controller type is
    ''' selected, since validation otherwise returns True; validation may also adjust Value as a
    ''' side effect.
    ''' </summary>
    Private Sub udStationCount_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles udStationCount.Validating
        Try
            ' A hidden spinner is not the one the user is in (Mono validates it on a form's close).
            If Not Me.udStationCount.Visible Then Exit Sub
            If Not Me.udStationCount_Validate() Then
                e.Cancel = True
            End If
        Catch ex As Exception
            mExcH.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Returns False when another controller on the current controller's site already uses e's
    ''' address. Controllers at address 0, and the one with e's ControllerID, are skipped, so a
    ''' controller never conflicts with itself. With no current controller the answer is True, and
    ''' after a handled exception the Function returns its default, False.
    ''' </summary>
    Private Function FindAddress(ByVal e As CoreFramework.ControllerBase) As Boolean
        Try

            If Me.Controller Is Nothing Then
                Return True
            End If
            Dim contr As CoreFramework.ControllerBase
            For Each contr In Me.Controller.Site.SiteControllers
                If contr.ControllerAddress <> 0 Then
                    If e.ControllerID = contr.ControllerID Then
                        Continue For
                    End If
                    If contr.ControllerAddress = e.ControllerAddress Then
                        Return False
                    End If
                End If
            Next

            Return True
        Catch ex As Exception
            mExcH.HandleException(ex, True)
        End Try
    End Function

    ''' <summary>
    ''' Tests a proposed address against each controller on Site. Addresses of 0 are ignored, so 0
    ''' never conflicts. For example, with controllers at 3 and 0, an address of 3 gives False and 0
    ''' gives True. No site means True, and a handled exception returns the default, False.
    ''' </summary>
    Private Function CanAddController(ByVal e As Int32) As Boolean
        Try

            If Me.Site Is Nothing Then
                Return True
            End If
            Dim contr As CoreFramework.ControllerBase
            For Each contr In Me.Site.SiteControllers
                If contr.ControllerAddress <> 0 Then
                    If contr.ControllerAddress = e Then
                        Return False
                    End If
                End If
            Next

            Return True
        Catch ex As Exception
            mExcH.HandleException(ex, True)
        End Try
    End Function

    ''' <summary>
    ''' Lets the decoder checkbox switch the type combo on an ACC site: checked selects index 1 and
    ''' unchecked selects index 0. It does nothing until CustomizeControls_SiteACC has set mAddr, or
    ''' while fewer than two types are listed. The new index raises the type-change handler, which
    ''' resets the spinner.
    ''' </summary>
    Private Sub chkDecoder_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkDecoder.CheckedChanged
        Try
            Dim chk As CheckBox = CType(sender, CheckBox)
            If chk Is Nothing Then Exit Sub
            If Me.cboControllerType.Items.Count < 2 Then
                Exit Sub
            End If
            If Not Me.mAddr Then
                Exit Sub
            End If
            If chk.Checked Then
                Me.cboControllerType.SelectedIndex = 1
            Else
                Me.cboControllerType.SelectedIndex = 0
            End If
        Catch ex As Exception
            mExcH.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Tracks the chosen address only when the dialog was opened from a controller. Otherwise
    ''' mAddress is set by PopulateControllerAddressCombo, cboAddresses_Validating or AddItems.
    ''' </summary>
    Private Sub cboAddresses_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboAddresses.SelectedIndexChanged
        Try
            If (Not Me.Controller Is Nothing) AndAlso (Not Me.cboAddresses.SelectedItem Is Nothing) _
            AndAlso IsNumeric(Me.cboAddresses.SelectedItem) Then

                mAddress = CType(Me.cboAddresses.SelectedItem, Integer)
            End If
        Catch ex As Exception
            mExcH.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Checks typed address text when focus leaves the combo. Non-numeric text, or a number above
    ''' 999, shows a message, clears the text and refocuses the combo without cancelling the event.
    ''' A number already held by a site controller, per CanAddController, shows a message and resets
    ''' mAddress to 0, which makes AddItems fall back to the combo selection. Empty text warns only
    ''' once Cancelled is False.
    ''' </summary>
    Private Sub cboAddresses_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles cboAddresses.Validating
        Try
            ' A hidden combo is not the one the user is in (Mono validates it on a form's close).
            If Not Me.cboAddresses.Visible Then Exit Sub
            If Len(Me.cboAddresses.Text) > 0 Then
                If Not IsNumeric(Me.cboAddresses.Text) Then
                    MsgBox(I18n.GetString("FRMA_ENTERAN_863"), MsgBoxStyle.Information)
                    Me.cboAddresses.Text = ""
                    Me.cboAddresses.SelectedText = ""
                    Me.cboAddresses.Focus()
                    Exit Sub
                ElseIf IsNumeric(Me.cboAddresses.Text) Then
                    ' The limit of 999 matches the highest address that
                    ' PopulateControllerAddressCombo lists.
                    If CType(Me.cboAddresses.Text, Int32) > 999 Then
                        MsgBox(I18n.GetString("FRMA_PLEASEE_864"), MsgBoxStyle.Information)
                        Me.cboAddresses.Text = ""
                        Me.cboAddresses.SelectedText = ""
                        Me.cboAddresses.Focus()
                        Exit Sub
                    End If
                End If

                ' The typed number replaces mAddress before the conflict check, so a conflicting
                ' address is briefly stored and then reset to 0.
                Me.mAddress = CType(Me.cboAddresses.Text, Int32)
                If Not Me.CanAddController(Me.mAddress) Then
                    MsgBox(I18n.GetString("FRMA_PLEASEE_865"), MsgBoxStyle.Information)

                    'now resets the address to 0 
                    'must check all other controllers at this site to see if the 
                    'current address is not used by another controller
                    Me.mAddress = 0
                    Me.cboAddresses.Text = ""
                    Me.cboAddresses.SelectedText = ""
                    Exit Sub
                End If
            Else
                If Not Me.Cancelled Then
                    MsgBox(I18n.GetString("FRMA_ENTERAN_866"), MsgBoxStyle.Information)
                    Me.cboAddresses.Text = ""
                Else

                    Exit Sub
                End If
            End If

        Catch ex As Exception
            mExcH.HandleException(ex, True)
        End Try
    End Sub

End Class
