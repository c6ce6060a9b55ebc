Partial Class smgopcontrol
    Inherits System.Windows.Forms.UserControl

#Region "Clean-up"
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
#End Region

#Region " Windows Form Designer generated code "

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents btnLayerAdd As System.Windows.Forms.Button
    Friend WithEvents btnLayerDelete As System.Windows.Forms.Button
    Friend WithEvents btnRenameLayer As System.Windows.Forms.Button
    Friend WithEvents btnLayerState As System.Windows.Forms.Button
    Friend WithEvents OpenFileDialog As System.Windows.Forms.OpenFileDialog
    Friend WithEvents OpenFileName As System.Windows.Forms.OpenFileDialog
    Friend WithEvents SaveFileName As System.Windows.Forms.SaveFileDialog
    Friend WithEvents ToolTipProps As System.Windows.Forms.ToolTip
    Friend WithEvents btnNewMap As System.Windows.Forms.Button
    Friend WithEvents btnLoad As System.Windows.Forms.Button
    Friend WithEvents btnImport As System.Windows.Forms.Button
    Friend WithEvents btnSaveAs As System.Windows.Forms.Button
    Friend WithEvents btnZoomPoint As System.Windows.Forms.Button
    Friend WithEvents btnZoomExtents As System.Windows.Forms.Button
    Friend WithEvents btnZoomWindow As System.Windows.Forms.Button
    Friend WithEvents btnPan As System.Windows.Forms.Button
    Friend WithEvents btnSelect As System.Windows.Forms.Button
    Friend WithEvents btnNamedViews As System.Windows.Forms.Button
    Friend WithEvents tTipsEditPoly As System.Windows.Forms.ToolTip
    Friend WithEvents btnSelectionFilter As System.Windows.Forms.Button
    Public WithEvents cboLayers As Fenlazo.Surveyor.SurveyorGraphics.Controls.ctlLayerCombo
    Public WithEvents panelLayerVisibility As System.Windows.Forms.Panel
    Friend WithEvents btnToggleLGs As System.Windows.Forms.Button
    Friend WithEvents btnToggleCTLRs As System.Windows.Forms.Button
    Friend WithEvents panPathOps As System.Windows.Forms.Panel
    Friend WithEvents panCustom As System.Windows.Forms.Panel

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer. 
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(smgopcontrol))
        Me.OpenFileDialog = New System.Windows.Forms.OpenFileDialog
        Me.OpenFileName = New System.Windows.Forms.OpenFileDialog
        Me.SaveFileName = New System.Windows.Forms.SaveFileDialog
        Me.ToolTipProps = New System.Windows.Forms.ToolTip(Me.components)
        Me.btnNewMap = New System.Windows.Forms.Button
        Me.btnLoad = New System.Windows.Forms.Button
        Me.btnImport = New System.Windows.Forms.Button
        Me.btnSaveAs = New System.Windows.Forms.Button
        Me.btnZoomPoint = New System.Windows.Forms.Button
        Me.btnZoomExtents = New System.Windows.Forms.Button
        Me.btnZoomWindow = New System.Windows.Forms.Button
        Me.btnPan = New System.Windows.Forms.Button
        Me.btnSelect = New System.Windows.Forms.Button
        Me.btnNamedViews = New System.Windows.Forms.Button
        Me.btnSelectionFilter = New System.Windows.Forms.Button
        Me.cboLayers = New Fenlazo.Surveyor.SurveyorGraphics.Controls.ctlLayerCombo
        Me.btnToggleCTLRs = New System.Windows.Forms.Button
        Me.btnToggleLGs = New System.Windows.Forms.Button
        Me.panelLayerVisibility = New System.Windows.Forms.Panel
        Me.btnRenameLayer = New System.Windows.Forms.Button
        Me.btnLayerDelete = New System.Windows.Forms.Button
        Me.btnLayerAdd = New System.Windows.Forms.Button
        Me.panPathOps = New System.Windows.Forms.Panel
        Me.panCustom = New System.Windows.Forms.Panel
        Me.tTipsEditPoly = New System.Windows.Forms.ToolTip(Me.components)
        Me.btnLayerState = New System.Windows.Forms.Button
        Me.panelLayerVisibility.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnNewMap
        '
        resources.ApplyResources(Me.btnNewMap, "btnNewMap")
        Me.btnNewMap.Name = "btnNewMap"
        Me.ToolTipProps.SetToolTip(Me.btnNewMap, resources.GetString("btnNewMap.ToolTip"))
        '
        'btnLoad
        '
        resources.ApplyResources(Me.btnLoad, "btnLoad")
        Me.btnLoad.Name = "btnLoad"
        Me.ToolTipProps.SetToolTip(Me.btnLoad, resources.GetString("btnLoad.ToolTip"))
        '
        'btnImport
        '
        resources.ApplyResources(Me.btnImport, "btnImport")
        Me.btnImport.Name = "btnImport"
        Me.ToolTipProps.SetToolTip(Me.btnImport, resources.GetString("btnImport.ToolTip"))
        '
        'btnSaveAs
        '
        resources.ApplyResources(Me.btnSaveAs, "btnSaveAs")
        Me.btnSaveAs.Name = "btnSaveAs"
        Me.ToolTipProps.SetToolTip(Me.btnSaveAs, resources.GetString("btnSaveAs.ToolTip"))
        '
        'btnZoomPoint
        '
        resources.ApplyResources(Me.btnZoomPoint, "btnZoomPoint")
        Me.btnZoomPoint.Name = "btnZoomPoint"
        Me.ToolTipProps.SetToolTip(Me.btnZoomPoint, resources.GetString("btnZoomPoint.ToolTip"))
        '
        'btnZoomExtents
        '
        resources.ApplyResources(Me.btnZoomExtents, "btnZoomExtents")
        Me.btnZoomExtents.Name = "btnZoomExtents"
        Me.ToolTipProps.SetToolTip(Me.btnZoomExtents, resources.GetString("btnZoomExtents.ToolTip"))
        '
        'btnZoomWindow
        '
        resources.ApplyResources(Me.btnZoomWindow, "btnZoomWindow")
        Me.btnZoomWindow.Name = "btnZoomWindow"
        Me.ToolTipProps.SetToolTip(Me.btnZoomWindow, resources.GetString("btnZoomWindow.ToolTip"))
        '
        'btnPan
        '
        resources.ApplyResources(Me.btnPan, "btnPan")
        Me.btnPan.Name = "btnPan"
        Me.ToolTipProps.SetToolTip(Me.btnPan, resources.GetString("btnPan.ToolTip"))
        '
        'btnSelect
        '
        resources.ApplyResources(Me.btnSelect, "btnSelect")
        Me.btnSelect.Name = "btnSelect"
        Me.ToolTipProps.SetToolTip(Me.btnSelect, resources.GetString("btnSelect.ToolTip"))
        '
        'btnNamedViews
        '
        resources.ApplyResources(Me.btnNamedViews, "btnNamedViews")
        Me.btnNamedViews.Name = "btnNamedViews"
        Me.ToolTipProps.SetToolTip(Me.btnNamedViews, resources.GetString("btnNamedViews.ToolTip"))
        '
        'btnSelectionFilter
        '
        resources.ApplyResources(Me.btnSelectionFilter, "btnSelectionFilter")
        Me.btnSelectionFilter.Name = "btnSelectionFilter"
        Me.ToolTipProps.SetToolTip(Me.btnSelectionFilter, resources.GetString("btnSelectionFilter.ToolTip"))
        '
        'cboLayers
        '
        resources.ApplyResources(Me.cboLayers, "cboLayers")
        Me.cboLayers.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cboLayers.Name = "cboLayers"
        Me.ToolTipProps.SetToolTip(Me.cboLayers, resources.GetString("cboLayers.ToolTip"))
        '
        'btnToggleCTLRs
        '
        resources.ApplyResources(Me.btnToggleCTLRs, "btnToggleCTLRs")
        Me.btnToggleCTLRs.Name = "btnToggleCTLRs"
        '
        'btnToggleLGs
        '
        resources.ApplyResources(Me.btnToggleLGs, "btnToggleLGs")
        Me.btnToggleLGs.Name = "btnToggleLGs"
        '
        'panelLayerVisibility
        '
        Me.panelLayerVisibility.Controls.Add(Me.btnRenameLayer)
        Me.panelLayerVisibility.Controls.Add(Me.btnLayerDelete)
        Me.panelLayerVisibility.Controls.Add(Me.btnLayerAdd)
        Me.panelLayerVisibility.Controls.Add(Me.btnToggleCTLRs)
        Me.panelLayerVisibility.Controls.Add(Me.btnToggleLGs)
        resources.ApplyResources(Me.panelLayerVisibility, "panelLayerVisibility")
        Me.panelLayerVisibility.Name = "panelLayerVisibility"
        '
        'btnRenameLayer
        '
        resources.ApplyResources(Me.btnRenameLayer, "btnRenameLayer")
        Me.btnRenameLayer.Name = "btnRenameLayer"
        '
        'btnLayerDelete
        '
        resources.ApplyResources(Me.btnLayerDelete, "btnLayerDelete")
        Me.btnLayerDelete.Name = "btnLayerDelete"
        '
        'btnLayerAdd
        '
        resources.ApplyResources(Me.btnLayerAdd, "btnLayerAdd")
        Me.btnLayerAdd.Name = "btnLayerAdd"
        '
        'panPathOps
        '
        resources.ApplyResources(Me.panPathOps, "panPathOps")
        Me.panPathOps.Name = "panPathOps"
        '
        'panCustom
        '
        resources.ApplyResources(Me.panCustom, "panCustom")
        Me.panCustom.Name = "panCustom"
        '
        'btnLayerState
        '
        resources.ApplyResources(Me.btnLayerState, "btnLayerState")
        Me.btnLayerState.Name = "btnLayerState"
        '
        'smgopcontrol
        '
        Me.Controls.Add(Me.panCustom)
        Me.Controls.Add(Me.panPathOps)
        Me.Controls.Add(Me.panelLayerVisibility)
        Me.Controls.Add(Me.btnLayerState)
        Me.Controls.Add(Me.cboLayers)
        Me.Controls.Add(Me.btnSelectionFilter)
        Me.Controls.Add(Me.btnNamedViews)
        Me.Controls.Add(Me.btnSelect)
        Me.Controls.Add(Me.btnPan)
        Me.Controls.Add(Me.btnZoomWindow)
        Me.Controls.Add(Me.btnZoomExtents)
        Me.Controls.Add(Me.btnZoomPoint)
        Me.Controls.Add(Me.btnSaveAs)
        Me.Controls.Add(Me.btnImport)
        Me.Controls.Add(Me.btnLoad)
        Me.Controls.Add(Me.btnNewMap)
        Me.Name = "smgopcontrol"
        resources.ApplyResources(Me, "$this")
        Me.panelLayerVisibility.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
#End Region
End Class
