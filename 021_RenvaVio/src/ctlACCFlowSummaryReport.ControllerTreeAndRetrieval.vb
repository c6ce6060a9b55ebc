' Builds a check-box tree of sites and their controllers, turns the controllers picked in that
' tree into a flow-totals request sent through the system's communication manager, and lays out
' the grid that shows the results. The two GetTreeStructure overloads fill the tree. The
' AfterCheck handler keeps parent and child check states consistent, using
' flg_CheckUncheckChildNodes to stop its own changes from re-entering it. The retrieve button
' combines GetSelectedControllers and GetFilters into one command and marks mblnFlowTotalsRequest.
' The grid layout handler formats either a DataTable source or a fixed set of period columns, and
' the populate routines move grid filling onto the UI thread.
Option Compare Text

Imports BellaNia
Imports GenericCommManager.mdlDeclarations
Imports IMSCore.CoreFramework
Imports L337Toolkit
Imports Infragistics.Win
Imports Infragistics.Win.UltraWinGrid
Imports Infragistics.Win.UltraWinToolbars
Imports Infragistics.Win.Misc
Imports Infragistics.Win.UltraWinExplorerBar
Imports Infragistics.Win.UltraWinTabControl
Imports Infragistics.Win.UltraWinTree
Imports Infragistics.Win.UltraWinChart

