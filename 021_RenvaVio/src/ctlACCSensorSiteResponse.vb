' Edits one SensorACC through a WinForms user control. Assigning Sensor runs MapObjectToControl,
' which fills and selects the name, location, port, address and sensor-type controls, and each
' TextChanged or SelectionChangeCommitted handler writes the user's choice straight back into that
' same object. Enum values are shown as I18n strings, and the handlers recover the enum by
' comparing the selected text with the same I18n keys, so the display and the reverse mapping must
' use matching keys. DisplayAddresses offers addresses 0 to 5 and drops addresses and ports
' already held on the controller, judged from PortAddressMGR, the flow meter and the other
' sensors. Address, port and location commits raise AddressChanged, and the three owner-drawn
' combos are painted by ComboBox_DrawItem, which chooses its drawing by each combo's Tag string.
Option Compare Text

Imports System.Collections.Generic
Imports IMSCore
Imports IMSCore.CoreFramework
Imports IMSCore.IMMSEnums
Imports ControllerEmulation
Imports ControllerEmulation.SharedLib
Imports GenericCommManager
Imports L337Toolkit

Partial Public Class ctlACCSensorSiteResponse

    ''' <summary>
    ''' Every handler passes its exceptions to _exceptionHandler with True instead of letting them reach WinForms.
    ''' </summary>
    Private _exceptionHandler As UnexpectedExceptionHandler = New UnexpectedExceptionHandler("ctlACCSensorSiteResponse")

    ''' <summary>
    ''' FillCombos runs once here, before any Sensor is assigned, so the sensor-type list and the
    ''' owner-draw handlers exist from construction; the type list never depends on the sensor,
    ''' while every other combo is rebuilt in MapObjectToControl.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        FillCombos()
    End Sub

    ''' <summary>
    ''' Raised after an address, port or location commit, always with the sensor's Address as it
    ''' stands after the change; a port change passes the unchanged address, and a move off ADM1
    ''' passes 0.
    ''' </summary>
    Public Event AddressChanged(ByVal sender As Object, ByVal newAddress As Integer)

    ''' <summary>
    ''' Backing field; the handlers read it both directly and through Sensor, and both give the same
    ''' object.
    ''' </summary>
    Private m_sensor As SensorACC
    ''' <summary>
    ''' Assigning a sensor refreshes every control through MapObjectToControl. Assigning Nothing
    ''' stores it but leaves the controls showing the previous sensor, because MapObjectToControl
    ''' returns at once on Nothing.
    ''' </summary>
    Public Property Sensor() As SensorACC
        Get
            Return m_sensor
        End Get
        Set(ByVal Value As SensorACC)
            m_sensor = Value
            MapObjectToControl()
        End Set
    End Property

    ''' <summary>
    ''' Hooks owner drawing on the three combos and fills cboSensorType with one translated string
    ''' per SensorTypes_e value. The branches here, the reverse mapping in
    ''' cboSensorType_SelectionChangeCommitted and the selection in MapObjectToControl use the same
    ''' six I18n keys, so a new enum value needs a branch in all three; without one, sensorInfo
    ''' keeps the previous value's text.
    ''' </summary>
    Private Sub FillCombos()
        Try

            Dim sensorTypes As SensorTypes_e() = CType(System.Enum.GetValues(GetType(SensorTypes_e)), SensorTypes_e())

            Dim sensorInfo As String

            ' With OwnerDrawFixed, WinForms does not paint item text itself; each visible item is
            ' painted by the DrawItem handler attached below.
            cboDecAddress.DrawMode = DrawMode.OwnerDrawFixed
            cboPort.DrawMode = DrawMode.OwnerDrawFixed


            ' All three combos share one DrawItem handler, which tells them apart only by the Tag
            ' string each combo carries.
            AddHandler cboDecAddress.DrawItem, AddressOf ComboBox_DrawItem
            AddHandler cboDecAddress.MeasureItem, AddressOf ComboBox_MeasureItem

            AddHandler cboPort.DrawItem, AddressOf ComboBox_DrawItem
            AddHandler cboPort.MeasureItem, AddressOf ComboBox_MeasureItem

            AddHandler cboSensorType.DrawItem, AddressOf ComboBox_DrawItem
            AddHandler cboSensorType.MeasureItem, AddressOf ComboBox_MeasureItem

            cboSensorType.DrawMode = DrawMode.OwnerDrawFixed


            'Fill Sensor Type Combo with translated Values from Enumeration
            For Each SensorType As SensorTypes_e In sensorTypes
                If SensorType = SensorTypes_e.NONE Then
                    sensorInfo = I18n.GetString("CTLP_NONE_2072")
                ElseIf SensorType = SensorTypes_e.Rain_Clik Then
                    sensorInfo = I18n.GetString("CTLS_RAINCLI_1662")
                ElseIf SensorType = SensorTypes_e.Freeze_Clik Then
                    sensorInfo = I18n.GetString("CTLS_FREEZEC_2153")
                ElseIf SensorType = SensorTypes_e.Wind_Clik Then
                    sensorInfo = I18n.GetString("CTLS_WINDCLI_2154")
                ElseIf SensorType = SensorTypes_e.MWS Then
                    sensorInfo = I18n.GetString("MDLS_MWS_1157")
                ElseIf SensorType = SensorTypes_e.Flow_Clik Then
                    sensorInfo = I18n.GetString("CTLS_FLOWCLI_2155")
                End If

                ' Enum.GetValues returns values sorted by numeric value, so the list order follows
                ' the enum's numbers rather than the branch order above.
                cboSensorType.Items.Add(sensorInfo)
            Next

        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds every control from Sensor. Controllers with more than 84 stations get port and
    ''' address combos and the ADM location; smaller ones have both combos cleared and disabled.
    ''' Both paths then select the current location and sensor type by translated text. Example: a
    ''' controller with exactly 84 stations takes the second path, and one with 85 takes the first.
    ''' The whole body shares one Try, so an exception partway leaves the later controls
    ''' unrefreshed.
    ''' </summary>
    Private Sub MapObjectToControl()
        Try

            If Sensor Is Nothing Then Return

            ' The translated string is a format pattern that receives SensorNumber as its first
            ' argument.
            lblSensor.Text = String.Format(I18n.GetString("CTLA_SENSOR0_1238"), Sensor.SensorNumber)
            txtName.Text = Sensor.SensorName
            cboLocation.Enabled = True

            ' GetValues is sorted by value, so index 1 is the second-lowest eACCSensorResponse
            ' member; the label shows its enum name through ToString, untranslated, and the index
            ' needs the enum to have at least two members.
            Dim acSiteResp As IMMSEnums.eACCSensorResponse() = CType(System.Enum.GetValues(GetType(eACCSensorResponse)), IMMSEnums.eACCSensorResponse())
            lblSiteResp.Text = acSiteResp(1).ToString

            Dim locationi18n As String
            Dim allSensorPort As SharedLib.SensorPort_e() = CType(System.Enum.GetValues(GetType(SharedLib.SensorPort_e)), SharedLib.SensorPort_e())

            ' Cleared on every refresh; in the first path below it is refilled only for ADM1
            ' sensors, so other locations end with an empty port list.
            cboPort.Items.Clear()

            Dim sensorLocs = CType(System.Enum.GetValues(GetType(SharedLib.SensorLocationType)), SharedLib.SensorLocationType())

            If Sensor.Controller.StationList.Count > 84 Then

                'Only load controller ACC values if sensor is IMC
                If m_sensor.SensorLocation = SharedLib.SensorLocationType.ADM1 Then
                    ' Only an ADM1 sensor with a nonzero address is offered A, B and the not-set
                    ' entry; at address 0 the not-set entry is the only choice, so a port cannot
                    ' be picked before an address.
                    If m_sensor.Address > 0 Then
                        For Each eachPort As SharedLib.SensorPort_e In allSensorPort
                            If eachPort = SharedLib.SensorPort_e.A Then
                                locationi18n = I18n.GetString("FRMG_A_944")
                            ElseIf eachPort = SharedLib.SensorPort_e.B Then
                                locationi18n = I18n.GetString("FRMG_B_945")
                            ElseIf eachPort = SharedLib.SensorPort_e.NotSet Then
                                locationi18n = I18n.GetString("MDLD_NOTSET_380")
                            End If

                            cboPort.Items.Add(locationi18n)
                        Next
                    Else
                        cboPort.Items.Add(I18n.GetString("MDLD_NOTSET_380"))
                    End If
                End If

                ' Port and address can be edited only for ADM1 or ADM2 sensors. A sensor stored at
                ' ADM2 stays editable even though ADM2 is never listed in cboLocation and receives
                ' no port entries above.
                If m_sensor.SensorLocation <> SharedLib.SensorLocationType.ADM1 AndAlso m_sensor.SensorLocation <> SharedLib.SensorLocationType.ADM2 Then
                    cboPort.Enabled = False
                    cboDecAddress.Enabled = False
                Else
                    cboPort.Enabled = True
                    cboDecAddress.Enabled = True
                End If

                cboLocation.Items.Clear()

                ' With an ET connected the list holds every location except ADM2, with ADM1 under
                ' the ADM label; without one it holds only ADM and Controller. Both loops skip
                ' ADM2, so the single ADM entry always maps back to ADM1 in
                ' cboLocation_SelectionChangeCommitted.
                If Sensor.Controller.IsETConnected Then
                    For Each sensorloc As SharedLib.SensorLocationType In sensorLocs
                        If sensorloc <> SharedLib.SensorLocationType.ADM2 Then
                            If sensorloc = SharedLib.SensorLocationType.ADM1 Then
                                cboLocation.Items.Add(I18n.GetString("CTLA_ADM_2159"))
                            Else
                                If sensorloc = SharedLib.SensorLocationType.Controller Then
                                    locationi18n = I18n.GetString("CTLL_CONTROL_272")
                                ElseIf sensorloc = SharedLib.SensorLocationType.ETRain Then
                                    locationi18n = I18n.GetString("CTLA_ETRAIN_2160")
                                ElseIf sensorloc = SharedLib.SensorLocationType.ETTemp Then
                                    locationi18n = I18n.GetString("CTLA_ETTEMP_2161")
                                ElseIf sensorloc = SharedLib.SensorLocationType.ETWind Then
                                    locationi18n = I18n.GetString("CTLA_ETWIND_2162")
                                End If
                                cboLocation.Items.Add(locationi18n)
                            End If
                        End If
                    Next
                Else
                    For Each sensorloc As SharedLib.SensorLocationType In sensorLocs
                        If sensorloc <> SharedLib.SensorLocationType.ADM2 Then
                            If sensorloc = SharedLib.SensorLocationType.ADM1 Then
                                cboLocation.Items.Add(I18n.GetString("CTLA_ADM_2159"))
                            ElseIf sensorloc = SharedLib.SensorLocationType.Controller Then
                                cboLocation.Items.Add(I18n.GetString("CTLL_CONTROL_272"))
                            End If
                        End If
                    Next
                End If

                ' DropDownList stops free typing, so only listed locations can be committed; the
                ' second path sets Simple for its single-entry case, and this line restores the
                ' list style.
                cboLocation.DropDownStyle = ComboBoxStyle.DropDownList

                ' Must follow the cboPort fill above. DisplayAddresses rebuilds cboDecAddress and
                ' may remove port entries that the flow meter or another sensor holds at the same
                ' address, and the port selection below then sees the reduced list.
                DisplayAddresses(Sensor.Address)

                'Select appropriate port
                If Sensor.SensorLocation = SharedLib.SensorLocationType.ADM1 Then
                    If Sensor.PortNotSet Then
                        ' FindString is a case-insensitive prefix search that returns -1 when
                        ' nothing matches, and -1 clears the selection. Example: if another sensor
                        ' already holds port A at this address, DisplayAddresses removed the A
                        ' entry, so selecting it here finds nothing and the port box shows blank.
                        cboPort.SelectedIndex = cboPort.FindString(I18n.GetString("MDLD_NOTSET_380"))
                    ElseIf Sensor.IsPortA Then
                        cboPort.SelectedIndex = cboPort.FindString(I18n.GetString("FRMG_A_944"))
                    Else
                        cboPort.SelectedIndex = cboPort.FindString(I18n.GetString("FRMG_B_945"))
                    End If
                Else
                    ' Non-ADM1 sensors show no port, including ADM2 sensors, whose port list is
                    ' empty.
                    cboPort.SelectedIndex = -1
                End If

            Else
                'SCR# 194 - Disable dec address and port combo boxes when we don't have a valid controller selected
                cboPort.Enabled = False
                cboDecAddress.Enabled = False
                ' All three lists are cleared so no entry from a previously shown sensor survives;
                ' DisplayAddresses is not called on this path, so the address combo stays empty.
                cboPort.Items.Clear()
                cboDecAddress.Items.Clear()
                cboLocation.Items.Clear()
                'SCR# 471 - sensors  can be placed at the ET.

                If Sensor.Controller.IsETConnected Then
                    ' ADM1 and ADM2 are both left out, so on a controller with 84 or fewer
                    ' stations a sensor can only be placed at the controller or at an ET location.
                    For Each sensorloc As SharedLib.SensorLocationType In sensorLocs
                        If sensorloc <> SharedLib.SensorLocationType.ADM1 AndAlso sensorloc <> SharedLib.SensorLocationType.ADM2 Then
                            If sensorloc = SharedLib.SensorLocationType.Controller Then
                                locationi18n = I18n.GetString("CTLL_CONTROL_272")
                            ElseIf sensorloc = SharedLib.SensorLocationType.ETRain Then
                                locationi18n = I18n.GetString("CTLA_ETRAIN_2160")
                            ElseIf sensorloc = SharedLib.SensorLocationType.ETTemp Then
                                locationi18n = I18n.GetString("CTLA_ETTEMP_2161")
                            ElseIf sensorloc = SharedLib.SensorLocationType.ETWind Then
                                locationi18n = I18n.GetString("CTLA_ETWIND_2162")
                            End If
                            cboLocation.Items.Add(locationi18n)
                        End If
                    Next
                    cboLocation.Enabled = True
                    cboLocation.DropDownStyle = ComboBoxStyle.DropDownList
                Else
                    ' Without an ET only the Controller entry is added; the combo is disabled and
                    ' set to Simple so it just shows that single choice.
                    For Each sensorloc As SharedLib.SensorLocationType In sensorLocs
                        If sensorloc = SharedLib.SensorLocationType.Controller Then
                            cboLocation.Items.Add(I18n.GetString("CTLL_CONTROL_272"))
                        End If
                    Next
                    cboLocation.Enabled = False
                    cboLocation.DropDownStyle = ComboBoxStyle.Simple
                End If

                ' Clears any text left in the now-empty port and address boxes.
                cboPort.Text = ""
                cboDecAddress.Text = ""

            End If

            ' Chooses the location entry by translated text, and both ADM1 and ADM2 select the
            ' single ADM entry. If the sensor's location is not in the list, such as an ADM1
            ' sensor on a controller with 84 or fewer stations, FindString returns -1 and no
            ' location is selected.
            If Sensor.SensorLocation <> SharedLib.SensorLocationType.ADM1 AndAlso Sensor.SensorLocation <> SharedLib.SensorLocationType.ADM2 Then
                Dim locationStr As String
                If Sensor.SensorLocation = SharedLib.SensorLocationType.Controller Then
                    locationStr = I18n.GetString("CTLL_CONTROL_272")
                ElseIf Sensor.SensorLocation = SharedLib.SensorLocationType.ETRain Then
                    locationStr = I18n.GetString("CTLA_ETRAIN_2160")
                ElseIf Sensor.SensorLocation = SharedLib.SensorLocationType.ETTemp Then
                    locationStr = I18n.GetString("CTLA_ETTEMP_2161")
                ElseIf Sensor.SensorLocation = SharedLib.SensorLocationType.ETWind Then
                    locationStr = I18n.GetString("CTLA_ETWIND_2162")
                End If
                cboLocation.SelectedIndex = cboLocation.FindString(locationStr)
            Else
                cboLocation.SelectedIndex = cboLocation.FindString(I18n.GetString("CTLA_ADM_2159"))
            End If

            Dim sensorTypeInfo As String

            ' Same enum-to-text mapping as FillCombos; the text found here must match an item
            ' FillCombos added, or FindString returns -1 and the type box shows no selection.
            If Sensor.SensorType = SensorTypes_e.NONE Then
                sensorTypeInfo = I18n.GetString("CTLP_NONE_2072")
            ElseIf Sensor.SensorType = SensorTypes_e.Rain_Clik Then
                sensorTypeInfo = I18n.GetString("CTLS_RAINCLI_1662")
            ElseIf Sensor.SensorType = SensorTypes_e.Freeze_Clik Then
                sensorTypeInfo = I18n.GetString("CTLS_FREEZEC_2153")
            ElseIf Sensor.SensorType = SensorTypes_e.Wind_Clik Then
                sensorTypeInfo = I18n.GetString("CTLS_WINDCLI_2154")
            ElseIf Sensor.SensorType = SensorTypes_e.MWS Then
                sensorTypeInfo = I18n.GetString("MDLS_MWS_1157")
            ElseIf Sensor.SensorType = SensorTypes_e.Flow_Clik Then
                sensorTypeInfo = I18n.GetString("CTLS_FLOWCLI_2155")
            End If

            cboSensorType.SelectedIndex = cboSensorType.FindString(sensorTypeInfo)
        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Writes every keystroke straight into SensorName, with no trimming or length check, and
    ''' raises nothing to the host.
    ''' </summary>
    Private Sub txtName_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtName.TextChanged

        Try
            If txtName.Text Is Nothing Then Return

            m_sensor.SensorName = txtName.Text

        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        End Try

    End Sub

    ''' <summary>
    ''' Turns the committed port text back into a port and updates the sensor's pair of flags. A
    ''' sets IsPortA True and PortNotSet False, and B sets IsPortA False and PortNotSet False.
    ''' Anything else, including the not-set entry, sets PortNotSet True and leaves IsPortA as it
    ''' was.
    ''' </summary>
    Private Sub cboPort_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboPort.SelectionChangeCommitted

        Try
            Dim sensorPort As SharedLib.SensorPort_e
            Dim portLetter As String

            If Not Sensor Is Nothing Then

                ' Option Compare Text makes these string comparisons case-insensitive; the
                ' selected item is compared with the same I18n keys that MapObjectToControl used
                ' to fill the list.
                If cboPort.SelectedItem = I18n.GetString("FRMG_A_944") Then
                    sensorPort = SharedLib.SensorPort_e.A
                ElseIf cboPort.SelectedItem = I18n.GetString("FRMG_B_945") Then
                    sensorPort = SharedLib.SensorPort_e.B
                Else
                    sensorPort = SharedLib.SensorPort_e.NotSet
                End If

                If sensorPort = SharedLib.SensorPort_e.A Then
                    Sensor.IsPortA = True
                    portLetter = "A"
                    Sensor.PortNotSet = False
                ElseIf sensorPort = SharedLib.SensorPort_e.B Then
                    Sensor.IsPortA = False
                    portLetter = "B"
                    Sensor.PortNotSet = False
                Else
                    Sensor.PortNotSet = True
                    portLetter = SharedLib.SensorPort_e.NotSet
                End If

                ' The address itself is unchanged here; the event still fires so listeners learn
                ' that the port behind it changed.
                RaiseEvent AddressChanged(Me, Sensor.Address)

            End If
        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        End Try

    End Sub

    ''' <summary>
    ''' Rebuilds cboDecAddress with 0 to 5, then trims it and cboPort by what is already taken on
    ''' the controller. PortAddressMGR keys are an address followed by a port letter, for example
    ''' "3A". It reads Sensor.Controller throughout, so a sensor must be assigned before it is
    ''' called; MapObjectToControl calls it only in the more-than-84-stations path.
    ''' </summary>
    Public Sub DisplayAddresses(ByVal lastAddress As Integer)
        Try
            Dim addressInUse As String
            Dim i As Integer
            'Fill dec addresses
            cboDecAddress.Items.Clear()

            ' Six entries, stored as Integers; the later removals and
            ' cboDecAddress_SelectionChangeCommitted rely on them staying Integers.
            For i = 0 To 5
                cboDecAddress.Items.Add(i)
            Next

            'SCR# 338 - don't let a sensor address in decimal be assigned twice on the same controller
            Dim sensorPort As String
            'SCR #l109 reworked to acknowledge that ACC sensor address is similar to DECpac address
            For i = 0 To 5
                ' The condition does not depend on i. For an ADM1 sensor with a set port and a
                ' nonzero address, the addresses taken on its own port are removed; any other
                ' sensor skips this loop's removals.
                If Not Sensor.PortNotSet AndAlso Sensor.SensorLocation = SharedLib.SensorLocationType.ADM1 AndAlso Sensor.Address > 0 Then
                    ' Skipping the sensor's own address keeps its current value in the list even
                    ' if its key is recorded as in use.
                    If i <> Sensor.Address Then
                        sensorPort = Sensor.PortLetter
                        ' Example: i = 3 and PortLetter "B" build the key "3B".
                        addressInUse = i & sensorPort
                        If Sensor.Controller.PortAddressMGR.ContainsKey(addressInUse) Then
                            'This address is in use, take it off of our available addresses
                            Try
                                ' Address 0 is never removed. FindString(i) is a prefix match,
                                ' which is exact here because every item is a single digit. If the
                                ' item is already gone, FindString returns -1, RemoveAt throws,
                                ' and the empty Catch ignores it.
                                If i <> 0 AndAlso Not Sensor.PortNotSet Then cboDecAddress.Items.RemoveAt(cboDecAddress.FindString(i))
                            Catch ex As Exception

                            End Try
                        End If
                    End If
                End If
            Next

            ' When the flow meter sits on ADM1 at this sensor's address with a port set, its port
            ' letter is removed from cboPort. Example: a flow meter at address 2 on port B and
            ' this sensor at address 2 leave only A and the not-set entry. FindString matches by
            ' prefix, so the entry is found only when the translated port text begins with the
            ' letter; otherwise the index is -1 and nothing is removed.
            Dim flowCtrl As FlowMeter = Sensor.Controller.FlowMeter
            'Bug fix: #24 - Remove the selected address in the other sensor so it cannot be duplicated

            'Take out the ADM die in use from the port list
            If flowCtrl.SensorLocation = SharedLib.SensorLocationType.ADM1 AndAlso _
               flowCtrl.Address > 0 AndAlso _
               Not flowCtrl.PortNotSet AndAlso _
               Sensor.Address = flowCtrl.Address Then
                Dim itemIndex As Integer = cboPort.FindString(flowCtrl.PortLetter)
                If itemIndex >= 0 Then
                    cboPort.Items.RemoveAt(itemIndex)
                End If
            End If

            If Sensor.SensorLocation = SharedLib.SensorLocationType.ADM1 AndAlso Sensor.Address > 0 Then
                ' Applies the same rule to every other sensor on the controller; IsNot compares
                ' references, so the sensor being edited is never matched against itself.
                For Each otherSensor As SensorACC In Sensor.Controller.Sensors
                    If otherSensor IsNot Sensor AndAlso _
                       otherSensor.SensorLocation = SharedLib.SensorLocationType.ADM1 AndAlso _
                       otherSensor.Address > 0 Then

                        If Not otherSensor.PortNotSet AndAlso _
                           otherSensor.Address = Sensor.Address Then
                            Dim itemIndex As Integer = cboPort.FindString(otherSensor.PortLetter)
                            If itemIndex >= 0 Then
                                cboPort.Items.RemoveAt(itemIndex)
                            End If
                        End If

                    End If
                Next
            End If

            ' Addresses are collected first and removed afterwards, because removing from Items
            ' inside the For Each over Items would change the collection being enumerated.
            Dim addressToRemove As New List(Of Integer)

            ' Only for a sensor without an address: an address is dropped when both its A and B
            ' keys are taken. Example: with "4A" and "4B" in PortAddressMGR, 4 leaves the list;
            ' with only "4A", 4 stays because port B is still free. Address 0 is tested the same
            ' way, with keys "0A" and "0B".
            If Sensor.Address = 0 Then
                For Each address As Integer In cboDecAddress.Items
                    If (Sensor.Controller.PortAddressMGR.ContainsKey(address & "A")) And (Sensor.Controller.PortAddressMGR.ContainsKey(address & "B")) Then
                        ' Both ports at this address are taken, so put it in the removal list
                        addressToRemove.Add(address)
                    End If
                Next
            End If

            For Each address As Integer In addressToRemove
                Try
                    ' Remove matches by Equals, so the boxed Integer finds the Integer item added
                    ' above; a value that is not in the list is simply not removed.
                    cboDecAddress.Items.Remove(address)
                Catch ex As Exception

                End Try
            Next

            ' Len applied to an Integer returns its storage size, so this branch runs for every
            ' lastAddress, 0 included; setting Text then selects the matching item when one
            ' exists.
            If Len(lastAddress) > 0 Then
                cboDecAddress.Text = lastAddress
            End If

        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Sizes an item from the text of SelectedItem rather than the item at e.Index, so every
    ''' measured item gets the same size, with the height one pixel under the measured text.
    ''' </summary>
    Private Sub ComboBox_MeasureItem(ByVal sender As Object, ByVal e As System.Windows.Forms.MeasureItemEventArgs)

        Try
            Dim cb As ComboBox = CType(sender, ComboBox)
            Dim font As Font = cb.Font
            Dim sizef As SizeF = e.Graphics.MeasureString(cb.SelectedItem.ToString(), font)
            e.ItemHeight = CInt(sizef.Height) - 1
            e.ItemWidth = CInt(sizef.Width)


        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        End Try

    End Sub

    ''' <summary>
    ''' Paints one cboSensorType item: the selected item in bold MediumBlue over a LightSteelBlue
    ''' band with a MediumBlue border, and other items in regular black on white. Before drawing,
    ''' "None" becomes the not-set text and underscores become spaces; the other Case arms leave the
    ''' text unchanged. Items are I18n strings, so a Case matches only when a translation equals
    ''' that name, compared case-insensitively under Option Compare Text.
    ''' </summary>
    Private Sub cboSensorType_DrawItem(ByRef ctlCombo As ComboBox, ByVal e As System.Windows.Forms.DrawItemEventArgs)

        Try

            ' Draw the text and graphics for the item depending on its type and the DisplayMode 
            Dim stringToDisplay As String

            e.DrawBackground()
            ' Index is -1 when the combo paints with no item, so the bounds test avoids indexing
            ' then, and only the background and focus rectangle are drawn.
            If e.Index >= 0 And e.Index < ctlCombo.Items.Count Then
                If ((e.State And DrawItemState.Selected) <> 0) Then

                    stringToDisplay = ctlCombo.Items(e.Index).ToString

                    Select Case stringToDisplay
                        Case "None"
                            stringToDisplay = I18n.GetString("MDLD_NOTSET_380")
                        Case "Rain_Clik"
                            If Sensor.SensorLocation = SharedLib.SensorLocationType.ETRain Then
                            End If
                        Case "Freeze_Clik"
                            If Sensor.SensorLocation = SharedLib.SensorLocationType.ETTemp Then

                            End If
                        Case "Wind_Clik"
                            If Sensor.SensorLocation = SharedLib.SensorLocationType.ETWind Then

                            End If
                        Case "MWS"
                        Case "Flow_Clik"
                    End Select


                    stringToDisplay = Replace(stringToDisplay, "_", " ")
                    Dim fontBrush As New SolidBrush(Color.FromArgb(200, Color.MediumBlue))

                    ' The pen is as wide as the item is tall and the line runs along the item's
                    ' vertical middle, so the stroke fills the whole item. Example: Bounds.Y 20
                    ' and Height 16 give Bottom 36, a line at 36 - 8 = 28, and a 16-pixel stroke
                    ' covering 20 to 36.
                    Dim borderColor As New Pen(Color.FromArgb(200, Color.LightSteelBlue), e.Bounds.Height)

                    ' White goes down first and the translucent band is drawn over it, so the
                    ' band's alpha of 200 blends with white rather than with the highlight from
                    ' DrawBackground.
                    e.Graphics.FillRectangle(Brushes.White, e.Bounds)
                    e.Graphics.DrawLine(borderColor, e.Bounds.X, e.Bounds.Bottom - CInt(e.Bounds.Height / 2), e.Bounds.Right, e.Bounds.Bottom - CInt(e.Bounds.Height / 2))

                    ' The font, brush, format and pen are created for each painted item and
                    ' disposed at the end of the branch.
                    Dim smallFont As New Font(Me.Font, I18n.GetFontStyle("FNT_STYLE_BOLD"))
                    Dim stringFormat As New StringFormat()
                    stringFormat.Alignment = StringAlignment.Near
                    e.Graphics.DrawString(stringToDisplay, smallFont, fontBrush, e.Bounds, stringFormat)
                    fontBrush.Dispose()
                    smallFont.Dispose()
                    stringFormat.Dispose()

                    Dim r2 As Rectangle = e.Bounds
                    ' Inflating by -1 shrinks the rectangle by one pixel on each side, so the
                    ' border lies inside the item bounds.
                    r2.Inflate(-1, -1)

                    Dim offset As Point = r2.Location
                    offset.Offset(-1, -5)
                    e.Graphics.DrawRectangle(Pens.MediumBlue, r2)

                    borderColor.Dispose()
                    borderColor = Nothing

                Else

                    stringToDisplay = ctlCombo.Items(e.Index).ToString
                    Select Case stringToDisplay
                        Case "None"
                            stringToDisplay = I18n.GetString("MDLD_NOTSET_380")
                        Case "Rain_Clik"
                            If Sensor.SensorLocation = SharedLib.SensorLocationType.ETRain Then
                            End If
                        Case "Freeze_Clik"
                            If Sensor.SensorLocation = SharedLib.SensorLocationType.ETTemp Then

                            End If
                        Case "Wind_Clik"
                            If Sensor.SensorLocation = SharedLib.SensorLocationType.ETWind Then

                            End If
                        Case "MWS"
                        Case "Flow_Clik"
                    End Select


                    stringToDisplay = Replace(stringToDisplay, "_", " ")
                    Dim fontBrush As New SolidBrush(Color.Black)
                    e.Graphics.FillRectangle(Brushes.White, e.Bounds)

                    Dim regularFont As New Font(Me.Font, I18n.GetFontStyle("FNT_STYLE_REGULAR"))
                    Dim stringFormat As New StringFormat()
                    stringFormat.Alignment = StringAlignment.Near
                    e.Graphics.DrawString(stringToDisplay, regularFont, fontBrush, e.Bounds, stringFormat)
                    fontBrush.Dispose()
                    regularFont.Dispose()
                    stringFormat.Dispose()

                End If
            End If
            ' Draws the focus cue only when the item state includes focus.
            e.DrawFocusRectangle()

        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        End Try

    End Sub

    ''' <summary>
    ''' Routes painting by the combo's Tag. "DecAddress" and "DecPort" are drawn here with centred
    ''' text, "SensorType" goes to cboSensorType_DrawItem, and a combo with no Tag or any other Tag
    ''' gets no painting from this handler. sender.tag is late-bound, so the lookup works on the
    ''' Object parameter.
    ''' </summary>
    Private Sub ComboBox_DrawItem(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawItemEventArgs)

        Try

            If (sender IsNot Nothing) AndAlso (sender.tag IsNot Nothing) Then
                Try

                    ' Exceptions from here on are absorbed by the inner Catch, so a drawing
                    ' failure leaves the item blank without reaching _exceptionHandler.
                    Dim cb As ComboBox = CType(sender, ComboBox)
                    Dim ComboType As String = CType(sender.tag, String)
                    ' Draw the text and graphics for the item depending on its type and the DisplayMode 
                    Dim stringToDisplay As String

                    Select Case ComboType
                        Case "DecAddress"
                            ' Nothing is drawn for the address combo until a sensor is assigned.
                            If Sensor Is Nothing Then Return
                            If Not Sensor Is Nothing Then
                                e.DrawBackground()
                                If e.Index >= 0 And e.Index < cb.Items.Count Then
                                    If ((e.State And DrawItemState.Selected) <> 0) Then
                                        stringToDisplay = cb.Items(e.Index).ToString
                                        ' Address 0 is shown as "----", and so is every address
                                        ' while the sensor is at the controller.
                                        If stringToDisplay = "0" Or Sensor.SensorLocation = SharedLib.SensorLocationType.Controller Then
                                            stringToDisplay = "----"
                                        End If
                                        Dim fontBrush As New SolidBrush(Color.FromArgb(200, Color.MediumBlue))

                                        Dim borderColor As New Pen(Color.FromArgb(200, Color.LightSteelBlue), e.Bounds.Height)

                                        e.Graphics.FillRectangle(Brushes.White, e.Bounds)
                                        e.Graphics.DrawLine(borderColor, e.Bounds.X, e.Bounds.Bottom - CInt(e.Bounds.Height / 2), e.Bounds.Right, e.Bounds.Bottom - CInt(e.Bounds.Height / 2))

                                        ' X is half the item width and the format centres the text
                                        ' on that point, so the text is centred horizontally; Y is
                                        ' the item's top.
                                        Dim pointF As New PointF(e.Bounds.Width / 2, e.Bounds.Y)
                                        ' Both the address combo and the port combo build their
                                        ' fonts from cboDecAddress.Font.
                                        Dim smallFont As New Font(cboDecAddress.Font, I18n.GetFontStyle("FNT_STYLE_BOLD"))
                                        Dim stringFormat As New StringFormat()
                                        stringFormat.Alignment = StringAlignment.Center
                                        e.Graphics.DrawString(stringToDisplay, smallFont, fontBrush, pointF, stringFormat)
                                        fontBrush.Dispose()
                                        smallFont.Dispose()
                                        stringFormat.Dispose()

                                        Dim r2 As Rectangle = e.Bounds
                                        r2.Inflate(-1, -1)

                                        Dim offset As Point = r2.Location
                                        offset.Offset(-1, -5)
                                        ' The address and port combos mark the selected item with
                                        ' a red border, where the sensor-type combo uses
                                        ' MediumBlue.
                                        e.Graphics.DrawRectangle(Pens.Red, r2)

                                        borderColor.Dispose()
                                        borderColor = Nothing

                                    Else
                                        stringToDisplay = cb.Items(e.Index).ToString
                                        If stringToDisplay = "0" Or Sensor.SensorLocation = SharedLib.SensorLocationType.Controller Then
                                            stringToDisplay = "----"
                                        End If
                                        Dim fontBrush As New SolidBrush(Color.Black)
                                        e.Graphics.FillRectangle(Brushes.White, e.Bounds)

                                        Dim pointF As New PointF(e.Bounds.Width / 2, e.Bounds.Y)
                                        Dim regularFont As New Font(cboDecAddress.Font, I18n.GetFontStyle("FNT_STYLE_REGULAR"))
                                        Dim stringFormat As New StringFormat()
                                        stringFormat.Alignment = StringAlignment.Center
                                        e.Graphics.DrawString(stringToDisplay, regularFont, fontBrush, pointF, stringFormat)
                                        fontBrush.Dispose()
                                        regularFont.Dispose()
                                        stringFormat.Dispose()
                                    End If
                                End If
                                e.DrawFocusRectangle()
                            End If
                            Exit Select

                        Case "SensorType"
                            ' cb is passed ByRef, so the callee could replace the caller's local;
                            ' cboSensorType_DrawItem only reads it.
                            cboSensorType_DrawItem(cb, e)
                            Exit Select

                        ' Same drawing as the address combo, with "---" as the blank text. It is
                        ' used for the not-set entry, and for every entry while the sensor is at
                        ' the controller or has address 0. The comparison with "NotSet" matches
                        ' only when the translated not-set text reads that way.
                        Case "DecPort"
                            If Not Sensor Is Nothing Then
                                If Not Sensor Is Nothing Then
                                    e.DrawBackground()
                                    If e.Index >= 0 And e.Index < cb.Items.Count Then
                                        If ((e.State And DrawItemState.Selected) <> 0) Then
                                            stringToDisplay = cb.Items(e.Index).ToString
                                            If stringToDisplay = "NotSet" Then
                                                stringToDisplay = "---"
                                            End If
                                            If Sensor.SensorLocation = SharedLib.SensorLocationType.Controller Or Sensor.Address = 0 Then
                                                stringToDisplay = "---"
                                            End If
                                            Dim fontBrush As New SolidBrush(Color.FromArgb(200, Color.MediumBlue))

                                            Dim borderColor As New Pen(Color.FromArgb(200, Color.LightSteelBlue), e.Bounds.Height)

                                            e.Graphics.FillRectangle(Brushes.White, e.Bounds)
                                            e.Graphics.DrawLine(borderColor, e.Bounds.X, e.Bounds.Bottom - CInt(e.Bounds.Height / 2), e.Bounds.Right, e.Bounds.Bottom - CInt(e.Bounds.Height / 2))

                                            Dim pointF As New PointF(e.Bounds.Width / 2, e.Bounds.Y)
                                            Dim smallFont As New Font(cboDecAddress.Font, I18n.GetFontStyle("FNT_STYLE_BOLD"))
                                            Dim stringFormat As New StringFormat()
                                            stringFormat.Alignment = StringAlignment.Center
                                            e.Graphics.DrawString(stringToDisplay, smallFont, fontBrush, pointF, stringFormat)
                                            fontBrush.Dispose()
                                            smallFont.Dispose()
                                            stringFormat.Dispose()

                                            Dim r2 As Rectangle = e.Bounds
                                            r2.Inflate(-1, -1)

                                            Dim offset As Point = r2.Location
                                            offset.Offset(-1, -5)
                                            e.Graphics.DrawRectangle(Pens.Red, r2)

                                            borderColor.Dispose()
                                            borderColor = Nothing


                                        Else
                                            stringToDisplay = cb.Items(e.Index).ToString
                                            If stringToDisplay = "NotSet" Then
                                                stringToDisplay = "---"
                                            End If
                                            If Sensor.SensorLocation = SharedLib.SensorLocationType.Controller Or Sensor.Address = 0 Then
                                                stringToDisplay = "---"
                                            End If
                                            Dim fontBrush As New SolidBrush(Color.Black)
                                            e.Graphics.FillRectangle(Brushes.White, e.Bounds)
                                            Dim pointF As New PointF(e.Bounds.Width / 2, e.Bounds.Y)
                                            Dim regularFont As New Font(cboDecAddress.Font, I18n.GetFontStyle("FNT_STYLE_REGULAR"))
                                            Dim stringFormat As New StringFormat()
                                            stringFormat.Alignment = StringAlignment.Center
                                            e.Graphics.DrawString(stringToDisplay, regularFont, fontBrush, pointF, stringFormat)
                                            fontBrush.Dispose()
                                            regularFont.Dispose()
                                            stringFormat.Dispose()
                                        End If
                                    End If
                                    e.DrawFocusRectangle()
                                End If
                            End If

                            Exit Select

                    End Select

                Catch ex As Exception

                End Try
            End If

        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        End Try

    End Sub

    ''' <summary>
    ''' Maps the committed location text back to a location and stores it. ADM is parsed by name as
    ''' ADM1, so ADM2 is never chosen here. Text that matches no branch leaves locationType at the
    ''' enum's zero value.
    ''' </summary>
    Private Sub cboLocation_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboLocation.SelectionChangeCommitted

        Try
            Dim locationType As SharedLib.SensorLocationType

            If Not Sensor Is Nothing Then
                If cboLocation.SelectedItem = I18n.GetString("CTLA_ADM_2159") Then
                    locationType = CType(System.Enum.Parse(GetType(SharedLib.SensorLocationType), "ADM1"), SharedLib.SensorLocationType)
                ElseIf cboLocation.SelectedItem = I18n.GetString("CTLL_CONTROL_272") Then
                    locationType = SharedLib.SensorLocationType.Controller
                ElseIf cboLocation.SelectedItem = I18n.GetString("CTLA_ETRAIN_2160") Then
                    locationType = SharedLib.SensorLocationType.ETRain
                ElseIf cboLocation.SelectedItem = I18n.GetString("CTLA_ETTEMP_2161") Then
                    locationType = SharedLib.SensorLocationType.ETTemp
                ElseIf cboLocation.SelectedItem = I18n.GetString("CTLA_ETWIND_2162") Then
                    locationType = SharedLib.SensorLocationType.ETWind
                End If

                Sensor.SensorLocation = locationType

                ' Leaving ADM1 releases the ADM slot: the port becomes not set and the address
                ' becomes 0, while IsPortA is left untouched. Example: a sensor at 3A moved to
                ' Controller ends with Address 0 and raises AddressChanged with 0.
                If Sensor.SensorLocation <> SharedLib.SensorLocationType.ADM1 Then
                    Sensor.PortNotSet = True
                    Sensor.Address = 0
                End If

                ' This handler does not re-run MapObjectToControl, so the port and address combos
                ' keep their old items until the sensor type is committed or Sensor is assigned
                ' again.
                RaiseEvent AddressChanged(Me, Sensor.Address)

            End If
        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        End Try

    End Sub

    ''' <summary>
    ''' Maps the committed type text back to SensorTypes_e through the same keys as FillCombos; text
    ''' that matches none leaves SensorType unchanged.
    ''' </summary>
    Private Sub cboSensorType_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboSensorType.SelectionChangeCommitted

        Try
            'The user has chosen a sensor configuration to save - set it up based on the combo box choices
            If cboSensorType.SelectedItem Is Nothing Then Return

            If Not cboSensorType.SelectedItem Is Nothing Then
                If Not Sensor Is Nothing Then
                    If cboSensorType.SelectedItem = I18n.GetString("CTLP_NONE_2072") Then
                        m_sensor.SensorType = SensorTypes_e.NONE
                    ElseIf cboSensorType.SelectedItem = I18n.GetString("CTLS_RAINCLI_1662") Then
                        m_sensor.SensorType = SensorTypes_e.Rain_Clik
                    ElseIf cboSensorType.SelectedItem = I18n.GetString("CTLS_FREEZEC_2153") Then
                        m_sensor.SensorType = SensorTypes_e.Freeze_Clik
                    ElseIf cboSensorType.SelectedItem = I18n.GetString("CTLS_WINDCLI_2154") Then
                        m_sensor.SensorType = SensorTypes_e.Wind_Clik
                    ElseIf cboSensorType.SelectedItem = I18n.GetString("MDLS_MWS_1157") Then
                        'MWS
                        m_sensor.SensorType = SensorTypes_e.MWS
                    ElseIf cboSensorType.SelectedItem = I18n.GetString("CTLS_FLOWCLI_2155") Then
                        'Flow Clik
                        m_sensor.SensorType = SensorTypes_e.Flow_Clik
                    End If
                End If

            End If

            ' Rebuilds every control after a type change, including location, port and address,
            ' which also refreshes lists affected by earlier location or address commits; it does
            ' nothing when Sensor is Nothing.
            MapObjectToControl()

        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        End Try

    End Sub

    ''' <summary>
    ''' Stores the committed address; SelectedItem is one of the boxed Integers added by
    ''' DisplayAddresses. Choosing 0 also marks the port not set, while a nonzero choice keeps the
    ''' current port flags. cboPort is not rebuilt here, so its entries still reflect the address
    ''' that was current when MapObjectToControl last ran.
    ''' </summary>
    Private Sub cboDecAddress_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboDecAddress.SelectionChangeCommitted

        Try

            If Not Sensor Is Nothing Then
                Sensor.Address = cboDecAddress.SelectedItem

                If Sensor.Address = 0 Then
                    Sensor.PortNotSet = True
                End If

                'Throw the address changed event to the controller bay
                RaiseEvent AddressChanged(Me, Sensor.Address)
            End If
        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        End Try

    End Sub

End Class
