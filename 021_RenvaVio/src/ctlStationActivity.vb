' Shows a station activity log for one controller picked from a tree of ACC sites, filtered by a
' start and end date, in a grid that can be printed or exported to Excel. Populate fills the tree
' from SystemObject, and selecting a controller node, changing a date or pressing refresh leads to
' PopulateCommandActivityReport, then ReadStationActivity, then CommandActivityReport, which reads
' the tree selection into _SelectedController and queries stationLogItems for the date range. Each
' row becomes a StationLogItm whose station, SSG and program names come from the selected
' controller's lists, and the list is bound to the grid. Column widths kept in htOldTrAppearance
' are reapplied after each binding, and while rePopulating is True, which it is from construction
' until the first Populate ends, the date and column handlers do nothing. Option Compare Text
' makes the = string tests here, such as the column key checks, case-insensitive.
Option Compare Text
Imports System.Data.SqlClient
Imports IMSCore.CoreFramework
Imports IMSCore
Imports AccServerCore.AccCoreFramework
Imports System.Data.Common
''' <summary>
''' TFS 899: Implmented functionality for start-end date and added store column widths functionality
''' </summary>
''' <remarks></remarks>
Public Class ctlStationActivity
    ''' <summary>
    ''' Grid column widths keyed by column Key, filled when a column's position changes and
    ''' reapplied after each rebinding; an empty table means the default widths in
    ''' grdStationActivity_InitializeLayout apply.
    ''' </summary>
    Dim htOldTrAppearance As Hashtable

#Region "Public properties"
    Public Property SelectedNodeKey() As String
        Get
            Return strSelectedNodeKey
        End Get
        Set(ByVal value As String)
            ' Setting a non-empty key runs CommandActivityReport, which also reads the current
            ' tree selection into _SelectedController; the grid itself is only refilled by
            ' PopulateCommandActivityReport.
            strSelectedNodeKey = value
            If (Not value Is Nothing) AndAlso value <> "" Then
                CommandActivityReport()
            End If
        End Set
    End Property
    Public Property SystemObject() As IMSCore.CoreFramework.IMMSSystem
        Get
            Return SystemObject1
        End Get
        Set(ByVal value As IMSCore.CoreFramework.IMMSSystem)
            SystemObject1 = value
        End Set
    End Property
    Public Property UpdateReportOnSelect() As Boolean
        Get
            Return bUpdateReportOnSelect
        End Get
        Set(ByVal value As Boolean)
            bUpdateReportOnSelect = value
        End Set
    End Property
#End Region

#Region "Public methods"
    ''' <summary>
    ''' Creates a new TreeViewNode object based on the passed controller object
    ''' </summary>
    ''' <param name="objControllerItem"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CreateTreeNode(ByVal objControllerItem As ControllerBase) As Infragistics.Win.UltraWinTree.UltraTreeNode
        Dim strNodeKey As String

        Try
            ' Controller node keys are "CTLR" plus the controller ID, so ID 7 gives "CTLR7";
            ' SelectByKey and the reselect step in Populate look nodes up by this key.
            strNodeKey = "CTLR" & objControllerItem.ControllerID

            Dim utNode As New Infragistics.Win.UltraWinTree.UltraTreeNode(strNodeKey, objControllerItem.FullName)
            utNode.Tag = objControllerItem
            Return utNode

        Catch ex As Exception
            ' After the exception is handled the function returns Nothing, which Populate checks
            ' before adding the node.
            Me.ucEH.HandleException(ex, True)
        End Try

    End Function

    ''' <summary>
    ''' Creates a new TreeViewNode object based on the passed site object
    ''' </summary>
    ''' <param name="oSite"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CreateTreeNode(ByVal oSite As IMSCore.CoreFramework.SiteBase) As Infragistics.Win.UltraWinTree.UltraTreeNode
        Dim strNodeKey As String

        Try
            ' The site key comes from a localized format string with the site ID filled in, so
            ' site keys must stay distinct from the "CTLR" controller keys for GetNodeByKey to
            ' find the right node.
            strNodeKey = String.Format(GenericCommManager.I18n.GetString("CTLS_SITE0_1680"), oSite.SiteID)

            Dim utNode As New Infragistics.Win.UltraWinTree.UltraTreeNode(strNodeKey, oSite.FullName)
            utNode.Tag = oSite
            Return utNode

        Catch ex As Exception
            Me.ucEH.HandleException(ex, True)
        End Try
    End Function

    ''' <summary>
    ''' Selects a node based on the passed string key
    ''' </summary>
    ''' <param name="strKey"></param>
    ''' <remarks></remarks>
    Public Sub SelectByKey(ByVal strKey As String)
        Dim uvNode As Infragistics.Win.UltraWinTree.UltraTreeNode

        Try
            ' A key that is missing or fails the lookup is ignored silently, leaving the current
            ' selection as it was.
            Try
                uvNode = Me.trViewSystem.GetNodeByKey(strKey)
                If uvNode IsNot Nothing Then
                    uvNode.Selected = True
                    uvNode.Expanded = True
                    ' Expanding and scrolling make the chosen node and its children visible to the
                    ' user.
                    uvNode.BringIntoView()
                End If
            Catch ex As Exception
            End Try

        Catch ex As Exception
            Me.ucEH.HandleException(ex, True)
        End Try
    End Sub
    Public Sub Populate()

        Try
            Me.trViewSystem.Nodes.Clear()
            ' The flag stays True while nodes are rebuilt and is cleared in Finally, which also
            ' runs on the Exit Sub below when no system object is set.
            rePopulating = True

            If Not SystemObject1 Is Nothing Then
                'Add ACC sites
                For Each oSite As IMSCore.CoreFramework.SiteBase In SystemObject1.SystemSites
                    ' Only ACC sites are listed; each becomes a top-level node with one child node
                    ' per controller in its SiteControllers.
                    If TypeOf oSite Is IMSCore.CoreFramework.SiteACC Then

                        Dim uvSiteNode As Infragistics.Win.UltraWinTree.UltraTreeNode
                        Dim uvNode As Infragistics.Win.UltraWinTree.UltraTreeNode

                        uvSiteNode = CreateTreeNode(oSite)
                        If uvSiteNode IsNot Nothing Then
                            'add all controllers

                            For Each oControllerNode As IMSCore.CoreFramework.ControllerBase In oSite.SiteControllers
                                uvNode = CreateTreeNode(oControllerNode)
                                If uvNode IsNot Nothing Then
                                    uvSiteNode.Nodes.Add(uvNode)
                                End If
                            Next
                        End If

                        If Not uvSiteNode Is Nothing Then
                            Me.trViewSystem.Nodes.Add(uvSiteNode)
                        End If
                    End If
                Next
            Else
                Exit Sub
            End If

            ' Reselects the previously chosen node after the rebuild; a key that no longer exists
            ' leaves nothing selected.
            If Len(Me.SelectedNodeKey) > 0 Then
                Try
                    Dim uvNode As Infragistics.Win.UltraWinTree.UltraTreeNode

                    uvNode = Me.trViewSystem.GetNodeByKey(Me.SelectedNodeKey)
                    If uvNode IsNot Nothing Then uvNode.Selected = True

                Catch ex As Exception   'don't need to do anything if the node was not found
                End Try
            End If


        Catch ex As Exception
            Me.ucEH.HandleException(ex, True)
        Finally
            rePopulating = False
        End Try

    End Sub

