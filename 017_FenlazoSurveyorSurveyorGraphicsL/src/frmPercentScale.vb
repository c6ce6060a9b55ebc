Option Compare Text
Imports Fenlazo.Surveyor.SurveyorGraphics.Tools
Imports L337Toolkit
''' <summary>
''' Summary description for frmPercentScale.
''' </summary>
Public Class frmPercentScale
    Inherits System.Windows.Forms.Form
    Implements Fenlazo.Surveyor.SurveyorGraphics.Tools.IMapTranslation
    Private _CentralDB As IFenlazoCentralDatabase
    Private _InitKey As String
    Private _bShowUnassignedFCPs As Boolean

    Private _ctlrs As Collection = New Collection
    Private _MGRPS As Collection = New Collection
    Private _FCPS As Collection = New Collection

    'KEEP TRACK OF CHANGED PROGRAMS IN ORDER TO SAVE
    Private _ChangedProgramsTracked As Hashtable = New Hashtable
    Private minBudgFCP As Integer
    Private maxBudgFCP As Integer
    Private _gridLayoutHelper As SMGridHelper.GridLayoutHelper

    Private WithEvents m_dgProgramName As New System.Windows.Forms.DataGridTextBoxColumn
    Private WithEvents m_dgPercentScaleCS As New System.Windows.Forms.DataGridTextBoxColumn
    Private WithEvents m_TableStyle As New System.Windows.Forms.DataGridTableStyle

#Region " DATA INSTANCE VARIABLES "
    Private WithEvents m_ProgramsTable As New DataTable
    Private WithEvents m_cm As CurrencyManager
    Private WithEvents m_dv As DataView
    ''' <summary>
    ''' Starts as One, so the initial controller filter applies before the combo is touched.
    ''' </summary>
    Private selCtlrs As eSelCtlrs = eSelCtlrs.One
#End Region
    Private Enum eSelCtlrs
        All = 0
        One = 1
    End Enum
#Region " UNEXPECTED EXCEPTION HANDLER "
    Private m_UnexpectedExceptionHandler As New UnexpectedExceptionHandler("frmFCPAdjustments")
#End Region
    Public Sub New()
        MyBase.New()
        InitializeComponent()
        ' Must equal the DataTable name set in BuildProgramTable, "Programs", or the grid
        ' ignores this style.
        m_TableStyle.MappingName = "Programs"
        m_dgProgramName.HeaderText = "Program Name"
        ' Column style mapping names must match the DataTable column names.
        m_dgProgramName.MappingName = "ProgramName"
        m_dgPercentScaleCS.MappingName = "PercentScale"
        m_dgPercentScaleCS.HeaderText = "% Scale"
        m_TableStyle.AllowSorting = False

        Dim igR As Object = 255 - Color.LightSteelBlue.R
        Dim igG As Object = 255 - Color.LightSteelBlue.G
        Dim igB As Object = 255 - Color.LightSteelBlue.B
        Dim iShade As Object = IIf(CInt(igR) < CInt(igG), igR, igG)
        iShade = IIf(CInt(iShade) < CInt(igB), iShade, igB)
        ' Lightens LightSteelBlue by adding the smallest per-channel headroom to every
        ' channel, so no channel goes past 255 and FromArgb never throws. For (176, 196, 222)
        ' the headrooms are 79, 59 and 33, so 33 is added to each, giving (209, 229, 255).
        m_TableStyle.AlternatingBackColor = Color.FromArgb(255, CInt(Color.LightSteelBlue.R) + CInt(iShade), CInt(Color.LightSteelBlue.G) + CInt(iShade), CInt(Color.LightSteelBlue.B) + CInt(iShade))

        Me.m_TableStyle.GridColumnStyles.AddRange(New System.Windows.Forms.DataGridColumnStyle() {Me.m_dgProgramName, Me.m_dgPercentScaleCS})
        gridPrograms.TableStyles.Add(Me.m_TableStyle)

        ' Initialize a new GridColumnHelper object
        _gridLayoutHelper = New SMGridHelper.GridLayoutHelper(gridPrograms, m_TableStyle, New Decimal() {0.6D, 0.4D}, New Integer() {50, 50})
    End Sub

