#Region " Imports "

Imports IMSCore
Imports IMSCore.CoreFramework
Imports L337Toolkit
Imports ControllerEmulation.IMMSControllerRules

#End Region

''' <summary>
''' Offers the station totals a controller may be reduced to. The caller reads Cancelled and
''' StationsToDel after the dialog closes.
''' </summary>
Public Class frmDeleteStations
    Inherits System.Windows.Forms.Form

#Region " Declarations "

    ' local member to hold controller reference
    Private mSite As SiteBase
    Private mController As ControllerBase
    Private mCmdTN As CommanderTreenode
    ''' <summary>
    ''' Starts True, so closing by the title bar counts as a cancel.
    ''' </summary>
    Private mCancelled As Boolean = True
    Private mControllerRules As New ControllerRules()

    ' how many stations are we going to delete?
    Private mStationsToDel As Integer = 0

    ' source file name used by unexpected exception handler
    Private UEH As New UnexpectedExceptionHandler("frmDeleteStations")

#End Region

#Region " Windows Form Designer generated code "

    Public Sub New(ByVal cmdTN As CommanderTreenode)
        MyBase.New()


        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        mCmdTN = cmdTN
        If Not cmdTN Is Nothing Then
            If Not cmdTN.IMMSItem Is Nothing Then
                ' A site node leaves Controller as Nothing, so DefineStations lists nothing and OK
                ' has nothing to accept.
                If TypeOf (cmdTN.IMMSItem) Is SiteBase Then
                    Me.Site = CType(cmdTN.IMMSItem, SiteBase)
                ElseIf TypeOf (cmdTN.IMMSItem) Is ControllerBase Then
                    Me.Controller = CType(cmdTN.IMMSItem, ControllerBase)
                    Me.Site = Me.Controller.Site
                    ' Only a controller node adds its display text to the title.
                    Me.Text = Me.Text & _
                      " [" & cmdTN.IMMSItem.DisplayText & "]"
                End If
            End If
        End If

    End Sub

#End Region


#Region " Properties "

    ''' <summary>
    ''' Holds the station total that was picked, not the number of stations removed.
    ''' </summary>
    Public Property StationsToDel() As Integer
        Get
            Return mStationsToDel
        End Get
        Set(ByVal Value As Integer)
            mStationsToDel = Value
        End Set
    End Property

#End Region

