' Lists the kinds of backup, by schedule or by offsite storage.
Option Explicit On

Namespace LandaDor

Public Enum BackupType
    Daily
    Monthly
    Nightly
    Offsite
    Yearly
End Enum

End Namespace
