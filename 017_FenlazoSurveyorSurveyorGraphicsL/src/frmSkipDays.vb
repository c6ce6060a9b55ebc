' Lets the user set a skip-days count on the start-time-enabled programs of field controllers and
' write it back to those program objects. When the form loads, programs from ClientDB are copied
' into the "Programs" DataTable, which is shown in a DataGrid through a DataView. The controller
' combo, the management-group list and the unassigned checkbox each rebuild that view's filter
' through UpdateDataGrid. Edits are validated in ColumnChanged, and each edited row's FCP id is
' recorded from the view's ListChanged event. On Save those ids drive the write-back, and
' Cancelled reports whether Save was used. Callers must set ClientDB and InitialControllerKey
' before the form loads, or the grid stays empty.
Option Compare Text

Imports Fenlazo.Surveyor.SurveyorGraphics.Tools
Imports System.Runtime.InteropServices.Marshal
Imports System.Runtime.InteropServices
Imports System.Drawing
Imports System.Data
Imports System.Collections.ObjectModel
Imports SMGridHelper

''' <summary>
''' Implements IMapTranslation so captions can be resolved through ClientDB's translation map.
''' </summary>
Public Class frmSkipDays
    Implements IMapTranslation

#Region "constants"
    Const PERCENT_COLUMN_WIDTH As Single = 0.4
#End Region

#Region "enumerations"
    ''' <summary>
    ''' Chosen by cboControllers_SelectedIndexChanged; UpdateDataGrid filters by ControllerID only
    ''' in the One case.
    ''' </summary>
    Private Enum eSelCtlrs
        All
        One
    End Enum
#End Region

#Region "member variables"
    Private m_HDB As IFenlazoCentralDatabase
    Private m_ShowUnassignedPrograms As Boolean
    Private m_ctlrsToAffect As New Collection
    Private m_mgrpsToAffect As New Collection
    Private m_fcpsToAffect As New Collection
    ''' <summary>
    ''' Keys and values are both the fcpid of each grid row the user changed, added by
    ''' m_dv_ListChanged without duplicates; FillUpdatedCollections writes back only these rows.
    ''' </summary>
    Private m_changedMgrpIds As New Hashtable

    Private m_colProgramsListview As Integer
    Private m_colPercentageDayScaleListview As Integer

    Private m_g As GridLayoutHelper

#End Region

#Region "properties"
    Private WithEvents m_dgProgramName As New System.Windows.Forms.DataGridTextBoxColumn
    Private WithEvents m_dgSkipDaysCS As New System.Windows.Forms.DataGridTextBoxColumn
    Private WithEvents m_TableStyle As New DataGridTableStyle
    ''' <summary>
    ''' Replaced by InitializeDataTable on each load or reset; because the field is WithEvents,
    ''' reassigning it moves the ColumnChanged handler to the new table.
    ''' </summary>
    Private WithEvents m_ProgramsTable As New DataTable
    ''' <summary>
    ''' Starts True so any close other than Save reports the dialog as cancelled.
    ''' </summary>
    Private m_cancelled As Boolean = True
    Private m_ctlrSelection As eSelCtlrs = eSelCtlrs.One
    Private UnexpectedExceptionHandler As New L337Toolkit.UnexpectedExceptionHandler("frmFCPAdjustments")
    Public ReadOnly Property Cancelled() As Boolean
        Get
            Return m_cancelled
        End Get
    End Property
    Private WithEvents m_cm As CurrencyManager
    ''' <summary>
    ''' Replaced with a fresh view on every UpdateDataGrid call; WithEvents keeps ListChanged
    ''' attached to whichever view is current, so edits are tracked through the active filter.
    ''' </summary>
    Private WithEvents m_dv As DataView

#End Region

#Region "methods"
#Region "constructors"
    Public Sub New()
        InitializeComponent()

        ' Must equal the DataTable name "Programs" or the grid ignores this style and shows every
        ' column.
        m_TableStyle.MappingName = "Programs"
        m_dgProgramName.HeaderText = "Program Name"
        m_dgProgramName.MappingName = "ProgramName"
        m_dgSkipDaysCS.MappingName = "SkipDays"
        m_dgSkipDaysCS.HeaderText = "Skip Days"

        ' Lightens LightSteelBlue by the smallest channel headroom so no channel passes 255:
        ' (176,196,222) has headroom 79, 59 and 33, so each channel gains 33, giving
        ' (209,229,255).
        Dim r As Object, g As Object, b As Object
        r = 255 - Drawing.Color.LightSteelBlue.R
        g = 255 - Drawing.Color.LightSteelBlue.G
        b = 255 - Drawing.Color.LightSteelBlue.B
        Dim col As Object
        col = IIf(CInt(r) < CInt(g), r, g)
        col = IIf(CInt(col) < CInt(b), col, b)
        m_TableStyle.AlternatingBackColor = _
            Drawing.Color.FromArgb(255, Drawing.Color.LightSteelBlue.R + CInt(col), _
            Drawing.Color.LightSteelBlue.G + CInt(col), _
            Drawing.Color.LightSteelBlue.B + CInt(col))

        ' Column order in the grid: program name, then skip days.
        m_TableStyle.GridColumnStyles.AddRange(New DataGridColumnStyle() {m_dgProgramName, m_dgSkipDaysCS})

        Me.gridPrograms.TableStyles.Add(m_TableStyle)

        m_g = New GridLayoutHelper(gridPrograms, m_TableStyle, _
            New Decimal() {0.6D, 0.4D}, New Integer() {50, 50})

    End Sub
