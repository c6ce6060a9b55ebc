Imports IMSCore.CoreFramework

''' <summary>
''' The station log window of the home screen and the ET screens: ctlStationActivity in a window of
''' its own, opened on the controller it is given.
''' </summary>
Public Class frmStationLogItems
    Inherits System.Windows.Forms.Form

    Private WithEvents ctlActivity As New ctlStationActivity

    Public Sub New()
        MyBase.New()
        Me.Text = GenericCommManager.I18n.GetString("CTLE_STATION_1403")
        Me.Size = New Size(800, 560)
        Me.ctlActivity.Dock = DockStyle.Fill
        Me.ctlActivity.UpdateReportOnSelect = True
        Me.Controls.Add(Me.ctlActivity)
    End Sub

    ''' <summary>The system whose ACC sites and controllers the tree lists.</summary>
    Public Property SystemObject() As IMMSSystem
        Get
            Return Me.ctlActivity.SystemObject
        End Get
        Set(ByVal value As IMMSSystem)
            Me.ctlActivity.SystemObject = value
            Me.ctlActivity.Populate()
        End Set
    End Property

    ''' <summary>Selects the controller in the tree, which loads its station log.</summary>
    Public WriteOnly Property SelectedController() As ControllerBase
        Set(ByVal value As ControllerBase)
            If value IsNot Nothing Then Me.ctlActivity.SelectByKey("CTLR" & value.ControllerID)
        End Set
    End Property

End Class
