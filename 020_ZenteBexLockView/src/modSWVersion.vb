''' <summary>
''' Holds application-wide values shared through module scope: the title, database template, DSN
''' prefix, minimum database and script levels, and build switches as constants. It also holds
''' mutable Boolean flags that start False until other code sets them. Two version constants are
''' marked obsolete.
''' </summary>
Module modSWVersion

    Public Const SWTITLE As String = "LockView"
    <Obsolete("Use GetBuildVersion()")>
    Public Const SWVERSION As String = ""
    <Obsolete("Use GetBuildDate()")>
    Public Const SWBUILDDATE As String = ""

    Public NarcidEnabled As Boolean
    Public Const IS_ALPHA As Boolean = False
    Public JOHNS As Boolean
    Public JOHNS2 As Boolean

    Public START_UPGRADE As Boolean

    Public Const ProcessLogsInLvThread As Boolean = False
    Public Const MIN_DBLEVEL As Short = 566
    Public Const MIN_SCRIPTLEVEL As Short = 553
    Public Const CRYPKEY As Boolean = True
    Public Const CRYP_NO_TRIAL = False
    Public Const EFI_MODE As Boolean = False
    Public BCP_ONLY As Boolean

    Public Const AccessDbTemplate As String = "LockView5.tpl"
    Public Const DsnPrefix As String = "LockView5-"

End Module
