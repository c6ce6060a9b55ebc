' Draws the ET settings grid and applies edits made through its drop-down editors. As the grid
' initializes each row, grdETSettings_InitializeRow looks up the matching _gridItems entry and
' colors the row white for a station or light blue for a group. For rows with a positive deficit
' and a program index above zero, it has a CalculateDeficit overload load a fresh ETCalc from the
' device and paint a 42 by 16 pixel red gradient into the DeficitPercentage cell. The
' SelectionChangeCommitted handlers share _editRowIndex, _stationCount and _editMouseButton: the
' index picks a StationList or SSGList entry, a left button writes the choice to it, and a right
' button hands the text to RightClickOnControl. These fields must describe the current edit before
' a combo commits. Each handler hides its combo at the end unless a missing controller or an
' exception ends it first.
Imports Infragistics.Win.UltraWinGrid
Imports Infragistics.Win.UltraWinToolbars
Imports Infragistics.Shared
Imports System.Math
Imports L337Toolkit
Imports Infragistics.Win
Imports GenericCommManager
Imports ControllerEmulation
Imports IMSCore.CoreFramework
Imports System.Drawing.Imaging
Partial Public Class ctlETSettings
    Inherits System.Windows.Forms.UserControl

    Private Delegate Sub LoadingOff()
    Private Delegate Sub LoadingOn()
    Public Delegate Sub SavePlantsEventHandler(ByVal obj As Object)
    ''' <summary>
    ''' Row position of the cell being edited through a combo. Values below _stationCount index
    ''' StationList, and values at or above it index SSGList after subtracting _stationCount.
    ''' </summary>
    Private _editRowIndex As Integer

    ''' <summary>
    ''' Handles formatting the values based on the column
    ''' </summary>
    Private Overloads Sub CalculateDeficit(ByVal ETSetting As ETCalc.ETCalc, ByVal Station As Station, ByVal Row As UltraGridRow)
        ' Declared before the Try blocks so the inner Finally can reach them and test them for
        ' Nothing when an exception stops the drawing before they are created.
        Dim dcStartLinGrad As Drawing2D.LinearGradientBrush
        Dim grGraph As Graphics
        Try
            ' With no station the calculator and the row are left unchanged, so the row keeps
            ' whatever color and cell image it had before.
            If Not (Station Is Nothing) Then
                'if its the ETSetting tab configure the Water deficit based on the settings for each individual station

                'Plant type should be mapped back and forth

                ETSetting.PlantType = Station.Plant.Type

                ' Only GRASS maps to the GRASS_CUSTOM variety. Every other plant type is set to
                ' PLANT_CUSTOM.
                If Station.Plant.Type = ETCalc.ETCalc.ePlantType.GRASS Then
                    ETSetting.Variety = ETCalc.ETCalc.eVariety.GRASS_CUSTOM
                Else
                    ETSetting.Variety = ETCalc.ETCalc.eVariety.PLANT_CUSTOM
                End If

                ' Copies the station's settings into the calculator one by one. The sprinkler type
                ' is always set to Custom here, together with the Custom precip rate, root depth
                ' and efficiency values copied below.
                ETSetting.Slope = Station.Slope
                ETSetting.SunExposure = Station.Sun
                ETSetting.CustomKc = Station.Plant.CustomKc
                ETSetting.SoilType = Station.Soil
                ETSetting.SprinklerType = ETCalc.ETCalc.eSprinklerType.Custom
                ETSetting.Maturity = Station.Maturity

                ETSetting.CustomPrecipRate = Station.PrecipRate
                ETSetting.CustomRootDepth = CType(Station.Plant.RootDepth, Single)
                ETSetting.CustomEfficiency = Station.Efficiency
                ' PctETAdjustment is a percentage and the calculator takes a factor: 80 becomes
                ' 0.8 and 100 becomes 1.0, stored as Single.
                ETSetting.ScalingFactor = CType(Station.PctETAdjustment / 100, Single)

                ' The deficit is assigned after every other setting, and the percentage of TAW is
                ' read on the next lines, so that percentage reflects all the values copied above.
                ETSetting.WaterDeficit = Station.Deficit

                Dim bmDeficitAsPercentOfTawImage As Bitmap
                Dim dDeficitAsPercentOfTaw As Double = ETSetting.WaterDeficitAsPercentageOfTAW
                ' The size matches the 42 by 16 rectangle filled below. The ARGB format keeps the
                ' alpha of the red end color when it is blended over the white background.
                bmDeficitAsPercentOfTawImage = New Bitmap(42, 16, Imaging.PixelFormat.Format32bppArgb)
                'Set the background color of the Row to Calculate
                Row.Appearance.BackColor = Color.White
                Try

                    ' This Graphics draws into the bitmap, so the Finally block disposes it before
                    ' it disposes the bitmap.
                    grGraph = Graphics.FromImage(bmDeficitAsPercentOfTawImage)

                    'draw the gradient box
                    grGraph.Clear(Color.White)
                    Dim dwTransparency As Integer
                    Dim clBackColor As Color
                    Dim clEndColor As Color
                    Dim stDrawFont As Drawing.Font
                    Dim srDrawStringFormat As New StringFormat
                    srDrawStringFormat.Alignment = StringAlignment.Near
                    Dim rfDrawRect As RectangleF
                    clBackColor = Color.White
                    ' Caps the percentage so the alpha below cannot pass 255. At 130 the uncapped
                    ' value 255 * 1.3 = 331.5 would make Color.FromArgb throw, because alpha must
                    ' be from 0 to 255.
                    If dDeficitAsPercentOfTaw > 100 Then
                        dDeficitAsPercentOfTaw = 100
                    End If
                    ' The bar shows only once the deficit reaches the controller's allowable
                    ' depletion. With an allowable depletion of 50 and a deficit of 60, the alpha
                    ' is 255 * 0.6 = 153. At 40 the alpha is 0, so the red end is fully
                    ' transparent and the cell stays plain white.
                    If dDeficitAsPercentOfTaw >= Me.Controller.AllowableDepletionPercentage Then
                        ' CType from Double to Integer rounds to the nearest whole number, so 75
                        ' percent gives 191.25 and then 191.
                        dwTransparency = CType(255 * (dDeficitAsPercentOfTaw / 100), Integer)
                    Else
                        dwTransparency = 0
                    End If
                    clEndColor = Color.FromArgb(dwTransparency, Color.Red)

                    rfDrawRect = New RectangleF(0, 0, 42, 16)
                    ' The horizontal gradient runs from the opaque back color at the left edge to
                    ' the red end color at the right edge, so a deeper deficit gives a stronger
                    ' red on the right side.
                    dcStartLinGrad = New Drawing2D.LinearGradientBrush(rfDrawRect, _
                                                                               clBackColor, _
                                                                               clEndColor, _
                                                                               Drawing2D.LinearGradientMode.Horizontal)
                    grGraph.FillRectangle(dcStartLinGrad, rfDrawRect)
                    stDrawFont = New Font(Me.Font.FontFamily, 12, I18n.GetFontStyle("FNT_STYLE_REGULAR"), GraphicsUnit.Pixel)

                    ' The cell receives a clone because the bitmap itself is disposed in the
                    ' Finally block. Without the clone the cell would hold an image that has
                    ' already been disposed.
                    Row.Cells("DeficitPercentage").Appearance.ImageBackground = bmDeficitAsPercentOfTawImage.Clone

                Catch ex As Exception

                    _errorHandler.HandleException(ex, True)
                Finally
                    ' Disposal runs even when drawing fails, and errors from it go to _errorHandler instead
                    ' of leaving the method.
                    Try
                        ' Either object can still be Nothing here if an exception happened before
                        ' it was created, for example if Graphics.FromImage failed.
                        If Not dcStartLinGrad Is Nothing Then dcStartLinGrad.Dispose()
                        If Not grGraph Is Nothing Then
                            grGraph.Dispose()
                        End If
                        ' The bitmap is created before the inner Try, so it exists by the time
                        ' this line runs.
                        bmDeficitAsPercentOfTawImage.Dispose()
                    Catch ex As Exception

                        _errorHandler.HandleException(ex, True)
                    End Try


                End Try


            End If

        Catch ex As Exception

            _errorHandler.HandleException(ex, True)
        End Try
    End Sub
    ''' <summary>
    ''' Handles formatting the values based on the column
    ''' </summary>
    Private Overloads Sub CalculateDeficit(ByVal ETSetting As ETCalc.ETCalc, ByVal stationGroup As SSG, ByVal Row As UltraGridRow)
        Dim dcStartLinGrad As Drawing2D.LinearGradientBrush
        Dim grGraph As Graphics
        Try
            ' Follows the station overload with the group's values. It differs in color: the row
            ' and the image background are LightBlue, and below the threshold the whole bar is
            ' plain LightBlue.
            If Not (stationGroup Is Nothing) Then
                'if its the ETSetting tab configure the Water deficit based on the settings for each individual station

                'Plant type should be mapped back and forth

                ETSetting.PlantType = stationGroup.Plant.Type

                If stationGroup.Plant.Type = ETCalc.ETCalc.ePlantType.GRASS Then
                    ETSetting.Variety = ETCalc.ETCalc.eVariety.GRASS_CUSTOM
                Else
                    ETSetting.Variety = ETCalc.ETCalc.eVariety.PLANT_CUSTOM
                End If

                ETSetting.Slope = stationGroup.Slope
                ETSetting.SunExposure = stationGroup.Sun
                ETSetting.CustomKc = stationGroup.Plant.CustomKc
                ETSetting.SoilType = stationGroup.Soil
                ETSetting.SprinklerType = ETCalc.ETCalc.eSprinklerType.Custom
                ETSetting.Maturity = stationGroup.Maturity

                ETSetting.CustomPrecipRate = stationGroup.PrecipRate
                ETSetting.CustomRootDepth = CType(stationGroup.Plant.RootDepth, Single)
                ETSetting.CustomEfficiency = stationGroup.Efficiency
                ETSetting.ScalingFactor = CType(stationGroup.PctETAdjustment / 100, Single)

                ETSetting.WaterDeficit = stationGroup.Deficit

                Dim bmDeficitAsPercentOfTawImage As Bitmap
                Dim dDeficitAsPercentOfTaw As Double = ETSetting.WaterDeficitAsPercentageOfTAW
                bmDeficitAsPercentOfTawImage = New Bitmap(42, 16, Imaging.PixelFormat.Format32bppArgb)
                'Set the background color of the Row to Calculate
                Row.Appearance.BackColor = Color.LightBlue
                Try

                    grGraph = Graphics.FromImage(bmDeficitAsPercentOfTawImage)

                    'draw the gradient box

                    Dim dwTransparency As Integer
                    Dim clBackColor As Color
                    Dim clEndColor As Color
                    Dim stDrawFont As Drawing.Font
                    Dim srDrawStringFormat As New StringFormat
                    srDrawStringFormat.Alignment = StringAlignment.Near
                    Dim rfDrawRect As RectangleF
                    clBackColor = Color.White
                    If dDeficitAsPercentOfTaw > 100 Then
                        dDeficitAsPercentOfTaw = 100
                    End If
                    If dDeficitAsPercentOfTaw >= Me.Controller.AllowableDepletionPercentage Then
                        dwTransparency = CType(255 * (dDeficitAsPercentOfTaw / 100), Integer)
                        ' Both branches clear to LightBlue so the image background matches the
                        ' LightBlue group row instead of showing white under the gradient.
                        grGraph.Clear(Color.LightBlue)
                        clBackColor = Color.LightBlue
                        clEndColor = Color.FromArgb(dwTransparency, Color.Red)
                    Else
                        dwTransparency = 0
                        grGraph.Clear(Color.LightBlue)
                        clBackColor = Color.LightBlue
                        ' With the end color equal to the back color, the gradient is a solid
                        ' opaque LightBlue bar, and no red appears below the allowable depletion.
                        clEndColor = clBackColor
                    End If

                    rfDrawRect = New RectangleF(0, 0, 42, 16)
                    dcStartLinGrad = New Drawing2D.LinearGradientBrush(rfDrawRect, _
                                                                               clBackColor, _
                                                                               clEndColor, _
                                                                               Drawing2D.LinearGradientMode.Horizontal)
                    grGraph.FillRectangle(dcStartLinGrad, rfDrawRect)
                    stDrawFont = New Font(Me.Font.FontFamily, 12, I18n.GetFontStyle("FNT_STYLE_REGULAR"), GraphicsUnit.Pixel)

                    ' Cloned for the same reason as in the station overload: the bitmap is
                    ' disposed in the Finally block below.
                    Row.Cells("DeficitPercentage").Appearance.ImageBackground = bmDeficitAsPercentOfTawImage.Clone

                Catch ex As Exception

                    _errorHandler.HandleException(ex, True)
                Finally
                    ' Errors while disposing are ignored here rather than passed to _errorHandler.
                    Try
                        If Not dcStartLinGrad Is Nothing Then dcStartLinGrad.Dispose()
                        If Not grGraph Is Nothing Then grGraph.Dispose()
                        bmDeficitAsPercentOfTawImage.Dispose()
                    Catch ex As Exception

                    End Try

                End Try


            End If

        Catch ex As Exception

            _errorHandler.HandleException(ex, True)
        End Try
    End Sub


    ''' <summary>
    ''' Handles formatting the values based on the column
    ''' </summary>
    Private Sub grdETSettings_InitializeRow(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.InitializeRowEventArgs) Handles grdETSettings.InitializeRow
        ' Sets each row's color, deficit bar and visibility from the matching _gridItems item whenever
        ' the grid initializes the row.
        Try

            ' Without a controller the row is left untouched. The overloads read
            ' Me.Controller.AllowableDepletionPercentage, so they need a controller.
            If Not Me.Controller Is Nothing Then
                ' The grid row index is used directly as an index into _gridItems, so the grid rows must
                ' stay in the same order and count as _gridItems.
                Dim ETSetting As ETSettingsItem = CType(Me._gridItems(e.Row.Index), ETSettingsItem)
                Dim stationDevice As IStationDevice = ETSetting.StationDevice

                If Not ETSetting Is Nothing Then
                    'add station number tag
                    e.Row.Tag = ETSetting.StationDevice
                    ' Only a positive deficit leads to the gradient. In that branch the row color
                    ' is set inside CalculateDeficit, so a station or group with ProgramIndex 0 or
                    ' below loses its image but keeps its current BackColor.
                    If CDbl(ETSetting.Deficit) > 0 Then
                        'Create an ET Calculator object that we can modify readings from the grid on screen.  Doesn't get used
                        ' to calculate the stopping point of the water cycle 
                        Dim d As New ETCalc.ETCalc

                        stationDevice = ETSetting.StationDevice
                        If Not stationDevice Is Nothing Then
                            If TypeOf stationDevice Is Station Then
                                ' A device whose program index is 0 or below gets no deficit bar,
                                ' even when its deficit is positive.
                                If DirectCast(stationDevice, Station).ProgramIndex <= 0 Then
                                    e.Row.Cells("DeficitPercentage").Appearance.ImageBackground = Nothing
                                Else
                                    CalculateDeficit(d, DirectCast(stationDevice, Station), e.Row)
                                End If
                            ElseIf DirectCast(stationDevice, SSG).ProgramIndex <= 0 Then
                                e.Row.Cells("DeficitPercentage").Appearance.ImageBackground = Nothing
                            Else
                                CalculateDeficit(d, DirectCast(stationDevice, SSG), e.Row)
                            End If

                        End If

                    Else

                        ' A zero or negative deficit gets only the base row color for its kind,
                        ' white for a station and light blue for a group, and the image is
                        ' cleared.
                        If Not stationDevice Is Nothing Then
                            If TypeOf stationDevice Is Station Then
                                e.Row.Appearance.BackColor = Color.White
                            ElseIf TypeOf stationDevice Is SSG Then
                                e.Row.Appearance.BackColor = Color.LightBlue
                            End If
                        End If

                        e.Row.Cells("DeficitPercentage").Appearance.ImageBackground = Nothing
                    End If
                    ' Hidden is set again each time the row initializes, so a row hidden in
                    ' access-route mode becomes visible again after the mode or the controller
                    ' changes. In every other case all rows are shown.
                    If TypeOf Me._controller Is ACCController Then
                        If (CType(Me._controller, ACCController)).ControllerMode = ControllerMode_e.AccessRoute Then
                            If Not stationDevice Is Nothing Then
                                ' In access-route mode a group row is shown only when the group
                                ' has members. A station row is shown only when its SSGID is -1. A
                                ' station with SSGID 3 is hidden, while a station with SSGID -1
                                ' stays visible.
                                If TypeOf stationDevice Is SSG Then
                                    If DirectCast(stationDevice, SSG).Count = 0 Then
                                        e.Row.Hidden = True
                                    Else
                                        e.Row.Hidden = False
                                    End If
                                ElseIf Not stationDevice.SSGID = -1 Then
                                    e.Row.Hidden = True
                                Else
                                    e.Row.Hidden = False
                                End If
                            End If
                        Else
                            e.Row.Hidden = False
                        End If
                    Else
                        e.Row.Hidden = False
                    End If


                Else
                    e.Row.Cells("DeficitPercentage").Appearance.ImageBackground = Nothing
                End If

            End If


        Catch ex As Exception

            _errorHandler.HandleException(ex, True)
        End Try
    End Sub
    ''' <summary>
    ''' Sets the program index of the edited station or group from the ET program combo.
    ''' FromETProgString turns the selected text into a program index.
    ''' </summary>
    Private Sub _ETProg_SelectionChangeCommitted(ByVal sender As Object, ByVal e As EventArgs) Handles _ETProg.SelectionChangeCommitted
        Try
            ' Returns before the combo is hidden, so it stays visible when no controller is set.
            If _controller Is Nothing Then
                Return
            End If

            ' When _editorsJustAdded is True the selection is not written to the model at all, but the combo is
            ' still hidden further down.
            If Not Me._editorsJustAdded Then
                ' Row positions cover stations first and then groups. When _editRowIndex is _stationCount or more, the
                ' row is the group at SSGList index _editRowIndex - _stationCount. Otherwise _editRowIndex is a StationList
                ' index. With _stationCount = 12 and _editRowIndex = 14, the group at SSGList index 2 is edited.
                If _editRowIndex > (_stationCount - 1) Then
                    ' Group rows are only edited for ACC and ACCDecoder controllers, and only when the
                    ' group has at least one member. Any other case drops the choice without a
                    ' message.
                    If ((_controller.ControllerType = IMSCore.IMMSEnums.ControllerType_e.ACC) OrElse (_controller.ControllerType = IMSCore.IMMSEnums.ControllerType_e.ACCDecoder)) Then
                        If CType(_controller, ACCController).SSGList.Item(_editRowIndex - _stationCount).Count > 0 Then
                            ' _editMouseButton decides the action. Left commits the choice to the model. Right
                            ' passes the selected text to RightClickOnControl and changes no
                            ' setting. Any other button changes nothing.
                            If Me._editMouseButton = MouseButtons.Left Then
                                ' A program index of 0 means the group has no current program, so
                                ' there is no runtime to clear. In that case the new index is
                                ' simply written.
                                If Not CType(_controller, ACCController).SSGList.Item(_editRowIndex - _stationCount).ProgramIndex = 0 Then
                                    Dim ssgprog As Integer = CType(_controller, ACCController).SSGList.Item(_editRowIndex - _stationCount).ProgramIndex

                                    Dim chosenprog As Integer = Me.FromETProgString(Me._ETProg.SelectedItem.ToString)
                                    'delete the flow if the ETProg has been reset
                                    If Not ssgprog = chosenprog Then
                                        'clear the flows
                                        Dim Program As IMSCore.CoreFramework.ProgramBase = Me.GetProgramByIndex(ssgprog)
                                        ' When the group moves from program 2 to program 5, the
                                        ' runtime of program 2 for this group has its Duration set
                                        ' to 0. ProgramIndex then becomes 5.
                                        Dim iSSGList As SSG = CType(_controller, ACCController).SSGList.Item(_editRowIndex - _stationCount)
                                        Dim Runtime As RuntimeBase = ControllerBase.GetRuntime(Program, iSSGList)
                                        If Not Runtime.Duration = 0 Then
                                            Runtime.Duration = 0
                                        End If

                                    End If
                                End If

                                ' This is written whether or not the program changed, so picking
                                ' the same program again rewrites the same value.
                                CType(_controller, ACCController).SSGList.Item(_editRowIndex - _stationCount).ProgramIndex = Me.FromETProgString(Me._ETProg.SelectedItem.ToString)
                            ElseIf Me._editMouseButton = MouseButtons.Right Then
                                RightClickOnControl(Me._ETProg.SelectedItem.ToString)
                                Me._ETProg.Visible = False
                            End If
                        End If
                    End If
                Else
                    ' Station rows follow the same rules as group rows, except that there is no
                    ' controller type check and no member count check.
                    If Me._editMouseButton = MouseButtons.Left Then
                        If Not Me.Controller.StationList.Item(_editRowIndex).ProgramIndex = 0 Then
                            Dim prog As Integer = Me.Controller.StationList.Item(_editRowIndex).ProgramIndex

                            Dim chosenprog As Integer = Me.FromETProgString(Me._ETProg.SelectedItem.ToString)
                            'delete the flow if the ETProg has been reset
                            If Not prog = chosenprog Then
                                'clear the flows
                                Dim Program As IMSCore.CoreFramework.ProgramBase = Me.GetProgramByIndex(prog)
                                Dim listStation As Station = Me.Controller.StationList.Item(_editRowIndex)
                                ' GetRuntime finds this station's runtime in the program it is
                                ' leaving. Its Duration is zeroed so the station keeps no run time
                                ' in that program.
                                Dim Runtime As RuntimeBase = ControllerBase.GetRuntime(Program, listStation)
                                If Not Runtime.Duration = 0 Then
                                    Runtime.Duration = 0
                                End If

                            End If
                        End If

                        _controller.StationList.Item(_editRowIndex).ProgramIndex = Me.FromETProgString(Me._ETProg.SelectedItem.ToString)
                    ElseIf Me._editMouseButton = MouseButtons.Right Then
                        RightClickOnControl(Me._ETProg.SelectedItem.ToString)
                        Me._ETProg.Visible = False
                    End If
                End If
            End If
            ' Reached by every path that does not throw, including when _editorsJustAdded is True
            ' and when the mouse button is neither left nor right, so the combo closes after any
            ' commit.
            If Me._ETProg.Visible Then
                Me._ETProg.Visible = False
            End If

        Catch ex As Exception

            _errorHandler.HandleException(ex, True)
        End Try
    End Sub
    ''' <summary>
    ''' Writes the cycle soak mode chosen in the combo to the edited station or group, mapping the
    ''' text through GetSelectedCycleSoakMode. Of the handlers here, only this one calls
    ''' RefreshDeficitRowColors after a commit.
    ''' </summary>
    Private Sub _cboCSMode_SelectionChangeCommitted(ByVal sender As Object, ByVal e As EventArgs) Handles _cboCSMode.SelectionChangeCommitted
        Try
            If _controller Is Nothing Then
                Return
            End If
            If _editRowIndex > (_stationCount - 1) Then
                If CType(_controller, ACCController).SSGList.Item(_editRowIndex - _stationCount).Count > 0 Then
                    If CType(_controller, ACCController).SSGList.Item(_editRowIndex - _stationCount).Count > 0 Then
                        If Me._editMouseButton = MouseButtons.Left Then
                            ' For a group the mode is written only when the group has at least one
                            ' member. Otherwise the choice is dropped.
                            CType(_controller, ACCController).SSGList.Item(_editRowIndex - _stationCount).CycleSoadMode = Me._enumStrings.GetSelectedCycleSoakMode(Me._cboCSMode.SelectedItem.ToString)
                        ElseIf Me._editMouseButton = MouseButtons.Right Then
                            RightClickOnControl(Me._cboCSMode.SelectedItem.ToString)
                        End If
                    End If
                End If
            Else
                If Me._editMouseButton = MouseButtons.Left Then
                    _controller.StationList.Item(_editRowIndex).CycleSoadMode = Me._enumStrings.GetSelectedCycleSoakMode(Me._cboCSMode.SelectedItem.ToString)
                ElseIf Me._editMouseButton = MouseButtons.Right Then
                    RightClickOnControl(Me._cboCSMode.SelectedItem.ToString)
                End If
            End If
            ' Hidden for a left click, a right click, or any other button, and then the row colors
            ' are refreshed.
            Me._cboCSMode.Visible = False

            RefreshDeficitRowColors()

        Catch ex As Exception

            _errorHandler.HandleException(ex, True)
        End Try

    End Sub

    ''' <summary>
    ''' Writes the soil type chosen in the combo to the edited station or group, mapping the text
    ''' through GetSelectedSoilType. A right click passes the text on and writes nothing.
    ''' </summary>
    Private Sub _soilType_SelectionChangeCommitted(ByVal sender As Object, ByVal e As EventArgs) Handles _soilType.SelectionChangeCommitted
        Try
            If _controller Is Nothing Then
                Return
            End If
            If _editRowIndex > (_stationCount - 1) Then
                ' Group rows are edited only on ACC and ACCDecoder controllers, where the
                ' controller can be cast to ACCController. On other controller types the choice is
                ' dropped.
                If _controller.ControllerType = IMSCore.IMMSEnums.ControllerType_e.ACC OrElse _controller.ControllerType = IMSCore.IMMSEnums.ControllerType_e.ACCDecoder Then
                    If CType(_controller, ACCController).SSGList.Item(_editRowIndex - _stationCount).Count > 0 Then
                        If Me._editMouseButton = MouseButtons.Left Then
                            CType(_controller, ACCController).SSGList.Item(_editRowIndex - _stationCount).Soil = Me._enumStrings.GetSelectedSoilType(Me._soilType.SelectedItem.ToString)
                        ElseIf Me._editMouseButton = MouseButtons.Right Then
                            RightClickOnControl(Me._soilType.SelectedItem.ToString)
                            Me._soilType.Visible = False
                        End If
                    End If
                End If
            Else
                If Me._editMouseButton = MouseButtons.Left Then
                    _controller.StationList.Item(_editRowIndex).Soil = Me._enumStrings.GetSelectedSoilType(Me._soilType.SelectedItem.ToString)
                ElseIf Me._editMouseButton = MouseButtons.Right Then
                    RightClickOnControl(Me._soilType.SelectedItem.ToString)
                    Me._soilType.Visible = False
                End If
            End If
            ' Hides the combo in every path, so the earlier hides in the right-click branches add
            ' nothing here.
            Me._soilType.Visible = False

        Catch ex As Exception

            _errorHandler.HandleException(ex, True)
        End Try

    End Sub


    ''' <summary>
    ''' Assigns the plant chosen in the combo to the edited station or group and marks that plant as
    ''' in use.
    ''' </summary>
    Private Sub _plantType_SelectionChangeCommitted(ByVal sender As Object, ByVal e As EventArgs) Handles _plantType.SelectionChangeCommitted
        Try
            If _controller Is Nothing Then
                Return
            End If
            If _editRowIndex > (_stationCount - 1) Then
                If _controller.ControllerType = IMSCore.IMMSEnums.ControllerType_e.ACC OrElse _controller.ControllerType = IMSCore.IMMSEnums.ControllerType_e.ACCDecoder Then
                    If CType(_controller, ACCController).SSGList.Item(_editRowIndex - _stationCount).Count > 0 Then
                        If Me._editMouseButton = MouseButtons.Left Then

                            ' GetPlantByUserString matches the displayed text to a Plant. When no
                            ' plant matches, the current plant stays as it is and an information
                            ' message is shown instead.
                            Dim selectedPlant As IMSCore.CoreFramework.Plant = Me.GetPlantByUserString(Me._plantType.SelectedItem.ToString)
                            If Not selectedPlant Is Nothing Then
                                CType(_controller, ACCController).SSGList.Item(_editRowIndex - _stationCount).Plant = selectedPlant
                                ' IsInUse is set through the list item after the assignment, so it
                                ' applies to the plant object just stored on the group.
                                CType(_controller, ACCController).SSGList.Item(_editRowIndex - _stationCount).Plant.IsInUse = True
                            Else
                                ' Both the message text and the caption come from I18n resource
                                ' keys, so the message follows the current language.
                                MessageBox.Show(I18n.GetString("CTLE_NOPLANT_1469"), I18n.GetString("CTLE_NOPLANT_1470"), MessageBoxButtons.OK, MessageBoxIcon.Information)
                            End If
                        ElseIf Me._editMouseButton = MouseButtons.Right Then
                            RightClickOnControl(Me._plantType.SelectedItem.ToString)
                            Me._plantType.Visible = False
                        End If
                    End If
                End If
            Else
                If Me._editMouseButton = MouseButtons.Left Then
                    Dim selectedPlant As IMSCore.CoreFramework.Plant = Me.GetPlantByUserString(Me._plantType.SelectedItem.ToString)
                    If Not selectedPlant Is Nothing Then
                        _controller.StationList.Item(_editRowIndex).Plant = selectedPlant
                        _controller.StationList.Item(_editRowIndex).Plant.IsInUse = True

                    Else
                        MessageBox.Show(I18n.GetString("CTLE_NOPLANT_1469"), I18n.GetString("CTLE_NOPLANT_1470"), MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If

                ElseIf Me._editMouseButton = MouseButtons.Right Then
                    RightClickOnControl(Me._plantType.SelectedItem.ToString)
                    Me._plantType.Visible = False

                End If
            End If
            ' Reached after a plant assignment, a missing-plant message or a right click, so the
            ' combo always closes when no exception occurs.
            Me._plantType.Visible = False

        Catch ex As Exception

            _errorHandler.HandleException(ex, True)
        End Try

    End Sub

    ''' <summary>
    ''' Writes the maturity chosen in the combo to the edited station or group, mapping the text
    ''' through GetSelectedMaturityType. It follows the same row and button rules as the soil
    ''' handler.
    ''' </summary>
    Private Sub _maturityType_SelectionChangeCommitted(ByVal sender As Object, ByVal e As EventArgs) Handles _maturityType.SelectionChangeCommitted
        Try
            If _controller Is Nothing Then
                Return
            End If
            If _editRowIndex > (_stationCount - 1) Then
                If _controller.ControllerType = IMSCore.IMMSEnums.ControllerType_e.ACC OrElse _controller.ControllerType = IMSCore.IMMSEnums.ControllerType_e.ACCDecoder Then
                    ' A group with no members keeps its maturity, and no message is shown.
                    If CType(_controller, ACCController).SSGList.Item(_editRowIndex - _stationCount).Count > 0 Then
                        If Me._editMouseButton = MouseButtons.Left Then
                            CType(_controller, ACCController).SSGList.Item(_editRowIndex - _stationCount).Maturity = Me._enumStrings.GetSelectedMaturityType(Me._maturityType.SelectedItem.ToString)
                        ElseIf Me._editMouseButton = MouseButtons.Right Then
                            RightClickOnControl(_maturityType.SelectedItem.ToString)
                            Me._maturityType.Visible = False
                        End If
                    End If
                End If
            Else
                If Me._editMouseButton = MouseButtons.Left Then
                    _controller.StationList.Item(_editRowIndex).Maturity = Me._enumStrings.GetSelectedMaturityType(Me._maturityType.SelectedItem.ToString)
                ElseIf Me._editMouseButton = MouseButtons.Right Then
                    RightClickOnControl(_maturityType.SelectedItem.ToString)
                    Me._maturityType.Visible = False
                End If

            End If
            ' Closes the combo in every path that does not throw, whatever button started the
            ' edit.
            Me._maturityType.Visible = False

        Catch ex As Exception

            _errorHandler.HandleException(ex, True)
        End Try

    End Sub

    ''' <summary>
    ''' When a cell value cannot be accepted, the grid puts back the original value and shows no
    ''' error message of its own. Any exception raised here goes to _errorHandler.
    ''' </summary>
    Private Sub grdETSettings_CellDataError(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.CellDataErrorEventArgs) Handles grdETSettings.CellDataError
        Try
            e.RestoreOriginalValue = True
            e.RaiseErrorEvent = False
        Catch ex As Exception

            _errorHandler.HandleException(ex, True)
        End Try
    End Sub

End Class
