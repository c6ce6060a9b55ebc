Imports Fenlazo.Surveyor.SurveyorGraphics.GraphicObjects
Imports Fenlazo.Surveyor.SurveyorGraphics.MapToolbars
Imports Fenlazo.Surveyor.SurveyorGraphics.Tools
Imports Xunit

Public Class MapStatusPanelTests
    <Fact>
    Public Sub PublishedEditModeReachesThePanel()
        Dim panel As New ctlMapStatusPanel
        Dim told As eMapHostApplicationMode = eMapHostApplicationMode.Wall
        AddHandler panel.ChangeEditMode, Sub(m) told = m
        MapEditModeMGR.PublishGlobalMapEditMode(Me, eMapHostApplicationMode.eEditView)
        Assert.Equal(eMapHostApplicationMode.eEditView, panel.EditMode)
        Assert.Equal(eMapHostApplicationMode.eEditView, told)
        MapEditModeMGR.PublishGlobalMapEditMode(Me, eMapHostApplicationMode.eSelectView)
        Assert.Equal(eMapHostApplicationMode.eSelectView, panel.EditMode)
    End Sub
End Class
