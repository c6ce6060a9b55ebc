IF OBJECT_ID(N'dbo.ETRetrievalEvent', N'U') IS NULL
CREATE TABLE [dbo].[ETRetrievalEvent] (
    [ID] int IDENTITY(1,1) NOT NULL,
    [ControllerID] int NULL,
    [ETMode] int NULL,
    [RetrievalTime] datetime NULL,
    [ETAccumulation] decimal(10, 4) NULL,
    [RainAccumulation] decimal(10, 4) NULL,
    [RollingETRate] decimal(10, 4) NULL,
    [CommActionType] int NULL,
    [Temp] decimal(8, 2) NULL,
    [Humidity] decimal(8, 2) NULL,
    [Solar] decimal(8, 2) NULL,
    [WindHour] int NULL,
    [WindMinute] int NULL,
    [Revision] varchar(20) NULL,
    [IsValid] bit NULL,
    CONSTRAINT [PK_ETRetrievalEvent] PRIMARY KEY ([ID])
)
GO