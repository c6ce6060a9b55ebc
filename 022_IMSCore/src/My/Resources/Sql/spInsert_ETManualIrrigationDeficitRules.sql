IF OBJECT_ID(N'dbo.spInsert_ETManualIrrigationDeficitRules', N'P') IS NOT NULL
    DROP PROCEDURE [dbo].[spInsert_ETManualIrrigationDeficitRules]
GO
CREATE PROCEDURE [dbo].[spInsert_ETManualIrrigationDeficitRules]
    @ControllerID int = NULL, @MaintenanceRadioManualSingleStationMode bit = NULL,
    @MaintenanceRadioManualSSGMode bit = NULL, @ICRManualSingleStationMode bit = NULL,
    @ManualOneStationMode bit = NULL, @ManualProgramMode bit = NULL, @ICRManualProgramMode bit = NULL,
    @CustomManualProgramMode bit = NULL, @NewID int = NULL OUTPUT
AS
SET NOCOUNT ON
INSERT INTO [dbo].[ETManualIrrigationDeficitRules] ([ControllerID], [MaintenanceRadioManualSingleStationMode], [MaintenanceRadioManualSSGMode],
        [ICRManualSingleStationMode], [ManualOneStationMode], [ManualProgramMode], [ICRManualProgramMode],
        [CustomManualProgramMode])
VALUES (@ControllerID, @MaintenanceRadioManualSingleStationMode, @MaintenanceRadioManualSSGMode,
        @ICRManualSingleStationMode, @ManualOneStationMode, @ManualProgramMode, @ICRManualProgramMode,
        @CustomManualProgramMode)
SET @NewID = SCOPE_IDENTITY()
GO