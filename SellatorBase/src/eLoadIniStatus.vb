Public Enum eLoadIniStatus
    ''' <summary>
    ''' Unknown is zero, so an unassigned status reads as Unknown.
    ''' </summary>
    Unknown = 0
    Ok
    Backup_Restored
    AllFailed
End Enum
