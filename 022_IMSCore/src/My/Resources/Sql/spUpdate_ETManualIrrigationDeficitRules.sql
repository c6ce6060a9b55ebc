IF OBJECT_ID(N'dbo.spUpdate_ETManualIrrigationDeficitRules', N'P') IS NOT NULL
    DROP PROCEDURE [dbo].[spUpdate_ETManualIrrigationDeficitRules]
GO
CREATE PROCEDURE [dbo].[spUpdate_ETManualIrrigationDeficitRules]
    @ID int = NULL, @MaintenanceRadioManualSingleStationMode bit = NULL,
    @MaintenanceRadioManualSSGMode bit = NULL, @ICRManualSingleStationMode bit = NULL,
    @ManualOneStationMode bit = NULL, @ManualProgramMode bit = NULL, @ICRManualProgramMode bit = NULL,
    @CustomManualProgramMode bit = NULL
AS
SET NOCOUNT ON
UPDATE [dbo].[ETManualIrrigationDeficitRules]
SET [MaintenanceRadioManualSingleStationMode] = @MaintenanceRadioManualSingleStationMode,
    [MaintenanceRadioManualSSGMode] = @MaintenanceRadioManualSSGMode,
    [ICRManualSingleStationMode] = @ICRManualSingleStationMode, [ManualOneStationMode] = @ManualOneStationMode,
    [ManualProgramMode] = @ManualProgramMode, [ICRManualProgramMode] = @ICRManualProgramMode,
    [CustomManualProgramMode] = @CustomManualProgramMode
WHERE [ID] = @ID
GO