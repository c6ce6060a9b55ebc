' Lets the user pick one of up to six programs from a controller's program list and, when the
' controller is an ACCController, the station or SSG a run starts from. ShowDialog stores the
' controller and calls SetFormValues before entering the modal loop, and every handler reads the
' controller through CTRL, so that order matters. The radio buttons set m_SelectedProgram, while
' the start-type combo, the up-down and the device combo write RunProgramStartingPoint onto that
' program. OK and Cancel set the Cancelled flag the caller reads afterwards. Option Strict Off
' allows the late-bound Tag comparisons and the LocalID read on combo items.
Option Strict Off

Imports System
Imports ControllerEmulation
Imports GenericCommManager
Imports IMSCore.CoreFramework

Public Class frmProgramSel
    Inherits System.Windows.Forms.Form

    Dim m_UnexpectedErrorHandler As New L337Toolkit.UnexpectedExceptionHandler("frmProgramSel")

    ''' <summary>
    ''' Starts True so that closing the form any way other than OK, such as the title-bar close box,
    ''' reports a cancel; only btnOK_Click sets it False.
    ''' </summary>
    Dim m_bCancelled As Boolean = True
    Dim m_CTRL As ControllerBase
    Dim m_SelectedProgram As ProgramBase
    ''' <summary>
    ''' Set by cboStartType (index 0 station, 1 SSG); it decides which list CreateSelectList fills
    ''' and which list a selected item's LocalID indexes.
    ''' </summary>
    Dim m_StartType As StartType = StartType.StationType

    Private Enum StartType
        StationType
        SSGType
    End Enum

#Region "SetFormValues-DisplayForm"

#Region "SetFormValues"
    Private Sub SetFormValues(Optional ByVal index As Integer = 0)


        Dim i As Integer
        Try

            ' One shared handler serves all six buttons and tells them apart by the Tag values set
            ' below.
            AddHandler radProgA.CheckedChanged, AddressOf Me.OptPR_Checked
            AddHandler radProgB.CheckedChanged, AddressOf Me.OptPR_Checked
            AddHandler radProgC.CheckedChanged, AddressOf Me.OptPR_Checked
            AddHandler radProgD.CheckedChanged, AddressOf Me.OptPR_Checked
            AddHandler radProgE.CheckedChanged, AddressOf Me.OptPR_Checked
            AddHandler radProgF.CheckedChanged, AddressOf Me.OptPR_Checked

            ' A to C are always shown; the loop makes D, E and F visible only when the list is
            ' long enough, and D only for an ACCController. For example, five programs on an
            ' ACCController show A to E.
            radProgA.Visible = True
            radProgB.Visible = True
            radProgC.Visible = True


            For i = 0 To m_CTRL.ProgramsList.Count - 1
                Select Case i
                    Case 0
                    Case 1
                    Case 2
                    Case 3 ' Program D
                        If TypeOf m_CTRL Is ACCController Then
                            radProgD.Visible = True
                        End If
                    Case 4 ' Program E
                        radProgE.Visible = True
                    Case 5 ' Program F
                        radProgF.Visible = True
                End Select
            Next

            ' Each Tag is the zero-based ProgramsList position that OptPR_Checked and the index
            ' match below rely on.
            radProgA.Tag = 0
            radProgB.Tag = 1
            radProgC.Tag = 2
            radProgD.Tag = 3
            radProgE.Tag = 4
            radProgF.Tag = 5

            cboStartType.Items.Clear()

            udStartStation.Minimum = 1
            ' The up-down is 1-based over the stations; udStartStation_ValueChanged subtracts one
            ' to index StationList.
            udStartStation.Maximum = m_CTRL.StationList.Count

            ' Set directly because checking a button that is already checked raises no
            ' CheckedChanged. An index outside ProgramsList throws here and reaches the handler
            ' below. If no Tag matches index, no button gets checked, but the program is still
            ' selected.
            m_SelectedProgram = CTRL.ProgramsList.Item(index)

            If radProgA.Tag = index Then
                radProgA.Checked = True
            ElseIf radProgB.Tag = index Then
                radProgB.Checked = True
            ElseIf radProgC.Tag = index Then
                radProgC.Checked = True
            ElseIf radProgD.Tag = index Then
                radProgD.Checked = True
            ElseIf radProgE.Tag = index Then
                radProgE.Checked = True
            ElseIf radProgF.Tag = index Then
                radProgF.Checked = True
            End If

            ' Station is always offered, and SSG only when the controller has SSGs and runs in ACC
            ' mode, so cboStartType index 1 always means SSG.
            If TypeOf m_CTRL Is ACCController Then
                grpStationBeginning.Enabled = True
                If DirectCast(CTRL, ACCController).SSGList.Count > 0 Then
                    cboStartType.Items.Add(i18n.GetString("FRMA_STATION_871"))
                    If (CTRL.ControllerMode = ControllerEmulation.ControllerMode_e.ACC) Then
                        cboStartType.Items.Add(i18n.GetString("FRMP_SSG_1018"))
                    End If
                Else
                    cboStartType.Items.Add(i18n.GetString("FRMA_STATION_871"))
                End If
                ' Moving from -1 (after Clear) to 0 raises cboStartType_SelectedIndexChanged,
                ' which fills cboBeginningStationDevice before the next line tests its count.
                cboStartType.SelectedIndex = 0
                If cboBeginningStationDevice.Items.Count > 0 Then cboBeginningStationDevice.SelectedIndex = 0
            Else
                ' Non-ACC controllers get no starting-point choice, so RunProgramStartingPoint is
                ' left unchanged.
                grpStationBeginning.Visible = False
            End If

        Catch ex As Exception
            m_UnexpectedErrorHandler.HandleException(ex, True)
        End Try
    End Sub