#Region "INITIALIZE DATA TABLE VIEW INFO"

    Private Sub BuildProgramTable()
        Try
            m_ProgramsTable = New DataTable("Programs")

            'DATA COLUMN FOR Controller
            Dim colTemp As New DataColumn
            colTemp.ColumnName = "ControllerID"
            colTemp.Caption = "Controller ID"
            colTemp.ReadOnly = True
            colTemp.DataType = System.Type.GetType("System.Int32")
            m_ProgramsTable.Columns.Add(colTemp)

            'DATA COLUMN FOR FCPID
            colTemp = New DataColumn
            colTemp.ColumnName = "FCPId"
            colTemp.Caption = "FCP ID"
            colTemp.ReadOnly = True
            colTemp.DataType = System.Type.GetType("System.Int32")
            m_ProgramsTable.Columns.Add(colTemp)
            'PUT THE FCPID COLUM AS A PRIMARY KEY FOR THE PTG TABLE
            m_ProgramsTable.PrimaryKey = New DataColumn() {colTemp}

            'DATA COLUMN FOR Default MGRPID
            colTemp = New DataColumn
            colTemp.ColumnName = "ManagementGroupId"
            colTemp.Caption = "MGRP ID"
            colTemp.ReadOnly = True
            colTemp.DataType = System.Type.GetType("System.Int32")
            m_ProgramsTable.Columns.Add(colTemp)

            'DATA COLUMN FOR ProgramName

            colTemp = New DataColumn
            colTemp.ColumnName = "ProgramName"
            colTemp.ReadOnly = True
            colTemp.Caption = "Program Name"
            colTemp.DataType = System.Type.GetType("System.String")
            m_ProgramsTable.Columns.Add(colTemp)

            'COLUMN FOR % SCALE
            colTemp = New DataColumn
            colTemp.ColumnName = "PercentScale"
            colTemp.Caption = "Percent Scale"
            colTemp.DefaultValue = 100
            colTemp.DataType = System.Type.GetType("System.Int32")
            m_ProgramsTable.Columns.Add(colTemp)

            'SET THE DATA GRIDS DATASOURCE and give it a currency manager
            'Binds the CurrencyManager on the datagrid
            gridPrograms.DataSource = m_ProgramsTable
            ' For a DataTable, the CurrencyManager's List is its default view. The filter
            ' method later replaces it with new views.
            m_cm = BindingContext(m_ProgramsTable)
            m_dv = m_cm.List
            m_dv.AllowDelete = False
            m_dv.AllowNew = False
            gridPrograms.AllowSorting = False
        Catch ex As Exception
            m_UnexpectedExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

#End Region

