' Connects the controller settings page's captions and input fields to the controller object it
' edits. SetText fills every caption from the localized string table. Each field's KeyPress,
' Validating, Validated or change handler writes the edited value into Controller, or into its
' ACCController form for ACC-only settings. Name and address edits also rewrite the commander tree
' node caption as a zero-padded address followed by the name. Several handlers skip write-back
' while loadingGUI is set, and every handler passes its exceptions to exceptionHandler, so that
' field must be assigned before any event fires.
Option Compare Text

Imports System.Runtime.InteropServices
Imports L337Toolkit
Imports IMSCore
Imports IMSCore.CoreFramework
Imports ControllerEmulation
Imports System.Text
Imports GenericCommManager
Imports Infragistics.Win
Imports Infragistics.Win.UltraWinToolbars
Imports System.Collections.Generic
Imports System.Windows.Forms
Imports SMapSurface
Imports SMapToolbars
Imports Infragistics.Win.UltraWinGrid
Imports Infragistics.Documents.Report.Table
Imports Infragistics.Documents.Report
Imports Infragistics.Documents.Excel
Imports Microsoft.VisualBasic
Imports Infragistics.Win.UltraWinTree


Partial Public Class ctlControllerSettings
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Receives the exceptions caught in this file; SetText passes False as the second argument and
    ''' every other method passes True.
    ''' </summary>
    Private exceptionHandler As UnexpectedExceptionHandler
    ''' <summary>
    ''' While True, Controller_RefreshGui ignores the controller's RefreshGui event, so neither the
    ''' comm-check snapshot nor Populate runs.
    ''' </summary>
    Private loadingGUI3 As Boolean
    ''' <summary>
    ''' While True, the unit, max-flow, daylight-saving and address-list handlers and ForceFocusLost
    ''' leave the controller untouched; the name, description and contact handlers do not check it.
    ''' </summary>
    Private loadingGUI As Boolean
    ''' <summary>
    ''' Rebuilt from the ACC controller on each accepted refresh; for other controller types it
    ''' keeps whatever value it last held.
    ''' </summary>
    Private commCheckInfo As ControllerCommCheckInfo

    ''' <summary>
    ''' Any failure here is reported with False, unlike the edit handlers below, which pass True.
    ''' </summary>
    Private Sub SetText()
        Try


            lblName.Text = I18n.GetString("CTLA_NAME_1226") ' "Name:"
            lblType.Text = I18n.GetString("FRMC_TYPE_301") ' "Type:"

            ' The detected-value boxes for station count, ADM1 and firmware start out showing the
            ' localized N/A text.
            txtDetectedStationCount.Text = I18n.GetString("CTLC_NA_2149") 'N/A
            btnAutoCorrectStationCount.Text = I18n.GetString("CTLC_COUNT_1305") ' Live Count
            btnCommCheck.Text = I18n.GetString("CTLC_COMMCHE_1286") '"Comm Check"
            txtADM1Present.Text = I18n.GetString("CTLC_NA_2149") 'N/A

            txtBoxFirmwareVersion.Text = I18n.GetString("CTLC_NA_2149") 'N/A
            lblDetectedStationCount.Text = I18n.GetString("CTLC_STATION_1307") '"Detected Station Count:"
            lblStationCount.Text = I18n.GetString("CTLC_STATION_1308")  '"Station Count Setting:"
            lblADM1.Text = I18n.GetString("CTLC_ADM_1309")   '"ADM1: "
            lblRevNum.Text = I18n.GetString("CTLC_FACEPAC_1310")   '"Face Pack: "
            lblDaylightSavings.Text = I18n.GetString("CTLC_USEDAYL_1311") '"Use Daylight Savings Time"
            lblACCAddress.Text = I18n.GetString("CTLC_ACCADDR_1312")  '"ACC Address:"
            lblUnits.Text = I18n.GetString("FRMD_UNITS_334")  '"Units"
            lblMaxWaterFlow.Text = I18n.GetString("CTLC_VERIFYF_1313") '"Verify Flow Checking Volume:"
            lblDescription.Text = I18n.GetString("CTLC_DESCRIP_1314") ' "Description"
            chkICCV2.Text = I18n.GetString("CTLC_ICCVERS_1315") ' "ICC version 2.0"
            lblControllerSettings.Text = I18n.GetString("CTLC_CONTROL_1316") ' "Controller Settings:"
            lblPumpMVSettings.Text = I18n.GetString("CTLC_PUMPMAS_1317") '  "Pump/M.V. Station Settings:"
            btnReset.Text = I18n.GetString("CTLC_RESETCO_1318") ' "Reset ACC200 Contact Information"
            lblLine4.Text = I18n.GetString("CTLC_LINE4_1319") ' "Line 4"
            lblLine3.Text = I18n.GetString("CTLC_LINE3_1320") ' "Line 3"
            lblLine2.Text = I18n.GetString("CTLC_LINE2_1321") ' "Line 2"
            lblLine1.Text = I18n.GetString("CTLC_LINE1_1322") '  "Line 1"
            lblContactInfoHeader.Text = I18n.GetString("SYNC_CONTACT_697") '"Contact Info Sent to some Central Control Systems: "

            chkETInstalled.Text = I18n.GetString("CTLC_ETSENSO_1323") '"E.T. Sensor Installed"
            tbarBtnETSources.ToolTipText = I18n.GetString("CTLC_ETSOURC_1326") ' "ET Sensor Manager"
            tbarBtnSendETSensor.Text = I18n.GetString("CTLC_SENSORC_1327") '"Sensor Command"
            tbarBtnSendETSensor.ToolTipText = I18n.GetString("CTLC_ETSENSO_1328") 'ET Sensor Manager"
            tbarUseSensor.Text = I18n.GetString("CTLC_ETSENSO_1329") '"ET Sensor" 

            Label3.Text = I18n.GetString("CTLC_WIND_1330")
            Label1.Text = I18n.GetString("CTLC_TEMP_1331") '"TEMP. adjust last irrigation volume."
            Label2.Text = I18n.GetString("CTLC_RAINMAX_1332") ' "RAIN Max" disables controller irrigation when rainy."
            lblETSource.Text = I18n.GetString("CTLC_SOURCE_1333") '"Source:"
        Catch ex As Exception
            exceptionHandler.HandleException(ex, False)
        End Try
    End Sub

    ''' <summary>
    ''' Only direct children of this control that contain controls of their own are passed to
    ''' FixTabOrder; top-level leaf controls are skipped.
    ''' </summary>
    Private Sub PrepareParentControlsForReadOnly()
        Try
            ' The containers are gathered into a separate list first, so FixTabOrder runs over a
            ' fixed set rather than inside the enumeration of Me.Controls.
            Dim parentControls As New List(Of Control)

            Dim kvp As Control
            For Each kvp In Me.Controls
                If kvp.HasChildren = True Then
                    parentControls.Add(kvp)
                End If
            Next

            Dim item As Control
            For Each item In parentControls
                IMMSControlsSupport.FixTabOrder(item)
            Next
        Catch ex As Exception
            exceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    Private Sub txtName_Validated(ByVal sender As Object, ByVal e As EventArgs) Handles txtName.Validated
        ' Commits the trimmed name when focus leaves the box and updates the tree caption.
        Try
            ' A hidden page is not the one the user is in (Mono validates it on a form's close).
            If Not Me.Visible Then Exit Sub
            ' Because it is trimmed, "  North " is stored as "North".
            Controller.ControllerName = Trim(txtName.Text)
            If CmdTreeNode IsNot Nothing Then
                Dim node As CommanderTreenode = CmdTreeNode
                Dim address As Integer
                ' ACC controllers are labelled by their bus address and other types by LocalID;
                ' for example, address 7 and name "North" give the caption "(007) North".
                If TypeOf Controller Is ACCController Then
                    address = Controller.ControllerAddress
                Else
                    address = Controller.LocalID
                End If
                ' A negative address leaves the existing caption unchanged.
                If address >= 0 Then
                    node.Text = "(" & Format(address, "000") & ") " & Controller.ControllerName
                End If
            End If
            ' The refresh is requested even when there is no tree node to update.
            Controller.CallForRefreshGUI()
        Catch ex As Exception
            exceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Turns the displayed unit text back into the enum by comparing it with the same localized
    ''' strings; Option Compare Text makes the match case-insensitive, so "gpm" matches "GPM".
    ''' </summary>
    Private Sub cboGPM_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cboGPM.SelectedIndexChanged
        Try
            If cboGPM.SelectedItem Is Nothing Then
                Exit Sub
            End If
            If cboGPM.SelectedItem IsNot Nothing AndAlso Not loadingGUI Then
                Dim units As String = cboGPM.SelectedItem.ToString()
                ' Text that matches none of the four units leaves WaterFlowUnits as it was.
                If units = I18n.GetString("FRMD_GPM_333") Then
                    Controller.WaterFlowUnits = WaterFlowSetting_e.GPM
                ElseIf units = I18n.GetString("CTLC_GPH_2147") Then
                    Controller.WaterFlowUnits = WaterFlowSetting_e.GPH
                ElseIf units = I18n.GetString("MDLD_LPM_382") Then
                    Controller.WaterFlowUnits = WaterFlowSetting_e.LPM
                ElseIf units = I18n.GetString("CTLC_M3PH_2148") Then
                    Controller.WaterFlowUnits = WaterFlowSetting_e.M3PH
                End If
            End If
        Catch ex As Exception
            exceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Brings the max-flow editor's typed text into line with its numeric value when the page loses
    ''' focus; it can be called from any thread.
    ''' </summary>
    Public Sub ForceFocusLost()
        Try
            If Me.InvokeRequired Then
                ' Invoke runs this same method again on the UI thread and waits for it, so the
                ' rest of the method never runs off that thread.
                Me.Invoke(New ForceFocusLostDelegate(AddressOf ForceFocusLost))
                Exit Sub
            End If
            If Controller Is Nothing Then
                Exit Sub
            End If
            If loadingGUI Then
                Exit Sub
            End If
            ' Val reads the leading number of the text, so "12.50abc" gives 12.5; if Value is 10,
            ' the Text is rewritten to "12.5".
            If Convert.ToDouble(udMaxControllerFlow.Value) <> Val(udMaxControllerFlow.Text) Then
                udMaxControllerFlow.Text = CStr(Val(udMaxControllerFlow.Text))
            End If
        Catch ex As Exception
            exceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    Private Sub udMaxControllerFlow_ValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles udMaxControllerFlow.ValueChanged
        Try
            If Not loadingGUI Then
                ' Convert.ToSingle turns a null Value into 0, so clearing the editor stores a
                ' maximum flow of 0.
                Controller.MaxWaterFlow = Convert.ToSingle(udMaxControllerFlow.Value)
            End If
        Catch ex As Exception
            exceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Enter commits the name and updates the caption in the same way as Validated, but it skips
    ''' the visibility check and does not call CallForRefreshGUI.
    ''' </summary>
    Private Sub txtName_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles txtName.KeyDown
        Try
            If e.KeyCode = Keys.Return Then
                Controller.ControllerName = Trim(txtName.Text)
                If CmdTreeNode IsNot Nothing Then
                    Dim node As CommanderTreenode = CmdTreeNode
                    Dim address As Integer
                    If TypeOf Controller Is ACCController Then
                        address = Controller.ControllerAddress
                    Else
                        address = Controller.LocalID
                    End If
                    If address >= 0 Then
                        node.Text = "(" & Format(address, "000") & ") " & Controller.ControllerName
                    End If
                End If
            End If
        Catch ex As Exception
            exceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    Private Sub chkDST_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkDST.CheckedChanged
        Try
            ' Only ACC controllers hold the daylight-saving flag; for other types the checkbox
            ' changes nothing.
            If Controller IsNot Nothing AndAlso TypeOf Controller Is ACCController AndAlso Not loadingGUI Then
                CType(Controller, ACCController).UseDaylightSavings = chkDST.Checked
            End If
        Catch ex As Exception
            exceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Each of the four contact boxes writes its trimmed text to its own slot, 0 to 3, of
    ''' ContactInfo; non-ACC controllers ignore them.
    ''' </summary>
    Private Sub txtContactInfo1_Validated(ByVal sender As Object, ByVal e As EventArgs) Handles txtContactInfo1.Validated
        Try
            If TypeOf Controller Is ACCController Then
                CType(Controller, ACCController).ContactInfo(0) = Trim(txtContactInfo1.Text)
            End If
        Catch ex As Exception
            exceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    Private Sub txtContactInfo2_Validated(ByVal sender As Object, ByVal e As EventArgs) Handles txtContactInfo2.Validated
        Try
            If TypeOf Controller Is ACCController Then
                CType(Controller, ACCController).ContactInfo(1) = Trim(txtContactInfo2.Text)
            End If
        Catch ex As Exception
            exceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    Private Sub txtContactInfo3_Validated(ByVal sender As Object, ByVal e As EventArgs) Handles txtContactInfo3.Validated
        Try
            If TypeOf Controller Is ACCController Then
                CType(Controller, ACCController).ContactInfo(2) = Trim(txtContactInfo3.Text)
            End If
        Catch ex As Exception
            exceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    Private Sub txtContactInfo4_Validated(ByVal sender As Object, ByVal e As EventArgs) Handles txtContactInfo4.Validated
        Try
            If TypeOf Controller Is ACCController Then
                CType(Controller, ACCController).ContactInfo(3) = Trim(txtContactInfo4.Text)
            End If
        Catch ex As Exception
            exceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Key filter shared by the four contact lines, each limited to 20 characters.
    ''' </summary>
    Private Sub txtContactInfo_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles txtContactInfo4.KeyPress, txtContactInfo3.KeyPress, txtContactInfo2.KeyPress, txtContactInfo1.KeyPress
        Try
            ' Characters the ACC character check refuses are swallowed before the length rules are
            ' applied.
            If Not IMMSTools.IsACCCharacterValid(e.KeyChar) Then
                e.Handled = True
                Exit Sub
            End If
            ' The length is measured after trimming, so "ABC" followed by 18 spaces counts as 3;
            ' the Validating handler catches such text later.
            If Len(Trim(CStr(sender.text))) >= 20 Then
                ' Backspace (code 8) returns without setting Handled, so the box still deletes a
                ' character normally.
                If Asc(e.KeyChar) = 8 Then
                    CType(sender, TextBox).Text.Remove(Len(Trim(CType(sender, TextBox).Text)) - 1, 1)
                    Exit Sub
                End If
                ' When all 20 characters are selected, the box is cleared and the key is not
                ' swallowed, so the typed character starts a new line.
                If CType(sender, TextBox).SelectionLength = 20 Then
                    CType(sender, TextBox).Text = ""
                Else
                    ' Otherwise the user is warned, the text is cut to 20 characters and the key
                    ' is discarded.
                    MsgBox(I18n.GetString("CTLC_YOUCANO_1334"), MsgBoxStyle.Information)
                    CType(sender, TextBox).Text = Strings.Left(CType(sender, TextBox).Text, 20)
                    e.Handled = True
                End If
            End If
        Catch ex As Exception
            exceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Writes the same four fixed lines to both ContactInfo and the text boxes so the page and the
    ''' controller agree; it does nothing for non-ACC controllers.
    ''' </summary>
    Private Sub ResetContactInfo()
        Try
            If Controller IsNot Nothing AndAlso TypeOf Controller Is ACCController Then
                CType(Controller, ACCController).ContactInfo(0) = "Example Company"
                CType(Controller, ACCController).ContactInfo(1) = "Springfield, ST"
                ' These values are stored exactly as written, spacing included, because the
                ' trimming Validated handlers do not run on programmatic Text changes.
                CType(Controller, ACCController).ContactInfo(2) = "   1-555-010-0199   "
                CType(Controller, ACCController).ContactInfo(3) = "company.example"
                txtContactInfo1.Text = "Example Company"
                txtContactInfo2.Text = "Springfield, ST"
                txtContactInfo3.Text = "   1-555-010-0199   "
                txtContactInfo4.Text = "company.example"
            End If
        Catch ex As Exception
            exceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    Private Sub btnReset_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnReset.Click
        Try
            ResetContactInfo()
            ' The host sends the reset lines to the controller.
            If TypeOf Controller Is ACCController Then RaiseEvent SetContactInfo(Me, Controller)
        Catch ex As Exception
            exceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Commits the typed address when focus leaves the combo box. Valid addresses run from 1 to
    ''' 999.
    ''' </summary>
    Private Sub cboAddresses_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles cboAddresses.Validating
        Try
            ' A hidden page is not the one the user is in (Mono validates it on a form's close).
            If Not Me.Visible Then Exit Sub
            ' An empty box is refilled with the controller's current address, so simply leaving an
            ' empty box keeps the old address.
            If Len(cboAddresses.Text) = 0 Then
                cboAddresses.Text = CStr(_controller.ControllerAddress)
            End If
            If IsNumeric(cboAddresses.Text) AndAlso CInt(cboAddresses.Text) > 0 AndAlso CInt(cboAddresses.Text) <= 999 Then
                ' The address is set before the uniqueness check because IsUniqueAddress is given
                ' the whole controller; on a clash the address falls back to 0 and the box is
                ' cleared.
                Controller.ControllerAddress = CInt(cboAddresses.Text)
                If Not IsUniqueAddress(Controller) Then
                    MsgBox(I18n.GetString("CTLC_PLEASEE_1337"), MsgBoxStyle.Information)
                    Controller.ControllerAddress = 0
                    cboAddresses.Text = ""
                    cboAddresses.SelectedText = ""
                    Exit Sub
                End If
                If CmdTreeNode IsNot Nothing Then
                    Dim node As CommanderTreenode = CmdTreeNode
                    If Controller.ControllerAddress >= 0 Then
                        node.Text = "(" & Format(Controller.ControllerAddress, "000") & ") " & Controller.ControllerName
                    End If
                    ' A new address can change the controller's place in the site, so its sibling
                    ' nodes are rebound and re-captioned.
                    RefreshSiteNodes(node)
                    Exit Sub
                End If
            ElseIf Len(cboAddresses.Text) = 0 OrElse Not IsNumeric(cboAddresses.Text) OrElse CInt(cboAddresses.Text) < 0 Then
                MsgBox(I18n.GetString("CTLC_PLEASEE_1338"), MsgBoxStyle.Information)
                cboAddresses.Text = ""
                cboAddresses.SelectedText = ""
            End If
        Catch ex As Exception
            exceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Per-key address filter. The period and backspace pass straight through, before any length or
    ''' numeric rule is checked.
    ''' </summary>
    Private Sub cboAddresses_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles cboAddresses.KeyPress
        Try
            If Asc(e.KeyChar) = 46 Then
                Exit Sub
            End If
            If Asc(e.KeyChar) = 8 Then
                Exit Sub
            End If
            ' A non-digit is swallowed, but the checks below still run for it.
            If Not IsNumeric(e.KeyChar) Then
                e.Handled = True
            End If
            ' The length is checked before the key is added: "123" plus "4" is accepted as "1234",
            ' and the next key then clears the box with a warning.
            If cboAddresses.Text.Length > 3 Then
                MsgBox(I18n.GetString("FRMA_PLEASEE_864"), MsgBoxStyle.Information)
                cboAddresses.Text = ""
                cboAddresses.SelectedText = ""
                e.Handled = True
                cboAddresses.Focus()
                Exit Sub
            End If
            If Len(cboAddresses.Text) > 0 AndAlso Not IsNumeric(cboAddresses.Text) Then
                cboAddresses.Text = ""
                cboAddresses.SelectedText = ""
                e.Handled = True
                cboAddresses.Focus()
                Exit Sub
            End If
            ' Enter applies the same 1 to 999 rule and uniqueness check as Validating, but it does
            ' not rebind the site nodes.
            If e.KeyChar = ControlChars.Cr Then
                If IsNumeric(cboAddresses.Text) AndAlso CInt(cboAddresses.Text) > 0 AndAlso CInt(cboAddresses.Text) <= 999 Then
                    Controller.ControllerAddress = CInt(cboAddresses.Text)
                    If Not IsUniqueAddress(Controller) Then
                        MsgBox(I18n.GetString("FRMA_PLEASEE_865"), MsgBoxStyle.Information)
                        Controller.ControllerAddress = 0
                        cboAddresses.Text = ""
                        cboAddresses.SelectedText = ""
                        Exit Sub
                    End If
                    If CmdTreeNode IsNot Nothing Then
                        Dim node As CommanderTreenode = CmdTreeNode
                        If Controller.ControllerAddress >= 0 Then
                            node.Text = "(" & Format(Controller.ControllerAddress, "000") & ") " & Controller.ControllerName
                        End If
                    End If
                Else
                    MsgBox(I18n.GetString("CTLC_ENTERAN_1339"), MsgBoxStyle.Information)
                End If
            End If
        Catch ex As Exception
            exceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    Private Sub cboAddresses_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cboAddresses.SelectedIndexChanged
        Try
            ' Picking an entry from the list commits it immediately.
            If Controller IsNot Nothing AndAlso cboAddresses.SelectedItem IsNot Nothing AndAlso IsNumeric(cboAddresses.SelectedItem) AndAlso Not loadingGUI Then
                Controller.ControllerAddress = CInt(cboAddresses.SelectedItem)
                If CmdTreeNode IsNot Nothing Then
                    Dim node As CommanderTreenode = CmdTreeNode
                    ' The uniqueness check only runs when a tree node exists; without one, the
                    ' picked address is applied unchecked.
                    If Not IsUniqueAddress(Controller) Then
                        MsgBox(I18n.GetString("FRMA_PLEASEE_865"), MsgBoxStyle.Information)
                        Controller.ControllerAddress = 0
                        cboAddresses.SelectedText = ""
                        Exit Sub
                    End If
                    If Controller.ControllerAddress >= 0 Then
                        node.Text = "(" & Format(Controller.ControllerAddress, "000") & ") " & Controller.ControllerName
                    End If
                End If
            End If
        Catch ex As Exception
            exceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Re-sorts the site's controllers and rebinds the site node's children by position: the i-th
    ''' child gets the i-th controller in the order Sort leaves, plus a matching caption.
    ''' </summary>
    Private Sub RefreshSiteNodes(ByVal controllerNode As CommanderTreenode)
        Dim selectedController As ControllerBase = Nothing
        Dim index As Integer
        Dim site As SiteBase
        Dim siteNode As CommanderTreenode
        Try
            ' Assumes the controller node's parent is the site node and that it has at least as
            ' many children as the site has controllers; otherwise Nodes(index) throws and the
            ' handler reports it.
            siteNode = CType(controllerNode.Parent, CommanderTreenode)
            site = CType(siteNode.IMMSItem, SiteBase)
            If controllerNode.IMMSItem IsNot Nothing AndAlso TypeOf controllerNode.IMMSItem Is ControllerBase Then
                selectedController = CType(controllerNode.IMMSItem, ControllerBase)
            End If
            site.SiteControllers.Sort()
            index = 0
            For Each siteController As ControllerBase In site.SiteControllers
                If siteController.ControllerType <> IMMSEnums.ControllerType_e.None Then
                    CType(siteNode.Nodes(index), CommanderTreenode).IMMSItem = siteController
                    siteNode.Nodes(index).Text = "(" & Format(siteController.ControllerAddress, "000") & ") " & siteController.ControllerName
                End If
                ' The index advances even for controllers of type None, so their nodes keep their
                ' previous binding and caption.
                index += 1
            Next
            ' Sorting can move the edited controller to another position, so the node now holding
            ' the same ControllerID is selected; when one is found the method returns without
            ' calling Refresh.
            If selectedController IsNot Nothing Then
                For Each childNode As CommanderTreenode In siteNode.Nodes
                    If childNode.IMMSItem IsNot Nothing AndAlso CType(childNode.IMMSItem, ControllerBase).ControllerID = selectedController.ControllerID Then
                        siteNode.TreeView.SelectedNode = childNode
                        Exit Sub
                    End If
                Next
            End If
            siteNode.TreeView.Refresh()
        Catch ex As Exception
            exceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    Private Sub txtDescription_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles txtDescription.TextChanged
        Try
            ' Every text change, including one set in code, is copied straight to the controller
            ' with no loading check.
            _controller.Description = txtDescription.Text
        Catch ex As Exception
            exceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    Private Sub txtName_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles txtName.KeyPress
        Try
            Dim nameLength As Integer = txtName.Text.Length
            ' Limits the name to 30 characters. With 30 characters and nothing selected, a
            ' printable key is blocked with a message; if some text is selected, the key replaces
            ' it and is allowed.
            If nameLength > 30 OrElse (nameLength = 30 AndAlso Not Char.IsControl(e.KeyChar) AndAlso txtName.SelectionLength = 0) Then
                MessageBox.Show(I18n.GetString("CTLC_LIMITTH_1340"), "", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                txtName.Text = Strings.Left(Trim(txtName.Text), 30)
                e.Handled = True
                Exit Sub
            End If
            If nameLength = 30 And e.KeyChar = ControlChars.Back Then
                txtName.Text.Remove(nameLength - 1, 1)
                Exit Sub
            End If
            ' This stores the text as it was before the current key is applied; the newest
            ' character reaches ControllerName on the next key, on Enter or in Validated.
            _controller.ControllerName = txtName.Text
        Catch ex As Exception
            exceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Runs before Validated and cuts each contact line to 20 characters, including pasted text
    ''' that the KeyPress filter never saw, so each ContactInfo slot receives at most 20 characters
    ''' before trimming.
    ''' </summary>
    Private Sub txtContactInfo_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtContactInfo4.Validating, txtContactInfo3.Validating, txtContactInfo2.Validating, txtContactInfo1.Validating
        Try
            If sender Is Nothing Then
                Exit Sub
            End If
            Dim box As TextBox = CType(sender, TextBox)
            If Len(box.Text) > 20 Then
                box.Text = Strings.Left(box.Text, 20)
            End If
        Catch ex As Exception
            exceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' The controller may raise this event on another thread. For ACC controllers a fresh
    ''' comm-check snapshot is taken first, then Populate is run on the UI thread through a
    ''' synchronous Invoke.
    ''' </summary>
    Private Sub Controller_RefreshGui() Handles _controller.RefreshGui
        Try
            If Not loadingGUI3 Then
                If TypeOf _controller Is ACCController Then
                    commCheckInfo = New ControllerCommCheckInfo(CType(_controller, ACCController))
                End If
                If Me.InvokeRequired Then
                    Me.Invoke(New PopulateDelegate(AddressOf Populate))
                Else
                    Populate()
                End If
            End If
        Catch ex As Exception
            exceptionHandler.HandleException(ex, True)
        End Try
    End Sub

End Class