#End Region

#Region "initialization"
    ''' <summary>
    ''' Builds a new empty table on every call. The column order here is the positional order
    ''' PopulateDataTable relies on when it adds rows as object arrays.
    ''' </summary>
    Private Sub InitializeDataTable()
        Try
            m_ProgramsTable = New DataTable("Programs")
            Dim dcol As DataColumn
            dcol = New DataColumn

            dcol.ColumnName = "StartTimeEnabled"
            dcol.Caption = "Start Time Enabled"
            dcol.ReadOnly = True
            dcol.DataType = System.Type.GetType("System.Boolean")
            m_ProgramsTable.Columns.Add(dcol)

            dcol = New DataColumn
            dcol.ColumnName = "ControllerID"
            dcol.Caption = "Controller ID"
            dcol.ReadOnly = True
            dcol.DataType = System.Type.GetType("System.Int32")
            m_ProgramsTable.Columns.Add(dcol)

            dcol = New DataColumn
            dcol.ColumnName = "FCPId"
            dcol.Caption = "FCP ID"
            dcol.ReadOnly = True
            dcol.DataType = System.Type.GetType("System.Int32")
            m_ProgramsTable.Columns.Add(dcol)
            ' FCPId is the primary key, so each program occupies one row; FillUpdatedCollections
            ' depends on this when it expects exactly one row per fcpid.
            m_ProgramsTable.PrimaryKey = New DataColumn() {dcol}

            dcol = New DataColumn
            dcol.ColumnName = "ManagementGroupId"
            dcol.Caption = "MGRP ID"
            dcol.ReadOnly = True
            dcol.DataType = System.Type.GetType("System.Int32")
            m_ProgramsTable.Columns.Add(dcol)

            dcol = New DataColumn
            dcol.ColumnName = "ProgramName"
            dcol.ReadOnly = True
            dcol.Caption = "Program Name"
            dcol.DataType = System.Type.GetType("System.String")
            m_ProgramsTable.Columns.Add(dcol)

            ' SkipDays is the only column left writable, so it is the only one the grid lets the
            ' user edit.
            dcol = New DataColumn
            dcol.ColumnName = "SkipDays"
            dcol.DefaultValue = 0
            dcol.Caption = "Skip Days"
            dcol.DataType = System.Type.GetType("System.Int32")
            m_ProgramsTable.Columns.Add(dcol)

            ' The CurrencyManager's list for a bound DataTable is its default DataView; locking it
            ' stops the grid from adding or deleting rows before UpdateDataGrid swaps in filtered
            ' views.
            Me.gridPrograms.DataSource = m_ProgramsTable
            m_cm = CType(Me.BindingContext(m_ProgramsTable), CurrencyManager)
            m_dv = CType(m_cm.List, DataView)
            m_dv.AllowDelete = False
            m_dv.AllowNew = False
            Me.gridPrograms.AllowSorting = False
        Catch ex As Exception
            UnexpectedExceptionHandler.HandleException(ex, True)
        End Try

    End Sub

    ''' <summary>
    ''' The plain string "All" is placed first, ahead of the controller objects; the DrawItem
    ''' handler renders it as "All Field Controllers" and SelectedIndexChanged recognises it by its
    ''' text.
    ''' </summary>
    Private Sub PopulateControllersCombo()
        Try
            If Not Me.ClientDB Is Nothing Then
                Me.cboControllers.Items.Clear()
                Me.cboControllers.Items.Add("All")
                Dim list As ArrayList = ClientDB.GetControllersColl
                For Each lo As ILinkableControllerObject In list
                    Dim ctlr As ILinkableControllerObject = lo
                    Dim addr As Integer = ctlr.GetAddress
                    Me.cboControllers.Items.Add(ctlr)
                Next
            End If
        Catch ex As Exception
            UnexpectedExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    Private Sub PopulateMGRPsListbox()
        Try
            If Not Me.ClientDB Is Nothing Then
                Dim list As ArrayList = Me.ClientDB.GetManagementGroupsColl
                ' BeginUpdate and EndUpdate stop the list from redrawing once per added group.
                Me.lstBoxMGRPs.BeginUpdate()
                Me.lstBoxMGRPs.Items.Clear()
                For Each ClientObject As ILinkableManagementGroupObject In list
                    Me.lstBoxMGRPs.Items.Add(ClientObject)
                Next
                Me.lstBoxMGRPs.EndUpdate()
            End If
        Catch ex As Exception
            UnexpectedExceptionHandler.HandleException(ex, True)
        End Try
    End Sub
#End Region

#Region "utility"
    ''' <summary>
    ''' Returns True when any selected group has the given ID; an empty selection returns False, and
    ''' so does an exception after it is handled, because the function then falls through with its
    ''' default value.
    ''' </summary>
    Private Function AreAnyMGRPsSelected(ByVal managementGroupID As Integer) As Boolean
        Try
            If Me.ManagementGroupsToAffect.Count > 0 Then
                For Each iclientobj As ILinkableManagementGroupObject In Me.ManagementGroupsToAffect
                    If iclientobj.ManagementGroupID_Readonly = managementGroupID Then
                        Return True
                    End If
                Next
                Return False
            Else
                Return False
            End If
        Catch ex As Exception
            UnexpectedExceptionHandler.HandleException(ex, True)
        End Try
    End Function

    ''' <summary>
    ''' Joins one equality per selected group, e.g. IDs 3 and 7 give "ManagementGroupID = 3 Or
    ''' ManagementGroupID = 7". With no selection it returns an empty string, which as a RowFilter
    ''' shows all rows. Column names in filter expressions are matched without regard to case, so
    ''' this matches the ManagementGroupId column.
    ''' </summary>
    Private Function GetMGroupWhereClause() As String
        Try
            Dim allconditions As New Specialized.StringCollection
            Dim cond As String
            If Me.ManagementGroupsToAffect.Count > 0 Then
                For Each iclientobj As ILinkableManagementGroupObject In Me.ManagementGroupsToAffect()
                    cond = "ManagementGroupID = " & iclientobj.ManagementGroupID_Readonly.ToString
                    allconditions.Add(cond)
                Next
                Dim allconds(allconditions.Count - 1) As String
                allconditions.CopyTo(allconds, 0)
                Dim ret As String = Join(allconds, " Or ")
                Return ret
            Else
                Return String.Empty
            End If
        Catch ex As Exception
            UnexpectedExceptionHandler.HandleException(ex, True)
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Rebuilds m_dv from the full table with a filter built from three inputs. In All mode the
    ''' controller is ignored, and unassigned (ManagementGroupID = -1) takes priority over the group
    ''' list. In One mode, selected groups take priority over the unassigned flag and are combined
    ''' with the first controller in ControllersToAffect. With no controller and no groups, the
    ''' filter is empty or unassigned only. Every branch locks add and delete again, because each
    ''' view is new.
    ''' </summary>
    Private Sub UpdateDataGrid()
        Try
            Dim phrase As String
            Dim phrase2 As String
            Dim PhraseMgrp As String
            Dim PhraseCtlr As String
            Dim selectedControllerObject As ILinkableControllerObject
            Dim selectedControllerKey As Integer
            If Me.m_ctlrSelection = eSelCtlrs.All Then
                If Me.ManagementGroupsToAffect.Count > 0 Then
                    Me.m_dv = New DataView(m_ProgramsTable)
                    If Me.m_ShowUnassignedPrograms Then
                        phrase = "ManagementGroupID = -1"
                    Else
                        phrase = GetMGroupWhereClause()
                    End If
                    m_dv.RowFilter = phrase
                    Me.m_dv.AllowDelete = False
                    Me.m_dv.AllowNew = False
                    Me.gridPrograms.DataSource = Me.m_dv
                Else
                    Me.m_dv = New DataView(m_ProgramsTable)
                    If Me.m_ShowUnassignedPrograms Then
                        PhraseMgrp = "ManagementGroupID = -1"
                    Else
                        PhraseMgrp = ""
                    End If
                    Me.m_dv.RowFilter = PhraseMgrp
                    Me.m_dv.AllowDelete = False
                    Me.m_dv.AllowNew = False
                    Me.gridPrograms.DataSource = Me.m_dv
                End If
            Else
                If Me.ManagementGroupsToAffect.Count > 0 Then
                    Me.m_dv = New DataView(m_ProgramsTable)
                    phrase2 = GetMGroupWhereClause()
                    If Me.ControllersToAffect.Count > 0 Then
                        ' VB Collection indexes start at 1, so this is the single controller
                        ' placed there by the combo handler or the initial load.
                        selectedControllerObject = Me.ControllersToAffect.Item(1)
                        selectedControllerKey = selectedControllerObject.ControllerID_Readonly
                        ' e.g. controller 12 with groups 3 and 7 gives "ControllerID = 12 and
                        ' (ManagementGroupID = 3 Or ManagementGroupID = 7)"; the parentheses keep
                        ' the Or list from escaping the controller condition.
                        Me.m_dv.RowFilter = "ControllerID = " & selectedControllerKey & " and (" + phrase2 + ")"
                        Me.m_dv.AllowDelete = False
                        Me.m_dv.AllowNew = False
                        Me.gridPrograms.DataSource = Me.m_dv
                    Else
                        Me.m_dv.RowFilter = phrase2
                        Me.m_dv.AllowDelete = False
                        Me.m_dv.AllowNew = False
                        Me.gridPrograms.DataSource = Me.m_dv
                    End If
                Else
                    If Me.ControllersToAffect.Count > 0 Then
                        selectedControllerObject = Me.ControllersToAffect.Item(1)
                        selectedControllerKey = selectedControllerObject.ControllerID_Readonly
                        Me.m_dv = New DataView(m_ProgramsTable)
                        If Me.m_ShowUnassignedPrograms Then
                            PhraseCtlr = "ManagementGroupID = -1"
                            Me.m_dv.RowFilter = "ControllerID = " & selectedControllerKey & " and (" + PhraseCtlr + ")"
                            Me.m_dv.AllowDelete = False
                            Me.m_dv.AllowNew = False
                            Me.gridPrograms.DataSource = Me.m_dv
                        Else
                            Me.m_dv.RowFilter = "ControllerID = " & selectedControllerKey
                            Me.m_dv.AllowDelete = False
                            Me.m_dv.AllowNew = False
                            Me.gridPrograms.DataSource = Me.m_dv
                        End If
                    Else
                        Me.m_dv = New DataView(m_ProgramsTable)
                        If Me.m_ShowUnassignedPrograms Then
                            Dim PhraseCtlr1 As String = "ManagementGroupID = -1"
                            Me.m_dv.RowFilter = PhraseCtlr1
                        Else
                            Me.m_dv.RowFilter = ""
                        End If
                        Me.m_dv.AllowDelete = False
                        Me.m_dv.AllowNew = False
                        Me.gridPrograms.DataSource = Me.m_dv
                    End If
                End If
            End If

            'activate/deactivate enable start time up down control and datagrid
            If (Me.m_dv.Count > 0) Then
                udSkipDays.Enabled = True
                gridPrograms.Enabled = True
                Me.ToolTip1.SetToolTip(gridPrograms, "")
            Else
                udSkipDays.Enabled = False
                gridPrograms.Enabled = False
                Me.ToolTip1.SetToolTip(gridPrograms, "FCP start times must be enabled to edit Skip Days")
            End If

            'datagrid housekeeping
            Me.m_g.SizeTheGrid()

            Me.Refresh()

        Catch ex As Exception
            UnexpectedExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Only a Viper central loads rows; the other central types leave the table empty. Program
    ''' members are reached by late binding on Object, so a controller whose Programs items lack
    ''' these members fails into the handler.
    ''' </summary>
    Private Sub PopulateDataTable()
        Try
            Me.m_ProgramsTable.BeginLoadData()
            Me.m_ProgramsTable.Rows.Clear()
            Dim list As ArrayList = Me.ClientDB.GetControllersColl()
            Dim strProgramName As String
            Dim iAddress As Integer
            Select Case Me.ClientDB.CentralType
                Case eFenlazoCentralTypes.FenlazoCentralInterface
                Case eFenlazoCentralTypes.FenlazoCentralLink

                Case eFenlazoCentralTypes.SmartPlayer

                Case eFenlazoCentralTypes.Viper
                    For Each lo As ILinkableControllerObject In list

                        Dim ctlr As ILinkableControllerObject = lo
                        iAddress = ctlr.GetAddress

                        For Each program As Object In CType(ctlr, Object).Programs
                            ' Prefixes the controller name so programs from different controllers
                            ' can be told apart, e.g. "[North] Zone A".
                            strProgramName = "[" & ctlr.GetName & "] " & program.ProgramName
                            ' Only start-time-enabled programs are added, which is why the
                            ' StartTimeEnabled column holds True in every row.
                            If program.StartTimeEnabled = True Then
                                ' Values follow the column order set in InitializeDataTable;
                                ' MGLinkedToID fills ManagementGroupId, where -1 is what the
                                ' unassigned filter selects. A duplicate FCPID breaks the primary
                                ' key and sends the load to the handler.
                                Me.m_ProgramsTable.Rows.Add(New Object() {program.StartTimeEnabled, _
                                    program.ControllerID, program.FCPID, program.MGLinkedToID, _
                                        strProgramName, program.SkipDays})
                            End If
                        Next
                    Next
            End Select
            Me.m_ProgramsTable.EndLoadData()
            ' Marks the loaded values as the baseline, so RejectChanges in ColumnChanged reverts
            ' to them.
            Me.m_ProgramsTable.AcceptChanges()
        Catch ex As Exception
            UnexpectedExceptionHandler.HandleException(ex, True)
        End Try
    End Sub
#End Region

#Region "public properties"
    ''' <summary>
    ''' Must be set before Load; when it is Nothing or empty, PopulateClientObjectProperties leaves
    ''' the form unpopulated.
    ''' </summary>
    Public Property InitialControllerKey() As String
    Public Property ClientDB() As IFenlazoCentralDatabase
        Get
            Return m_HDB
        End Get
        Set(ByVal Value As IFenlazoCentralDatabase)
            m_HDB = Value
            If Not Value Is Nothing Then
                TranslateControls()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Setters replace the collection object outright, and the handlers assign new Collections
    ''' instead of clearing the old ones, so a reference a caller held earlier is not updated.
    ''' </summary>
    Public Property ControllersToAffect() As Collection
        Get
            Return m_ctlrsToAffect
        End Get
        Set(ByVal Value As Collection)
            m_ctlrsToAffect = Value
        End Set
    End Property
    Public Property ManagementGroupsToAffect() As Collection
        Get
            Return m_mgrpsToAffect
        End Get
        Set(ByVal Value As Collection)
            m_mgrpsToAffect = Value
        End Set
    End Property
    Public Property ProgramsToAffect() As Collection
        Get
            Return m_fcpsToAffect
        End Get
        Set(ByVal Value As Collection)
            m_fcpsToAffect = Value
        End Set
    End Property

#End Region

#Region "events"
    ''' <summary>
    ''' "All" fills ControllersToAffect with every controller and switches to All mode. Any other
    ''' item becomes the only entry in One mode. A null selection or a failed cast leaves an empty
    ''' collection, so UpdateDataGrid drops the controller condition.
    ''' </summary>
    Private Sub cboControllers_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboControllers.SelectedIndexChanged
        Try
            If Not Me.cboControllers.SelectedItem Is Nothing Then
                If cboControllers.Text = "All" Then
                    Me.m_ctlrSelection = eSelCtlrs.All
                    Me.ControllersToAffect = New Collection
                    Dim list As ArrayList = ClientDB.GetControllersColl
                    For Each lo As ILinkableControllerObject In list
                        Dim ctlr As ILinkableControllerObject = lo
                        Me.ControllersToAffect.Add(ctlr)
                    Next
                Else
                    Me.m_ctlrSelection = eSelCtlrs.One
                    Me.ControllersToAffect = New Collection
                    Dim SelctrlrObj As ILinkableControllerObject
                    Try
                        SelctrlrObj = CType(cboControllers.SelectedItem, ILinkableControllerObject)
                        If Not SelctrlrObj Is Nothing Then
                            Me.ControllersToAffect.Add(SelctrlrObj)
                        Else
                            Me.ControllersToAffect = New Collection
                        End If
                    Catch ex As Exception
                        Me.ControllersToAffect = New Collection
                    End Try
                End If
            Else
                Me.ControllersToAffect = New Collection
            End If
            Me.UpdateDataGrid()
        Catch ex As Exception
            UnexpectedExceptionHandler.HandleException(ex, True)
        End Try

    End Sub

    ''' <summary>
    ''' Resets the table, then populates only when an initial controller key is present and the
    ''' database is Viper. The order matters: the lists are filled first, then the table, then
    ''' ControllersToAffect is seeded with the initial controller, and only then is the grid
    ''' filtered, so the first view shows that controller's programs.
    ''' </summary>
    Private Sub PopulateClientObjectProperties()
        Try
            Me.InitializeDataTable()
            Dim clientCntlr As ILinkableControllerObject
            Dim vcnt As Integer
            Dim sf As Integer
            If Me.InitialControllerKey Is Nothing Then
                vcnt = 0
            Else
                vcnt = Len(Me.InitialControllerKey)
            End If
            If vcnt > 0 AndAlso Not Me.ClientDB Is Nothing AndAlso Me.ClientDB.CentralType = eFenlazoCentralTypes.Viper Then
                sf = 1
            Else
                sf = 0
            End If
            ' sf is an Integer, and any nonzero value counts as True.
            If sf Then
                Me.PopulateControllersCombo()
                Me.PopulateMGRPsListbox()
                clientCntlr = CType(Me.ClientDB.GetControllerByKey(Me.InitialControllerKey, ""), ILinkableControllerObject)
                Me.PopulateDataTable()
                If Not clientCntlr Is Nothing Then
                    ControllersToAffect = New Collection
                    ControllersToAffect.Add(clientCntlr)
                End If
                Me.UpdateDataGrid()
                If Not clientCntlr Is Nothing Then
                    cboControllers.Text = clientCntlr.GetName
                End If
                ' Gives the program-name column 40% of the grid width and the skip-days column the
                ' remainder.
                ChangeColumnWidths(0.4)
            End If
        Catch ex As Exception
            UnexpectedExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    Private Sub frmFCPAdjustments_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Me.PopulateClientObjectProperties()
        Catch ex As Exception
            UnexpectedExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Runs only for a Viper database. For each recorded fcpid, it scans every controller's
    ''' programs for the matching FCPID, narrows m_dv to that fcpid across the whole table, and when
    ''' exactly one row matches, copies its SkipDays onto the program. It also sets SkipDate to now
    ''' plus that many days, e.g. 3 gives a date three days ahead. Only programs whose runtime type
    ''' name is VSXFCP are written.
    ''' </summary>
    Private Sub FillUpdatedCollections()
        Try
            Dim MGCntr As ILinkableManagementGroupObject
            Dim ctlrCntlr As ILinkableControllerObject
            'update the original collections

            If Me.ClientDB Is Nothing Then
                Exit Sub
            End If
            If Me.ClientDB.CentralType <> eFenlazoCentralTypes.Viper Then
                Exit Sub
            End If
            Dim db As IFenlazoCentralDatabase = Me.ClientDB
            If Me.m_changedMgrpIds.Count > 0 Then
                Dim changedIds As ICollection = Me.m_changedMgrpIds.Values
                Dim ids(changedIds.Count - 1) As Integer
                changedIds.CopyTo(ids, 0)
                Dim index As Integer
                ' Each value taken from m_changedMgrpIds is an fcpid, even though the local that
                ' receives it is named managementGroupID.
                For Each index In ids
                    Dim managementGroupID As Integer = index
                    Dim list As ArrayList = db.GetControllersColl
                    For Each lo As ILinkableControllerObject In list
                        Dim ctlr As ILinkableControllerObject = lo
                        For Each program As Object In CType(ctlr, Object).programs
                            If program.FCPID = managementGroupID Then
                                'filter for this fcpid and set the skipdays
                                Me.m_dv.RowFilter = "fcpid = " & managementGroupID
                                If Me.m_dv.Count = 1 Then
                                    Dim xx As DataRowView
                                    For Each xx In Me.m_dv
                                        If TypeName(program).ToUpper = "VSXFCP" Then
                                            program.SkipDays = CInt(xx("SkipDays"))
                                            program.SkipDate = Now.AddDays(CInt(xx("SkipDays")))
                                        End If
                                    Next
                                End If
                            End If
                        Next
                    Next
                Next
            End If

        Catch ex As Exception
            UnexpectedExceptionHandler.HandleException(ex, True)
        End Try

    End Sub

    Private Sub btSaveChanges_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        Try
            ' Writes back before clearing the cancelled flag, so a caller reading Cancelled =
            ' False after Close sees programs already updated.
            FillUpdatedCollections()
            m_cancelled = False
            Me.Close()
        Catch ex As Exception
            UnexpectedExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    Private Sub btCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Try
            m_cancelled = True
            Me.Close()
        Catch ex As Exception
            UnexpectedExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Owner-draws the controller combo. Selected items get the highlight text colour on light
    ''' blue, others the item's foreground colour on white, inside a rectangle inset by 2 px on each
    ''' side. Controller objects show their name, and any other item, i.e. the leading "All" string,
    ''' shows as "All Field Controllers".
    ''' </summary>
    Private Sub cboControllers_DrawItem(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawItemEventArgs) Handles cboControllers.DrawItem
        Try
            Dim g As Graphics = e.Graphics
            Dim lbr As Brush
            Dim clientCntlrObj As ILinkableControllerObject
            ' A negative index means no item is being drawn, e.g. an empty edit area, so only the
            ' background is painted.
            If e.Index < 0 Then
                e.DrawBackground()
                Exit Sub
            End If
            Dim obj As Object = cboControllers.Items(e.Index)
            Dim clientCntlrName As String
            Dim r As New Rectangle(e.Bounds.Location.X + 2, _
                   e.Bounds.Y + 2, e.Bounds.Width - 4, _
                   e.Bounds.Height - 4)

            ' Create brush objects of the appropriate colors for the 
            ' background of selected and unselected items. Note that 
            ' DrawItemEventArgs provides the standard brushes in the 
            ' Brushes property, but you must create brushes for any 
            ' custom colors: 
            Dim foreBrush As SolidBrush = Nothing
            Dim backBrush As SolidBrush = Nothing
            If (foreBrush Is Nothing) Then
                foreBrush = New SolidBrush(e.ForeColor)
            ElseIf (Not foreBrush.Color.Equals(e.ForeColor)) Then
                foreBrush.Dispose()
                foreBrush = New SolidBrush(e.ForeColor)
            End If
            If ((e.State And DrawItemState.Selected) = DrawItemState.Selected) Then
                lbr = SystemBrushes.HighlightText
                backBrush = New SolidBrush(Color.LightBlue)
            Else
                backBrush = New SolidBrush(Color.White)
                lbr = foreBrush
            End If

            ' Draw the background 
            e.DrawBackground()
            e.Graphics.FillRectangle(backBrush, r)
            If TypeOf (obj) Is ILinkableControllerObject Then
                clientCntlrObj = CType(obj, ILinkableControllerObject)
                clientCntlrName = clientCntlrObj.GetName
                e.Graphics.DrawString(clientCntlrName, Me.Font, lbr, _
                        e.Bounds.X + 5, e.Bounds.Y + 2)
            Else
                e.Graphics.DrawString("    " & "All Field Controllers", Me.Font, lbr, _
                        e.Bounds.X + 5, e.Bounds.Y + 2)
            End If
            ' Draw the focus rectangle if appropriate 
            e.DrawFocusRectangle()
            ' Only the two brushes created here are disposed; lbr is either the system highlight
            ' brush or foreBrush, so it is never disposed twice.
            backBrush.Dispose()
            foreBrush.Dispose()
        Catch ex As Exception
            UnexpectedExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds ManagementGroupsToAffect from the current list selection and refilters. The Clear
    ''' button is enabled only while something is selected. An InvalidCastException from a non-group
    ''' item is ignored.
    ''' </summary>
    Private Sub lstBoxMGRPs_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstBoxMGRPs.SelectedIndexChanged
        Try
            ManagementGroupsToAffect = New Collection
            Dim x As ILinkableManagementGroupObject
            If Me.lstBoxMGRPs.SelectedItems.Count > 0 Then
                For Each lo As ILinkableManagementGroupObject In Me.lstBoxMGRPs.SelectedItems
                    x = lo
                    Me.ManagementGroupsToAffect.Add(x)
                Next
                Me.btnClearSelected.Enabled = True
            Else
                Me.btnClearSelected.Enabled = False
            End If

            Me.UpdateDataGrid()
        Catch ice As InvalidCastException

        Catch ex As Exception
            UnexpectedExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' ColumnChanged fires after the value is stored. An in-range value is accepted at once, and an
    ''' out-of-range value reverts the row to its last accepted value: a SkipDays of 1200 falls back
    ''' to the previous value, while 0 through 999 are kept. Because each accepted edit resets the
    ''' row state, changed rows are tracked through m_changedMgrpIds, not through DataRowState.
    ''' </summary>
    Private Sub m_ProgramsTable_ColumnChanged(ByVal sender As Object, ByVal e As System.Data.DataColumnChangeEventArgs) Handles m_ProgramsTable.ColumnChanged
        Try
            If e.Column.ColumnName = "PercentScale" Then
                Dim checkval As Integer = CInt(e.ProposedValue)
                If (checkval >= 1) And (checkval <= 250) Then
                    e.Row.AcceptChanges()
                    e.Row.EndEdit()
                Else
                    e.Row.RejectChanges()
                End If
            ElseIf e.Column.ColumnName = "SkipDays" Then
                Dim checkval As Integer = CInt(e.ProposedValue)
                If (checkval >= 0) And (checkval <= 999) Then
                    e.Row.AcceptChanges()
                    e.Row.EndEdit()
                Else
                    e.Row.RejectChanges()
                End If
            End If
        Catch ex As Exception
            UnexpectedExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    Private Sub cboControllers_MeasureItem(ByVal sender As Object, ByVal e As System.Windows.Forms.MeasureItemEventArgs) Handles cboControllers.MeasureItem
        ' Every combo item gets a fixed 20 px height; DrawItem insets 2 px per side within it.
        e.ItemHeight = 20
    End Sub

    ''' <summary>
    ''' Records the fcpid of each row edited through the current view, so FillUpdatedCollections
    ''' knows which programs to write back. An index outside the view is ignored.
    ''' </summary>
    Private Sub m_dv_ListChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ListChangedEventArgs) Handles m_dv.ListChanged
        Try
            Select Case e.ListChangedType
                Case ComponentModel.ListChangedType.ItemChanged
                    Dim drv As DataRowView = m_dv(e.NewIndex)
                    Dim mgrpID As Integer = CInt(drv.Item("fcpid"))
                    If Not Me.m_changedMgrpIds.Contains(mgrpID) Then
                        Me.m_changedMgrpIds.Add(mgrpID, mgrpID)
                    End If
            End Select
        Catch ioe As IndexOutOfRangeException
        Catch ex As Exception
            UnexpectedExceptionHandler.HandleException(ex, True)
        End Try

    End Sub

