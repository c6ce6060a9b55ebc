' Lays out the station grid for the current controller type and manages SSG objects on ACC
' controllers: creating one with a runtime per program, emptying one, and adding or removing its
' Station members. The handlers share m_SelectedSSG. The add and remove handlers refresh it from
' GetSSG before acting, and DeleteSSG and ActivateGridRow read it. An SSG's LocalID is 1-based, so
' LocalID - 1 indexes both the grdSSGs rows and each program's RuntimesSSGs list, and these must
' stay in step. After each change the code calls Populate to rebuild the views and raises
' ValueChanged.
Option Compare Text

Imports System.ComponentModel
Imports IMSCore.CoreFramework
Imports IMSCore.IMMSEnums
Imports ControllerEmulation
Imports GenericCommManager
Imports GenericCommManager.mdlApplicationFeatures
Imports Infragistics.Win.UltraWinGrid

Partial Public Class ctlStationSettings
    Inherits System.Windows.Forms.UserControl

#Region "Interface Declarations"

   ''' <summary>
   ''' The SSG the add, remove and delete actions work on. AddStation and RemoveStation reload it
   ''' from GetSSG, and DeleteSSG and ActivateGridRow use whatever it last held.
   ''' </summary>
   Private m_SelectedSSG As SSG
   ''' <summary>
   ''' Shared exception handler; every handler here passes its exceptions to it instead of letting
   ''' them reach the caller.
   ''' </summary>
   Private m_UnexpectedExHandler As New L337Toolkit.UnexpectedExceptionHandler("ctlStationSettings")