#Region "CONTROLLERS MANAGEMENT GROUPS PROGRAMS FILTERING AND INITIALIZTION "

    Private Sub InitializeControllersCombo()
        Try
            If Not ClientDB Is Nothing Then
                ' Not closed.

                cboControllers.Items.Clear()
                ' This is a plain string item; the draw handler renders any item that is not a
                ' controller as "All Field Controllers".
                cboControllers.Items.Add("All")

                Dim pArrControllers As ArrayList
                pArrControllers = ClientDB.GetControllersColl

                Dim pctlr As ILinkableControllerObject
                For Each pctlr In pArrControllers
                    Dim i As Integer = pctlr.GetAddress
                    Me.cboControllers.Items.Add(pctlr)
                Next
            End If
        Catch ex As Exception
            Me.m_UnexpectedExceptionHandler.HandleException(ex, True)
        End Try
    End Sub
    Private Sub InitializeManagementGroupsList()
        Try
            If Not ClientDB Is Nothing Then
                ' Not closed.
                Try
                    lstBoxMGRPs.BeginUpdate()
                    lstBoxMGRPs.Items.Clear()

                    Dim pArrMGRPs As ArrayList
                    pArrMGRPs = ClientDB.GetManagementGroupsColl
                    Dim pMGRP As ILinkableManagementGroupObject

                    For Each pMGRP In pArrMGRPs
                        lstBoxMGRPs.Items.Add(pMGRP)
                    Next

                Catch ex As Exception

                    Me.m_UnexpectedExceptionHandler.HandleException(ex, True)

                Finally
                    lstBoxMGRPs.EndUpdate()
                End Try
            End If

        Catch ex As Exception
            Me.m_UnexpectedExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Determine whether a given ManagementGroupID is in the
    ''' list of selected ManagementGroups
    ''' </summary>
    ''' <param name="id">ManagementGroupID of interest</param>
    ''' <returns>True if the group with the specified ID is selected, False otherwise</returns>
    ''' <remarks></remarks>
    Private Function IsSelectedManagementGroup(ByVal id As Integer) As Boolean
        ' When an exception is handled, the function falls through and returns False.
        Try
            If ManagementGroupsToAffect.Count > 0 Then
                For Each pMGRP As ILinkableManagementGroupObject In ManagementGroupsToAffect
                    If pMGRP.ManagementGroupID_Readonly = id Then
                        Return True
                    End If
                Next
                Return False
            Else
                Return False
            End If
        Catch ex As Exception
            Me.m_UnexpectedExceptionHandler.HandleException(ex, True)
        End Try
    End Function

    ''' <summary>
    ''' Retrieves a string containg management group
    ''' id's as column values on the program table
    ''' </summary>
    ''' <returns>A string containing the management group id's tha wil be affected by the change</returns>
    ''' <remarks></remarks>
    Private Function GetManagementGroupsFilter() As String
        Try
            Dim arrFilter As New System.Collections.Specialized.StringCollection
            Dim strFilter As String
            If ManagementGroupsToAffect.Count > 0 Then
                For Each pMGRP As ILinkableManagementGroupObject In ManagementGroupsToAffect
                    strFilter = "ManagementGroupID = " + pMGRP.ManagementGroupID_Readonly().ToString
                    arrFilter.Add(strFilter)
                Next
                Dim ft(arrFilter.Count - 1) As String
                arrFilter.CopyTo(ft, 0)
                ' Groups 3 and 7 give "ManagementGroupID = 3 Or ManagementGroupID = 7".
                Dim ftr As String = Join(ft, " Or ")
                Return ftr
            Else
                ' An empty RowFilter shows every row.
                Return String.Empty
            End If

        Catch ex As Exception
            Me.m_UnexpectedExceptionHandler.HandleException(ex, True)
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Every branch builds a fresh DataView over the programs table and rebinds the grid to it.
    ''' Because m_dv is declared WithEvents, assigning it moves the ListChanged handler to the
    ''' new view, so edits made under any filter are still tracked for saving. With all
    ''' controllers, the unassigned flag wins over any selected management groups. With one
    ''' controller and groups selected, the flag is not consulted, because checking it clears
    ''' the group selection.
    ''' </summary>
    Private Sub FilterProgramsTableByControllersMGRPSFCPs()

        Try
            Dim strMGRP As String
            Dim ctlr As ILinkableControllerObject
            Dim ctlrid As Integer

            'CHECK IF ALL CONTROLLERS ARE IN THE COLLECTION
            If Me.selCtlrs = eSelCtlrs.All Then
                'GET AN MGRP RECORD IF CHECK UNASSIGNED IS NOT CHECKED
                If (ManagementGroupsToAffect.Count > 0) Then 'GET ALL PROGRAMS WHEN CHECKED REGARDLESS OF THE CONTROLLER OR MGRP
                    'THERE ARE MGRP'S IN THE COLLECTION
                    'CREATE A NEW DATA VIEW FOR THE DATAGRID
                    m_dv = New DataView(m_ProgramsTable)
                    'CURRENTLY FILTERED BY MGRP

                    If Me._bShowUnassignedFCPs = True Then 'FCPS WITH -1 AS MGRPS
                        ' Unassigned programs carry -1 as their management group id.
                        strMGRP = "ManagementGroupID = -1"
                    Else
                        strMGRP = GetManagementGroupsFilter()
                    End If
                    'SET THE FILTER FOR THE DATAGRID VIEW
                    m_dv.RowFilter = strMGRP
                    m_dv.AllowDelete = False
                    m_dv.AllowNew = False
                    'SET THE DATA GRIDS DATASOURCE and give it a currency manager
                    'Binds the CurrencyManager on the datagrid
                    gridPrograms.DataSource = m_dv
                Else
                    'THERE ARE NO MGRP'S SELECTED IN THE LIST
                    'CREATE A NEW DATA VIEW FOR THE DATAGRID
                    m_dv = New DataView(m_ProgramsTable)
                    'CURRENTLY FILTERED BY MGRP

                    If Me._bShowUnassignedFCPs = True Then 'FCPS WITH -1 AS MGRPS
                        strMGRP = "ManagementGroupID = -1"
                    Else
                        strMGRP = ""
                    End If
                    'SET THE FILTER FOR THE DATAGRID VIEW
                    m_dv.RowFilter = strMGRP
                    m_dv.AllowDelete = False
                    m_dv.AllowNew = False
                    'SET THE DATA GRIDS DATASOURCE and give it a currency manager
                    'Binds the CurrencyManager on the datagrid
                    gridPrograms.DataSource = m_dv

                End If
            Else
                'CHECK IF THERE ARE MGRP'S IN THE COLLECTION
                If (ManagementGroupsToAffect.Count > 0) Then
                    'THERE ARE MGRP'S IN THE COLLECTION
                    'CREATE A NEW DATA VIEW FOR THE DATAGRID
                    m_dv = New DataView(m_ProgramsTable)
                    'CURRENTLY FILTERED BY MGRP
                    strMGRP = GetManagementGroupsFilter()
                    'CHECK IF CONTROLLER NOT IN THE COLLECTION
                    ' FIND IT AND GET THE ID
                    If ControllersToAffect.Count > 0 Then
                        'THE COLLECTION DOES HAVE CONTROLLERS
                        ctlr = ControllersToAffect(1)
                        ctlrid = ctlr.ControllerID_Readonly
                        'GET THE CONTROLLER ID
                        'SET THE FILTER FOR THE DATAGRID VIEW
                        m_dv.RowFilter = "ControllerID = " & ctlrid & " and " & "(" & strMGRP & ")"
                        m_dv.AllowDelete = False
                        m_dv.AllowNew = False
                        'SET THE DATA GRIDS DATASOURCE and give it a currency manager
                        'Binds the CurrencyManager on the datagrid
                        gridPrograms.DataSource = m_dv
                    Else
                        'COLLECTION HAS NO CONTROLLERS
                        'SO DONT FILTER BY CONTROLLERS
                        'SET THE FILTER FOR THE DATAGRID VIEW
                        m_dv.RowFilter = strMGRP
                        m_dv.AllowDelete = False
                        m_dv.AllowNew = False
                        'SET THE DATA GRIDS DATASOURCE and give it a currency manager
                        'Binds the CurrencyManager on the datagrid
                        gridPrograms.DataSource = m_dv
                    End If
                Else
                    'THERE ARE NO MGRP'S SELECTED IN THE LIST
                    'USE THE SELECTED CTLR ID
                    'SO DONT FILTER BY MGRP
                    'SET THE FILTER FOR THE DATAGRID VIEW
                    'GET AN MGRP RECORD IF CHECK UNASSIGNED IS NOT CHECKED
                    If ControllersToAffect.Count > 0 Then
                        'THE COLLECTION DOES HAVE CONTROLLERS
                        ctlr = ControllersToAffect(1)
                        ctlrid = ctlr.ControllerID_Readonly
                        'GET THE CONTROLLER ID
                        'SET THE FILTER FOR THE DATAGRID VIEW
                        'CREATE A NEW DATA VIEW FOR THE DATAGRID
                        m_dv = New DataView(m_ProgramsTable)
                        'CURRENTLY FILTERED BY MGRP
                        If Me._bShowUnassignedFCPs = True Then 'FCPS WITH -1 AS MGRPS
                            strMGRP = "ManagementGroupID = -1"
                            m_dv.RowFilter = "ControllerID = " & ctlrid & " and " & "(" & strMGRP & ")"
                        Else
                            m_dv.RowFilter = "ControllerID = " & ctlrid
                        End If
                        m_dv.AllowDelete = False
                        m_dv.AllowNew = False
                        'SET THE DATA GRIDS DATASOURCE and give it a currency manager
                        'Binds the CurrencyManager on the datagrid
                        gridPrograms.DataSource = m_dv
                    Else
                        'COLLECTION HAS NO CONTROLLERS
                        'SO DONT FILTER BY CONTROLLERS
                        'SET THE FILTER FOR THE DATAGRID VIEW
                        'CREATE A NEW DATA VIEW FOR THE DATAGRID
                        'WHEN CHANGING VIEWS
                        m_dv = New DataView(m_ProgramsTable)
                        'CURRENTLY FILTERED BY MGRP

                        If Me._bShowUnassignedFCPs = True Then 'FCPS WITH -1 AS MGRPS
                            strMGRP = "ManagementGroupID = -1"
                        Else
                            strMGRP = ""
                        End If
                        'SET THE FILTER FOR THE DATAGRID VIEW
                        m_dv.RowFilter = strMGRP
                        m_dv.AllowDelete = False
                        m_dv.AllowNew = False
                        'SET THE DATA GRIDS DATASOURCE and give it a currency manager
                        'Binds the CurrencyManager on the datagrid
                        gridPrograms.DataSource = m_dv
                    End If
                End If
            End If

            ' With an empty view, the up-down and the grid are disabled so nothing can be
            ' edited.
            If Me.m_dv.Count > 0 Then
                udPercentScale.Enabled = True
                gridPrograms.Enabled = True
            Else
                udPercentScale.Enabled = False
                gridPrograms.Enabled = False
            End If

            Me._gridLayoutHelper.SizeTheGrid()
            Me.Refresh()

        Catch ex As Exception
            Me.m_UnexpectedExceptionHandler.HandleException(ex, True)
        End Try

    End Sub
    ''' <summary>
    ''' Loads all the programs of all the controllers into the programs table
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub LoadProgramsTable()
        Try
            'LOOP THROUGH ALL THE CONTROLLERS AND GET ALL THE PROGRAMS
            m_ProgramsTable.BeginLoadData()
            m_ProgramsTable.Rows.Clear()
            Dim ctlrs As ArrayList = ClientDB.GetControllersColl

            Dim pctlr As ILinkableControllerObject
            For Each pctlr In ctlrs
                Dim strCtrlrName As String
                Dim ctlrID As Integer = pctlr.GetAddress

                ' Add the controller and programs to the table
                Select Case ClientDB.CentralType
                    Case eFenlazoCentralTypes.SmartLink

                        'SMARTLINK PROGRAMS
                        For Each prog As Object In CObj(pctlr).Programs
                            ' The display name is the controller address in brackets followed
                            ' by the program name; address 12 and "Front Lawn" give "[12]
                            ' Front Lawn".
                            strCtrlrName = "[" & pctlr.GetAddress & "] " & prog.ProgramName
                            ' Values must follow the column order built in BuildProgramTable:
                            ' ControllerID, FCPId, ManagementGroupId, ProgramName,
                            ' PercentScale. The program's WaterBudget seeds the percent scale.
                            m_ProgramsTable.Rows.Add(New Object() {prog.ControllerID, prog.FCPID, prog.MGLinkedToID, strCtrlrName, prog.WaterBudget})
                        Next prog

                    Case eFenlazoCentralTypes.SMTV
                        'SUPERMATE PROGRAMS (FCPs)
                        For Each fcp As Object In CObj(pctlr).Programs
                            strCtrlrName = "[" & pctlr.GetAddress & "] " & fcp.FullName
                            ' These programs get -1 as their management group. They appear
                            ' only when no group filter is set or when unassigned programs are
                            ' shown.
                            m_ProgramsTable.Rows.Add(New Object() {fcp.ControllerID, fcp.ProgramID, -1, strCtrlrName, fcp.seasonadjust})
                        Next fcp
                    ' No rows are loaded for these central types, so the grid stays empty.
                    Case eFenlazoCentralTypes.NONE
                    Case eFenlazoCentralTypes.CrystalSandBox
                End Select
            Next pctlr

            ' BeginLoadData held back notifications and constraint checks until here. A
            ' duplicate FCP id fails at this point, and AcceptChanges is then skipped.
            m_ProgramsTable.EndLoadData()
            ' Marks the loaded rows unchanged, so only later grid edits count as changes.
            m_ProgramsTable.AcceptChanges()
        Catch ex As Exception
            m_UnexpectedExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

#End Region
#Region " Public Properties "
    Public Property InitialControllerKey() As String
        Get
            Return _InitKey
        End Get
        Set(ByVal Value As String)
            _InitKey = Value
        End Set
    End Property
    Public Property ControllersToAffect() As Collection
        Get
            Return _ctlrs
        End Get
        Set(ByVal Value As Collection)
            _ctlrs = Value
        End Set
    End Property
    Public Property ManagementGroupsToAffect() As Collection
        Get
            Return _MGRPS
        End Get
        Set(ByVal Value As Collection)
            _MGRPS = Value
        End Set
    End Property
    Public Property ProgramsToAffect() As Collection
        Get
            Return _FCPS
        End Get
        Set(ByVal Value As Collection)
            _FCPS = Value
        End Set
    End Property

#End Region
#Region "EVENT SINKS / EVENTS HANDLERS "
    Private Sub cboControllers_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboControllers.SelectedIndexChanged
        Try

            If Not cboControllers.SelectedItem Is Nothing Then
                ' "All" is the plain string item added first in InitializeControllersCombo.
                ' Option Compare Text makes this comparison case-insensitive.
                If cboControllers.Text = "All" Then 'CHANGE THE FILTER
                    selCtlrs = eSelCtlrs.All

                    'On a change to all controllers, set up the collection with all the controllers
                    'because later in the process if the user has selected a management group we filter by this
                    'arrangement
                    ControllersToAffect = New Collection

                    ' In All mode the filter reads only the group selection and the unassigned
                    ' flag, not this collection.
                    Dim pArrControllers As ArrayList
                    pArrControllers = ClientDB.GetControllersColl

                    Dim pctlr As ILinkableControllerObject
                    For Each pctlr In pArrControllers
                        ControllersToAffect.Add(pctlr)
                    Next
                Else
                    selCtlrs = eSelCtlrs.One
                    ControllersToAffect = New Collection
                    Try
                        ' A non-controller item makes DirectCast throw. The catch below then
                        ' leaves the collection empty.
                        Dim ctlr As ILinkableControllerObject = DirectCast(cboControllers.SelectedItem, ILinkableControllerObject)

                        If Not ctlr Is Nothing Then 'ADD THE CONTROLLER TO THE ARRAY
                            ControllersToAffect.Add(ctlr)
                        Else
                            ControllersToAffect = New Collection
                        End If
                    Catch exA As Exception
                        ControllersToAffect = New Collection
                    End Try

                End If

            Else
                ControllersToAffect = New Collection
            End If
            FilterProgramsTableByControllersMGRPSFCPs()
        Catch ex As Exception
            Me.m_UnexpectedExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    Private Sub InitializeForm()
        Try
            'FILL EACH CONTROL WITH DATA
            ' Inits the programs table
            BuildProgramTable()

            ' Without a controller key or a database, the table is built but stays empty, and
            ' neither the combo nor the group list is filled. Len of Nothing is 0, so an unset
            ' key counts as empty.
            If Len(Me.InitialControllerKey) > 0 AndAlso Not Me.ClientDB Is Nothing Then

                'GET THE CONTROLLERS COLLECTION
                InitializeControllersCombo()
                'GET ALL THE MANAGEMENT GROUPS
                InitializeManagementGroupsList()

                Dim oCtlr As ILinkableControllerObject = Nothing
                Select Case ClientDB.CentralType

                    Case eFenlazoCentralTypes.SmartLink

                        'GET THE STARTING CONTROLLER
                        oCtlr = Me.ClientDB.GetControllerByKey(Me.InitialControllerKey, "")

                    Case eFenlazoCentralTypes.SMTV
                        oCtlr = Me.ClientDB.GetControllerByKey(Me.InitialControllerKey, "")

                    Case eFenlazoCentralTypes.NONE
                    Case eFenlazoCentralTypes.CrystalSandBox

                End Select

                LoadProgramsTable()

                ' The starting controller goes into the collection before filtering, so the
                ' first view shows only its programs.
                If Not oCtlr Is Nothing Then 'INSTANTIATE A COLLECTION AND FILTER THE GRID BY THIS ONE
                    Me.ControllersToAffect = New Collection
                    Me.ControllersToAffect.Add(oCtlr)
                End If
                FilterProgramsTableByControllersMGRPSFCPs()

                If Not oCtlr Is Nothing Then
                    'SELECT THIS CONTROLLER IN THE COMBO
                    cboControllers.Text = CType(oCtlr, ILinkableClientObject).GetName
                End If

            End If
        Catch ex As Exception
            m_UnexpectedExceptionHandler.HandleException(ex, True)
        End Try
    End Sub
    Private Sub _OnLoad(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' Init the dialog
            InitializeForm()
        Catch ex As Exception
            m_UnexpectedExceptionHandler.HandleException(ex, True)
        End Try
    End Sub
    ''' <summary>
    ''' Writes the edited percent scale of each tracked program back to the program objects, as
    ''' WaterBudget for SmartLink and as seasonadjust for SMTV. SmartLink programs are matched by FCPID, and SMTV programs by programID,
    ''' which is the value loaded into the FCPId column. A program is written only when the
    ''' view, filtered to its id, holds exactly one row. Nothing is written when no edit was
    ''' tracked.
    ''' </summary>
    Private Sub UpdatePercentScaleValues()
        Try

            Dim arrSelectedRowsIndexes As ICollection
            Dim rowsIndexes(), rowI As Integer
            Dim pArrCtlrs As ArrayList
            Dim pCtlr As ILinkableControllerObject
            Dim pPrgId As Integer
            Dim pRowView As DataRowView
            Dim oProg As Object

            Dim pHcd As IFenlazoCentralDatabase = Me.ClientDB
            If Me._ChangedProgramsTracked.Count > 0 Then
                ' Keys and values are both the FCP id, so the values copy straight into an
                ' Integer array.
                arrSelectedRowsIndexes = Me._ChangedProgramsTracked.Values
                ReDim rowsIndexes(arrSelectedRowsIndexes.Count - 1)
                arrSelectedRowsIndexes.CopyTo(rowsIndexes, 0)
                For Each rowI In rowsIndexes
                    'GET THE PROGRAM IN THE ROW
                    pPrgId = rowI
                    'FIND THE OBJECT IN THE COLLECTION
                    pArrCtlrs = Me.ClientDB.GetControllersColl
                    For Each pCtlr In pArrCtlrs
                        'FIND THE CONTROLL OBJECT THAT HAS THE PROGRAM WE ARE LOOKING FOR
                        Select Case Me.ClientDB.CentralType
                            Case eFenlazoCentralTypes.SmartLink
                                For Each oProg In CObj(pCtlr).Programs
                                    If oProg.FCPID = pPrgId Then 'CREATE FILTER, GET VIEW COUNT
                                        'CREATE A FILTER  GET VIEW COUNT
                                        m_dv.RowFilter = "fcpid = " & pPrgId
                                        If m_dv.Count = 1 Then 'CHECK IF STORED VALUES ARE DIFERENT THAT CURRENT ROW VALUES AND UPDATE
                                            For Each pRowView In Me.m_dv
                                                'UPDATE THE DATA WITH WHWAT IS IN THE VIEW
                                                oProg.WaterBudget = CInt(pRowView.Item("PercentScale"))
                                            Next pRowView
                                        Else
                                            'MORE THAN ONE OCCURENCE, SO MESSUP
                                        End If
                                    End If
                                Next oProg
                            Case eFenlazoCentralTypes.SMTV
                                For Each oProg In CObj(pCtlr).Programs 'IE FCP
                                    If oProg.programID = pPrgId Then
                                        'CREATE A FILTER  GET VIEW COUNT
                                        m_dv.RowFilter = "fcpid = " & pPrgId
                                        If m_dv.Count = 1 Then 'CHECK IF STORED VALUES ARE DIFERENT THAT CURRENT ROW VALUES AND UPDATE
                                            For Each pRowView In Me.m_dv
                                                'UPDATE THE DATA WITH WHWAT IS IN THE VIEW
                                                oProg.seasonadjust = CInt(pRowView.Item("PercentScale"))
                                            Next pRowView
                                        Else
                                            'MORE THAN ONE OCCURENCE, SO MESSUP
                                        End If
                                    End If
                                Next oProg
                        End Select

                    Next pCtlr
                Next rowI
            End If

        Catch ex As Exception
            m_UnexpectedExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        Try
            ' Tracked edits are written back before closing. Cancel closes without writing, so
            ' the programs keep their values.
            UpdatePercentScaleValues()
            Me.Close()
        Catch ex As Exception
            m_UnexpectedExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click

        Try
            Me.Close()
        Catch ex As Exception
            m_UnexpectedExceptionHandler.HandleException(ex, True)
        End Try

    End Sub


    'CONTROLLERS COMBO ITEM DRAW
    Private Sub cboControllers_DrawItem(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawItemEventArgs) Handles cboControllers.DrawItem
        ' Draws the item.
        Try
            Dim gfx As Graphics = e.Graphics
            If e.Index < 0 Then
                e.DrawBackground()
                Exit Sub
            End If
            Dim Value As Object = cboControllers.Items(e.Index)
            ' The fill rectangle is inset 2 pixels on each side, leaving a border of the
            ' background drawn by DrawBackground.
            Dim rect As Rectangle = New Rectangle(e.Bounds.Location.X + 2, e.Bounds.Y + 2, e.Bounds.Width - 4, e.Bounds.Height - 4)
            Dim itemBrush As SolidBrush = Nothing
            Dim brush2 As SolidBrush = Nothing
            If (itemBrush Is Nothing) Then
                itemBrush = New SolidBrush(e.ForeColor)
            Else
                If Not itemBrush.Color.Equals(e.ForeColor) Then
                    itemBrush.Dispose()
                    itemBrush = New SolidBrush(e.ForeColor)
                End If
            End If
            Dim textBrush As Brush
            ' Selected items get a light blue fill with highlight text; other items get a
            ' white fill with the item's fore color.
            If ((e.State And DrawItemState.Selected) = DrawItemState.Selected) Then
                textBrush = SystemBrushes.HighlightText
                brush2 = New SolidBrush(Color.LightBlue)
            Else
                brush2 = New SolidBrush(Color.White)
                textBrush = itemBrush
            End If

            e.DrawBackground()

            e.Graphics.FillRectangle(brush2, rect)

            If TypeOf Value Is ILinkableControllerObject Then

                Dim oCtlr As ILinkableControllerObject = DirectCast(Value, ILinkableControllerObject)
                Dim ctlrLabel As String = oCtlr.GetName
                e.Graphics.DrawString(ctlrLabel, Me.Font, textBrush, e.Bounds.X + 5, e.Bounds.Y + 2)

            Else
                e.Graphics.DrawString("    All Field Controllers", Me.Font, textBrush, e.Bounds.X + 5, e.Bounds.Y + 2)
            End If

            e.DrawFocusRectangle()

            ' textBrush may be a shared system brush, so only the two brushes created here are
            ' disposed.
            brush2.Dispose()
            itemBrush.Dispose()
        Catch ex As Exception
            Me.m_UnexpectedExceptionHandler.HandleException(ex, True)
        End Try

    End Sub

    Private Sub lstBoxMGRPs_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstBoxMGRPs.SelectedIndexChanged
        Try

            'MANAGE THE SELECTION IN THIS LISTBOX SO PROGRAMS IN THE GRID CAN GET FILTERED
            ManagementGroupsToAffect = New Collection
            ' The collection is rebuilt from scratch on every change, so it always matches the
            ' list box's multi-selection.
            If Me.lstBoxMGRPs.SelectedItems.Count > 0 Then

                'LOOP THROUGH THE LIST AND SELECT AND FILL THE COLLECTION

                For Each pMGRP As ILinkableManagementGroupObject In Me.lstBoxMGRPs.SelectedItems
                    'ADD A MANAGEMENT GROUNP TO THE LIST
                    ManagementGroupsToAffect.Add(pMGRP)
                Next
                btnClearSelected.Enabled = True
            Else
                btnClearSelected.Enabled = False
            End If

            FilterProgramsTableByControllersMGRPSFCPs()
        Catch ex1 As InvalidCastException
            'Dont need to do anything there should always be an item selectedsince the control cannot deslct anything
        Catch ex As Exception
            Me.m_UnexpectedExceptionHandler.HandleException(ex, True)
        End Try
    End Sub
    ''' <summary>
    ''' ColumnChanged runs after the new value is stored in the row, so a rejected value has to
    ''' be rolled back here.
    ''' </summary>
    Private Sub m_ProgramsTable_ColumnChanged(ByVal sender As Object, ByVal e As System.Data.DataColumnChangeEventArgs) Handles m_ProgramsTable.ColumnChanged
        Dim newPer As Integer
        Dim skDays As Integer
        Try
            If e.Column.ColumnName = "PercentScale" Then
                newPer = CInt(e.ProposedValue)
                ' The range 1 to 250 matches the Minimum and Maximum set on udPercentScale.
                ' Each valid change is accepted at once and becomes the row's original
                ' version. A later out-of-range value is therefore rolled back to the last
                ' accepted value, not to the value first loaded.
                If newPer >= 1 And newPer <= 250 Then
                    e.Row.AcceptChanges()
                    e.Row.EndEdit()
                Else
                    e.Row.RejectChanges()
                End If
            ElseIf e.Column.ColumnName = "SkipDays" Then
                skDays = CInt(e.ProposedValue)
                If skDays >= 0 And skDays <= 999 Then
                    e.Row.AcceptChanges()
                    e.Row.EndEdit()
                Else
                    e.Row.RejectChanges()
                End If
            End If
        Catch ex As Exception
            Me.m_UnexpectedExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' HANDLE THE CONTROLLERS COMBO BOX ITEM SIZE
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub OnMeasureItem(ByVal sender As Object, ByVal e As System.Windows.Forms.MeasureItemEventArgs) Handles cboControllers.MeasureItem
        e.ItemHeight = 20
    End Sub

    Private Sub m_dv_ListChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ListChangedEventArgs) Handles m_dv.ListChanged
        Dim prgFCPID As Integer
        Dim row As DataRowView  'HOLDS THE SELECTED ROWS IN THE VIEW
        Try
            Select Case e.ListChangedType
                Case System.ComponentModel.ListChangedType.ItemChanged
                    'DO SOMETHING WHEN AN ITEM GETS CHANGED IN THE LIST

                    row = m_dv.Item(e.NewIndex)
                    prgFCPID = CInt(row.Item("fcpid"))

                    ' Each program is tracked once, however often it is edited. The id is
                    ' stored rather than the row index, because the index changes with every
                    ' filter.
                    If Not _ChangedProgramsTracked.Contains(prgFCPID) Then
                        _ChangedProgramsTracked.Add(prgFCPID, prgFCPID)
                    End If

            End Select

        Catch ex As System.IndexOutOfRangeException

        Catch ex As Exception
            Me.m_UnexpectedExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' REMOVE ALL SELECTED ITEMS IN THE MGRPS LIST
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub PerformClearSelection()
        Dim i As Integer
        Try
            'MANAGE THE SELECTION IN THIS LISTBOX SO PROGRAMS IN THE GRID CAN GET FILTERED
            ManagementGroupsToAffect = New Collection
            If Me.lstBoxMGRPs.SelectedItems.Count > 0 Then
                Me.lstBoxMGRPs.BeginUpdate()
                'DESELECT ALL ITEMS
                For i = 0 To Me.lstBoxMGRPs.Items.Count - 1
                    Me.lstBoxMGRPs.SetSelected(i, False)
                Next
                Me.lstBoxMGRPs.EndUpdate()

            End If
        Catch ex As Exception
            Me.m_UnexpectedExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' SHOW ONLY THE UNASSIGNED FCPS OR ALL FCPS
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub chkShowUnassignedPrograms_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkShowUnassignedPrograms.CheckedChanged
        Try
            If Me.chkShowUnassignedPrograms.Checked = True Then
                _bShowUnassignedFCPs = True
                Me.lstBoxMGRPs.Enabled = False
                Me.btnClearSelected.Enabled = False

                ' The flag is set before the selection is cleared, so the refilters raised
                ' while deselecting already use the unassigned filter.
                PerformClearSelection()
                FilterProgramsTableByControllersMGRPSFCPs()
            Else
                _bShowUnassignedFCPs = False
                Me.lstBoxMGRPs.Enabled = True
                Me.btnClearSelected.Enabled = True
                FilterProgramsTableByControllersMGRPSFCPs()
            End If
        Catch ex As Exception
            Me.m_UnexpectedExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' RESETS ALL DATA AND FORM ELEMS
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnResetChanges_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnResetChanges.Click
        Try
            If MsgBox("This will reset the Program values back to their originals. Do you want to continue?", MsgBoxStyle.YesNo, "Reset Changes") = MsgBoxResult.Yes Then

                ' Rebuilds and reloads the table from the program objects, so every edit not
                ' yet saved is lost. InitializeForm assigns a new DataTable, and since
                ' m_ProgramsTable is WithEvents, the range check follows the new table.
                PerformClearSelection()
                ControllersToAffect = New Collection
                ProgramsToAffect = New Collection
                InitializeForm()

            End If

        Catch ex As Exception
            Me.m_UnexpectedExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Sets every row visible under the current filter to the up-down value; rows hidden by the
    ''' filter keep theirs. Each assignment passes through the range check and ListChanged, so
    ''' each assigned row is tracked for saving. Any exception is swallowed without a message.
    ''' </summary>
    Private Sub UpdateBudgetsPercentScales()
        Dim row As DataRowView 'HOLDS THE SELECTED ROWS IN THE VIEW
        Try
            If Me.m_dv Is Nothing = False Then
                For Each row In Me.m_dv
                    row.Item("PercentScale") = udPercentScale.Value
                Next
            End If

        Catch exA As Exception
        End Try

    End Sub

#Region " ACTUAL DATA MANIPULATION CODE GOES HERE!! "

    Private Sub udPercentScale_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles udPercentScale.ValueChanged
        Try
        Catch ex As Exception
            Me.m_UnexpectedExceptionHandler.HandleException(ex, True)
        End Try
    End Sub
    Private Sub btnClearSelected_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnClearSelected.Click
        Try
            PerformClearSelection()
        Catch ex As Exception
            Me.m_UnexpectedExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    Private Sub btnApply_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnApply.Click
        Try
            UpdateBudgetsPercentScales()
        Catch ex As Exception
            Me.m_UnexpectedExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    Private _CDB As IFenlazoCentralDatabase


    Public Property ClientDB() As Tools.IFenlazoCentralDatabase

        Get
            Return Me._CDB
        End Get

        Set(ByVal Value As Tools.IFenlazoCentralDatabase)

            _CDB = Value

            'If the DB is set, translate the form
            If Not Value Is Nothing Then
                ' Translation runs when the database is assigned. Setting it to Nothing leaves
                ' the current texts in place.
                Me.translateAll()
            End If

        End Set

    End Property

    ' TRANSLATION
    Private Sub translateAll()
        Try
            Me.Text = Me.TranslateMapItem("LINK_PERCSCA_182")
            Me.btnCancel.Text = Me.TranslateMapItem("SMGP_CAN_129")
            Me.btnSave.Text = Me.TranslateMapItem("SMGP_OK_128")
            Me.lblControllers.Text = Me.TranslateMapItem("LINK_CTLR_179")
            Me.lblByMGRP.Text = Me.TranslateMapItem("LINK_MGRP_183")
            Me.lblByPrograms.Text = Me.TranslateMapItem("LINK_PROGS_184")
            Me.btnApply.Text = Me.TranslateMapItem("LINK_APPLY_185")
            Me.btnClearSelected.Text = Me.TranslateMapItem("LINK_CLEAR_186")
            Me.btnResetChanges.Text = Me.TranslateMapItem("LINK_RESET_187")
            Me.chkShowUnassignedPrograms.Text = Me.TranslateMapItem("LINK_SHWUNASS_188")
        Catch ex As Exception
            Me.m_UnexpectedExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Without a database, the key itself is returned. On an exception, an empty string is
    ''' returned and nothing is reported.
    ''' </summary>
    Public Function TranslateMapItem(ByVal key As String) As String Implements Tools.IMapTranslation.TranslateMapItem
        Try
            If Not Me.ClientDB Is Nothing Then
                Return Me.ClientDB.TranslateMapItem(key)
            Else
                Return key
            End If

        Catch ex As Exception
            'don't throw the handler because we do not want the thread to fail
            'most likely if we are here the parent form's client db is null 
            'which would probably be the result of a construction failure or
            'some other binding issue.
            Return ""
        End Try
    End Function

#End Region
#End Region

End Class
