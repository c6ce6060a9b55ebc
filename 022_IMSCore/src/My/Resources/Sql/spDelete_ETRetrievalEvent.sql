IF OBJECT_ID(N'dbo.spDelete_ETRetrievalEvent', N'P') IS NOT NULL
    DROP PROCEDURE [dbo].[spDelete_ETRetrievalEvent]
GO
CREATE PROCEDURE [dbo].[spDelete_ETRetrievalEvent]
    @ID int = NULL
AS
SET NOCOUNT ON
DELETE FROM [dbo].[ETRetrievalEvent]
WHERE [ID] = @ID
GO