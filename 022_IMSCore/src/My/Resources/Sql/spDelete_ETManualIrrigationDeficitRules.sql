IF OBJECT_ID(N'dbo.spDelete_ETManualIrrigationDeficitRules', N'P') IS NOT NULL
    DROP PROCEDURE [dbo].[spDelete_ETManualIrrigationDeficitRules]
GO
CREATE PROCEDURE [dbo].[spDelete_ETManualIrrigationDeficitRules]
    @ID int = NULL
AS
SET NOCOUNT ON
DELETE FROM [dbo].[ETManualIrrigationDeficitRules]
WHERE [ID] = @ID
GO