#End Region

#Region "Private methods"
    Private Sub ReadControllerSelectedOnTree()

        Try
            ' Leaves _SelectedController unchanged when nothing is selected or the selected node
            ' is a site, so the last chosen controller stays in use.
            If Me.trViewSystem.SelectedNodes.Count = 0 Then Exit Sub

            Dim currentNode As Infragistics.Win.UltraWinTree.UltraTreeNode
            Dim selectedController As ControllerBase
            currentNode = Me.trViewSystem.SelectedNodes(0)
            If currentNode.Tag Is Nothing Then Exit Sub
            If Not (TypeOf (currentNode.Tag) Is ControllerBase) Then Exit Sub
            selectedController = currentNode.Tag
            _SelectedController = selectedController
        Catch ex As Exception
            Me.ucEH.HandleException(ex, True)
        End Try
    End Sub
    Private Sub ReadStationActivity()
        Try
            Dim dt As DataTable
            dt = CommandActivityReport()
            ' A new list is created on every read, so an empty or failed query leaves an empty
            ' list and the grid shows the no-data label.
            _currentDataList = New StationLogItms
            If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then
                For Each dr As DataRow In dt.Rows
                    Dim newItem As New StationLogItm
                    newItem.StationIndex = dr("StationIndex")

                    If Not dr.IsNull("SSGIndex") Then
                        newItem.SSGIndex = dr("SSGIndex")
                    Else
                        ' A null SSG index becomes -1, which GetSSGName shows as "<N/A>".
                        newItem.SSGIndex = -1
                    End If

                    newItem.Station = GetStationName(newItem.StationIndex)
                    newItem.SSG = GetSSGName(newItem.SSGIndex)

                    Dim stTime As DateTime = dr("StartTime")
                    newItem.Date = stTime.ToShortDateString
                    ' StartTime is built from the Date text plus the row's time of day.
                    newItem.StartTime = newItem.Date + stTime.TimeOfDay
                    newItem.Duration = dr("Duration")
                    ' Description and Mode hold the enum member names for the stored values,
                    ' passed through StringTools.InsertSpaceBeforeCaps for display.
                    newItem.Description = StringTools.InsertSpaceBeforeCaps([Enum].GetName(GetType([enumStationEventLog]), dr("Description")))
                    newItem.Mode = StringTools.InsertSpaceBeforeCaps([Enum].GetName(GetType([enumModeID]), dr("Mode")))
                    Try
                        ' Modes listed in the first case show no program; custom manual mode gets
                        ' a 1-based label from GetCustomManualProgramName; every other mode looks
                        ' the index up in the controller's program list.
                        Select Case CType(dr("Mode"), enumModeID)
                            Case enumModeID.BlockedMode, enumModeID.ExitMode, enumModeID.ManualMode, enumModeID.MeterOnMode, enumModeID.UTCMode
                                newItem.Program = "<N/A>"

                            Case enumModeID.CustomManualProgramMode
                                newItem.Program = GetCustomManualProgramName(dr("Program"))
                            Case Else
                                newItem.Program = GetProgramName(dr("Program"))
                        End Select
                    Catch iex As Exception
                        ' If the mode conversion or lookup throws, the choice between the two
                        ' naming methods falls back to comparing the Mode text, ignoring case.
                        If String.Compare(newItem.Mode, "CustomManualProgramMode", True) = 0 Then
                            newItem.Program = GetCustomManualProgramName(dr("Program"))
                        Else
                            newItem.Program = GetProgramName(dr("Program"))
                        End If
                    End Try
                    _currentDataList.Add(newItem)
                Next
            End If
        Catch ex As Exception
            Me.ucEH.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Reads the station log items of the selected controller between the start and end dates
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CommandActivityReport() As DataTable
        Dim strSQL As String
        Dim dtResult As DataTable
        Dim startDate As Date
        Dim endDate As Date
        Try
            ReadControllerSelectedOnTree()
            ' Without a selected controller the function returns Nothing, which
            ' ReadStationActivity treats as an empty result.
            If _SelectedController Is Nothing Then Exit Function
            startDate = dtStart.Value
            Dim dayCount As Integer = 3600 * 24
            ' The end bound is moved to the last second of the end day, so an end picker at
            ' midnight gives 23:59:59 of that day and the whole day is included.
            endDate = dtEnd.Value.AddSeconds(dayCount - 1)
            'Build SQL string 
            strSQL = "Select ControllerID,StationIndex,SSGIndex,StartTime,CONVERT(char(8), DATEADD(second, duration, '0:00:00'), 108) AS [Duration], Description, Mode, programindex as [Program] from stationLogItems WHERE controllerid = " & _
                _SelectedController.ControllerID & " and starttime >= '" & _
                Format(startDate, System.Threading.Thread.CurrentThread.CurrentUICulture.DateTimeFormat.SortableDateTimePattern) & "' and startTIme <= '" & _
                Format(endDate, System.Threading.Thread.CurrentThread.CurrentUICulture.DateTimeFormat.SortableDateTimePattern) & "' Order BY StartTime"
            'Get the datatable
            Using cnPB As New SqlClient.SqlConnection(GenericCommManager.mdlApplicationFeatures.ApplicationFeaturesManager.CurrentConnectionString)
                ' The Using block disposes the connection once the table has been returned.
                dtResult = IMSCore.IMMSSQLDBAccess.IMMSSQL2005DBAccess.GetStationLogItems(cnPB, _SelectedController, strSQL)
            End Using

            Return dtResult
        Catch ex As Exception
            Me.ucEH.HandleException(ex, True)
            Return Nothing
        End Try
    End Function

    Private Sub PopulateCommandActivityReport()

        Try
            'Populate the grid
            ReadStationActivity()
            If (Me._currentDataList.Count > 0) Then
                ' Binding fires grdStationActivity_InitializeLayout first; the loop below then
                ' reapplies any stored widths over the layout defaults.
                grdStationActivity.DataSource = Me._currentDataList
                Dim m As Integer
                For m = 0 To grdStationActivity.DisplayLayout.Bands(0).Columns.Count - 1
                    ' Only columns whose key was recorded get a width; new or hidden columns keep
                    ' the width the layout gave them.
                    If htOldTrAppearance.Count > 0 Then
                        If htOldTrAppearance.ContainsKey(grdStationActivity.DisplayLayout.Bands(0).Columns(m).Key) Then
                            grdStationActivity.DisplayLayout.Bands(0).Columns(m).Width = htOldTrAppearance(grdStationActivity.DisplayLayout.Bands(0).Columns(m).Key)
                        End If
                    End If
                Next

                CtlNoDataToDisplay1.Visible = False
            Else
                ' With no rows the grid is unbound and the no-data label replaces it.
                grdStationActivity.DataSource = Nothing
                CtlNoDataToDisplay1.Visible = True
            End If
        Catch ex As Exception
            Me.ucEH.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' When True, selecting a tree node refreshes the grid at once; when False, selection only
    ''' records the node key.
    ''' </summary>
    Private bUpdateReportOnSelect As Boolean = True
    Private Sub ResetDates()
        Try
            ' Neither picker can go past today; the report opens on yesterday through today.
            Me.dtStart.MaxDate = Now.Date
            Me.dtEnd.MaxDate = Now.Date
            Dim iYesterday As Date
            iYesterday = (Now.Date).AddDays(-1)
            Me.dtStart.Value = iYesterday
            Me.dtEnd.Value = (Now.Date)
        Catch ex As Exception
            Me.ucEH.HandleException(ex, True)
        End Try

    End Sub

