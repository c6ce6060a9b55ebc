IF OBJECT_ID(N'dbo.Maps', N'U') IS NULL
CREATE TABLE [dbo].[Maps] (
    [MapID] int IDENTITY(1,1) NOT NULL,
    [MapURI] nvarchar(500) NULL,
    [MapType] int NULL,
    [ServerSource] int NULL,
    [MapDesignation] int NULL,
    [NavigationParameters] nvarchar(4000) NULL,
    [IsRootMap] bit NULL,
    CONSTRAINT [PK_Maps] PRIMARY KEY ([MapID])
)
GO