#End Region

#Region "DisplayForm"
    ''' <summary>
    ''' This shadows Form.ShowDialog and blocks until OK or Cancel closes the form. Afterwards the
    ''' caller reads Cancelled and SelectedProgram.
    ''' </summary>
    Public Sub ShowDialog(ByRef ctrl As ControllerBase, Optional ByVal index As Integer = 0)

        ' Must be set before SetFormValues, which reads the controller's program and station
        ' lists.
        m_CTRL = ctrl
        SetFormValues(index)
        ' Returns only after OK, Cancel or any other close ends the modal loop.
        MyBase.ShowDialog()

    End Sub
#End Region

#End Region

#Region "Properties"
    Public Property Cancelled() As Boolean
        Get
            Return Me.m_bCancelled
        End Get
        Set(ByVal Value As Boolean)
            Me.m_bCancelled = Value
        End Set
    End Property

    Public Property CTRL() As ControllerBase
        Get
            Return Me.m_CTRL
        End Get
        Set(ByVal Value As ControllerBase)
            Me.m_CTRL = Value
        End Set
    End Property

    Public Property SelectedProgram() As ProgramBase
        Get
            Return Me.m_SelectedProgram
        End Get
        Set(ByVal Value As ProgramBase)
            Me.m_SelectedProgram = Value
        End Set
    End Property
#End Region

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' Closing a modal form ends its loop without disposing it, so its properties stay readable.
        Me.Close()
        ' Setting the flag after Close still counts, because the modal loop ends only after this
        ' handler returns.
        m_bCancelled = True
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Me.Close()
        m_bCancelled = False
    End Sub

#Region "Radio Button Handlers"

    Private Sub OptPR_Checked(ByVal eventSender As Object, ByVal eventArgs As EventArgs)
        Try
            ' CheckedChanged fires on both the button losing the check and the button gaining it,
            ' and only the newly checked one updates the selection. Its Tag is the ProgramsList
            ' index, e.g. 4 for E.
            If (DirectCast(eventSender, RadioButton).Checked) Then
                Select Case CInt(DirectCast(eventSender, RadioButton).Tag)
                    Case 0
                        m_SelectedProgram = CTRL.ProgramsList.Item(0)
                    Case 1
                        m_SelectedProgram = CTRL.ProgramsList.Item(1)
                    Case 2
                        m_SelectedProgram = CTRL.ProgramsList.Item(2)
                    Case 3
                        m_SelectedProgram = CTRL.ProgramsList.Item(3)
                    Case 4
                        m_SelectedProgram = CTRL.ProgramsList.Item(4)
                    Case 5
                        m_SelectedProgram = CTRL.ProgramsList.Item(5)
                End Select
            End If
            If btnOK.CanSelect Then
                btnOK.Select()
            End If
        Catch ex As Exception
            m_UnexpectedErrorHandler.HandleException(ex, True)
        End Try
    End Sub
#End Region