#Region "changing of PAM selection container"
    ''' <summary>
    ''' Empties the collection first, then deselects each item. Each SetSelected call raises
    ''' lstBoxMGRPs_SelectedIndexChanged, which rebuilds the collection and refilters, so the grid
    ''' is refreshed without an explicit UpdateDataGrid here.
    ''' </summary>
    Private Sub ClearMgrpsSelection()
        Try
            Dim i As Integer
            Me.ManagementGroupsToAffect = New Collection
            If Me.lstBoxMGRPs.SelectedItems.Count > 0 Then
                Me.lstBoxMGRPs.BeginUpdate()
                For i = 0 To Me.lstBoxMGRPs.Items.Count - 1
                    Me.lstBoxMGRPs.SetSelected(i, False)
                Next
                Me.lstBoxMGRPs.EndUpdate()
            End If
        Catch ex As Exception
            UnexpectedExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    Private Sub chkShowUnassignedPrograms_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkShowUnassignedPrograms.CheckedChanged
        Try
            ' Turning unassigned on disables and clears the group list, so in both controller
            ' modes the filter falls back to the -1 condition rather than to group IDs.
            If (Me.chkShowUnassignedPrograms.Checked) Then
                Me.m_ShowUnassignedPrograms = True
                Me.lstBoxMGRPs.Enabled = False
                ClearMgrpsSelection()
                UpdateDataGrid()
            Else
                Me.m_ShowUnassignedPrograms = False
                Me.lstBoxMGRPs.Enabled = True
                UpdateDataGrid()
            End If
        Catch ex As Exception
            UnexpectedExceptionHandler.HandleException(ex, True)
        End Try

    End Sub
#End Region
    ''' <summary>
    ''' Program objects change only on Save, so rebuilding from ClientDB discards every grid edit.
    ''' Selections are cleared before PopulateClientObjectProperties re-seeds the initial
    ''' controller.
    ''' </summary>
    Private Sub btnResetChanges_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnResetChanges.Click
        Try
            Dim retval As Microsoft.VisualBasic.MsgBoxResult
            retval = MsgBox("This will reset the Program values back to their originals. Do you want to continue?", MsgBoxStyle.YesNo, "Reset Changes")
            If retval = Microsoft.VisualBasic.MsgBoxResult.Yes Then
                ClearMgrpsSelection()
                Me.ControllersToAffect = New Collection
                Me.ProgramsToAffect = New Collection
                PopulateClientObjectProperties()
            Else
                Exit Sub
            End If
        Catch ex As Exception
            UnexpectedExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Writes the spinner value into SkipDays on every row visible in the current view. Each
    ''' assignment passes through the 0–999 check in ColumnChanged and is recorded by ListChanged.
    ''' For example, 5 with three visible rows sets all three to 5 and records three fcpids.
    ''' </summary>
    Private Sub ApplySkipDays()
        Try
            If Not Me.m_dv Is Nothing Then
                Dim index As Integer
                For Each o As DataRowView In Me.m_dv
                    With Me.udSkipDays
                        o.Item("SkipDays") = .Value
                    End With
                Next
            End If
        Catch ex As Exception
            UnexpectedExceptionHandler.HandleException(ex, True)
        End Try

    End Sub
    Private Sub udSkipDays_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles udSkipDays.ValueChanged
        Try

        Catch ex As Exception
            UnexpectedExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' The name column gets the given fraction of the grid width, and the skip-days column gets
    ''' what remains less 39 px. For example, a 500 px grid at 0.4 gives 200 and 261.
    ''' </summary>
    Private Sub ChangeColumnWidths(ByVal widthRatio As Single)
        Try
            m_dgProgramName.Width = CInt(gridPrograms.Width * widthRatio)
            m_dgSkipDaysCS.Width = (gridPrograms.Width - (m_dgProgramName.Width + 39))
            gridPrograms.Refresh()
        Catch ex As Exception
            ' key strokes and stuff get down here by accident sometimes
            ' so we can't put the message handling in because of it becoming annoying and
            ' useless....
        End Try
    End Sub

    ''' <summary>
    ''' Keeps the 40/60 split as the grid is resized.
    ''' </summary>
    Private Sub gridPrograms_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles gridPrograms.Resize
        Try
            ChangeColumnWidths(0.4)
        Catch ex As Exception
            UnexpectedExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    Private Sub btnClearSelected_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClearSelected.Click
        Try
            ClearMgrpsSelection()
        Catch ex As Exception
            UnexpectedExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Applies the spinner value only to the rows the current filters show.
    ''' </summary>
    Private Sub btnApplyAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnApplyAll.Click
        Try
            ApplySkipDays()
        Catch ex As Exception
            UnexpectedExceptionHandler.HandleException(ex, True)
        End Try

    End Sub

#End Region

#Region "translation"

    ''' <summary>
    ''' Called from the ClientDB setter, so captions follow that database's translation map; each
    ''' call passes a map key.
    ''' </summary>
    Private Sub TranslateControls()
        Try
            Me.Text = TranslateMapItem("LINK_SKIPDAYS_191")
            Me.btnCancel.Text = TranslateMapItem("SMGP_CAN_129")
            Me.btnSave.Text = TranslateMapItem("SMGP_OK_128")
            Me.lblControllers.Text = TranslateMapItem("LINK_CTLR_179")
            Me.lblByMGRP.Text = TranslateMapItem("LINK_MGRP_183")
            Me.lblByPrograms.Text = TranslateMapItem("LINK_PROGS_184")
            Me.btnClearSelected.Text = TranslateMapItem("LINK_CLEAR_186")
            Me.btnResetChanges.Text = TranslateMapItem("LINK_RESET_187")
            Me.chkShowUnassignedPrograms.Text = TranslateMapItem("LINK_SHWUNASS_188")

        Catch ex As Exception
            UnexpectedExceptionHandler.HandleException(ex, True)
        End Try
    End Sub
    ''' <summary>
    ''' With no database, the key itself is returned as the caption; any failure during lookup
    ''' returns an empty string.
    ''' </summary>
    Public Function TranslateMapItem(ByVal key As String) As String Implements IMapTranslation.TranslateMapItem
        Try
            If Not Me.ClientDB Is Nothing Then
                Return Me.ClientDB.TranslateMapItem(key)
            Else
                Return key
            End If
        Catch ex As Exception
            Return ""
        End Try
    End Function
#End Region

#End Region

End Class
