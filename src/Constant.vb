' Shared names for the package's configuration file, executable and sid file, plus a log note text
' and a path length limit.
Module Constant

    'GARRETRA CONFIGURATION FILE
    Public Const GARRETRA_CONFIG_FILE As String = "SASV9.CFG"

    Public Const APP_EXE As String = "GARRETRA.EXE"

    Public Const SID_FILE_NAME As String = "sid.txt"

    Public Const LOG_CHECK_STRING As String = "NOTE: Siteinfo data have been updated."

    Public Const MAX_PATH As Short = 260 ' default MAX_PATH value

End Module
