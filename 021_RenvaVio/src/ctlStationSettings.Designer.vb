Partial Class ctlStationSettings
    Inherits System.Windows.Forms.UserControl

    Friend WithEvents txtStationCount As System.Windows.Forms.TextBox
    Friend WithEvents lblStationCount As System.Windows.Forms.Label
    Friend WithEvents pnlFlow As ctlFlickerFreePanel
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents Splitter2 As System.Windows.Forms.Splitter
    Friend WithEvents btnToggleFlowColumns As System.Windows.Forms.Button
    Public WithEvents gridStations As Infragistics.Win.UltraWinGrid.UltraGrid
    Friend WithEvents pnlLock As ctlFlickerFreePanel
    Friend WithEvents lblFlowColumnsStatus As System.Windows.Forms.Label
    Public WithEvents grdSSGs As Infragistics.Win.UltraWinGrid.UltraGrid
    Friend WithEvents pnlMessage As ctlFlickerFreePanel
    Friend WithEvents lblMessageIcon As System.Windows.Forms.Label
    Friend WithEvents ultraGroupBoxCustom1 As RenvaVio.UltraGroupBoxCustom
End Class
