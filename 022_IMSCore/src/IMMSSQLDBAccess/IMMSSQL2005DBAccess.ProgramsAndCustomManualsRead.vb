Option Explicit On
Imports System
Imports System.data
Imports System.Data.SqlClient
Imports L337Toolkit
Imports IMMSEnums
Imports IMSCore.CoreFramework
Imports ETCalc.ETCalc
Imports ControllerEmulation.SharedLib

Namespace IMMSSQLDBAccess

    Partial Public Class IMMSSQL2005DBAccess

#Region "Retreive SSGs from Serverside Programming"
        ''' <summary>
        ''' Retrieves SSG parameters
        ''' </summary>
        ''' <param name="rdr">reader positioned on the SSG record</param>
        ''' <param name="ssg">SSG to fill in</param>
        Public Shared Function GetSSGETParams(ByVal rdr As SqlDataReader, ByVal ssg As CoreFramework.SSG) As Boolean
            Dim ueh As New UnexpectedExceptionHandler("GetETStationParams")
            Try
                'since the original conception of servergen ET the ETCalc database has grown
                'to support plants, crops, subplants, Multicrops etc.
                'and with more ability to change things after the fact,
                'the need to also store such information with the station has been diminished
                'but will not be removed at this time due to issues of back compatibility.
                'For the sake of clarity, the information is really stored on the PL record of any given slot,
                'the information listed here is there from legacy of the ETCalc original implementation.  
                '=========================================================================================================
                'Historically on SGs we have not collected plant, subplant, or multicrop for the SMSystem, but for our UI we
                'force it to populate back as the BMPlants(0).  In other words the default used... 
                'since we have to toggle back and forth it is necessary to store a fully defined SMSystem object of 
                'BMPlants so that we can use it when needed.  This is the reason for the clear/boolean, to make us
                'use the same object each time thus lending to the ssg.plant getting set to the default system object
                'for use in the UI and the GUI.  Ssgs that belong to a specific plant must therefor persist.

                ssg.Plant = Nothing 'clears out the systemwide default selected

                ' Fallback order wherever a plant cannot be resolved: the full ET plant first,
                ' then the first entry in PlantsObj.
                Dim DefaultIMMSPlant As Plant = ssg.Controller.Site.System.GetFULLETPlant
                Try
                    If Not rdr.IsDBNull(rdr.GetOrdinal("PlantID")) Then
                        ' The column is not null here but may still hold an empty value, which
                        ' GetReaderItem turns into 0 and treats like a missing plant.
                        Dim plantID As Integer = GetReaderItem(rdr, "PlantID", True, 0) 'pulls from current plantid which could be unknown plant
                        'otherwise we wind up with unknown plant as selected.  
                        'But we need to be able to accept "" as 0 since it is possible due to the fact that the field wasn't null.
                        If plantID = 0 Then
                            If DefaultIMMSPlant IsNot Nothing Then
                                ssg.Plant = DefaultIMMSPlant
                            Else
                                ssg.Plant = ssg.Controller.Site.System.PlantsObj.Item(0)
                            End If
                        Else
                            ' With no matching PlantID, Plant stays Nothing and the check below
                            ' falls back to the default.
                            For Each aPlant As Plant In ssg.Controller.Site.System.PlantsObj
                                If aPlant.PlantID = plantID Then
                                    ssg.Plant = aPlant
                                    Exit For
                                End If
                            Next
                        End If
                        'if we didn't get it, we'll just use the default - might have come up as an unknown plant
                        If ssg.Plant Is Nothing Then
                            If DefaultIMMSPlant IsNot Nothing Then
                                ssg.Plant = DefaultIMMSPlant
                            Else
                                ssg.Plant = ssg.Controller.Site.System.PlantsObj.Item(0)
                            End If
                        End If
                    Else
                        If DefaultIMMSPlant IsNot Nothing Then
                            ssg.Plant = DefaultIMMSPlant
                        Else
                            ssg.Plant = ssg.Controller.Site.System.PlantsObj.Item(0)
                        End If
                    End If
                Catch ex As Exception
                    ' A failure here does not stop the rest of the load. Plant may stay Nothing,
                    ' and then the stations are left unchanged.
                    ueh.HandleException(ex, True)
                End Try
                ' Every station in the group gets the group's plant, so stations and their SSG
                ' always agree after a load.
                If ssg.Plant IsNot Nothing Then
                    'since we use the clear boolean, I am cool to set thePlantsObj.Item(0) raw to keep it backwards compatible
                    For Each s As Station In ssg
                        s.Plant = ssg.Plant
                    Next
                End If
                ' Each null column below falls back to a fixed default, so an SSG always loads
                ' with a complete set of ET parameters.
                If Not rdr.IsDBNull(rdr.GetOrdinal("Maturity")) Then
                    ssg.Maturity = GetReaderItem(rdr, "Maturity", True, 0)
                Else
                    ssg.Maturity = eMaturity.ESTABLISHED_PLANT
                End If
                If Not rdr.IsDBNull(rdr.GetOrdinal("SunExposure")) Then
                    ssg.Sun = GetReaderItem(rdr, "SunExposure", True, 0)
                Else
                    ssg.Sun = eSunExposure.SUN_FULL
                End If
                If Not rdr.IsDBNull(rdr.GetOrdinal("SoilType")) Then
                    ssg.Soil = GetReaderItem(rdr, "SoilType", True, 0)
                Else
                    ssg.Soil = eSoilType.SOIL_SAND
                End If
                If Not rdr.IsDBNull(rdr.GetOrdinal("SprinklerType")) Then
                    ssg.SprinklerType = GetReaderItem(rdr, "SprinklerType", True, 0)
                Else
                    ssg.SprinklerType = eSprinklerType.ROTOR
                End If
                If Not rdr.IsDBNull(rdr.GetOrdinal("PrecipRate")) Then
                    ssg.PrecipRate = Convert.ToDouble(GetReaderItem(rdr, "PrecipRate", True))
                Else
                    ' Null precipitation rate means 1.6.
                    ssg.PrecipRate = 1.6
                End If
                If Not rdr.IsDBNull(rdr.GetOrdinal("Deficit")) Then
                    ssg.Deficit = Convert.ToDouble(GetReaderItem(rdr, "Deficit", True))
                Else
                    ssg.Deficit = 0
                End If

                If Not rdr.IsDBNull(rdr.GetOrdinal("ProgramIndex")) Then
                    ssg.ProgramIndex = GetReaderItem(rdr, "ProgramIndex", True, 0)
                Else
                    ssg.ProgramIndex = 0
                End If
                If Not rdr.IsDBNull(rdr.GetOrdinal("ETAdjustPct")) Then
                    ssg.PctETAdjustment = GetReaderItem(rdr, "ETAdjustPct", True, 0)
                Else
                    ' Null means 80 percent of ET.
                    ssg.PctETAdjustment = 80
                End If
                If Not rdr.IsDBNull(rdr.GetOrdinal("Efficiency")) Then
                    ssg.Efficiency = Convert.ToDouble(GetReaderItem(rdr, "Efficiency", True))
                Else
                    ' Null efficiency means 0.8, which is 80 percent.
                    ssg.Efficiency = 0.8
                End If
                If Not rdr.IsDBNull(rdr.GetOrdinal("CycleSoakMode")) Then
                    ssg.CycleSoadMode = GetReaderItem(rdr, "CycleSoakMode", True, 0)
                Else
                    ssg.CycleSoadMode = 0
                End If
                Return True
            Catch ex As Exception
                ' An error part way through leaves the fields already read in place and the rest
                ' unchanged.
                ueh.HandleException(ex, True)
                Return False
            End Try
        End Function
        ''' <summary>
        ''' retrieves the members of a ssg
        ''' </summary>
        ''' <param name="idb">connection to the database</param>
        ''' <param name="ssg">SSG to add the members to</param>
        ''' <param name="ctrl">controller that owns the stations</param>
        Public Shared Function GetSSGMembers(ByVal idb As Data.IDbConnection, ByVal ssg As CoreFramework.SSG, _
                                            ByVal ctrl As CoreFramework.ACCController) As Boolean
            Dim Ds As DataTable = Nothing
            Dim ueh As New UnexpectedExceptionHandler("GetSSGMembers")
            Try
                Dim qry As String = "SELECT * FROM SSGMembers WHERE SSGID = " & ssg.SSGID
                Ds = GetDataTable(idb, qry)

                ' Nothing is added when the controller has no stations, because no member could
                ' resolve.
                If (Not ssg Is Nothing) AndAlso (ctrl.StationList.Count > 0) Then

                    For Each dr As DataRow In Ds.Rows
                        Dim stationID As Integer
                        stationID = dr("StationID")

                        ' Member rows whose station is not on this controller are skipped without
                        ' notice.
                        Dim sta As CoreFramework.Station = ctrl.GetStationByID(stationID)
                        If sta IsNot Nothing Then
                            ssg.Add(sta)
                            ' The member row ID is kept on the station so it can be tied back to
                            ' its SSGMembers record.
                            sta.SSGMemberID = CInt(dr("SSGMemberID"))
                        End If
                    Next
                End If
                ' Also True when the SSG has no member rows.
                Return True
            Catch ex As Exception
                ueh.HandleException(ex, True)
                Return False
            Finally
                Try
                    If Ds IsNot Nothing Then
                        Ds.Dispose()
                    End If
                Catch ex As Exception
                    ueh.HandleException(ex, True)
                End Try
            End Try
        End Function
#End Region

#Region "Custom Manuals"

        ''' <summary>
        ''' Retrieves custom manuals from the database
        ''' </summary>
        ''' <param name="idb">conenction to database</param>
        ''' <param name="ctlr">controller to retrieve the custom manuals for</param>
        Public Shared Function GetCustomManuals(ByVal idb As IDbConnection, ByVal ctlr As CoreFramework.ACCController) As Boolean

            Dim ueh As New UnexpectedExceptionHandler("GetCustomManuals")
            Dim rdr As SqlDataReader = Nothing
            Try
                ' Manuals are added in LocalID order.
                Dim qry As String = "SELECT * FROM CustomManuals WHERE ControllerID = " & ctlr.ControllerID & " order by controllerid asc, localid asc"
                rdr = GetDataReader(idb, qry)
                Do While rdr.Read
                    Dim CM As New CoreFramework.CustomManual
                    CM.ID = GetReaderItem(rdr, "CustomManualID", True, 0)
                    CM.LocalID = GetReaderItem(rdr, "LocalID", True, 0)
                    CM.Name = GetReaderItem(rdr, "Name", True, "")
                    CM.SafeName = GetReaderItem(rdr, "SafeName", True, "")
                    CM.UseStationCycleAndSoak = GetReaderItem(rdr, "UseStationCycleAndSoak", True, False)
                    CM.Controller = ctlr
                    ' The event slots must exist before GetCustomManaulEvents runs, because it
                    ' fills them by LocalID position.
                    CM.CreateCMESlots(False)

                    GetCustomManaulEvents(idb, CM, ctlr)
                    ' Marked InSync only after its events are loaded, so loading does not leave
                    ' the manual flagged as changed.
                    CM.DataStatus = DataStatus_e.InSync
                    ctlr.CustomManualList.Add(CM)
                Loop 'records in rdr
                Return True
            Catch ex As Exception
                ueh.HandleException(ex, True)
                Return False
            Finally
                Try
                    If rdr IsNot Nothing Then
                        Try
                            ' A failure to close is ignored so that Dispose still runs.
                            rdr.Close()
                        Catch ex As Exception

                        End Try
                        rdr.Dispose()
                    End If
                Catch ex As Exception
                    ueh.HandleException(ex, True)
                End Try
            End Try
        End Function

        ''' <summary>
        ''' Retrieves custom mannual events from the database
        ''' </summary>
        ''' <param name="idb">connection to the database</param>
        ''' <param name="cm">reference to the custom manual to fill in events for</param>
        ''' <param name="ctlr">controller that owns the custom manual</param>
        Public Shared Function GetCustomManaulEvents(ByVal idb As IDbConnection, _
                                                    ByVal cm As CoreFramework.CustomManual, _
                                                    ByVal ctlr As CoreFramework.ACCController) As Boolean

            Dim ueh As New UnexpectedExceptionHandler("GetCustomManaulEvents")
            Dim rdr As SqlDataReader = Nothing
            Try
                Dim qry As String = "SELECT * FROM CustomManualEvents WHERE CustomManualID = " & cm.ID & " order by LocalID asc"
                rdr = GetDataReader(idb, qry)
                Do While rdr.Read
                    ' LocalID is one-based and picks the pre-created slot, so LocalID 3 fills slot
                    ' index 2. The slots must already exist from CreateCMESlots before this runs.
                    Dim cme As CoreFramework.CustomManualEvent = cm.CustomManualEvents(GetReaderItem(rdr, "LocalID", True, 0) - 1)
                    If cme IsNot Nothing Then
                        cme.EventID = GetReaderItem(rdr, "EventID", True, 0)
                        cme.LocalID = GetReaderItem(rdr, "LocalID", True, 0)
                        cme.Runtime = GetReaderItem(rdr, "Runtime", True, 0)
                        cme.DataStatus = DataStatus_e.InSync
                        ' StationID takes priority. SSGID is only used when there is no station.
                        If GetReaderItem(rdr, "StationID", True, 0) > 0 Then
                            cme.StationDevice = ctlr.GetStationByID(GetReaderItem(rdr, "StationID", True, 0))
                        ElseIf GetReaderItem(rdr, "SSGID", True, 0) > 0 Then
                            cme.StationDevice = ctlr.GetSSGByID(GetReaderItem(rdr, "SSGID", True, 0))
                        End If
                        If Not cme.StationDevice Is Nothing Then
                            cm.CustomManualEvents.Add(cme)
                        Else
                            cme.StationDevice = Nothing
                        End If
                    End If
                Loop
                'make sure  that all events have ID's
                For Each cme As CoreFramework.CustomManualEvent In cm.CustomManualEvents
                    ' An EventID of -1 marks an event with no stored ID. It takes the next system
                    ' counter value and the counter is bumped, so if the counter is 40, this event
                    ' gets 40 and the next one gets 41.
                    If cme.EventID = -1 Then
                        cme.EventID = ctlr.Site.System.NextID(IMMSEnums.TableType.CustMansEvents_tt_e)
                        ctlr.Site.System.NextID(IMMSEnums.TableType.CustMansEvents_tt_e) += 1
                    End If
                Next
                Return True
            Catch ex As Exception
                ueh.HandleException(ex, True)
                Return False
            Finally
                Try
                    If rdr IsNot Nothing Then
                        Try
                            ' A failure to close is ignored so that Dispose still runs.
                            rdr.Close()
                        Catch ex As Exception

                        End Try
                        rdr.Dispose()
                    End If
                Catch ex As Exception
                    ueh.HandleException(ex, True)
                End Try
            End Try
        End Function
