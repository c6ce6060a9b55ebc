IF OBJECT_ID(N'dbo.dba_SpaceUsed', N'P') IS NOT NULL
    DROP PROCEDURE [dbo].[dba_SpaceUsed]
GO
CREATE PROCEDURE [dbo].[dba_SpaceUsed]
    @SourceDB sysname = NULL
AS
SET NOCOUNT ON
SELECT OBJECT_NAME(s.[object_id]) AS TabName,
    CAST(SUM(s.[used_page_count]) * 8 / 1024.0 AS decimal(18, 2)) AS DataMB
FROM sys.dm_db_partition_stats s
WHERE OBJECTPROPERTY(s.[object_id], 'IsUserTable') = 1
GROUP BY s.[object_id]
ORDER BY TabName
GO