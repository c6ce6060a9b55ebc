' Lets the user pick a flow unit: the caller seeds it with Init, the combo box commit handler
' updates the stored unit, and the caller reads FlowUnit after OK closes the form.
Imports System.Windows.Forms
Imports System.Drawing
Imports ControllerEmulation
Imports DraraRen
Imports L337Toolkit

#Region " Class frmFlowUnitDialog "

Public Class frmFlowUnitDialog

#Region " Members "

	Dim FlowUnits As FlowUnit_e = FlowUnit_e.Gallons

	Private UnexpectedExHandler As New UnexpectedExceptionHandler("frmFlowUnitDialog")

#End Region

#Region " Constructor "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
        'Add any initialization after the InitializeComponent() call

        Try
            ' Items are the enum values themselves, so each one shows its enum name, which is the
            ' text Init searches for.
            cboFlowUnits.Items.Clear()
            cboFlowUnits.Items.Add(FlowUnit_e.Gallons)
            cboFlowUnits.Items.Add(FlowUnit_e.Liters)
            cboFlowUnits.Items.Add(FlowUnit_e.CubicMeters)
        Catch ex As Exception
            UnexpectedExHandler.HandleException(ex, True)
        End Try
    End Sub

#End Region

#Region " Properties"

    Public Property FlowUnit() As FlowUnit_e
        Get
            Return FlowUnits
        End Get
        Set(ByVal Value As FlowUnit_e)
            FlowUnits = Value
        End Set
    End Property

#End Region

    Public Sub Init(ByVal units As FlowUnit_e)

        FlowUnits = units

        Try
            ' FindString matches item text by prefix and returns -1 when nothing matches, which
            ' leaves no item selected.
            cboFlowUnits.SelectedIndex = cboFlowUnits.FindString(units.ToString)
        Catch ex As Exception
            UnexpectedExHandler.HandleException(ex, True)
        End Try
    End Sub

    Private Sub cboFlowUnits_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboFlowUnits.SelectionChangeCommitted
        Try
            If Not cboFlowUnits.SelectedItem Is Nothing Then
                ' CInt turns the boxed enum item into its number, which is then cast back to
                ' FlowUnit_e.
                FlowUnits = CType(CInt(cboFlowUnits.SelectedItem), FlowUnit_e)
            End If
        Catch ex As Exception
            UnexpectedExHandler.HandleException(ex, True)
        End Try
    End Sub

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Close()
    End Sub

End Class

#End Region