#End Region

#Region "Programs"
        ''' <summary>
        ''' retreives the programs and starttimes for a controller
        ''' </summary>
        ''' <param name="idb">IDBConnection to retrieve the programs from</param>
        ''' <param name="ctrl">IMMSController</param>
        ''' <param name="numberStarts">number of Start times the controller can support</param>
        ''' <returns>true if successfull </returns>
        Public Shared Function GetPrograms(ByVal idb As IDbConnection, _
                                            ByVal ctrl As CoreFramework.ControllerBase, _
                                            ByVal numberStarts As Integer) As Boolean
            Dim Ds As DataTable = Nothing
            Dim rdr As SqlDataReader = Nothing
            Dim ueh As New UnexpectedExceptionHandler("GetPrograms")
            Try
                Dim LocalId As Integer
                Dim qry As String = "SELECT * FROM Programs WHERE ControllerID=" & ctrl.ControllerID

                rdr = GetDataReader(idb, qry)
                While rdr.Read
                    Dim convertedACCProgtoB As Boolean = False
                    LocalId = GetReaderItem(rdr, "LocalID", True, 0)
                    ' new 3.0 modifications
                    Dim iProg As CoreFramework.ProgramBase
                    If TypeOf ctrl Is CoreFramework.ACCController Then
                        iProg = New CoreFramework.ACCProgram(ctrl, LocalId)
                    Else
                        iProg = New CoreFramework.BProgram(ctrl, ctrl.ControllerType, LocalId)
                    End If

                    With iProg
                        ' MaxTimes is set before GetStartTimes fills the list, so it caps the
                        ' number of starts this program holds.
                        .ProgramStartTimes.MaxTimes = numberStarts
                        .ProgramID = GetReaderItem(rdr, "ProgramID", True, 0)
                        .ProgramIndex = GetReaderItem(rdr, "LocalID", True, 0)

                        .FirstDate = GetReaderItem(rdr, "FirstDate", True, CObj(Nothing))
                        .ProgramName = GetReaderItem(rdr, "Name", True, "")
                        .SendHeader = GetReaderItem(rdr, "SendHeader", True, False)
                        .SendRuntimes = GetReaderItem(rdr, "SendRuntimes", True, False)
                        .SendProgramName = GetReaderItem(rdr, "SendProgramName", True, False)
                        .SafeName = GetReaderItem(rdr, "SafeName", True, "")

                        ' Names are cut to 12 characters, so a 15 character name keeps its first
                        ' 12.
                        If Len(iProg.ProgramName) > 12 Then
                            iProg.ProgramName = Left(iProg.ProgramName, 12)
                        End If

                        iProg.IsETProgram = GetReaderItem(rdr, "IsETProgram", True, False)

                        'START MODIFICATION
                        If TypeOf iProg Is CoreFramework.ACCProgram Then
                            'seasonadjust
                            DirectCast(iProg, CoreFramework.ACCProgram).SeasonAdjust = GetReaderItem(rdr, "SeasonAdjust", True, 100)
                            ' ET programs always load with SeasonAdjust at 100, whatever value is
                            ' stored.
                            If (iProg.IsETProgram) AndAlso (DirectCast(iProg, CoreFramework.ACCProgram).SeasonAdjust <> 100) Then
                                DirectCast(iProg, CoreFramework.ACCProgram).SeasonAdjust = 100
                            End If

                            DirectCast(iProg, CoreFramework.ACCProgram).StationDelay = GetReaderItem(rdr, "StationDelay", True, 0)
                            ' A null StartMode loads as 1.
                            .ProgramStackOverlapSetting = GetReaderItem(rdr, "StartMode", True, 1)
                            DirectCast(iProg, CoreFramework.ACCProgram).SeasonAdjustMode = CType(GetReaderItem(rdr, "SeasonAdjustMode", True, 0), IMMSEnums.ACCSeasonAdjustMode)
                        End If
                        DecryptSchedule(rdr, iProg)
                        'start stations
                        GetRunTimes(idb, iProg)
                        'if the controller doesn't contain the right number of runtimes, add the default button runtime
                        'resolves runtimes to exactly the number of assigned stations to the controller. 
                        If iProg.Runtimes.Count <> ctrl.StationList.Count Then
                            Dim rtcount As Integer = iProg.Runtimes.Count
                            For j As Integer = rtcount To ctrl.StationList.Count - 1
                                Dim sta As ControllerEmulation.IStationDevice = ctrl.StationList.Item(j)

                                Dim anID As Integer = ctrl.Site.System.NextID(IMMSEnums.TableType.RunTimes_tt_e)
                                Dim iRtEmpty As CoreFramework.RuntimeBase = Nothing
                                iRtEmpty = CreateRuntime(anID, sta, iProg)
                                If iRtEmpty IsNot Nothing Then
                                    ctrl.Site.System.NextID(IMMSEnums.TableType.RunTimes_tt_e) = CInt(anID)
                                    iProg.Runtimes.Add(iRtEmpty)
                                End If
                            Next
                        End If


                        If TypeOf iProg Is CoreFramework.BProgram Then
                            If iProg.Runtimes.Count <> ctrl.StationDevices.Count Then
                                'change needed for when we write only back to stations...
                            End If
                        Else 'is an ACC
                            'add the runtimes for the SSG circuits
                            For Each cctSSG As CoreFramework.SSG In DirectCast(ctrl, CoreFramework.ACCController).SSGList
                                DirectCast(iProg, CoreFramework.ACCProgram).AddSSGRuntime(DirectCast(iProg, CoreFramework.ACCProgram), cctSSG, False)
                            Next
                            'get the runtimes for the SSGs
                            GetRunTimesSSGs(idb, iProg)

                            If (DirectCast(iProg, CoreFramework.ACCProgram).Runtimes.Count + _
                                DirectCast(iProg, CoreFramework.ACCProgram).RuntimesSSGs.Count) <> ctrl.StationDevices.Count Then
                                'change needed for when we write only back to stations...
                            End If
                        End If

                        'start times
                        GetStartTimes(idb, iProg)

                        'datastatus
                        If .DataStatus = DataStatus_e.InSyncNoStartTimes Then
                            .DataStatus = DataStatus_e.InSync
                        End If

                    End With 'iprog
                    ' Programs past the per-type limit are dropped without notice. The limits are
                    ' 4 for an ICC B controller, 3 for other B controllers and 6 for ACC. The
                    ' query has no ORDER BY, so which programs are kept depends on the row order
                    ' the server returns.
                    If TypeOf ctrl Is CoreFramework.BController Then
                        'b-controllers only program
                        If ctrl.ControllerType = IMMSEnums.ControllerType_e.ICC_Controller Then
                            ' ICC B controllers hold at most 4 programs.
                            If ctrl.ProgramsList.Count < 4 Then
                                ctrl.ProgramsList.Add(iProg)
                            End If
                        Else
                            ' Other B controllers hold at most 3 programs.
                            If ctrl.ProgramsList.Count < 3 Then
                                ctrl.ProgramsList.Add(iProg)
                            End If
                        End If
                    Else
                        ' ACC controllers hold at most 6 programs.
                        If ctrl.ProgramsList.Count < 6 Then
                            ctrl.ProgramsList.Add(iProg)
                        End If
                    End If
                End While
                Return True
            Catch ex As Exception
                ueh.HandleException(ex, True)
                Return False
            Finally
                Try
                    If rdr IsNot Nothing Then
                        rdr.Close()
                        rdr.Dispose()
                    End If
                    If Ds IsNot Nothing Then
                        Ds.Dispose()
                    End If
                Catch ex As Exception
                    ueh.HandleException(ex, True)
                End Try
            End Try
        End Function
#End Region

#Region "RunTimes"

#End Region 'end region runtimes

#Region "Start times"

        ''' <summary>
        ''' retreives the starttimes for one controller (called by GetPrograms)
        ''' </summary>
        ''' <param name="idb">connection to the database</param>
        ''' <param name="Prog">program to fill in start times for</param>
        Public Shared Function GetStartTimes(ByVal idb As IDbConnection, ByRef Prog As CoreFramework.ProgramBase) As Boolean
            Dim rdr As SqlDataReader = Nothing
            Dim ueh As New UnexpectedExceptionHandler("GetStartTimes")
            Try
                Dim qry As String = "SELECT * FROM StartTimes WHERE ProgramID = " & Prog.ProgramID
                rdr = GetDataReader(idb, qry)

                While rdr.Read
                    Dim newStartTime As New CoreFramework.StartTimeIMMS

                    newStartTime.ParentProgram = Prog

                    newStartTime.LocalID = GetReaderItem(rdr, "LocalID", True, 0)
                    newStartTime.ID = GetReaderItem(rdr, "StartTimeID", True, 0)
                    ' A null start time loads as OFF.
                    Dim tempStartTime As String = GetReaderItem(rdr, "StartTime", True, "OFF")
                    ' Any value that is not a date, including OFF, becomes OFF.
                    If IsDate(tempStartTime) Then
                        ' 24-hour format without a leading hour zero: 7:05 PM becomes 19:05, and
                        ' 7:05 AM becomes 7:05.
                        newStartTime.StartTime = Format(CDate(tempStartTime), "H:mm")
                        ' The emulated start always begins equal to the loaded start.
                        newStartTime.EmulatedStart = newStartTime.StartTime
                    Else
                        newStartTime.StartTime = "OFF"
                        newStartTime.EmulatedStart = "OFF"
                    End If
                    newStartTime.DataStatus = DataStatus_e.InSync
                    Prog.ProgramStartTimes.add(newStartTime)

                End While
                Return True
            Catch ex As Exception
                ueh.HandleException(ex, True)
                Return False
            Finally
                Try
                    If rdr IsNot Nothing Then
                        Try
                            rdr.Close()
                            rdr.Dispose()
                        Catch ex As Exception

                        End Try
                    End If
                Catch ex As Exception
                    ueh.HandleException(ex, True)
                End Try
            End Try
        End Function

