IF OBJECT_ID(N'dbo.ETManualIrrigationDeficitRules', N'U') IS NULL
CREATE TABLE [dbo].[ETManualIrrigationDeficitRules] (
    [ID] int IDENTITY(1,1) NOT NULL,
    [ControllerID] int NULL,
    [MaintenanceRadioManualSingleStationMode] bit NULL,
    [MaintenanceRadioManualSSGMode] bit NULL,
    [ICRManualSingleStationMode] bit NULL,
    [ManualOneStationMode] bit NULL,
    [ManualProgramMode] bit NULL,
    [ICRManualProgramMode] bit NULL,
    [CustomManualProgramMode] bit NULL,
    CONSTRAINT [PK_ETManualIrrigationDeficitRules] PRIMARY KEY ([ID])
)
GO