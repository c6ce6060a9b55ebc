Partial Class frmMainGUI
    Inherits System.Windows.Forms.Form

    Friend WithEvents anaAnalysis As RenvaVio.ctlAnalysis
    Friend WithEvents txtBoxForFocus As System.Windows.Forms.TextBox
    Friend WithEvents CtlProgramming1 As RenvaVio.ctlProgramming
    Friend WithEvents pnlNormalMode As RenvaVio.ctlFlickerFreePanel
    Friend WithEvents pnlLeftClient As RenvaVio.ctlFlickerFreePanel
    Friend WithEvents ltvLeftTree As RenvaVio.ctlLeftTreeview
    Friend WithEvents ctlSelectedObjectContainer1 As RenvaVio.ctlExplorerBar
    Friend WithEvents splMain As System.Windows.Forms.Splitter
    Friend WithEvents pnlRetrieveMode As RenvaVio.ctlFlickerFreePanel
    Friend WithEvents pnlRetrieveInner As RenvaVio.ctlFlickerFreePanel
    Friend WithEvents CtlRetrievedControllerInfo1 As RenvaVio.ctlRetrievedControllerInfo
    Public WithEvents pnlBorderTop As RenvaVio.ctlFlickerFreePanel
    Public WithEvents pnlBorderLeft As RenvaVio.ctlFlickerFreePanel
    Public WithEvents pnlBorderRight As RenvaVio.ctlFlickerFreePanel
    Public WithEvents pnlBorderBottom As RenvaVio.ctlFlickerFreePanel
    Friend WithEvents mnuSaveAs As System.Windows.Forms.MenuItem
    Friend WithEvents senControllerSensor1 As RenvaVio.ctlSensorSettings
    Friend WithEvents senControllerSensor2 As RenvaVio.ctlSensorSettings
    Friend WithEvents senControllerSensor3 As RenvaVio.ctlSensorSettings
    Friend WithEvents CtlACCSensor1 As RenvaVio.ctlACCSensor
    Friend WithEvents pnlControllerSettings As RenvaVio.ctlFlickerFreePanel
    Friend WithEvents setControllerSettings As RenvaVio.ctlControllerSettings
End Class
