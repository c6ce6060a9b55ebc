' Builds the rows of an ACC flow summary grid from eight period totals: today, yesterday, this and
' last week, this and last month, this and last year. LoadTotals sums each marked controller's
' totals into its site and each site's totals into the system. DownloadComplete then walks the
' system, its ACC sites and their marked controllers, turning each level's totals into an
' ACCFlowSummaryItem through the Get...ACCFlowSum helpers and scaling every value by a unit
' factor. The site and system rows read the arrays that LoadTotals fills, so they show the summed
' values only after LoadTotals has run. The resulting list is bound to the grid, and
' GetACCFlowSummaryReportDataSource hands that same list out for printing.
Option Compare Text

Imports L337Toolkit
Imports GenericCommManager.mdlDeclarations
Imports IMSCore.CoreFramework
Imports ControllerEmulation

Partial Public Class ctlACCFlowSummaryReport
    Inherits System.Windows.Forms.UserControl

    'Is a flow report being print?
    Dim _printFlowReport As Boolean
    ''' <summary>
    ''' Every Catch block in this control routes its exception through this shared handler.
    ''' </summary>
    Dim _exceptionHandler As New UnexpectedExceptionHandler("ctlACCFlowSummaryReport")

    ''' <summary>
    ''' Gates GetACCFlowSummaryReportDataSource, which returns the grid's list only while this is
    ''' True.
    ''' </summary>
    Public Property PrintFlowReport() As Boolean
        Get
            Return _printFlowReport
        End Get
        Set(ByVal value As Boolean)
            _printFlowReport = value
        End Set
    End Property

    ''' <summary>
    ''' Rebuilds the site and system totals from scratch, so calling it again does not double-count.
    ''' Indexes 0 to 7 are the eight periods, in the order that GetSystemACCFlowSum maps them. For
    ''' example, two marked controllers whose Today values are 100 and 250 give their site 350, and
    ''' sites holding 350 and 50 give the system 400.
    ''' </summary>
    Private Sub LoadTotals()
        Dim oSite As SiteBase
        Dim oSiteACC As SiteACC
        Dim oACC As ACCController
        Try
            'Add up totals for each site did not do that in DownloadCumulativeData for this report till now
            ReDim SystemObject.FlowTotalsOtherDay(7)

            ' The ReDim above, without Preserve, gives a fresh array of zeros, so the system sum
            ' starts clean on each call.
            For Each oSite In SystemObject.SystemSites
                If TypeOf oSite Is SiteACC Then
                    oSiteACC = CType(oSite, SiteACC)
                    ' Resets this site's eight totals to zero before its controllers are added in.
                    ReDim oSiteACC.FlowTotalsOtherDay(7)
                    For Each oACC In oSiteACC.SiteControllers
                        ' Only controllers marked for the flow summary count toward the site.
                        ' Unmarked controllers leave the site total unchanged.
                        If oACC.MarkedForFlowSummary Then
                            oSiteACC.FlowTotalsOtherDay(0) = oSiteACC.FlowTotalsOtherDay(0) + oACC.FlowTotalsOtherDay(0)
                            oSiteACC.FlowTotalsOtherDay(1) = oSiteACC.FlowTotalsOtherDay(1) + oACC.FlowTotalsOtherDay(1)
                            oSiteACC.FlowTotalsOtherDay(2) = oSiteACC.FlowTotalsOtherDay(2) + oACC.FlowTotalsOtherDay(2)
                            oSiteACC.FlowTotalsOtherDay(3) = oSiteACC.FlowTotalsOtherDay(3) + oACC.FlowTotalsOtherDay(3)
                            oSiteACC.FlowTotalsOtherDay(4) = oSiteACC.FlowTotalsOtherDay(4) + oACC.FlowTotalsOtherDay(4)
                            oSiteACC.FlowTotalsOtherDay(5) = oSiteACC.FlowTotalsOtherDay(5) + oACC.FlowTotalsOtherDay(5)
                            oSiteACC.FlowTotalsOtherDay(6) = oSiteACC.FlowTotalsOtherDay(6) + oACC.FlowTotalsOtherDay(6)
                            oSiteACC.FlowTotalsOtherDay(7) = oSiteACC.FlowTotalsOtherDay(7) + oACC.FlowTotalsOtherDay(7)
                        End If
                    Next

                End If
                ' Runs after this site's controller loop has finished, so the system receives the
                ' complete site total. Non-ACC sites add nothing.
                If TypeOf oSite Is SiteACC Then
                    SystemObject.FlowTotalsOtherDay(0) = SystemObject.FlowTotalsOtherDay(0) + CType(oSite, SiteACC).FlowTotalsOtherDay(0)
                    SystemObject.FlowTotalsOtherDay(1) = SystemObject.FlowTotalsOtherDay(1) + CType(oSite, SiteACC).FlowTotalsOtherDay(1)
                    SystemObject.FlowTotalsOtherDay(2) = SystemObject.FlowTotalsOtherDay(2) + CType(oSite, SiteACC).FlowTotalsOtherDay(2)
                    SystemObject.FlowTotalsOtherDay(3) = SystemObject.FlowTotalsOtherDay(3) + CType(oSite, SiteACC).FlowTotalsOtherDay(3)
                    SystemObject.FlowTotalsOtherDay(4) = SystemObject.FlowTotalsOtherDay(4) + CType(oSite, SiteACC).FlowTotalsOtherDay(4)
                    SystemObject.FlowTotalsOtherDay(5) = SystemObject.FlowTotalsOtherDay(5) + CType(oSite, SiteACC).FlowTotalsOtherDay(5)
                    SystemObject.FlowTotalsOtherDay(6) = SystemObject.FlowTotalsOtherDay(6) + CType(oSite, SiteACC).FlowTotalsOtherDay(6)
                    SystemObject.FlowTotalsOtherDay(7) = SystemObject.FlowTotalsOtherDay(7) + CType(oSite, SiteACC).FlowTotalsOtherDay(7)
                End If
            Next
        Catch ex As Exception
            ' Any failure part-way leaves the totals partly summed.
            _exceptionHandler.HandleException(ex, False)
        End Try
    End Sub

    ''' <summary>
    ''' Produces the system-level row. It carries the system name and ID but no site, controller or
    ''' station fields.
    ''' </summary>
    Private Function GetSystemACCFlowSum(ByVal sys As IMMSSystem, ByVal factor As Single) As ACCFlowSummaryItem
        Try
            Dim item As ACCFlowSummaryItem
            item = New ACCFlowSummaryItem
            item.SystemID = sys.SystemID
            item.System = sys.SystemName
            ' Each period total is multiplied by the unit factor. For example, 200 gallons times
            ' 0.003785 gives 0.757 in cubic metres.
            item.Today = sys.FlowTotalsOtherDay(0) * factor
            item.Yesterday = sys.FlowTotalsOtherDay(1) * factor
            item.ThisWeek = sys.FlowTotalsOtherDay(2) * factor
            item.LastWeek = sys.FlowTotalsOtherDay(3) * factor
            item.ThisMonth = sys.FlowTotalsOtherDay(4) * factor
            item.LastMonth = sys.FlowTotalsOtherDay(5) * factor
            item.ThisYear = sys.FlowTotalsOtherDay(6) * factor
            item.LastYear = sys.FlowTotalsOtherDay(7) * factor
            Return item
        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)

        End Try

    End Function
    ''' <summary>
    ''' Produces a site row from the site's own totals, which LoadTotals filled. A Nothing site
    ''' returns Nothing. The caller sets the Site name itself.
    ''' </summary>
    Private Function GetSiteACCFlowSum(ByVal site As SiteACC, ByVal factor As Single) As ACCFlowSummaryItem
        Dim item As ACCFlowSummaryItem

        Try

            If site Is Nothing Then Return Nothing
            item = New ACCFlowSummaryItem
            item.SiteID = site.SiteID
            ' Fails on a site with no System. The Catch then lets the function return Nothing.
            item.SystemID = site.System.SystemID
            item.Today = site.FlowTotalsOtherDay(0) * factor
            item.Yesterday = site.FlowTotalsOtherDay(1) * factor
            item.ThisWeek = site.FlowTotalsOtherDay(2) * factor
            item.LastWeek = site.FlowTotalsOtherDay(3) * factor
            item.ThisMonth = site.FlowTotalsOtherDay(4) * factor
            item.LastMonth = site.FlowTotalsOtherDay(5) * factor
            item.ThisYear = site.FlowTotalsOtherDay(6) * factor
            item.LastYear = site.FlowTotalsOtherDay(7) * factor
            Return item
        Catch ex As Exception
            _exceptionHandler.HandleException(ex, False)

        End Try
    End Function
    ''' <summary>
    ''' Produces a controller row, or Nothing when the controller is Nothing or when HasFlow reports
    ''' no flow on the scaled totals.
    ''' </summary>
    Private Function GetControllerACCFlowSum(ByVal ctrlr As ACCController, ByVal factor As Single) As ACCControllerFlowSummaryItem
        Dim item As ACCControllerFlowSummaryItem

        Try
            If ctrlr Is Nothing Then Return Nothing
            item = New ACCControllerFlowSummaryItem
            item.Controller = ctrlr.FullName
            item.ControllerID = ctrlr.ControllerID
            ' Needs the controller's Site. If it is missing, the exception is handled and Nothing
            ' is returned.
            item.SiteID = ctrlr.Site.SiteID
            item.Today = ctrlr.FlowTotalsOtherDay(0) * factor
            item.Yesterday = ctrlr.FlowTotalsOtherDay(1) * factor
            item.ThisWeek = ctrlr.FlowTotalsOtherDay(2) * factor
            item.LastWeek = ctrlr.FlowTotalsOtherDay(3) * factor
            item.ThisMonth = ctrlr.FlowTotalsOtherDay(4) * factor
            item.LastMonth = ctrlr.FlowTotalsOtherDay(5) * factor
            item.ThisYear = ctrlr.FlowTotalsOtherDay(6) * factor
            item.LastYear = ctrlr.FlowTotalsOtherDay(7) * factor
            ' Dropping empty controllers here means DownloadComplete also skips their programs,
            ' stations and SSGs.
            If item.HasFlow Then Return item Else Return Nothing
        Catch ex As Exception
            _exceptionHandler.HandleException(ex, False)

        End Try
    End Function
    ''' <summary>
    ''' Produces a program row from the program's FlowSummary. It returns Nothing when the program
    ''' or its controller is missing, when the controller has no LastComStatusSnapshot, or when the
    ''' summary is Nothing.
    ''' </summary>
    Private Function GetProgramACCFlowSum(ByVal prgm As ProgramBase, ByVal factor As Single) As ACCFlowSummaryItem
        Try
            'If this is an ACC program 
            If prgm IsNot Nothing AndAlso prgm.Controller IsNot Nothing Then
                Dim acc As ACCController = prgm.Controller
                ' A controller that has not yet reported a status snapshot yields no program row.
                If acc.LastComStatusSnapshot IsNot Nothing Then
                    ' A program that is not an ACCProgram makes this cast throw. The outer Catch
                    ' handles it, and the function then returns Nothing.
                    Dim sum As FlowSummary = CType(prgm, ACCProgram).FlowSummary
                    Dim item As New ACCFlowSummaryItem
                    item.ControllerID = prgm.Controller.ControllerID
                    item.ProgramID = prgm.ProgramID
                    ' An exception while reading or scaling the summary values gives Nothing
                    ' without going through the exception handler.
                    If sum IsNot Nothing Then
                        Try
                            item.Today = sum.Today * factor
                            item.Yesterday = sum.YesterDay * factor
                            item.ThisWeek = sum.ThisWeek * factor
                            item.LastWeek = sum.LastWeek * factor
                            item.ThisMonth = sum.ThisMonth * factor
                            item.LastMonth = sum.LastMonth * factor
                            item.ThisYear = sum.ThisYear * factor
                            item.LastYear = sum.LastYear * factor
                            Return item
                        Catch ex As Exception
                            Return Nothing
                        End Try

                    Else
                        Return Nothing
                    End If

                Else
                    Return Nothing
                End If
            Else
                Return Nothing
            End If


        Catch ex As Exception
            _exceptionHandler.HandleException(ex, False)

        End Try

    End Function
    ''' <summary>
    ''' Produces an SSG row from the controller's SSG-level totals. The entry is picked by the SSG's
    ''' LocalID, which is 1-based.
    ''' </summary>
    Private Function GetSSGACCFlowSum(ByVal oSSG As SSG, ByVal factor As Single) As ACCFlowSummaryItem
        Try
            If oSSG.Controller IsNot Nothing Then
                Dim ctrlr As ACCController = oSSG.Controller
                Try
                    Dim ssgTotals As AccServerCore.AccCoreFramework.structFlowTotals = ctrlr.SSGLevelFlowTotals
                    Dim t As AccServerCore.AccCoreFramework.structFlowDetail
                    Try
                        ' A LocalID past the end of the array returns Nothing. For example, with 4
                        ' entries, LocalID 5 is rejected and LocalID 4 reads index 3.
                        If oSSG.LocalID > ssgTotals.Flow.Length Then Return Nothing
                        ' A LocalID of 0 or below makes this index throw. The inner Catch then
                        ' returns Nothing.
                        t = ssgTotals.Flow(oSSG.LocalID - 1)
                        Dim item As New ACCFlowSummaryItem
                        item.ControllerID = oSSG.Controller.ControllerID
                        item.SSGID = oSSG.SSGID
                        item.Station = oSSG.NumberAndName
                        item.Today = t.Today * factor
                        item.Yesterday = t.Yesterday * factor
                        item.ThisWeek = t.ThisWeek * factor
                        item.LastWeek = t.LastWeek * factor
                        item.ThisMonth = t.ThisMonth * factor
                        item.LastMonth = t.LastMonth * factor
                        item.ThisYear = t.ThisYear * factor
                        item.LastYear = t.LastYear * factor
                        Return item
                    Catch ex As Exception
                        Return Nothing
                    End Try
                Catch ex As IndexOutOfRangeException
                    Return Nothing
                Catch ex As Exception
                    Return Nothing
                End Try
            End If
        Catch ex As Exception
            _exceptionHandler.HandleException(ex, False)

        End Try

    End Function

    ''' <summary>
    ''' Works the same way as the SSG version but reads the station-level totals. It also returns a
    ''' row only when the station had some flow.
    ''' </summary>
    Private Function GetStationACCFlowSum(ByVal stn As StationACC, ByVal factor As Single) As ACCFlowSummaryItem
        Try
            If stn.Controller IsNot Nothing Then
                Dim ctrlr As ACCController = stn.Controller
                Try
                    Dim stationTotals As AccServerCore.AccCoreFramework.structFlowTotals = ctrlr.StationLevelFlowTotals
                    Dim t As AccServerCore.AccCoreFramework.structFlowDetail
                    Try
                        ' Same 1-based LocalID range check as for SSGs. An ID beyond the array
                        ' gives Nothing.
                        If stn.LocalID > stationTotals.Flow.Length Then Return Nothing
                        t = stationTotals.Flow(stn.LocalID - 1)
                        Dim item As New ACCFlowSummaryItem
                        item.ControllerID = stn.Controller.ControllerID
                        item.StationID = stn.StationID
                        item.Station = stn.FullName
                        ' When the eight raw totals sum to 0 or less, the If is skipped and the
                        ' function ends without a Return, so the caller receives Nothing and the
                        ' station is left out.
                        If t.Today + t.Yesterday + t.ThisWeek + t.LastWeek + t.ThisMonth + t.LastMonth + t.ThisYear + t.LastYear > 0 Then
                            item.Today = t.Today * factor
                            item.Yesterday = t.Yesterday * factor
                            item.ThisWeek = t.ThisWeek * factor
                            item.LastWeek = t.LastWeek * factor
                            item.ThisMonth = t.ThisMonth * factor
                            item.LastMonth = t.LastMonth * factor
                            item.ThisYear = t.ThisYear * factor
                            item.LastYear = t.LastYear * factor
                            Return item
                        End If
                    Catch ex As Exception
                        Return Nothing
                    End Try
                Catch ex As IndexOutOfRangeException
                    Return Nothing
                Catch ex As Exception
                    Return Nothing
                End Try
            End If
        Catch ex As Exception
            _exceptionHandler.HandleException(ex, False)

        End Try
    End Function
    ''' <summary>
    ''' Loads the grid with the data from the acc controllers in the system/sites to be queried 
    ''' </summary>
    Private Sub DownloadComplete()
        ''' 
        ''' Figure out which controllers produce flow summary data for the required period
        ''' Note even if some controllers do not produce/send summary flow data -- you will not find out until they are queried
        ''' So upon being queried, those will not produce flow data but will not be marked
        ''' However this does not affect the totals -- which were done in the downlad Cumlative from a ACC status and flowdetail message
        ''' This also does not affect individual site/controller reports based on ACC status and flowdetail messages
        Try
            'Flow Summary Data is a mix of ACC programs, ACC Controller, ACC Station, ACC Site and System along with SSG
            'The DataSet is a collection of ACC Flow Summary Items -- may need multiple data sources 
            'Or load into data table with correct schema and go from there

            Dim fsis As ACCFlowSummaryItems
            Dim fsi As ACCFlowSummaryItem
            Dim fsiSite As ACCFlowSummaryItem
            Dim fsict As ACCControllerFlowSummaryItem
            Dim hasFlowData As Boolean
            Dim factor As Single

            ' Rows are added in display order: the system first, then for each site its site row
            ' followed by each controller with its programs, stations and SSGs.
            fsis = New ACCFlowSummaryItems

            'Determine the factor
            Select Case SystemObject.WaterFlowUnit
                Case FlowUnit_e.Gallons
                    factor = 1
                Case FlowUnit_e.Liters
                    ' Gallons are the base unit, so each total is multiplied by the size of one
                    ' gallon in the chosen unit: 1,000 gallons gives 3,785 liters or 3.785
                    ' cubic metres. A unit not listed here leaves factor at 0, so every value shows
                    ' as zero.
                    factor = 3.785
                Case FlowUnit_e.CubicMeters
                    factor = 0.003785
            End Select

            'So if checkbox IS Checked then rolll up to the site level
            'IF the checkbox is not checked 
            'AND if all stations are present for a controllers then display at the controller level
            'automatically program detail will be displayed because the data source is list
            'New code will stop displaying programs if the station detail is off
            fsi = GetSystemACCFlowSum(SystemObject, factor)
            ' The system row goes in first, so when it exists it is Rows(0), the row styled as the
            ' header below.
            If fsi IsNot Nothing Then fsis.Add(fsi)

            ' Only ACC sites contribute rows. Any other site type is skipped.
            For Each oSite As SiteBase In SystemObject.SystemSites

                If TypeOf oSite Is SiteACC Then
                    ' Makes sure the site row is fetched and added only once, at the first marked
                    ' controller, even when the site has several.
                    Dim bHasSiteSum As Boolean = False
                    For Each acc As ACCController In oSite.SiteControllers

                        ' Unmarked controllers add no rows. A single marked controller anywhere is
                        ' enough to bind the grid, even if every row it yields is empty.
                        If acc.MarkedForFlowSummary Then
                            hasFlowData = True
                            If Not bHasSiteSum Then
                                fsiSite = GetSiteACCFlowSum(acc.Site, factor)
                                If fsiSite IsNot Nothing Then
                                    If fsiSite.HasFlow Then
                                        fsiSite.Site = oSite.FullName
                                        fsis.Add(fsiSite)
                                    End If
                                End If
                                ' Set even when no site row was added, so the site is not looked
                                ' up again for its other controllers.
                                bHasSiteSum = True
                            End If

                            ' Controller, program, station and SSG rows depend on a site row
                            ' having been obtained. A site whose row had no flow still lists its
                            ' controllers.
                            If fsiSite IsNot Nothing Then
                                fsict = GetControllerACCFlowSum(acc, factor)
                                ' A controller without flow hides its programs, stations and SSGs
                                ' too.
                                If fsict IsNot Nothing Then

                                    fsict.Controller = acc.FullName
                                    fsis.Add(fsict)
                                    For Each prgm As ProgramBase In acc.ProgramsList
                                        fsi = GetProgramACCFlowSum(prgm, factor)
                                        If fsi IsNot Nothing Then
                                            fsi.Program = prgm.ProgramName
                                            fsis.Add(fsi)
                                        End If
                                    Next

                                    'Now based on the  checkbox display station level detail, done through grid
                                    If Me.chkStation.Checked Then
                                        ' Station rows appear only when the station box is
                                        ' checked. Stations with no flow or a bad LocalID are
                                        ' skipped by the helper.
                                        For Each stn As Station In acc.StationList
                                            fsi = GetStationACCFlowSum(stn, factor)
                                            If fsi IsNot Nothing Then
                                                fsi.Station = stn.FullName
                                                fsis.Add(fsi)
                                            End If
                                        Next
                                    End If

                                    ' SSG rows are controlled separately by their own checkbox, so
                                    ' stations and SSGs can be shown independently.
                                    If Me.chkSSG.Checked Then
                                        For Each oSSG As SSG In acc.SSGList
                                            fsi = GetSSGACCFlowSum(oSSG, factor)
                                            If fsi IsNot Nothing Then
                                                fsi.Station = oSSG.NumberAndName
                                                fsis.Add(fsi)
                                            End If
                                        Next
                                    End If
                                End If


                            End If
                        End If
                    Next

                End If
            Next

            ' With no marked controller the grid is unbound and the no-data panel is shown
            ' instead.
            If hasFlowData Then
                Me.gridACCFlowTotals.DisplayLayout.ViewStyle = Infragistics.Win.UltraWinGrid.ViewStyle.SingleBand
                Me.gridACCFlowTotals.DataSource = fsis
                ' Styles the first bound row as a header. That is the system row whenever
                ' GetSystemACCFlowSum returned one.
                Me.gridACCFlowTotals.Rows(0).Height = 50
                Me.gridACCFlowTotals.Rows(0).Appearance.BackColor = Color.LightSteelBlue
                Me.gridACCFlowTotals.Rows(0).Appearance.ForeColor = Color.DarkBlue
                Me.gridACCFlowTotals.Rows(0).Appearance.FontData.Bold = Infragistics.Win.DefaultableBoolean.True
            Else
                ' Clearing the binding also makes GetACCFlowSummaryReportDataSource return Nothing
                ' until the next successful load.
                Me.gridACCFlowTotals.DataSource = Nothing
                ShowNoDataToDisplay()
            End If

        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)

        End Try
    End Sub
    ''' <summary>
    ''' Hides the no-data panel, undoing ShowNoDataToDisplay.
    ''' </summary>
    Private Sub HideNoDataToDisplay()
        Try
            Me.CtlNoDataToDisplay1.Visible = False
        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)

        End Try
    End Sub
    ''' <summary>
    ''' BringToFront keeps the panel above the grid, which stays on the control underneath.
    ''' </summary>
    Private Sub ShowNoDataToDisplay()
        Try
            Me.CtlNoDataToDisplay1.Visible = True
            Me.CtlNoDataToDisplay1.BringToFront()
        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)

        End Try
    End Sub
    'To handle the single quotes in name field
    Public Shared Function ReplaceSingleQuote(ByVal strValue As String) As String
        ' Doubles each single quote, so "Bob's" becomes "Bob''s". Nothing or an empty string both
        ' return "".
        If Len(strValue) > 0 Then
            ReplaceSingleQuote = Replace(strValue, "'", "''")
        Else
            ReplaceSingleQuote = ""
        End If
    End Function
    ''' <summary>
    ''' Returns the ACCFlowSummaryItems list built by DownloadComplete, so a printed report shows
    ''' the same rows as the grid.
    ''' </summary>
    Public Function GetACCFlowSummaryReportDataSource(ByVal filename As String) As System.Collections.IList
        Try
            ' When PrintFlowReport is False, Nothing is returned even if the grid holds data.
            If PrintFlowReport Then
                ' Exit Function here returns Nothing, the default value for this return type.
                If Me.gridACCFlowTotals.DataSource Is Nothing Then Exit Function
                Dim grdDataSource As ACCFlowSummaryItems = Me.gridACCFlowTotals.DataSource
                Return grdDataSource
            Else
                Return Nothing
            End If

        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)

        End Try
    End Function



End Class
