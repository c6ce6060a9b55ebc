Namespace CoreFramework
    ''' <summary>
    ''' Why a backup is taken, as handed to frmBackupDB.Init.
    ''' </summary>
    Public Enum enumBackupType
        BackupPreArchive
    End Enum
End Namespace
