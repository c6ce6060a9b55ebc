'------------------------------------------------------------------------------
' My.Resources of IMSCore: the T-SQL scripts of Resources.resx (files in Sql\) and the two
' progress images of frmDataBaseArchival.
'------------------------------------------------------------------------------
Option Strict On
Option Explicit On

Namespace My.Resources

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(),  _
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()>  _
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Private resourceCulture As Global.System.Globalization.CultureInfo

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("IMSCore.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set(ByVal value As Global.System.Globalization.CultureInfo)
                resourceCulture = value
            End Set
        End Property

        '''<summary>The images are not in the resources; a blank 16x16 image stands in for each.</summary>
        Private Function GetBitmap(ByVal name As String) As Global.System.Drawing.Bitmap
            Dim obj As Object = ResourceManager.GetObject(name, resourceCulture)
            If obj Is Nothing Then Return New Global.System.Drawing.Bitmap(16, 16)
            Return CType(obj, Global.System.Drawing.Bitmap)
        End Function

        Friend ReadOnly Property Checked() As Global.System.Drawing.Bitmap
            Get
                Return GetBitmap("Checked")
            End Get
        End Property

        Friend ReadOnly Property Checked_InProgress() As Global.System.Drawing.Bitmap
            Get
                Return GetBitmap("Checked_InProgress")
            End Get
        End Property

        Friend ReadOnly Property AlterETColumns_4DecimalPlaces() As String
            Get
                Return ResourceManager.GetString("AlterETColumns_4DecimalPlaces", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Alter_spInsert_ACCSensor() As String
            Get
                Return ResourceManager.GetString("Alter_spInsert_ACCSensor", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Alter_spInsert_ACCSensorResponse() As String
            Get
                Return ResourceManager.GetString("Alter_spInsert_ACCSensorResponse", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Alter_spInsert_Alarm() As String
            Get
                Return ResourceManager.GetString("Alter_spInsert_Alarm", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Alter_spInsert_Controller() As String
            Get
                Return ResourceManager.GetString("Alter_spInsert_Controller", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Alter_spInsert_ETRetrievalEvent() As String
            Get
                Return ResourceManager.GetString("Alter_spInsert_ETRetrievalEvent", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Alter_spInsert_FlowMeter1() As String
            Get
                Return ResourceManager.GetString("Alter_spInsert_FlowMeter1", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Alter_spInsert_FlowMeter2() As String
            Get
                Return ResourceManager.GetString("Alter_spInsert_FlowMeter2", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Alter_spInsert_FlowMeter3() As String
            Get
                Return ResourceManager.GetString("Alter_spInsert_FlowMeter3", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Alter_spInsert_HistoricalEvents() As String
            Get
                Return ResourceManager.GetString("Alter_spInsert_HistoricalEvents", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Alter_spInsert_Map() As String
            Get
                Return ResourceManager.GetString("Alter_spInsert_Map", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Alter_spInsert_Plant() As String
            Get
                Return ResourceManager.GetString("Alter_spInsert_Plant", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Alter_spInsert_SSG() As String
            Get
                Return ResourceManager.GetString("Alter_spInsert_SSG", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Alter_spInsert_Site() As String
            Get
                Return ResourceManager.GetString("Alter_spInsert_Site", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Alter_spInsert_Site2() As String
            Get
                Return ResourceManager.GetString("Alter_spInsert_Site2", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Alter_spInsert_Site3() As String
            Get
                Return ResourceManager.GetString("Alter_spInsert_Site3", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Alter_spInsert_StationLogItems() As String
            Get
                Return ResourceManager.GetString("Alter_spInsert_StationLogItems", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Alter_spInsert_Systems() As String
            Get
                Return ResourceManager.GetString("Alter_spInsert_Systems", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Alter_spUpdate_ACCSensor() As String
            Get
                Return ResourceManager.GetString("Alter_spUpdate_ACCSensor", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Alter_spUpdate_ACCSensorResponse() As String
            Get
                Return ResourceManager.GetString("Alter_spUpdate_ACCSensorResponse", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Alter_spUpdate_Controller() As String
            Get
                Return ResourceManager.GetString("Alter_spUpdate_Controller", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Alter_spUpdate_ETRetrievalEvent() As String
            Get
                Return ResourceManager.GetString("Alter_spUpdate_ETRetrievalEvent", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Alter_spUpdate_FlowMeter1() As String
            Get
                Return ResourceManager.GetString("Alter_spUpdate_FlowMeter1", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Alter_spUpdate_FlowMeter2() As String
            Get
                Return ResourceManager.GetString("Alter_spUpdate_FlowMeter2", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Alter_spUpdate_FlowMeter3() As String
            Get
                Return ResourceManager.GetString("Alter_spUpdate_FlowMeter3", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Alter_spUpdate_Map() As String
            Get
                Return ResourceManager.GetString("Alter_spUpdate_Map", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Alter_spUpdate_SSG() As String
            Get
                Return ResourceManager.GetString("Alter_spUpdate_SSG", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Alter_spUpdate_Site() As String
            Get
                Return ResourceManager.GetString("Alter_spUpdate_Site", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Alter_spUpdate_Site2() As String
            Get
                Return ResourceManager.GetString("Alter_spUpdate_Site2", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Alter_spUpdate_Site3() As String
            Get
                Return ResourceManager.GetString("Alter_spUpdate_Site3", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Alter_spUpdate_Systems() As String
            Get
                Return ResourceManager.GetString("Alter_spUpdate_Systems", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property CreateETRetrievalEvent() As String
            Get
                Return ResourceManager.GetString("CreateETRetrievalEvent", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property CreateStationLogItemsTable() As String
            Get
                Return ResourceManager.GetString("CreateStationLogItemsTable", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property CreateTable_ETManualIrrigationDeficitRules() As String
            Get
                Return ResourceManager.GetString("CreateTable_ETManualIrrigationDeficitRules", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property CreateTable_Maps() As String
            Get
                Return ResourceManager.GetString("CreateTable_Maps", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property CreateTablesProcedures() As String
            Get
                Return ResourceManager.GetString("CreateTablesProcedures", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Create_spClearAlarmsByController() As String
            Get
                Return ResourceManager.GetString("Create_spClearAlarmsByController", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Create_spDelete_HistoricalEvent() As String
            Get
                Return ResourceManager.GetString("Create_spDelete_HistoricalEvent", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Create_spGetAlarmsByController() As String
            Get
                Return ResourceManager.GetString("Create_spGetAlarmsByController", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Create_spGet_AlarmCounts() As String
            Get
                Return ResourceManager.GetString("Create_spGet_AlarmCounts", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Create_spGet_AlarmCountsForRange() As String
            Get
                Return ResourceManager.GetString("Create_spGet_AlarmCountsForRange", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Create_spInsertETManualIrrigationDeficitRules() As String
            Get
                Return ResourceManager.GetString("Create_spInsertETManualIrrigationDeficitRules", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Create_spInsert_ACCFlowDetailData() As String
            Get
                Return ResourceManager.GetString("Create_spInsert_ACCFlowDetailData", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Create_spInsert_HistoricalEvents() As String
            Get
                Return ResourceManager.GetString("Create_spInsert_HistoricalEvents", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Create_spInsert_Map() As String
            Get
                Return ResourceManager.GetString("Create_spInsert_Map", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ModifyInsertAlarm() As String
            Get
                Return ResourceManager.GetString("ModifyInsertAlarm", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ModifyInsertControllerProc() As String
            Get
                Return ResourceManager.GetString("ModifyInsertControllerProc", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ModifyInsertControllerProc2() As String
            Get
                Return ResourceManager.GetString("ModifyInsertControllerProc2", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ModifyInsertControllerProc3() As String
            Get
                Return ResourceManager.GetString("ModifyInsertControllerProc3", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ModifyInsertControllerProc4() As String
            Get
                Return ResourceManager.GetString("ModifyInsertControllerProc4", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ModifyInsertControllerProc5() As String
            Get
                Return ResourceManager.GetString("ModifyInsertControllerProc5", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ModifyInsertControllerProc6() As String
            Get
                Return ResourceManager.GetString("ModifyInsertControllerProc6", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ModifyInsertControllerProc7() As String
            Get
                Return ResourceManager.GetString("ModifyInsertControllerProc7", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ModifyInsertControllerProc8() As String
            Get
                Return ResourceManager.GetString("ModifyInsertControllerProc8", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ModifyInsertControllerProc9() As String
            Get
                Return ResourceManager.GetString("ModifyInsertControllerProc9", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ModifyInsertETRetrievalEvent() As String
            Get
                Return ResourceManager.GetString("ModifyInsertETRetrievalEvent", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ModifyInsertProgramProcedure() As String
            Get
                Return ResourceManager.GetString("ModifyInsertProgramProcedure", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ModifyInsertProgramProcedure2() As String
            Get
                Return ResourceManager.GetString("ModifyInsertProgramProcedure2", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ModifyInsertSSGProcedure() As String
            Get
                Return ResourceManager.GetString("ModifyInsertSSGProcedure", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ModifyInsertSSGProcedure2() As String
            Get
                Return ResourceManager.GetString("ModifyInsertSSGProcedure2", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ModifyInsertStationLogItems() As String
            Get
                Return ResourceManager.GetString("ModifyInsertStationLogItems", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ModifyInsertStationProc2() As String
            Get
                Return ResourceManager.GetString("ModifyInsertStationProc2", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ModifyInsertStationProc3() As String
            Get
                Return ResourceManager.GetString("ModifyInsertStationProc3", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ModifyInsertStationProcedure() As String
            Get
                Return ResourceManager.GetString("ModifyInsertStationProcedure", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ModifyUpdateControllerProc() As String
            Get
                Return ResourceManager.GetString("ModifyUpdateControllerProc", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ModifyUpdateControllerProc2() As String
            Get
                Return ResourceManager.GetString("ModifyUpdateControllerProc2", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ModifyUpdateControllerProc3() As String
            Get
                Return ResourceManager.GetString("ModifyUpdateControllerProc3", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ModifyUpdateControllerProc4() As String
            Get
                Return ResourceManager.GetString("ModifyUpdateControllerProc4", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ModifyUpdateControllerProc5() As String
            Get
                Return ResourceManager.GetString("ModifyUpdateControllerProc5", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ModifyUpdateControllerProc6() As String
            Get
                Return ResourceManager.GetString("ModifyUpdateControllerProc6", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ModifyUpdateControllerProc7() As String
            Get
                Return ResourceManager.GetString("ModifyUpdateControllerProc7", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ModifyUpdateControllerProc8() As String
            Get
                Return ResourceManager.GetString("ModifyUpdateControllerProc8", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ModifyUpdateControllerProc9() As String
            Get
                Return ResourceManager.GetString("ModifyUpdateControllerProc9", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ModifyUpdatePlant() As String
            Get
                Return ResourceManager.GetString("ModifyUpdatePlant", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ModifyUpdateProgramProcedure() As String
            Get
                Return ResourceManager.GetString("ModifyUpdateProgramProcedure", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ModifyUpdateProgramProcedure2() As String
            Get
                Return ResourceManager.GetString("ModifyUpdateProgramProcedure2", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ModifyUpdateSSGProcedure() As String
            Get
                Return ResourceManager.GetString("ModifyUpdateSSGProcedure", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ModifyUpdateSSGProcedure2() As String
            Get
                Return ResourceManager.GetString("ModifyUpdateSSGProcedure2", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ModifyUpdateStationProc2() As String
            Get
                Return ResourceManager.GetString("ModifyUpdateStationProc2", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ModifyUpdateStationProc3() As String
            Get
                Return ResourceManager.GetString("ModifyUpdateStationProc3", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ModifyUpdateStationProcedure() As String
            Get
                Return ResourceManager.GetString("ModifyUpdateStationProcedure", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ModifyspUpdate_ETRetrievalEvent() As String
            Get
                Return ResourceManager.GetString("ModifyspUpdate_ETRetrievalEvent", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property UpdateAlarmModifySproc() As String
            Get
                Return ResourceManager.GetString("UpdateAlarmModifySproc", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property UpdateAlarmsTableAndSprocs() As String
            Get
                Return ResourceManager.GetString("UpdateAlarmsTableAndSprocs", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property dba_spaceused() As String
            Get
                Return ResourceManager.GetString("dba_spaceused", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property spDelete_ETDataPoint() As String
            Get
                Return ResourceManager.GetString("spDelete_ETDataPoint", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property spDelete_ETManualIrrigationDeficitRules() As String
            Get
                Return ResourceManager.GetString("spDelete_ETManualIrrigationDeficitRules", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property spDelete_ETRetrievalEvent() As String
            Get
                Return ResourceManager.GetString("spDelete_ETRetrievalEvent", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property spDelete_Map() As String
            Get
                Return ResourceManager.GetString("spDelete_Map", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property spInsert_ETDataPoint() As String
            Get
                Return ResourceManager.GetString("spInsert_ETDataPoint", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property spInsert_ETRetrievalEvent() As String
            Get
                Return ResourceManager.GetString("spInsert_ETRetrievalEvent", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property spInsert_StationLogItems() As String
            Get
                Return ResourceManager.GetString("spInsert_StationLogItems", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property spUpdate_ETDataPoint() As String
            Get
                Return ResourceManager.GetString("spUpdate_ETDataPoint", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property spUpdate_ETManualIrrigationDeficitRules() As String
            Get
                Return ResourceManager.GetString("spUpdate_ETManualIrrigationDeficitRules", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property spUpdate_ETRetrievalEvent() As String
            Get
                Return ResourceManager.GetString("spUpdate_ETRetrievalEvent", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property spUpdate_HistoricalEvents() As String
            Get
                Return ResourceManager.GetString("spUpdate_HistoricalEvents", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property spUpdate_Map() As String
            Get
                Return ResourceManager.GetString("spUpdate_Map", resourceCulture)
            End Get
        End Property
    End Module
End Namespace