#Region " Methods "
    ''' <summary>
    ''' Procedure to populate cboStationsToDel based on controller rules
    ''' for the Stationmodule Size for the controller type of the 
    ''' controller context in the form. 
    ''' </summary>
    ''' <remarks>This procedure relies on the mControllerRules and
    ''' mController objects being set before call time. This should be 
    ''' done in the form constructor.</remarks>
    Private Sub DefineStations()
        Try
            'Only want to work with classes
            If Not Me.Controller Is Nothing Then
                ' Cleared first so that a repeated call does not duplicate entries.
                Me.cboStationsToDel.Items.Clear()
                With mControllerRules
                    Select Case Me.Controller.ControllerType
                        Case IMMSEnums.ControllerType_e.ACC
                            Dim accLower As Integer = CInt(Me.Controller.StationList.Count - _
                              .ACC.StationModuleSize)
                            Dim accUpper As Integer = CInt(.ACC.MinStations)
                            Dim i As Integer
                            ' Counts down one module at a time, from one module below the current
                            ' total to the minimum. For example, 48 stations with module size 8
                            ' and minimum 16 give 40, 32, 24 and 16. A minimum that is not on a
                            ' module step is skipped, so with minimum 20 the list ends at 24. If
                            ' the first value is already below the minimum, nothing is listed.
                            For i = accLower To accUpper Step -(.ACC.StationModuleSize)
                                'Add to the combo box
                                Me.cboStationsToDel.Items.Add(i)
                            Next
                            'Duet stations have to be handled differently
                            'If we have reached 100 stations on a duet
                            'we also have the option of going to 200.
                        Case IMMSEnums.ControllerType_e.ACCDecoder
                            Dim stationCount As Integer = Me.Controller.StationList.Count
                            ' Only totals of exactly 200 and 100 offer choices. Any other total,
                            ' including 99, leaves the list empty.
                            If stationCount = 200 Then
                                'A full-blown duet, we can delete down to 100 for 1 line only
                                Me.cboStationsToDel.Items.Add(101)
                                Me.cboStationsToDel.Items.Add(100)
                                'Down to 1 for single-line
                            ElseIf stationCount = 100 Then
                                Me.cboStationsToDel.Items.Add(1)
                            ElseIf stationCount = 99 Then
                                'This has been disallowed by definition.
                                'We cannot delete 199 from a controller of 200
                            End If
                        Case IMMSEnums.ControllerType_e.ICC
                            Dim iccLower As Integer = CInt(Me.Controller.StationList.Count - _
                              .ICC.StationModuleSize)
                            Dim iccUpper As Integer = CInt(.ICC.MinStations)
                            Dim i As Integer

                            ' This uses the same module stepping as ACC, with the ICC module size
                            ' and minimum.
                            For i = iccLower To iccUpper Step -(.ICC.StationModuleSize)
                                Me.cboStationsToDel.Items.Add(i)
                            Next
                        Case IMMSEnums.ControllerType_e.PROC
                            Dim procLower As Integer = CInt(Me.Controller.StationList.Count - _
                              .PROC.StationModuleSize)
                            Dim procUpper As Integer = CInt(.PROC.MinStations)
                            Dim i As Integer
                            ' This uses the same module stepping as ACC, with the PROC module size
                            ' and minimum.
                            For i = procLower To procUpper Step -(.PROC.StationModuleSize)
                                Me.cboStationsToDel.Items.Add(i)
                            Next
                        Case IMMSEnums.ControllerType_e.SRC
                            Dim srcLower As Integer = CInt(Me.Controller.StationList.Count - _
                              .SRC.StationModuleSize)
                            Dim srcUpper As Integer = CInt(.SRC.MinStations)
                            Dim i As Integer
                            ' This uses the same module stepping as ACC, with the SRC module size
                            ' and minimum.
                            For i = srcLower To srcUpper Step -(.SRC.StationModuleSize)
                                Me.cboStationsToDel.Items.Add(i)
                            Next
                    End Select
                End With
            End If
        Catch ex As Exception
            Me.UEH.HandleException(ex, True)
        End Try
    End Sub


#End Region
#Region "Properties"
    Public Property Controller() As ControllerBase
        Get
            Return mController
        End Get
        Set(ByVal Value As ControllerBase)
            mController = Value
        End Set
    End Property
    Public Property Cancelled() As Boolean
        Get
            Return Me.mCancelled
        End Get
        Set(ByVal Value As Boolean)
            Me.mCancelled = Value
        End Set
    End Property

    Public Property Site() As SiteBase
        Get
            Return Me.mSite
        End Get
        Set(ByVal Value As SiteBase)
            Me.mSite = Value
        End Set
    End Property
#End Region
#Region "Event Handlers"

    Private Sub frmDeleteStations_Load(ByVal sender As System.Object, _
                              ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            'OK, populate the cbo based on device/system picked.
            DefineStations()
        Catch ex As Exception
            Me.UEH.HandleException(ex, True)
        End Try
    End Sub
#End Region
#Region " Event Handlers (Buttons) "


    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        ' make sure that we have a selected item
        If Not Me.cboStationsToDel.SelectedItem Is Nothing Then
            Dim stationsToDel As Integer
            ' The value is read from the combo text, so text typed over a selection is what gets
            ' parsed; it is taken only when it is one of the listed totals.
            If IsNumeric(Me.cboStationsToDel.Text) AndAlso _
              Me.cboStationsToDel.FindStringExact(Me.cboStationsToDel.Text) >= 0 Then
                stationsToDel = CInt(Me.cboStationsToDel.Text)
                Me.Cancelled = False
                Me.StationsToDel = stationsToDel
                Me.Close()
            Else
                ' Text that is not numeric or not a listed total closes the dialog as cancelled,
                ' and StationsToDel keeps its previous value.
                Me.Cancelled = True
                Me.Close()
            End If
        End If
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Cancelled = True
        Me.Close()
    End Sub

#End Region

End Class