#End Region

#Region "Flow"
        ''' <summary>
        ''' Gets the SSG level flow histories from the db, if they exist
        ''' controller hsould be assigned the correct commdate
        ''' </summary>
        ''' <param name="idb">connection to the database</param>
        ''' <param name="ctl">controller to fill in the flow totals for</param>
        ''' <param name="comDate">communication date of the flow histories</param>
        ''' <returns>If successful, returns true, if no flow exists returns nothing, if an exeption occurs return false</returns>
        Public Shared Function GetACCSSGLevelFlowHistories(ByVal idb As IDbConnection, ByRef ctl As CoreFramework.ACCController, _
                                                            ByRef comDate As Date) As Object
            Dim Ds As DataTable = Nothing
            Dim ueh As New UnexpectedExceptionHandler("GetACCSSGLevelFlowHistories")
            Try
                ' Reset first so a caller never sees totals left over from an earlier call. The
                ' result is True when non-zero rows exist, False when there are no rows, and
                ' Nothing when rows exist but all are zero, because that path ends without a
                ' Return.
                ctl.SSGLevelFlowTotals = Nothing
                ' The sortable pattern is the same in every culture, so CommDate is matched to the
                ' exact second whatever the UI language is.
                Dim qry As String = "SELECT * FROM ACCSSGLevelFlowHistories WHERE ControllerID = " & ctl.ControllerID & _
                                    " AND CommDate = '" & Format(comDate, Threading.Thread.CurrentThread.CurrentUICulture.DateTimeFormat.SortableDateTimePattern) & _
                                     "' order by SSGNumber asc"
                Ds = GetDataTable(idb, qry)
                Dim sFT As New AccServerCore.AccCoreFramework.structFlowTotals()
                sFT.CommDate = comDate
                If Ds.Rows.Count > 0 Then
                    ' Only rows with at least one non-zero total are kept. All-zero rows add
                    ' nothing to the totals.
                    Dim foundRows As DataRow() = Ds.Select("TodayFlow > 0 OR YesterdayFlow > 0 OR ThisWeekFlow > 0 OR LastWeekFlow > 0 OR ThisMonthFlow > 0 OR LastMonthFlow > 0 OR ThisYearFlow > 0 OR LastYearFlow > 0")
                    If foundRows.Length > 0 Then
                        ' The array is sized to the highest SSGNumber among the non-zero rows,
                        ' which is the last row since they are ordered by SSGNumber.
                        ReDim sFT.Flow(CInt(foundRows(foundRows.Length - 1)("SSGNumber")) - 1)
                        Dim gotCommTime As Boolean = False
                        For Each aDR As DataRow In foundRows
                            If gotCommTime = False Then
                                ' CommTime is taken from the first kept row only. All rows share
                                ' the same CommDate.
                                sFT.CommTime = CDate(aDR("CommTime"))
                                gotCommTime = True
                            End If
                            Dim index As Integer = (aDR("SSGNumber") - 1)
                            ' Guards the fixed-size array against an SSGNumber past its end.
                            If index <= (sFT.Flow.Length - 1) Then
                                sFT.Flow(index).Today = CSng(aDR("TodayFlow"))
                                sFT.Flow(index).Yesterday = CSng(aDR("YesterdayFlow"))
                                sFT.Flow(index).ThisWeek = CSng(aDR("ThisWeekFlow"))
                                sFT.Flow(index).LastWeek = CSng(aDR("LastWeekFlow"))
                                sFT.Flow(index).ThisMonth = CSng(aDR("ThisMonthFlow"))
                                sFT.Flow(index).LastMonth = CSng(aDR("LastMonthFlow"))
                                sFT.Flow(index).ThisYear = CSng(aDR("ThisYearFlow"))
                                sFT.Flow(index).LastYear = CSng(aDR("LastYearFlow"))
                            End If
                        Next
                        ctl.SSGLevelFlowTotals = sFT
                        Return True
                    End If
                Else
                    Return False
                End If
            Catch ex As Exception
                ueh.HandleException(ex, True)
                Return False
            Finally
                Try
                    If Ds IsNot Nothing Then
                        Ds.Dispose()
                    End If
                Catch ex As Exception
                    ueh.HandleException(ex, True)
                End Try
            End Try
        End Function

        ''' <summary>
        ''' Gets the lasted ACC Station level flow
        ''' </summary>
        ''' <param name="idb">connection to the database</param>
        ''' <param name="ctl">controller to fill in the flow totals for</param>
        ''' <param name="comDate">communication date of the flow histories</param>
        ''' <returns>If successful, returns true, if no flow exists returns nothing, if an exeption occurs return false</returns>
        Public Shared Function GetACCStationLevelFlowHistories(ByVal idb As IDbConnection, ByRef ctl As CoreFramework.ACCController, _
                                                               ByRef comDate As Date) As Object
            Dim Ds As DataTable = Nothing
            Dim ueh As New UnexpectedExceptionHandler("GetACCControllerLevelFlowHistories")
            Try
                ' Reset first so no earlier totals survive. The result is True for non-zero rows,
                ' False for no rows, and Nothing when every row is zero.
                ctl.StationLevelFlowTotals = Nothing 'reset

                Dim qry As String = "SELECT * FROM ACCStationLevelFlowHistories WHERE ControllerID = " & ctl.ControllerID & _
                                    " AND CommDate = '" & Format(comDate, Threading.Thread.CurrentThread.CurrentUICulture.DateTimeFormat.SortableDateTimePattern) & _
                                    "' order by StationNumber asc"

                Ds = GetDataTable(idb, qry)
                Dim sFT As New AccServerCore.AccCoreFramework.structFlowTotals()
                sFT.CommDate = comDate
                If Ds.Rows.Count > 0 Then
                    Dim foundRows As DataRow() = Ds.Select("TodayFlow > 0 OR YesterdayFlow > 0 OR ThisWeekFlow > 0 OR LastWeekFlow > 0 OR ThisMonthFlow > 0 OR LastMonthFlow > 0 OR ThisYearFlow > 0 OR LastYearFlow > 0")
                    If foundRows.Length > 0 Then
                        ' Sized to the controller's station list, so a StationNumber above the
                        ' station count is skipped by the index check below.
                        ReDim sFT.Flow(ctl.StationList.Count - 1) 'set to size of known stations...
                        Dim gotCommTime As Boolean = False
                        For Each aDR As DataRow In foundRows
                            If gotCommTime = False Then
                                ' CommTime is taken from the first kept row only.
                                sFT.CommTime = CDate(aDR("CommTime"))
                                gotCommTime = True
                            End If
                            Dim index As Integer = (aDR("StationNumber") - 1)
                            ' Guards against a StationNumber past the known stations.
                            If index <= (sFT.Flow.Length - 1) Then
                                sFT.Flow(index).Today = CSng(aDR("TodayFlow"))
                                sFT.Flow(index).Yesterday = CSng(aDR("YesterdayFlow"))
                                sFT.Flow(index).ThisWeek = CSng(aDR("ThisWeekFlow"))
                                sFT.Flow(index).LastWeek = CSng(aDR("LastWeekFlow"))
                                sFT.Flow(index).ThisMonth = CSng(aDR("ThisMonthFlow"))
                                sFT.Flow(index).LastMonth = CSng(aDR("LastMonthFlow"))
                                sFT.Flow(index).ThisYear = CSng(aDR("ThisYearFlow"))
                                sFT.Flow(index).LastYear = CSng(aDR("LastYearFlow"))
                            End If
                        Next
                        ctl.StationLevelFlowTotals = sFT
                        Return True
                    End If
                Else
                    Return False
                End If
            Catch ex As Exception
                ueh.HandleException(ex, True)
                Return False
            Finally
                Try
                    If Ds IsNot Nothing Then
                        Ds.Dispose()
                    End If
                Catch ex As Exception
                    ueh.HandleException(ex, True)
                End Try
            End Try
        End Function

#End Region


    End Class
End Namespace