#Region "Station Beginning"
    Private Sub udStartStation_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles udStartStation.ValueChanged
        Try
            ' Acts only for an ACC controller once a program is chosen. Start points are written
            ' onto the selected program, using that program's own Controller lists.
            If SelectedProgram IsNot Nothing AndAlso TypeOf CTRL Is ACCController Then
                Select Case cboStartType.SelectedIndex
                    Case 0 'Station
                        ' The up-down value is 1-based, so value 3 picks StationList item 2.
                        SelectedProgram.RunProgramStartingPoint = SelectedProgram.Controller.StationList.Item(CType(udStartStation.Value - 1, System.Int32))
                    Case 1 'SSG
                        Dim ctrlACC As ACCController = CType(SelectedProgram.Controller, ACCController)
                        ' The up-down can hold a value above the SSG count, e.g. 4 with three
                        ' SSGs. The start point is then cleared instead of indexing past the end.
                        If ctrlACC.SSGList.Count >= udStartStation.Value Then
                            SelectedProgram.RunProgramStartingPoint = ctrlACC.SSGList.Item(CType(udStartStation.Value - 1, System.Int32))
                        Else
                            SelectedProgram.RunProgramStartingPoint = Nothing
                        End If
                End Select
            End If
            If btnOK.CanSelect Then
                btnOK.Select()
            End If
        Catch ex As Exception
            m_UnexpectedErrorHandler.HandleException(ex, True)
        End Try
    End Sub


    Private Sub cboStartType_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboStartType.SelectedIndexChanged
        Try
            If SelectedProgram IsNot Nothing AndAlso TypeOf CTRL Is ACCController Then
                Select Case cboStartType.SelectedIndex
                    Case 0 'Station
                        ' The up-down range follows the chosen list, from 1 to the count of
                        ' stations or SSGs.
                        udStartStation.Maximum = SelectedProgram.Controller.StationList.Count
                        m_StartType = StartType.StationType
                    Case 1 'SSG
                        udStartStation.Maximum = DirectCast(SelectedProgram.Controller, ACCController).SSGList.Count
                        m_StartType = StartType.SSGType
                End Select
                CreateSelectList()
                ' Setting index 0 on an empty list throws, and the throw is swallowed so an empty
                ' station or SSG list is not reported as an error. Otherwise, selecting the first
                ' item sets the start point through
                ' cboBeginningStationDevice_SelectedIndexChanged.
                Try
                    cboBeginningStationDevice.SelectedIndex = 0
                Catch ex As Exception
                End Try
            End If
            If btnOK.CanSelect Then
                btnOK.Select()
            End If
        Catch ex As Exception
            m_UnexpectedErrorHandler.HandleException(ex, True)
        End Try

    End Sub

    Private Sub CreateSelectList()
        Try
            If SelectedProgram IsNot Nothing AndAlso TypeOf CTRL Is ACCController Then
                ' Items show their LocalID property, and that same LocalID is read back as the
                ' list position when an item is selected.
                cboBeginningStationDevice.DisplayMember = "LocalID"
                cboBeginningStationDevice.ValueMember = "LocalID"
                cboBeginningStationDevice.Items.Clear()
                Select Case m_StartType
                    Case StartType.StationType
                        ' In ACC mode only stations with SSGID zero or below are offered; in other
                        ' modes every station is.
                        If CTRL.ControllerMode = ControllerEmulation.ControllerMode_e.ACC Then
                            For Each stat As Station In CTRL.StationList
                                If stat.SSGID <= 0 Then
                                    cboBeginningStationDevice.Items.Add(stat)
                                End If
                            Next
                        Else
                            For Each stat As Station In CTRL.StationList
                                cboBeginningStationDevice.Items.Add(stat)
                            Next
                        End If

                    Case StartType.SSGType
                        ' Outside ACC mode the SSG list stays empty, leaving no start point to
                        ' choose.
                        If CTRL.ControllerMode = ControllerEmulation.ControllerMode_e.ACC AndAlso TypeOf CTRL Is ACCController Then
                            For Each ssg As SSG In DirectCast(CTRL, ACCController).SSGList
                                cboBeginningStationDevice.Items.Add(ssg)
                            Next
                        End If
                End Select
            End If

        Catch ex As Exception
            m_UnexpectedErrorHandler.HandleException(ex, True)
        End Try
    End Sub

    Private Sub cboBeginningStationDevice_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboBeginningStationDevice.SelectedIndexChanged
        Try
            Dim lTotalStationCount, lTotalSSGCount, lStartID As Integer
            ' The counts are read before the checks below and are used only in the range tests and
            ' the messages.
            Dim ctrlACC As ACCController = CType(SelectedProgram.Controller, ACCController)
            lTotalStationCount = SelectedProgram.Controller.StationList.Count
            lTotalSSGCount = ctrlACC.SSGList.Count
            If SelectedProgram IsNot Nothing AndAlso TypeOf CTRL Is ACCController Then
                If cboBeginningStationDevice.SelectedItem Is Nothing Then
                    SelectedProgram.RunProgramStartingPoint = Nothing
                    Exit Sub

                End If
                ' LocalID is read late-bound and taken as a 1-based list position: a station with
                ' LocalID 5 maps to StationList item 4 if there are at least five stations.
                lStartID = cboBeginningStationDevice.SelectedItem.LocalID
                Select Case m_StartType
                    Case StartType.StationType
                        If lStartID <= lTotalStationCount Then
                            SelectedProgram.RunProgramStartingPoint = SelectedProgram.Controller.StationList.Item(lStartID - 1)
                        Else


                            ' A LocalID past the end shows a message ending in the total station
                            ' count and clears the start point.
                            MsgBox(i18n.GetString("FRMP_ONLYSTA_2241") & lTotalStationCount, MsgBoxStyle.Information)
                            SelectedProgram.RunProgramStartingPoint = Nothing
                        End If
                    Case StartType.SSGType
                        ' The same rule applies to SSGs, measured against the ACC controller's SSG
                        ' list and ending the message with the SSG count.
                        If lStartID <= ctrlACC.SSGList.Count Then
                            SelectedProgram.RunProgramStartingPoint = ctrlACC.SSGList.Item(lStartID - 1)
                        Else

                            MsgBox(i18n.GetString("FRMP_ONLYSSG_2242") & lTotalSSGCount, MsgBoxStyle.Information)
                            SelectedProgram.RunProgramStartingPoint = Nothing
                        End If

                End Select
            End If
        Catch ex As Exception
            m_UnexpectedErrorHandler.HandleException(ex, True)
        End Try
    End Sub
#End Region

End Class