Partial Public Class ctlACCFlowSummaryReport
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Gate for tvwSystem_AfterCheck. While it is False the handler exits at once. It is cleared
    ''' just before the handler changes parent nodes, so those programmatic changes do not trigger
    ''' another propagation pass, and it is set back to True at the end of the handler.
    ''' </summary>
    Private flg_CheckUncheckChildNodes As Boolean = True
    ''' <summary>
    ''' Exception handler shared by every routine in this class. It is built with the control's
    ''' name.
    ''' </summary>
    Private mobjException As New UnexpectedExceptionHandler("ctlACCFlowSummaryReport")

    ''' <summary>
    ''' Flag to indicate that we issued a flow totals request command.
    ''' </summary>
    Private mblnFlowTotalsRequest As Boolean

    ''' <summary>
    ''' Within this code the only write is the reset to False in the Finally of
    ''' tvwSystem_AfterCheck, so any check-box change clears it.
    ''' </summary>
    Private mblnNeedToRepopulate As Boolean


    ''' <summary>
    ''' Adds a node for the site under MainNode and links the site to it through IMMSItem. Then it
    ''' adds one child per qualifying controller. The loop variable is typed ControllerBase, so the
    ''' inner call binds to the controller overload, and each branch is exactly two levels: site,
    ''' then controllers.
    ''' </summary>
    Private Sub GetTreeStructure(ByRef CommanderNode As SiteBase, ByRef MainNode As CommanderTreenode)
        Try
            Dim objController As ControllerBase
            Dim chNode As CommanderTreenode

            chNode = New CommanderTreenode(CommanderNode)
            MainNode.Nodes.Add(chNode)
            ' CType throws if the site does not implement that interface. The node has already
            ' been added by then, so it stays in the tree with no IMMSItem and no controller
            ' children.
            chNode.IMMSItem = CType(CommanderNode, ControllerEmulation.SharedLib.IIMMSCommander)

            For Each objController In CommanderNode.SiteControllers
                ' ControllerType is used directly as a condition. Controllers whose value converts
                ' to False are left out of the tree.
                If objController.ControllerType Then
                    GetTreeStructure(objController, chNode)
                End If
            Next

        Catch ex As Exception
            mobjException.HandleException(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Creates a leaf node whose text is the controller's FullName, adds it under the site node and
    ''' links the controller through IMMSItem.
    ''' </summary>
    Private Sub GetTreeStructure(ByRef objController As ControllerBase, ByRef MainNode As CommanderTreenode)
        Try
            Dim chNode As CommanderTreenode
            Dim intIdx As Integer

            chNode = New CommanderTreenode(objController)
            intIdx = CType(objController.Site.SiteControllers, System.Collections.Generic.List(Of IMSCore.CoreFramework.ControllerBase)).IndexOf(objController)
            chNode.Text = objController.FullName
            MainNode.Nodes.Add(chNode)
            chNode.IMMSItem = CType(objController, ControllerEmulation.SharedLib.IIMMSCommander)
            ' EnsureVisible expands the ancestors of the new node and scrolls to it, so every site
            ' that gets at least one controller ends up expanded.
            chNode.EnsureVisible()
        Catch ex As Exception

            mobjException.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Depth-first search that returns True as soon as any descendant, at any depth, is checked.
    ''' The node's own state is ignored and a leaf returns False. For example, a site whose
    ''' controllers are A (unchecked) and B (checked) returns True on reaching B.
    ''' </summary>
    Private Function HasCheckedChildNodes(ByVal node As TreeNode) As Boolean
        If node.Nodes.Count = 0 Then Return False

        Dim childNode As TreeNode
        For Each childNode In node.Nodes
            If childNode.Checked Then
                Return True
            Else
                If HasCheckedChildNodes(childNode) Then Return True
            End If
        Next

        Return False

    End Function

    ''' <summary>
    ''' Sets treeNode and its whole subtree to nodeChecked, in pre-order. If an exception occurs,
    ''' the walk stops and the nodes not yet visited keep their old state.
    ''' </summary>
    Private Sub CheckAllChildNodes(ByVal treeNode As TreeNode, ByVal nodeChecked As Boolean)
        Dim node As TreeNode
        Try
            treeNode.Checked = nodeChecked
            For Each node In treeNode.Nodes
                CheckAllChildNodes(node, nodeChecked)
            Next
        Catch ex As Exception
            mobjException.HandleException(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Pushes the new state of the clicked node down to its subtree, then recomputes up to two
    ''' ancestor levels: each one is checked exactly when some descendant is checked. For example,
    ''' with root R, site S and controller C, unchecking C when it was S's only checked child sets S
    ''' to False. R then becomes False unless another site or controller under it is still checked.
    ''' </summary>
    Private Sub tvwSystem_AfterCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvwSystem.AfterCheck
        Dim node As TreeNode
        Dim eventsource As TreeNode
        Dim nodeChecked As Boolean

        Try
            If Me.flg_CheckUncheckChildNodes = False Then Exit Sub

            eventsource = e.Node

            nodeChecked = eventsource.Checked

            ' Setting Checked on a child raises AfterCheck for that child while the gate is still
            ' True. Each child's event therefore runs its own downward pass and parent recompute
            ' as a nested call of this handler.
            For Each node In e.Node.Nodes
                CheckAllChildNodes(node, nodeChecked)
            Next

            If eventsource.Parent IsNot Nothing Then
                ' The parent is a top-level node, so only the parent is recomputed.
                If eventsource.Parent.Parent Is Nothing Then
                    ' Cleared before the parent changes, so the AfterCheck events they raise exit
                    ' at once. Otherwise the parent's new state would be pushed back down and, for
                    ' example, checking one controller would check all of its siblings.
                    Me.flg_CheckUncheckChildNodes = False
                    If HasCheckedChildNodes(eventsource.Parent) = True Then
                        eventsource.Parent.Checked = True
                    Else
                        eventsource.Parent.Checked = False
                    End If
                Else
                    Me.flg_CheckUncheckChildNodes = False
                    If HasCheckedChildNodes(eventsource.Parent) = True Then
                        eventsource.Parent.Checked = True
                        If HasCheckedChildNodes(eventsource.Parent.Parent) = True Then
                            eventsource.Parent.Parent.Checked = True
                        Else
                            eventsource.Parent.Parent.Checked = False
                        End If
                    Else
                        eventsource.Parent.Checked = False
                        If HasCheckedChildNodes(eventsource.Parent.Parent) = True Then
                            eventsource.Parent.Parent.Checked = True
                        Else
                            eventsource.Parent.Parent.Checked = False
                        End If
                    End If
                End If
            End If
            ' Reopens the gate so that the next user click propagates again.
            Me.flg_CheckUncheckChildNodes = True
        Catch ex As Exception
            mobjException.HandleException(ex)
        Finally
            Me.mblnNeedToRepopulate = False
        End Try
    End Sub

    ''' <summary>
    ''' Checks every top-level node. Each change raises AfterCheck, which cascades the check down to
    ''' every site and controller.
    ''' </summary>
    Private Sub btnViewAll_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnViewAll.Click
        Try
            For Each objNode As TreeNode In Me.tvwSystem.Nodes
                objNode.Checked = True
            Next
        Catch ex As Exception
            mobjException.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Unchecks every top-level node. AfterCheck then clears the subtrees in the same way.
    ''' </summary>
    Private Sub btnHideAll_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnHideAll.Click
        Try
            For Each objNode As TreeNode In Me.tvwSystem.Nodes
                objNode.Checked = False
            Next
        Catch ex As Exception
            mobjException.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Collects the controllers two levels below the first root node; nodes in other roots or at
    ''' other depths are ignored. In check-box mode it gathers every checked node, skipping
    ''' duplicates with Contains. Otherwise it returns as soon as it finds the selected node, so the
    ''' list holds at most one item. It returns Nothing when the tree is empty or an exception is
    ''' handled, for example when a node is not a CommanderTreenode.
    ''' </summary>
    Private Function GetSelectedControllers() As List(Of ControllerEmulation.IController)
        Try
            If Me.tvwSystem.Nodes.Count = 0 Then Exit Function
            Dim objRootNode As CommanderTreenode
            Dim objNodeCollection As TreeNodeCollection
            Dim objSelectedControllers As List(Of ControllerEmulation.IController)

            ' Implicit cast of the first root node. It throws if that node is not a
            ' CommanderTreenode.
            objRootNode = Me.tvwSystem.Nodes(0)
            objNodeCollection = objRootNode.Nodes
            objSelectedControllers = New List(Of ControllerEmulation.IController)
            If Me.tvwSystem.CheckBoxes = True Then
                For Each tStation As CommanderTreenode In objNodeCollection
                    For Each tChannel As CommanderTreenode In tStation.Nodes
                        If tChannel.Checked Then
                            If Not objSelectedControllers.Contains(tChannel.IMMSItem) Then
                                objSelectedControllers.Add(tChannel.IMMSItem)
                            End If
                        End If
                    Next
                Next
            Else
                For Each tStation As CommanderTreenode In objNodeCollection
                    For Each tChannel As CommanderTreenode In tStation.Nodes
                        ' IsSelected is True only for the tree's single SelectedNode.
                        If tChannel.IsSelected Then
                            If Not objSelectedControllers.Contains(tChannel.IMMSItem) Then
                                objSelectedControllers.Add(tChannel.IMMSItem)
                                Return objSelectedControllers
                            End If
                        End If
                    Next
                Next
            End If
            Return objSelectedControllers
        Catch ex As Exception
            mobjException.HandleException(ex)
        End Try

    End Function

    ''' <summary>
    ''' Copies the four category check boxes into the request options, one flag per box. With no
    ''' boxes checked, every flag is False.
    ''' </summary>
    Private Function GetFilters() As GetFlowTotalsOptions
        Dim objOptions As GetFlowTotalsOptions

        objOptions.ForController = chkController.Checked
        objOptions.ForProgram = chkProgram.Checked
        objOptions.ForStation = chkStation.Checked
        objOptions.ForSSG = chkSSG.Checked
        Return objOptions
    End Function

    ''' <summary>
    ''' Builds a flow-totals command for the checked or selected controllers and runs it through the
    ''' system's communication manager. The results are not handled here; mblnFlowTotalsRequest is
    ''' set so that later code can tell the response came from this request. In this routine the
    ''' flag is cleared only when an exception is caught.
    ''' </summary>
    Private Sub btnRetrieveFlow_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnRetrieveFlow.Click
        Try
            Dim objFlowTotalsCommand As CommAction
            Dim objSelectedControllers As List(Of ControllerEmulation.IController)

            objFlowTotalsCommand = New GenericCommManager.mdlDeclarations.CommAction
            objFlowTotalsCommand.DevRef = Me.SystemObject
            objSelectedControllers = GetSelectedControllers()
            mblnFlowTotalsRequest = True
            ' Nothing from GetSelectedControllers, whether from an empty tree or a handled error,
            ' is treated the same as an empty selection: a warning is shown and no command is
            ' sent.
            If objSelectedControllers Is Nothing OrElse objSelectedControllers.Count = 0 Then
                MessageBox.Show("No controllers selected!", "Retrieve Flow Totals", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Else
                objFlowTotalsCommand.Action = CommActionType_e.DO_ACCESS_GET_FLOW_TOTALS
                Dim objFlowTotalsParams As New FlowTotalsParameters
                objFlowTotalsParams.Categories = GetFilters()
                objFlowTotalsParams.AddRange(objSelectedControllers)
                objFlowTotalsCommand.CmdData = objFlowTotalsParams
                objFlowTotalsCommand.DevType = DeviceType_e.System
                objFlowTotalsCommand.ISACCOnly = True
                ' ExecuteCommCommand takes no argument, so the command must be placed in
                ' ActiveCommand before it is called.
                Me.SystemObject.ComMGR.ActiveCommand = objFlowTotalsCommand
                Me.SystemObject.ComMGR.ExecuteCommCommand()
            End If

        Catch ex As Exception
            mobjException.HandleException(ex)
            mblnFlowTotalsRequest = False
        End Try
    End Sub

    ''' <summary>
    ''' Sets the column layout whenever the grid binds. With no data source it clears unbound
    ''' columns and stops. With a SystemObject present, a DataTable source gets renamed, hidden and
    ''' date-ordered columns, and any other source gets the fixed set of period columns. Card view
    ''' is applied afterwards in every case where the grid has a data source.
    ''' </summary>
    Private Sub gridACCFlowTotals_InitializeLayout(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.InitializeLayoutEventArgs) Handles gridACCFlowTotals.InitializeLayout
        Try
            If Not sender Is Nothing Then
                Dim objUltraGrid As Infragistics.Win.UltraWinGrid.UltraGrid
                e.Layout.Override.CellClickAction = CellClickAction.CellSelect

                objUltraGrid = sender

                If objUltraGrid.DataSource Is Nothing Then
                    e.Layout.Bands(0).Columns.ClearUnbound()
                    Exit Sub
                End If
                If Not Me.SystemObject Is Nothing Then
                    If objUltraGrid.DisplayLayout.Bands(0).Columns.Count = 0 Then
                        Exit Sub
                    End If
                    If objUltraGrid.DataSource Is Nothing Then
                        e.Layout.Bands(0).Columns.ClearUnbound()
                        Exit Sub
                    End If


                    ' Every column starts left-aligned and vertically centred. The non-DataTable
                    ' branch later switches the period columns to right alignment.
                    For intIdx As Integer = 0 To objUltraGrid.DisplayLayout.Bands(0).Columns.Count - 1
                        objUltraGrid.DisplayLayout.Bands(0).Columns(intIdx).CellAppearance.TextHAlign = HAlign.Left
                        objUltraGrid.DisplayLayout.Bands(0).Columns(intIdx).CellAppearance.TextVAlign = VAlign.Middle
                    Next

                    'Sort Columns
                    If TypeOf objUltraGrid.DataSource Is DataTable Then
                        ' Each column is guarded with Exists. Any other error in this block is
                        ' swallowed, leaving the layout only partly applied with no message.
                        Try

                            objUltraGrid.DisplayLayout.AutoFitStyle = AutoFitStyle.None
                            If objUltraGrid.DisplayLayout.Bands(0).Columns.Exists("ID") Then
                                objUltraGrid.DisplayLayout.Bands(0).Columns("ID").Hidden = True
                            End If
                            If objUltraGrid.DisplayLayout.Bands(0).Columns.Exists("Selected") Then
                                objUltraGrid.DisplayLayout.Bands(0).Columns("Selected").Header.VisiblePosition = 1
                            End If
                            If objUltraGrid.DisplayLayout.Bands(0).Columns.Exists("ReportDate") Then
                                objUltraGrid.DisplayLayout.Bands(0).Columns("ReportDate").Header.VisiblePosition = 2
                            End If
                            If objUltraGrid.DisplayLayout.Bands(0).Columns.Exists("Flow") Then
                                objUltraGrid.DisplayLayout.Bands(0).Columns("Flow").Header.VisiblePosition = 3
                            End If
                            If objUltraGrid.DisplayLayout.Bands(0).Columns.Exists("locationid") Then
                                objUltraGrid.DisplayLayout.Bands(0).Columns("locationid").Hidden = True
                            End If
                            If objUltraGrid.DisplayLayout.Bands(0).Columns.Exists("controllerid") Then
                                objUltraGrid.DisplayLayout.Bands(0).Columns("controllerid").Hidden = True
                            End If
                            If objUltraGrid.DisplayLayout.Bands(0).Columns.Exists("controllername") Then
                                objUltraGrid.DisplayLayout.Bands(0).Columns("controllername").Header.Caption = "Controller"
                                objUltraGrid.DisplayLayout.Bands(0).Columns("controllername").Header.VisiblePosition = 2
                            End If
                            If objUltraGrid.DisplayLayout.Bands(0).Columns.Exists("locationname") Then
                                objUltraGrid.DisplayLayout.Bands(0).Columns("locationname").Header.Caption = "Site"
                                objUltraGrid.DisplayLayout.Bands(0).Columns("locationname").Header.VisiblePosition = 1
                            End If
                            ' Because of Option Compare Text, this table-name test ignores case.
                            ' Columns whose captions parse as dates are collected, sorted, and
                            ' then placed at their sorted index plus 3, so they follow the fixed
                            ' columns in date order. For example, three date columns get positions
                            ' 3, 4 and 5, earliest first. Equal dates share the first matching
                            ' index.
                            If CType(objUltraGrid.DataSource, DataTable).TableName = "ControllerFlows" Then
                                Dim objTempDateList As New List(Of Date)
                                Dim objTempDate As Date
                                Dim intPos As Integer
                                'sort date columns
                                For intIdx As Integer = 0 To objUltraGrid.DisplayLayout.Bands(0).Columns.Count - 1
                                    ' IsDate and Date.TryParse both read the caption using the
                                    ' current culture's date formats.
                                    If IsDate(objUltraGrid.DisplayLayout.Bands(0).Columns(intIdx).Header.Caption) Then
                                        If Date.TryParse(objUltraGrid.DisplayLayout.Bands(0).Columns(intIdx).Header.Caption, objTempDate) Then
                                            objTempDateList.Add(objTempDate)
                                        End If
                                    End If
                                Next
                                objTempDateList.Sort()
                                For intIdx As Integer = 0 To objUltraGrid.DisplayLayout.Bands(0).Columns.Count - 1
                                    If IsDate(objUltraGrid.DisplayLayout.Bands(0).Columns(intIdx).Header.Caption) Then
                                        If Date.TryParse(objUltraGrid.DisplayLayout.Bands(0).Columns(intIdx).Header.Caption, objTempDate) Then
                                            ' If TryParse fails even though IsDate accepted the
                                            ' caption, intPos keeps its value from the previous
                                            ' date column.
                                            intPos = objTempDateList.IndexOf(objTempDate) + 3
                                        End If
                                        ' A failure to place one column is ignored, so the
                                        ' remaining date columns are still positioned.
                                        Try
                                            objUltraGrid.DisplayLayout.Bands(0).Columns(intIdx).Header.VisiblePosition = intPos
                                        Catch ex As Exception
                                        End Try

                                    End If
                                Next
                            End If

                        Catch ex As Exception

                        End Try

                    Else
                        ' Every column named here is accessed directly, so a source that lacks any
                        ' of them throws. The outer handler then catches the exception, and the
                        ' rest of the layout, including card view, is skipped.
                        objUltraGrid.DisplayLayout.Bands(0).Columns("System").Header.VisiblePosition = 1
                        objUltraGrid.DisplayLayout.Bands(0).Columns("System").CellAppearance.TextHAlign = HAlign.Left
                        objUltraGrid.DisplayLayout.Bands(0).Columns("Site").Header.VisiblePosition = 2
                        objUltraGrid.DisplayLayout.Bands(0).Columns("Site").CellAppearance.TextHAlign = HAlign.Left
                        objUltraGrid.DisplayLayout.Bands(0).Columns("Controller").Header.VisiblePosition = 3
                        objUltraGrid.DisplayLayout.Bands(0).Columns("Controller").CellAppearance.TextHAlign = HAlign.Left
                        objUltraGrid.DisplayLayout.Bands(0).Columns("Program").Header.VisiblePosition = 4
                        objUltraGrid.DisplayLayout.Bands(0).Columns("Station").Header.VisiblePosition = 5
                        objUltraGrid.DisplayLayout.Bands(0).Columns("Today").Header.VisiblePosition = 6
                        objUltraGrid.DisplayLayout.Bands(0).Columns("Today").CellAppearance.TextHAlign = HAlign.Right
                        ' N0 shows whole numbers with group separators, so 12345.6 is displayed as
                        ' 12,346 in a culture that uses commas.
                        objUltraGrid.DisplayLayout.Bands(0).Columns("Today").Format = "N0"
                        objUltraGrid.DisplayLayout.Bands(0).Columns("Yesterday").Header.VisiblePosition = 7
                        objUltraGrid.DisplayLayout.Bands(0).Columns("Yesterday").CellAppearance.TextHAlign = HAlign.Right
                        objUltraGrid.DisplayLayout.Bands(0).Columns("Yesterday").Format = "N0"
                        objUltraGrid.DisplayLayout.Bands(0).Columns("ThisWeek").Header.VisiblePosition = 8
                        objUltraGrid.DisplayLayout.Bands(0).Columns("ThisWeek").CellAppearance.TextHAlign = HAlign.Right
                        objUltraGrid.DisplayLayout.Bands(0).Columns("ThisWeek").Format = "N0"
                        objUltraGrid.DisplayLayout.Bands(0).Columns("LastWeek").Header.VisiblePosition = 9
                        objUltraGrid.DisplayLayout.Bands(0).Columns("LastWeek").CellAppearance.TextHAlign = HAlign.Right
                        objUltraGrid.DisplayLayout.Bands(0).Columns("LastWeek").Format = "N0"
                        objUltraGrid.DisplayLayout.Bands(0).Columns("ThisMonth").Header.VisiblePosition = 10
                        objUltraGrid.DisplayLayout.Bands(0).Columns("ThisMonth").CellAppearance.TextHAlign = HAlign.Right
                        objUltraGrid.DisplayLayout.Bands(0).Columns("ThisMonth").Format = "N0"
                        objUltraGrid.DisplayLayout.Bands(0).Columns("LastMonth").Header.VisiblePosition = 11
                        objUltraGrid.DisplayLayout.Bands(0).Columns("LastMonth").CellAppearance.TextHAlign = HAlign.Right
                        objUltraGrid.DisplayLayout.Bands(0).Columns("LastMonth").Format = "N0"
                        objUltraGrid.DisplayLayout.Bands(0).Columns("ThisYear").Header.VisiblePosition = 12
                        objUltraGrid.DisplayLayout.Bands(0).Columns("ThisYear").CellAppearance.TextHAlign = HAlign.Right
                        objUltraGrid.DisplayLayout.Bands(0).Columns("ThisYear").Format = "N0"
                        objUltraGrid.DisplayLayout.Bands(0).Columns("LastYear").Header.VisiblePosition = 13
                        objUltraGrid.DisplayLayout.Bands(0).Columns("LastYear").CellAppearance.TextHAlign = HAlign.Right
                        objUltraGrid.DisplayLayout.Bands(0).Columns("LastYear").Format = "N0"
                        ' Captions get spaces only for display; the keys used to access the
                        ' columns stay unchanged.
                        objUltraGrid.DisplayLayout.Bands(0).Columns("ThisWeek").Header.Caption = "This Week"
                        objUltraGrid.DisplayLayout.Bands(0).Columns("LastWeek").Header.Caption = "Last Week"
                        objUltraGrid.DisplayLayout.Bands(0).Columns("ThisMonth").Header.Caption = "This Month"
                        objUltraGrid.DisplayLayout.Bands(0).Columns("LastMonth").Header.Caption = "Last Month"
                        objUltraGrid.DisplayLayout.Bands(0).Columns("ThisYear").Header.Caption = "This Year"
                        objUltraGrid.DisplayLayout.Bands(0).Columns("LastYear").Header.Caption = "Last Year"

                        ' Called only after the period columns are positioned and formatted.
                        createFlowTotalDateRangeCombo()
                    End If
                End If

                ' CreateCardTemplate runs before CardView is turned on. Turning card view off
                ' resets the card settings so that a later switch back starts from the template
                ' again.
                If Me.chkCardView.Checked = True Then
                    CreateCardTemplate()
                    objUltraGrid.DisplayLayout.Bands(0).CardView = True
                Else
                    objUltraGrid.DisplayLayout.Bands(0).CardSettings.Reset()
                    objUltraGrid.DisplayLayout.Bands(0).CardView = False
                End If

            End If

        Catch ex As Exception
            Me.mobjException.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' When called from a background thread, it re-invokes itself on the UI thread through Invoke,
    ''' which blocks the caller until that call finishes. On the UI thread it goes straight to
    ''' PopulateFlowTotalDataGridNoThreadSafe.
    ''' </summary>
    Private Sub PopulateFlowTotalDataGridNoThread()
        Try
            If Me.InvokeRequired Then
                Me.Invoke(New UpdateUI(AddressOf PopulateFlowTotalDataGridNoThread))
            Else
                PopulateFlowTotalDataGridNoThreadSafe()
            End If
        Catch ex As Exception
            Me.mobjException.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Marshals to the UI thread in the same way, then delegates to
    ''' PopulateFlowTotalDataGridNoThread. Both entry points therefore end in
    ''' PopulateFlowTotalDataGridNoThreadSafe, running on the UI thread.
    ''' </summary>
    Private Sub PopulateFlowTotalDataGridThreadSafe()
        Try
            If Me.InvokeRequired Then
                Me.Invoke(New UpdateUICtl(AddressOf PopulateFlowTotalDataGridThreadSafe))
            Else
                PopulateFlowTotalDataGridNoThread()
            End If
        Catch ex As Exception
            Me.mobjException.HandleException(ex, True)
        End Try
    End Sub

End Class