#End Region

#Region " Methods handling events and actions "
    Public Sub New()
        ' The width table is created first, so it already exists when any grid handler reads it.
        htOldTrAppearance = New Hashtable()
        InitializeComponent()
        Try
            ' Date changes made here do not refresh the report, because rePopulating is still True
            ' until Populate finishes.
            ResetDates()
            CtlNoDataToDisplay1.Visible = False
            CtlNoDataToDisplay1.Text = GenericCommManager.I18n.GetString("CTLS_NOSTATI_1681")

            Me.lblDates.Text = GenericCommManager.I18n.GetString("CTLS_REPORTD_1679")
            Me.Label1.Text = GenericCommManager.I18n.GetString("CTLR_START_1636")
            Me.Label2.Text = GenericCommManager.I18n.GetString("CTLR_END_1635")
            Me.btnPrint.Text = GenericCommManager.I18n.GetString("CTLL_PRINT_264")
            Me.btnExport.Text = GenericCommManager.I18n.GetString("CTLL_EXPORT_268")
            Me.btnUpdate.Text = GenericCommManager.I18n.GetString("CTLS_REFRESH_1678")

        Catch ex As Exception
            Me.ucEH.HandleException(ex, True)
        End Try

    End Sub
    Private Sub dtp_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dtStart.ValueChanged
        Try
            If Me.rePopulating Then Exit Sub

            ' Moving the start past the end pushes the end to the day after the start, or to the
            ' latest allowed date when that day is beyond it. Setting
            ' dtEnd fires dtpEnd_ValueChanged, which also refreshes the report.
            If Me.dtEnd.Value < Me.dtStart.Value Then
                Me.dtEnd.Value = If(Me.dtStart.Value.Date.AddDays(1) > Me.dtEnd.MaxDate, Me.dtEnd.MaxDate, Me.dtStart.Value.Date.AddDays(1))
            End If
            PopulateCommandActivityReport()

        Catch ex As Exception
            Me.ucEH.HandleException(ex, True)
        End Try
    End Sub

    Private Sub dtpEnd_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dtEnd.ValueChanged
        Try
            If Me.rePopulating Then Exit Sub

            ' An end date before the start moves the start to the day before the end; setting
            ' dtStart fires dtp_ValueChanged, which refreshes the report as well.
            If Me.dtStart.Value > Me.dtEnd.Value Then
                Me.dtStart.Value = Me.dtEnd.Value.Date.AddDays(-1)
            End If
            PopulateCommandActivityReport()

        Catch ex As Exception
            Me.ucEH.HandleException(ex, True)
        End Try

    End Sub

    Private Sub grdStationActivity_AfterColPosChanged(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.AfterColPosChangedEventArgs) Handles grdStationActivity.AfterColPosChanged
        Try
            If Not Me.rePopulating Then
                ' Widths of every visible column are recorded afresh each time, replacing the
                ' earlier set; hidden columns such as StationIndex are left out.
                htOldTrAppearance.Clear()
                For cnt As Integer = 0 To grdStationActivity.DisplayLayout.Bands(0).Columns.Count - 1
                    If (grdStationActivity.DisplayLayout.Bands(0).Columns(cnt).Hidden = False) Then
                        htOldTrAppearance.Add(grdStationActivity.DisplayLayout.Bands(0).Columns(cnt).Key, grdStationActivity.DisplayLayout.Bands(0).Columns(cnt).Width)
                    End If
                Next
            End If
        Catch ex As Exception
            Me.ucEH.HandleException(ex, True)
        End Try
    End Sub

    Private Sub grdStationActivity_InitializeLayout(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.InitializeLayoutEventArgs) Handles grdStationActivity.InitializeLayout
        Try
            e.Layout.AutoFitStyle = Infragistics.Win.UltraWinGrid.AutoFitStyle.ExtendLastColumn
            e.Layout.Override.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.RowSelect
            ' Nothing is formatted until the grid has columns and a bound data source; with no
            ' source any unbound columns are removed.
            If grdStationActivity.DisplayLayout.Bands(0).Columns.Count = 0 Then Exit Sub
            If grdStationActivity.DataSource Is Nothing Then
                e.Layout.Bands(0).Columns.ClearUnbound()
                Exit Sub
            End If
            Dim c As Integer
            For c = 0 To grdStationActivity.DisplayLayout.Bands(0).Columns.Count - 1
                grdStationActivity.DisplayLayout.Bands(0).Columns(c).CellAppearance.TextHAlign = Infragistics.Win.HAlign.Left

                If grdStationActivity.DisplayLayout.Bands(0).Columns(c).Key = "StationIndex" Then
                    ' StationIndex is right-aligned, every other column left-aligned; StationIndex
                    ' is then hidden when present.
                    grdStationActivity.DisplayLayout.Bands(0).Columns(c).CellAppearance.TextHAlign = Infragistics.Win.HAlign.Right
                End If
            Next

            If grdStationActivity.DisplayLayout.Bands(0).Columns.Exists("StationIndex") Then grdStationActivity.DisplayLayout.Bands(0).Columns("StationIndex").Hidden = True

            Dim oCurrentCulture As New System.Globalization.CultureInfo(System.Globalization.CultureInfo.CurrentCulture.Name)

            ' .Customize the Start time column
            Dim dtpPattern As String = oCurrentCulture.DateTimeFormat.LongTimePattern

            If grdStationActivity.DisplayLayout.Bands(0).Columns.Exists("StartTime") Then
                ' The quoted space in the format string is a literal separator between the
                ' culture's short date and long time patterns.
                grdStationActivity.DisplayLayout.Bands(0).Columns("StartTime").Format = oCurrentCulture.DateTimeFormat.ShortDatePattern & "' '" & oCurrentCulture.DateTimeFormat.LongTimePattern
                grdStationActivity.DisplayLayout.Bands(0).Columns("StartTime").Header.Caption = GenericCommManager.I18n.GetString("FORM_STARTTI_62")
            End If

            ' Once widths have been recorded, the fixed defaults below are skipped so they do not
            ' overwrite the user's sizes.
            If htOldTrAppearance.Count > 0 Then
                Exit Sub
            End If

            If grdStationActivity.DisplayLayout.Bands(0).Columns.Exists("StartTime") Then
                grdStationActivity.DisplayLayout.Bands(0).Columns("StartTime").Width = 130
            End If

            If grdStationActivity.DisplayLayout.Bands(0).Columns.Exists("Duration") Then
                grdStationActivity.DisplayLayout.Bands(0).Columns("Duration").Width = 75
            End If

            If grdStationActivity.DisplayLayout.Bands(0).Columns.Exists("SSG") Then
                grdStationActivity.DisplayLayout.Bands(0).Columns("SSG").Width = 85
            End If
        Catch ex As Exception
            Me.ucEH.HandleException(ex, True)
        End Try
    End Sub

    Private Sub trViewSystem_AfterSelect(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinTree.SelectEventArgs) Handles trViewSystem.AfterSelect
        Try
            ' Selecting a node sets SelectedNodeKey, whose setter already runs
            ' CommandActivityReport; PopulateCommandActivityReport then runs the query again to
            ' fill the grid.
            If Not TypeOf sender Is Infragistics.Win.UltraWinTree.UltraTree Then Exit Sub

            Dim oTree As Infragistics.Win.UltraWinTree.UltraTree

            oTree = sender

            If oTree.SelectedNodes.Count > 0 Then
                Me.SelectedNodeKey = oTree.SelectedNodes(0).Key

                If Me.UpdateReportOnSelect Then
                    PopulateCommandActivityReport()
                End If
            End If
        Catch ex As Exception
            Me.ucEH.HandleException(ex, True)
        End Try
    End Sub
