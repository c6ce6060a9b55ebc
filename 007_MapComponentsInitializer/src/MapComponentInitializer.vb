' Wires a set of mapping controls to one shared client database and then connects them to each
' other. A single pass over the supplied collection picks out controls by type, gives the database
' to each recognised one and keeps the last instance found of each type. The map surface is also
' initialised and made visible during that pass. After the loop, each linking step runs only if
' the controls it needs were found, and the toolbar, tab strip and status panel steps also need
' the map surface to have an active site. Any exception is passed to the handler instead of
' reaching the caller.
Imports L337Toolkit

''' <summary>
''' Intialize the functionality of the mapping component
''' </summary>
Public Class MapComponentInitializer

    ''' <summary>
    ''' Tagged with the class name and used only by the catch block below.
    ''' </summary>
    Private _exhandler As New UnexpectedExceptionHandler("MapComponentInitializer")
    ''' <summary>
    ''' Gives each recognised control the client database clientDatabase and then links them to each other.
    ''' Controls of other types are ignored.
    ''' </summary>
    Public Sub InitMapComponents(ByRef clientDatabase As Object, ByRef mapControls As System.Collections.ICollection)

        Try
            Dim gopc As Fenlazo.Surveyor.SurveyorGraphics.GraphicObjectProperties.smgopcontrol = Nothing
            Dim msp As Fenlazo.Surveyor.SurveyorGraphics.SMapControls.MapSurface = Nothing
            Dim vts As Fenlazo.Surveyor.SurveyorGraphics.GraphicObjectProperties.ctlVerticalTabbedStrip = Nothing
            Dim ctldrt As Fenlazo.Surveyor.SurveyorGraphics.MapToolbars.ctlDrawingToolbar = Nothing
            Dim mapstatpanel As Fenlazo.Surveyor.SurveyorGraphics.MapToolbars.ctlMapStatusPanel = Nothing
            Dim gprp As Fenlazo.Surveyor.SurveyorGraphics.GraphicObjectProperties.ctlGraphicProperties = Nothing
            ' Each item is cast to Control as the loop reads it, so a non-control item throws and
            ' ends the whole method through the handler.
            Dim ctl As Windows.Forms.Control
            Dim mapper As Fenlazo.Surveyor.SurveyorGraphics.GraphicObjects.SMBasicBlockDefinition
            'get objects
            For Each ctl In mapControls
                If TypeOf ctl Is Fenlazo.Surveyor.SurveyorGraphics.GraphicObjectProperties.smgopcontrol Then
                    gopc = CType(ctl, Fenlazo.Surveyor.SurveyorGraphics.GraphicObjectProperties.smgopcontrol)
                    gopc.ClientDB = clientDatabase
                ElseIf TypeOf ctl Is Fenlazo.Surveyor.SurveyorGraphics.MapToolbars.ctlDrawingToolbar Then
                    ctldrt = CType(ctl, Fenlazo.Surveyor.SurveyorGraphics.MapToolbars.ctlDrawingToolbar)
                    ctldrt.ClientDB = clientDatabase
                ElseIf TypeOf ctl Is Fenlazo.Surveyor.SurveyorGraphics.SMapControls.MapSurface Then
                    msp = CType(ctl, Fenlazo.Surveyor.SurveyorGraphics.SMapControls.MapSurface)
                    msp.ClientDB = clientDatabase
                    ' Runs before the active site is read later in this method.
                    msp.InitMapSettings(Fenlazo.Surveyor.SurveyorGraphics.Tools.eMapProductType.Surveyor)
                    Dim site = msp.ActiveSite
                    msp.Visible = True
                ElseIf TypeOf ctl Is Fenlazo.Surveyor.SurveyorGraphics.GraphicObjectProperties.ctlVerticalTabbedStrip Then
                    vts = CType(ctl, Fenlazo.Surveyor.SurveyorGraphics.GraphicObjectProperties.ctlVerticalTabbedStrip)
                    vts.ClientDB = clientDatabase
                ElseIf TypeOf ctl Is Fenlazo.Surveyor.SurveyorGraphics.GraphicObjectProperties.ctlGraphicProperties Then
                    ' This control gets no database here; it is set up later from the graphic
                    ' object properties control.
                    gprp = CType(ctl, Fenlazo.Surveyor.SurveyorGraphics.GraphicObjectProperties.ctlGraphicProperties)
                ElseIf TypeOf ctl Is Fenlazo.Surveyor.SurveyorGraphics.MapToolbars.ctlMapStatusPanel Then
                    mapstatpanel = CType(ctl, Fenlazo.Surveyor.SurveyorGraphics.MapToolbars.ctlMapStatusPanel)
                    mapstatpanel.ClientDB = clientDatabase
                End If
            Next

            ' The properties control is linked to the map surface only when both were found;
            ' otherwise neither call is made.
            If Not gopc Is Nothing AndAlso Not msp Is Nothing Then
                gopc.LinkToMapSurfaceControl(msp)
                gopc.CustomizeGraphicPropertiesToolbar(Fenlazo.Surveyor.SurveyorGraphics.Tools.eMapHostApplicationMode.Basic)
            End If
            ' Runs after the link above, so the toolbar is built from an already linked properties
            ' control.
            If Not gprp Is Nothing AndAlso Not gopc Is Nothing Then
                gprp.InitToolbar(gopc)
            End If
            Dim tmpcoll As New System.Collections.ArrayList
            If Not msp Is Nothing AndAlso Not msp.ActiveSite Is Nothing _
            AndAlso Not ctldrt Is Nothing Then
                Dim i As Integer
                ' The block definitions come back in category order and are copied into the list
                ' in that same order, so three blocks fill list positions 0 to 2.
                Dim btps = msp.ActiveSite.Database.BlockLibrary.Blocks.SortedValuesByCat
                For i = 0 To btps.Length - 1
                    mapper = btps(i)
                    tmpcoll.Add(mapper)

                Next
                ctldrt.MapObjectButtonTagsDict = tmpcoll
                ' Called only after the list is assigned above, so the buttons are created from
                ' the current blocks.
                ctldrt.AddCreateButtons()
                'add tool items to drawing toolbar control
            End If

            ' The tab strip receives the active site's database as well as the client database.
            If Not vts Is Nothing AndAlso Not msp Is Nothing AndAlso Not msp.ActiveSite Is Nothing Then
                vts.Init(msp.ActiveSite.Database, clientDatabase, msp)
            End If
            ' The status panel gets the active site's database in addition to the client database
            ' it was given in the loop.
            If Not mapstatpanel Is Nothing AndAlso Not msp Is Nothing AndAlso Not msp.ActiveSite Is Nothing Then
                mapstatpanel.GraphicsDB = msp.ActiveSite.Database
            End If
        Catch ex As Exception
            _exhandler.HandleException(ex, True)
        End Try

    End Sub

End Class
