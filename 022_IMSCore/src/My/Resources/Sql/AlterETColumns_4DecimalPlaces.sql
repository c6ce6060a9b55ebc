ALTER TABLE [dbo].[Controllers] ALTER COLUMN [ETCoast] decimal(10, 4) NULL
GO
ALTER TABLE [dbo].[Controllers] ALTER COLUMN [ETManual] decimal(10, 4) NULL
GO
ALTER TABLE [dbo].[Controllers] ALTER COLUMN [LastETAccumulation] decimal(10, 4) NULL
GO
ALTER TABLE [dbo].[Controllers] ALTER COLUMN [LastRainAccumulation] decimal(10, 4) NULL
GO
ALTER TABLE [dbo].[Controllers] ALTER COLUMN [ETAccumulationSinceLastETSync] decimal(10, 4) NULL
GO
ALTER TABLE [dbo].[Controllers] ALTER COLUMN [RainAccumulationSinceLastETSync] decimal(10, 4) NULL
GO
ALTER TABLE [dbo].[ETRetrievalEvent] ALTER COLUMN [ETAccumulation] decimal(10, 4) NULL
GO
ALTER TABLE [dbo].[ETRetrievalEvent] ALTER COLUMN [RainAccumulation] decimal(10, 4) NULL
GO
ALTER TABLE [dbo].[ETRetrievalEvent] ALTER COLUMN [RollingETRate] decimal(10, 4) NULL
GO