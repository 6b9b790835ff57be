''' <summary>
''' Outcome of classSubmission.CreateBackupFile: BadPath when the backup folder does not exist, SomeError when the copy
''' or the clean-up of old backups fails.
''' </summary>
Public Enum BackupReturn
    Success
    BadPath
    SomeError
End Enum