#End Region
    Private Function GetSSGName(ByVal SSGIndex As Integer) As String
        Dim strName As String
        Try
            ' Only SSG indices 0 through 19 are looked up, through the controller's ACCController
            ' SSG list; any other value, including the -1 set for nulls, shows "<N/A>".
            If SSGIndex >= 0 And SSGIndex <= 19 Then
                strName = CType(_SelectedController, ACCController).SSGList.Item(SSGIndex).Name
            Else
                strName = "<N/A>"
            End If
            Return strName

        Catch ex As Exception
            Me.ucEH.HandleException(ex, True)
            Return vbNullString
        End Try
    End Function
    Private Function GetStationName(ByVal StationIndex As Integer) As String
        Dim strName As String
        Try
            ' Indices 240 to 245 get fixed or localized labels without a station list lookup.
            If StationIndex = 245 Then
                Return GenericCommManager.I18n.GetString("CTLS_CUSTOMM_1682")
            ElseIf StationIndex = 244 Then
                Return GenericCommManager.I18n.GetString("CTLS_DELAYBE_1683")
            ElseIf StationIndex = 240 Then
                Return "PMV #1"
            ElseIf StationIndex = 241 Then
                Return "PMV #2"
            ElseIf StationIndex = 242 Then
                Return "PMV #3"
            ElseIf StationIndex = 243 Then
                Return "PMV #4"
            Else
                Try
                    ' When the lookup throws, the station gets a generic label, so index 12 shows
                    ' as "Station 12" and the row is still listed.
                    strName = Me._SelectedController.StationList.Item(StationIndex).FullName
                Catch ex As Exception
                    Return "Station " & StationIndex
                End Try
            End If
            Return strName

        Catch ex As Exception
            Me.ucEH.HandleException(ex, True)
            Return vbNullString
        End Try
    End Function
    Private Function GetStationSafeName(ByVal StationIndex As Integer) As String
        Dim strName As String
        Try
            Try
                ' A failed lookup gives an upper-case generic label, so index 3 shows as "STATION
                ' 3".
                strName = Me._SelectedController.StationList.Item(StationIndex).SafeName
            Catch ex As Exception
                Return "STATION " & StationIndex
            End Try
            Return strName

        Catch ex As Exception
            Me.ucEH.HandleException(ex, True)
            Return vbNullString
        End Try
    End Function
    Private Function GetCustomManualProgramName(ByVal ProgramIndex As Integer) As String
        Dim strName As String
        Try
            ' The stored index counts from zero, so index 0 is shown as "Cust. Man. 1".
            ProgramIndex = ProgramIndex + 1
            strName = "Cust. Man. " & ProgramIndex
            Return strName

        Catch ex As Exception
            Me.ucEH.HandleException(ex, True)
            Return vbNullString
        End Try
    End Function
    Private Function GetProgramName(ByVal ProgramIndex As Integer) As String
        Dim strName As String
        Try
            ' A failed program lookup goes to the exception handler and returns vbNullString,
            ' leaving the Program cell empty.
            strName = Me._SelectedController.ProgramsList.Item(ProgramIndex).LetterandName
            Return strName

        Catch ex As Exception
            Me.ucEH.HandleException(ex, True)
            Return vbNullString
        End Try
    End Function

    Private Sub btnUpdate_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnUpdate.Click
        Try
            ' An end before the start is set equal to the start; that fires dtpEnd_ValueChanged,
            ' which refreshes the grid, and the call below refreshes it again.
            If Me.dtEnd.Value < Me.dtStart.Value Then
                Me.dtEnd.Value = Me.dtStart.Value
            End If
            PopulateCommandActivityReport()
        Catch ex As Exception
            Me.ucEH.HandleException(ex, True)
        End Try
    End Sub

    Private Sub btnPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrint.Click
        Try
            ' DirectCast of an unbound (Nothing) data source gives Nothing, which goes to the same
            ' message as an empty list.
            Dim tmpDS As StationLogItms = DirectCast(Me.grdStationActivity.DataSource, StationLogItms)
            If tmpDS Is Nothing OrElse tmpDS.Count = 0 Then
                MessageBox.Show(GenericCommManager.I18n.GetString("CTLS_NOSTATI_1684"), GenericCommManager.I18n.GetString("CTLL_PRINTRE_265"), _
                    MessageBoxButtons.OK, MessageBoxIcon.Information)
            Else
                CtlUltraReportPrinter1.GridPointer = Me.grdStationActivity
                ' The printer works from the live grid and its current width, so column order and
                ' sizes on screen carry into the preview.
                CtlUltraReportPrinter1.ReportWidth = Me.grdStationActivity.Width
                If CtlUltraReportPrinter1.CanShowPreview(Me.grdStationActivity) Then
                    CtlUltraReportPrinter1.UltraPrintPreviewDialog1.ShowDialog(Me)
                End If
            End If
        Catch ex As Exception
            Me.ucEH.HandleException(ex, True)
        End Try
    End Sub

    Private Sub btnExport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExport.Click
        Dim sf As New SaveFileDialog

        Try
            ' The dialog starts with this default file under the common application data Reports
            ' folder, and overwriting an existing file needs the user's confirmation.
            Dim filePath As String = GenericCommManager.mdlApplicationFeatures.ApplicationFeaturesManager.CommonApplicationDataFolderPath & "\Reports\StationActivityReport.xls"
            Dim tmpDS As StationLogItms = DirectCast(Me.grdStationActivity.DataSource, StationLogItms)
            If tmpDS Is Nothing OrElse tmpDS.Count = 0 Then
                MessageBox.Show(GenericCommManager.I18n.GetString("CTLS_NOSTATI_1685"), GenericCommManager.I18n.GetString("CTLA_EXPORTR_1242"), _
              MessageBoxButtons.OK, MessageBoxIcon.Information)
            Else
                sf.OverwritePrompt = True
                sf.FileName = filePath
                sf.DefaultExt = "xls"
                sf.Filter = "Excel files (*.xls)|*.xls"
                sf.InitialDirectory = filePath
                If sf.ShowDialog = DialogResult.OK Then
                    filePath = sf.FileName
                    If Not Me.CtlUltraReportPrinter1 Is Nothing Then
                        Me.CtlUltraReportPrinter1.UltraGridExcelExporter1.Export(Me.grdStationActivity, filePath)

                        Try
                            ' Opens the exported file with whatever program the system has for
                            ' that extension; if that fails, the export still stands and nothing
                            ' is reported.
                            Process.Start(filePath)
                        Catch ex As Exception

                        End Try

                    End If
                End If
            End If
        Catch ex As Exception
            Me.ucEH.HandleException(ex, True)
        Finally
            Try
                ' The dialog is disposed in Finally, so it is released whether the export worked,
                ' was cancelled or threw.
                If Not sf Is Nothing Then sf.Dispose()
            Catch ex As Exception
                Me.ucEH.HandleException(ex, True)
            End Try
        End Try
    End Sub

    Private Sub CtlUltraReportPrinter1_FormatColumns(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.ExcelExport.InitializeColumnEventArgs) Handles CtlUltraReportPrinter1.FormatColumns
        Try
            ' Sets Excel number formats on export. Date gets a month/day/year format with a locale
            ' tag, and StartTime shows time only in 24-hour form when IMMSTools.Is24HourFormat is
            ' set, otherwise date and 12-hour time with AM/PM.
            If e.Column.Key = "Date" Then
                e.ExcelFormatStr = "[$-409]mm/dd/yyyy;@"
            ElseIf e.Column.Key = "StartTime" Then
                If IMSCore.IMMSTools.Is24HourFormat Then
                    e.ExcelFormatStr = "H:mm:ss;@"
                Else
                    e.ExcelFormatStr = "[$-409]m/d/yy h:mm:ss AM/PM;@"
                End If
            End If
        Catch ex As Exception
            Me.ucEH.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Every handler in the control sends caught exceptions here, so a failure shows through this
    ''' handler and does not propagate to the caller.
    ''' </summary>
    Private ucEH As New L337Toolkit.UnexpectedExceptionHandler("ctlStationActivity")
    Private strSelectedNodeKey As String
    Private SystemObject1 As IMSCore.CoreFramework.IMMSSystem
    ''' <summary>
    ''' Starts True so that date changes during construction do nothing until Populate has run once.
    ''' </summary>
    Private rePopulating As Boolean = True
    Private _currentDataList As StationLogItms
    ''' <summary>
    ''' The controller behind the last selected controller node; the name lookups and the query read
    ''' it, and only ReadControllerSelectedOnTree sets it.
    ''' </summary>
    Private _SelectedController As ControllerBase
End Class