#End Region
#Region "Public Events"
#End Region
#Region "Private Members"

   ''' <summary>
   ''' Greys out the name and flow-related cells for maintenance users. Grid row n is matched to
   ''' StationList(n) by index, so the grid rows must be in StationList order.
   ''' </summary>
   Private Sub RestatusUI()
      Try
         If Controller Is Nothing Then Return

         If ApplicationFeaturesManager.UserType = EnumUserType.Maintenance Then
            ' The loop runs over StationList.Count, so the grid needs at least that many rows or
            ' Rows(n) throws and the handler takes over.
            For n As Integer = 0 To Controller.StationList.Count - 1
               Dim sd As IStationDevice = Controller.StationList(n)
               Dim m_Cell As UltraGridCell
               For Each m_Cell In gridStations.Rows(n).Cells
                  Select Case m_Cell.Column.Key
                     Case "Name", "DisplayedFlow", "WaterFlowSetting", "FlowDesignationFormatted", _
                        "FlowLimitPercentage", "FlowAlarmDelayFormatted"
                        gridStations.Rows(n).Cells(m_Cell.Column.Key).Appearance.BackColor = Color.LightGray
                  End Select
               Next

            Next
         End If
      Catch ex As Exception
         m_UnexpectedExHandler.HandleException(ex, True)
      End Try
   End Sub
   ''' <summary>
   ''' Returns False only when the controller is an ACCController and the device at index l is an
   ''' SSG; every other device, and any non-ACC controller, gives True. If an exception reaches the
   ''' handler, the function ends without a Return and so yields False, the Boolean default.
   ''' </summary>
   Private Function m_lvwSSGMembers_ItemDrag(ByVal e As IStationDevice, ByVal l As Integer) As Boolean
      Try
         If TypeOf Me._Controller Is ACCController Then
            Dim sd As IStationDevice
            sd = Me._Controller.StationDevices.Item(l)

            If TypeOf sd Is SSG Then Return False
            Return True
         End If
         Return True
      Catch ex As Exception
         m_UnexpectedExHandler.HandleException(ex, True)
      End Try
   End Function

   ''' <summary>
   ''' Runs before the active cell loses focus, so the edited value is pushed out before the grid
   ''' moves to another cell.
   ''' </summary>
   Private Sub gridStations_BeforeCellDeactivate(ByVal e As Object, ByVal l As CancelEventArgs) Handles gridStations.BeforeCellDeactivate
      Try
         CellDataPropagation()
      Catch ex As Exception
         m_UnexpectedExHandler.HandleException(ex, True)
      End Try
   End Sub

   Private Sub gridStations_InitializeLayout(ByVal e As Object, ByVal l As InitializeLayoutEventArgs) Handles gridStations.InitializeLayout
      Try

         ' Set before any early return, so cell-select clicking applies even when there is no
         ' controller or data source.
         l.Layout.Override.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.CellSelect
         If Controller Is Nothing Then Return
         If gridStations.DisplayLayout.Bands(0).Columns.Count = 0 Then Return
         ' With no data source, unbound columns are cleared and the rest of the layout is skipped,
         ' because the named columns below would not exist.
         If gridStations.DataSource Is Nothing Then
            l.Layout.Bands(0).Columns.ClearUnbound()
            Return
         End If
         ' Centers every column first; FormattedID and Name are then set back to left alignment in
         ' either branch.
         For n As Integer = 0 To gridStations.DisplayLayout.Bands(0).Columns.Count - 1
            gridStations.DisplayLayout.Bands(0).Columns(n).CellAppearance.TextHAlign = Infragistics.Win.HAlign.Center
         Next

         ' ACC and ACCDecoder show the full set: both master valves, cycle and soak, and the flow
         ' designation, limit and alarm delay columns.
         If _Controller.ControllerType = ControllerType_e.ACC OrElse _Controller.ControllerType = ControllerType_e.ACCDecoder Then
            ' Visible positions count from 1 here. In this branch the order is #, Name, MV1, MV2,
            ' Cycle, Soak, Flow, FlowDesignation, FlowLimit, AlarmDelay, FlowUnits.
            gridStations.DisplayLayout.Bands(0).Columns("FormattedID").Header.VisiblePosition = 1
            gridStations.DisplayLayout.Bands(0).Columns("FormattedID").Width = 65
            gridStations.DisplayLayout.Bands(0).Columns("FormattedID").Header.Caption = "#"
            gridStations.DisplayLayout.Bands(0).Columns("FormattedID").CellAppearance.TextHAlign = Infragistics.Win.HAlign.Left

            gridStations.DisplayLayout.Bands(0).Columns("Name").Header.VisiblePosition = 2
            gridStations.DisplayLayout.Bands(0).Columns("Name").Header.Caption = I18n.GetString("FRMC_NAME_294")
            gridStations.DisplayLayout.Bands(0).Columns("Name").CellAppearance.TextHAlign = Infragistics.Win.HAlign.Left

            gridStations.DisplayLayout.Bands(0).Columns("MasterValve").Header.VisiblePosition = 3
            gridStations.DisplayLayout.Bands(0).Columns("MasterValve").CellDisplayStyle = CellDisplayStyle.PlainText
            gridStations.DisplayLayout.Bands(0).Columns("MasterValve").Header.Caption = I18n.GetString("CTLS_MV1_2071")

            gridStations.DisplayLayout.Bands(0).Columns("MasterValve2").Header.VisiblePosition = 4
            gridStations.DisplayLayout.Bands(0).Columns("MasterValve2").CellDisplayStyle = CellDisplayStyle.PlainText
            gridStations.DisplayLayout.Bands(0).Columns("MasterValve2").Header.Caption = I18n.GetString("CTLS_MV2_2072")

            gridStations.DisplayLayout.Bands(0).Columns("Cycle").Header.VisiblePosition = 5
            gridStations.DisplayLayout.Bands(0).Columns("Cycle").Header.Caption = I18n.GetString("CTLS_CYCLEHR_1704")
            gridStations.DisplayLayout.Bands(0).Columns("Soak").Header.VisiblePosition = 6
            gridStations.DisplayLayout.Bands(0).Columns("Soak").Header.Caption = I18n.GetString("CTLS_SOAKHRM_1705")

            gridStations.DisplayLayout.Bands(0).Columns("Flow").Header.VisiblePosition = 7
            gridStations.DisplayLayout.Bands(0).Columns("Flow").Header.Caption = I18n.GetString("FRMD_FLOW_332")
            gridStations.DisplayLayout.Bands(0).Columns("FlowDesignation").Header.VisiblePosition = 8
            gridStations.DisplayLayout.Bands(0).Columns("FlowDesignation").Header.Caption = I18n.GetString("CTLS_FLOWDES_1706")
            gridStations.DisplayLayout.Bands(0).Columns("FlowLimit").Header.VisiblePosition = 9
            gridStations.DisplayLayout.Bands(0).Columns("FlowLimit").Header.Caption = I18n.GetString("CTLS_FLOWLIM_1708")
            gridStations.DisplayLayout.Bands(0).Columns("AlarmDelay").Header.VisiblePosition = 10
            gridStations.DisplayLayout.Bands(0).Columns("AlarmDelay").Header.Caption = I18n.GetString("CTLS_ALARMDE_1709")

            gridStations.DisplayLayout.Bands(0).Columns("FlowUnits").Width = 75
            gridStations.DisplayLayout.Bands(0).Columns("FlowUnits").Header.VisiblePosition = 11
            gridStations.DisplayLayout.Bands(0).Columns("FlowUnits").Header.Caption = I18n.GetString("CTLS_FLOWUNI_1707")
         Else

            gridStations.DisplayLayout.Bands(0).Columns("FormattedID").Header.VisiblePosition = 1
            gridStations.DisplayLayout.Bands(0).Columns("FormattedID").Width = 65
            gridStations.DisplayLayout.Bands(0).Columns("FormattedID").Header.Caption = "#"
            gridStations.DisplayLayout.Bands(0).Columns("FormattedID").CellAppearance.TextHAlign = Infragistics.Win.HAlign.Left

            gridStations.DisplayLayout.Bands(0).Columns("Name").Header.VisiblePosition = 2
            gridStations.DisplayLayout.Bands(0).Columns("Name").CellAppearance.TextHAlign = Infragistics.Win.HAlign.Left
            gridStations.DisplayLayout.Bands(0).Columns("Name").Header.Caption = I18n.GetString("FRMC_NAME_294")

            gridStations.DisplayLayout.Bands(0).Columns("MasterValve").Header.VisiblePosition = 3
            gridStations.DisplayLayout.Bands(0).Columns("MasterValve").CellDisplayStyle = CellDisplayStyle.PlainText
            gridStations.DisplayLayout.Bands(0).Columns("MasterValve").Header.Caption = I18n.GetString("CTLS_MV1_2071")

            ' Other models never show the second master valve. The first one is hidden only for
            ' ACC, which takes the branch above.
            gridStations.DisplayLayout.Bands(0).Columns("MasterValve2").Hidden = True
            If Controller.ControllerType <> ControllerType_e.ACC Then
               gridStations.DisplayLayout.Bands(0).Columns("MasterValve").Hidden = False
            Else
               gridStations.DisplayLayout.Bands(0).Columns("MasterValve").Hidden = True
            End If
            gridStations.DisplayLayout.Bands(0).Columns("Cycle").Header.VisiblePosition = 4
            gridStations.DisplayLayout.Bands(0).Columns("Cycle").Header.Caption = I18n.GetString("CTLS_CYCLEHR_1704")
            gridStations.DisplayLayout.Bands(0).Columns("Soak").Header.VisiblePosition = 5
            gridStations.DisplayLayout.Bands(0).Columns("Soak").Header.Caption = I18n.GetString("CTLS_SOAKHRM_1705")
            ' ACC has no cycle or soak columns.
            If _Controller.ControllerType = ControllerType_e.ACC Then
               gridStations.DisplayLayout.Bands(0).Columns("Cycle").Hidden = True
               gridStations.DisplayLayout.Bands(0).Columns("Soak").Hidden = True
            End If
            gridStations.DisplayLayout.Bands(0).Columns("Flow").Header.VisiblePosition = 6
            ' Removes any cell image from the Flow column for these models; the ACC branch leaves
            ' it unchanged.
            gridStations.DisplayLayout.Bands(0).Columns("Flow").CellAppearance.Image = Nothing
            gridStations.DisplayLayout.Bands(0).Columns("Flow").Header.Caption = I18n.GetString("FRMD_FLOW_332")
            gridStations.DisplayLayout.Bands(0).Columns("FlowUnits").Header.VisiblePosition = 7
            gridStations.DisplayLayout.Bands(0).Columns("FlowUnits").Header.Caption = I18n.GetString("CTLS_FLOWUNI_1707")
            ' The flow designation, limit and alarm delay columns are shown only for ACC and
            ' ACCDecoder.
            gridStations.DisplayLayout.Bands(0).Columns("FlowDesignation").Hidden = True
            gridStations.DisplayLayout.Bands(0).Columns("FlowLimit").Hidden = True
            gridStations.DisplayLayout.Bands(0).Columns("AlarmDelay").Hidden = True
         End If

      Catch ex As Exception
         m_UnexpectedExHandler.HandleException(ex, True)
      End Try
   End Sub


   ''' <summary>
   ''' Creates an SSG only on an ACCController; any other controller exits after the member list has
   ''' been cleared. Example: with 2 SSGs already present, the new one is named "SSG 3" with LocalID
   ''' 3, and its runtimes sit at index 2 of each program's RuntimesSSGs.
   ''' </summary>
   Private Sub btnAddSSG_Click(ByVal e As Object, ByVal l As EventArgs) Handles btnAddSSG.Click
      Try

         Dim newSSG As SSG
         Dim ii As Integer

         Dim sprogram As ProgramBase

         newSSG = New SSG
         lvwSSGMembers.Items.Clear()

         If TypeOf Me._Controller Is ACCController Then
            ii = (DirectCast(Me._Controller, ACCController)).SSGList.Count + 1
         Else
            Exit Sub
         End If

         Dim newID As Integer

         ' NextID holds the next unused ID for the table; it is read here and advanced only after
         ' the UI refresh below.
         newID = _Controller.Site.System.NextID(IMSCore.IMMSEnums.TableType.SSGs_O)

         newSSG.Name = "SSG " & CStr(ii)
         newSSG.SSGID = newID
         newSSG.LocalID = ii
         newSSG.Controller = Me._Controller

         Dim sParam As ACCController
         sParam = Me._Controller
         ' The SSG is appended, so its LocalID (Count + 1) matches its 1-based position in SSGList
         ' and in grdSSGs.
         sParam.SSGList.add(newSSG)


         ' add runtimes loop
         Dim sSSGRuntime As RuntimeBase
         ' Adds one runtime per program so RuntimesSSGs grows in step with SSGList. Each program
         ' must be an ACCProgram or the DirectCast throws, leaving the SSG added without all of
         ' its runtimes.
         For Each sprogram In Me._Controller.ProgramsList

            ' Each runtime takes the current runtime counter as its ID, and the counter is bumped
            ' right after so the next program gets a fresh ID.
            sSSGRuntime = New RuntimeBase(Me._Controller.Site.System.NextID(IMSCore.IMMSEnums.TableType.RuntimesSSGs_O), 0, sprogram, newSSG)

            DirectCast(sprogram, ACCProgram).RuntimesSSGs.Add(sSSGRuntime)
            Me._Controller.Site.System.NextID(IMSCore.IMMSEnums.TableType.RuntimesSSGs_O) += 1
         Next

         Call Populate()

         RaiseEvent ValueChanged(Me)
         ' Advanced only after Populate and the event; if either throws, the handler runs and the
         ' SSG ID counter is left unchanged.
         _Controller.Site.System.NextID(IMSCore.IMMSEnums.TableType.SSGs_O) += 1
         ' The new SSG was appended last, so the last grid row is the one selected.
         grdSSGs.Rows(grdSSGs.Rows.Count - 1).Selected = True
      Catch ex As Exception
         m_UnexpectedExHandler.HandleException(ex, True)
      End Try

   End Sub


   ''' <summary>
   ''' Empties the selected SSG rather than removing it from SSGList. It also zeroes the matching
   ''' runtime in each program, so LocalIDs and runtime indexes stay aligned. Populate,
   ''' ActivateGridRow and ValueChanged run even when nothing is selected.
   ''' </summary>
   Private Sub DeleteSSG()
      Dim n As Integer
      Try
         If Me.m_SelectedSSG IsNot Nothing Then
            ' Iterates from the end so each Remove does not shift the members still to be visited.
            For n = Me.m_SelectedSSG.Count - 1 To 0 Step -1
               Dim sd As Station = Me.m_SelectedSSG.Item(n)
               Me.m_SelectedSSG.Remove(sd)
            Next
            If TypeOf Controller Is ACCController Then
               Dim tt As ProgramBase
               Dim trt As RuntimeBase
               For Each tt In Controller.ProgramsList
                  ' Uses LocalID - 1 as the runtime index; for LocalID 2 this is RuntimesSSGs(1)
                  ' in every program.
                  trt = DirectCast(tt, ACCProgram).RuntimesSSGs.Item(m_SelectedSSG.LocalID - 1)
                  If trt IsNot Nothing Then trt.Duration = 0
               Next
            End If
         End If
         Populate()
         ActivateGridRow()
         RaiseEvent ValueChanged(Me)
      Catch ex As Exception
         m_UnexpectedExHandler.HandleException(ex, True)
      End Try
   End Sub

   ''' <summary>
   ''' Selects the grid row for the current SSG, for example row 0 for LocalID 1. It returns quietly
   ''' when there is no controller or no selection.
   ''' </summary>
   Private Sub ActivateGridRow()
      Try
         If Me._Controller Is Nothing OrElse Me.m_SelectedSSG Is Nothing Then Return
         grdSSGs.Rows(Me.m_SelectedSSG.LocalID - 1).Activate()
         grdSSGs.Rows(Me.m_SelectedSSG.LocalID - 1).Selected = True
      Catch ex As Exception
         m_UnexpectedExHandler.HandleException(ex, True)
      End Try
   End Sub
   ''' <summary>
   ''' Maintenance users get a permission message and cannot delete. Others must confirm with OK,
   ''' and Cancel or no selection changes nothing.
   ''' </summary>
   Private Sub btnDelete_Click(ByVal e As Object, ByVal l As EventArgs) Handles btnDelete.Click
      Try
         If ApplicationFeaturesManager.UserType = EnumUserType.Maintenance Then
            MessageBox.Show(I18n.GetString("GUIS_USERDOE_1111"), I18n.GetString("GUIS_USERPER_1112"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

            Return
         End If
         If Me.m_SelectedSSG IsNot Nothing Then
            If MsgBox(I18n.GetString("CTLS_AREYOUS_1710"), MsgBoxStyle.OkCancel) = MsgBoxResult.Ok Then
               DeleteSSG()
            Else
               Return
            End If
         End If
      Catch ex As Exception
         m_UnexpectedExHandler.HandleException(ex, True)
      End Try
   End Sub

   ''' <summary>
   ''' Adds the selected stations from lvwStations to the SSG chosen through GetSSG. Maintenance
   ''' users are blocked, and an SSG that already has 4 or more members is refused.
   ''' </summary>
   Private Sub AddStation(ByVal e As Object, ByVal l As EventArgs) Handles btnAddStation.Click
      Try
         If Me.lvwStations.SelectedItems Is Nothing Then
            Return
         End If
         If ApplicationFeaturesManager.UserType = EnumUserType.Maintenance Then
            MessageBox.Show(I18n.GetString("GUIS_USERDOE_1111"), I18n.GetString("GUIS_USERPER_1112"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return
         End If
         Me.m_SelectedSSG = GetSSG()
         If Me.m_SelectedSSG Is Nothing Then
            MessageBox.Show(I18n.GetString("CTLS_PLEASES_1711"))
            Return
         Else

            ' The limit is checked against the member count before the add; the selected stations
            ' are then added in full.
            If Me.m_SelectedSSG.Count >= 4 Then
               MsgBox(I18n.GetString("CTLS_THISSEL_2240"))
               Return
            Else
               Dim n As Integer
               Dim sd As Station
               ' With more than 4 stations selected, the add goes ahead only after the user
               ' confirms with OK. If the user cancels, nothing is added but the refresh below
               ' still runs.
               If Me.lvwStations.SelectedItems.Count > 4 Then
                  If MsgBox(I18n.GetString("CTLS_YOUCANA_2243"), MsgBoxStyle.OkCancel) = MsgBoxResult.Ok Then
                     For n = 0 To Me.lvwStations.Items.Count - 1
                        If Me.lvwStations.Items.Item(n).Selected Then
                           ' Each list item's Tag carries its Station, so Tag is the station added
                           ' to the SSG.
                           sd = Me.lvwStations.Items.Item(n).Tag
                           ' check for nothing
                           If sd Is Nothing Then Continue For
                           Me.m_SelectedSSG.Add(sd)
                        End If

                     Next
                     RaiseEvent ValueChanged(Me)
                  End If
               Else
                  For n = 0 To Me.lvwStations.Items.Count - 1
                     If Me.lvwStations.Items.Item(n).Selected Then
                        sd = Me.lvwStations.Items.Item(n).Tag
                        ' check for nothing
                        If sd Is Nothing Then Continue For
                        Me.m_SelectedSSG.Add(sd)
                     End If

                  Next
                  RaiseEvent ValueChanged(Me)
               End If
            End If
         End If

         ' Reached only with a non-Nothing SSG, because the Nothing case returned above. This
         ' rebuilds the views and re-selects the SSG's grid row at LocalID - 1.
         Call Populate()
         m_lvwSSGMembers_ItemDrop(Me.m_SelectedSSG)
         grdSSGs.Rows(Me.m_SelectedSSG.LocalID - 1).Activate()
         grdSSGs.Rows(Me.m_SelectedSSG.LocalID - 1).Selected = True
      Catch ex As Exception
         m_UnexpectedExHandler.HandleException(ex, True)
      End Try
   End Sub

   ''' <summary>
   ''' Removes the selected members from the SSG returned by GetSSG. Afterwards every SSG left with
   ''' no members has its runtimes zeroed in all programs. The refresh and ValueChanged run even
   ''' when GetSSG returns Nothing.
   ''' </summary>
   Private Sub RemoveStation()
      Dim n As Integer
      Dim s As Station
      Try

         If Me.lvwSSGMembers.SelectedItems Is Nothing Then Return
         Me.m_SelectedSSG = GetSSG()
         If Me.m_SelectedSSG Is Nothing Then
            MessageBox.Show(I18n.GetString("CTLS_PLEASES_2099"))

         Else
            If Me.m_SelectedSSG.Count > 0 Then
               Dim rt As RuntimeBase
               ' Walks backward, so removals do not shift earlier indexes. Member n is paired with
               ' list item n, so lvwSSGMembers must list the members in the same order as the SSG.
               For n = Me.m_SelectedSSG.Count - 1 To 0 Step -1

                  s = Me.m_SelectedSSG.Item(n)
                  If Me.lvwSSGMembers.Items.Item(n).Selected Then
                     Dim o As Object = Me.lvwSSGMembers.Items.Item(n).Tag
                     ' A member is removed only when its list item is selected and that item's
                     ' Station has the same StationID.
                     If Not o Is Nothing AndAlso TypeOf o Is Station AndAlso s.StationID = DirectCast(o, Station).StationID Then
                        Me.m_SelectedSSG.Remove(s)
                     End If
                  End If
               Next
               ' The controller is cast to ACCController without a type check, so any other
               ' controller throws here and the outer handler takes over.
               For Each ss As SSG In DirectCast(Controller, ACCController).SSGList
                  If ss.Count = 0 Then
                     For Each pp As ACCProgram In Controller.ProgramsList
                        ' Errors while zeroing one runtime, such as a missing index, are swallowed
                        ' so the remaining programs and SSGs are still processed.
                        Try

                           rt = pp.RuntimesSSGs(ss.LocalID - 1)
                           rt.Duration = 0
                        Catch ex As Exception
                        End Try
                     Next

                  End If

               Next
            End If
         End If
         ' Passes m_SelectedSSG as it now stands, which can be Nothing when GetSSG found no
         ' selection.
         Call Populate()
         m_lvwSSGMembers_ItemDrop(Me.m_SelectedSSG)
         RaiseEvent ValueChanged(Me)
      Catch ex As Exception
         m_UnexpectedExHandler.HandleException(ex, True)
      End Try
   End Sub

#End Region

End Class
