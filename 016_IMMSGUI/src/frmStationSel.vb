' Modal dialog that lists a controller's stations and returns the one the user picks.
' ShowDialog(ctrl) stores the controller and fills the list before the form is shown, and setting
' Ctrl refills it. ACC controllers get two PMV entries, then their stations, then any non-empty
' SSGs when running in SSG mode. Other controllers list only their stations. The selection
' handlers and the double-click handler copy the chosen item into SelectedStation, which the
' caller reads after OK.
#Region " IMPORTS "


Imports L337Toolkit
Imports GenericCommManager.mdlDeclarations
Imports IMSCore.CoreFramework

#End Region

Public Class frmStationSel

#Region " Module Level Data "

    Private _ExceptionHandler As New UnexpectedExceptionHandler("frmStationSel")

    ''' <summary>
    ''' Set directly from the list's SelectedItem, so every object added to the list must be
    ''' assignable to IManualStationStart.
    ''' </summary>
    Private _SelectedStation As IManualStationStart
    Private _Ctrl As ControllerBase
    ''' <summary>
    ''' Stored and returned by its property only; nothing else in this form reads it.
    ''' </summary>
    Private _Runtime As Long

#End Region

#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

#End Region

#Region " Public Properties "

    ''' <summary>
    ''' Holds Runtime
    ''' </summary>
    Public Property Runtime() As Long
        Get
            Return _Runtime
        End Get
        Set(ByVal Value As Long)
            _Runtime = Value
        End Set
    End Property

#End Region

#Region " Public Methods "

    ''' <summary>
    ''' The list is populated before MyBase.ShowDialog, so it is filled when first shown. The result
    ''' is whatever the buttons or the double-click set.
    ''' </summary>
    Public Overloads Function ShowDialog(ByRef ctrl As ControllerBase) As DialogResult

        _Ctrl = ctrl

        PopulateStationList()

        Return MyBase.ShowDialog()

    End Function

#End Region

#Region " Public Accessors "


    Public Property SelectedStation() As IManualStationStart
        Get
            Return _SelectedStation
        End Get
        Set(ByVal Value As IManualStationStart)
            _SelectedStation = Value
        End Set
    End Property


    Public Property Ctrl() As ControllerBase
        Get
            Return _Ctrl
        End Get
        Set(ByVal Value As ControllerBase)
            _Ctrl = Value
            ' Setting a new controller repopulates the list at once.
            PopulateStationList()
        End Set
    End Property


#End Region

#Region " Private Methods "

    Private Sub PopulateStationList()

        Try
            Dim thePMV1 As PMVObject
            Dim thePMV2 As PMVObject

            Dim StationObj As Station
            Dim SSGObj As SSG

            ' With no controller, the list is left as it was, including any earlier items.
            If _Ctrl Is Nothing Then Exit Sub

            thePMV1 = New PMVObject
            thePMV2 = New PMVObject

            ' Clearing first keeps repeated calls from duplicating entries. Each added object is
            ' displayed by its FullName.
            lstStations.Items.Clear()
            lstStations.DisplayMember = "FullName"
            lstStations.ValueMember = "Name"

            ' For an ACC the order is PMV1 (Number 1), PMV2 (Number 2), the stations in
            ' StationList order, then the SSGs.
            If TypeOf Ctrl Is ACCController Then
                thePMV1.Name = "PMV1"
                thePMV1.Number = 1
                thePMV2.Name = "PMV2"
                thePMV2.Number = 2
                lstStations.Items.Add(thePMV1)
                lstStations.Items.Add(thePMV2)

                For Each StationObj In CType(Me.Ctrl, ACCController).StationList

                    lstStations.Items.Add(StationObj)
                Next

                ' if this ACC is running with an SSG controller -- show the SSGs
                If Me.Ctrl.ControllerMode = ControllerEmulation.ControllerMode_e.SSGMode Then
                    For Each SSGObj In CType(Me.Ctrl, ACCController).SSGList
                        ' SSGs whose Count is 0 are left off the list.
                        If SSGObj.Count > 0 Then
                            lstStations.Items.Add(SSGObj)
                        End If
                    Next
                End If

            Else
                For Each StationObj In Ctrl.StationList
                    lstStations.Items.Add(StationObj)
                Next

            End If

        Catch ex As Exception
            _ExceptionHandler.HandleException(ex, True)
        End Try

    End Sub

#End Region

#Region " Private Event Handlers "

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub lstStations_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstStations.SelectedIndexChanged
        ' SelectedItem is Nothing when the selection is cleared, so SelectedStation can become
        ' Nothing.
        _SelectedStation = lstStations.SelectedItem
    End Sub

    Private Sub lstStations_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstStations.DoubleClick
        Try
            ' A double-click on an empty list does nothing. With items but no selection,
            ' SelectedStation becomes Nothing and the dialog still returns OK.
            If lstStations.Items.Count = 0 Then Exit Sub

            _SelectedStation = lstStations.SelectedItem
            ' Setting DialogResult on a modal form closes it, so no Close call is needed here.
            DialogResult = Windows.Forms.DialogResult.OK
        Catch ex As Exception
            _ExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

#End Region


End Class
