Namespace GUICommon

    ''' <summary>How files are launched to the students (the tutor's FileLaunchMode setting).</summary>
    Public Enum eFlmFileLaunchMode
        ''' <summary>The files are copied to the student PC, which may delete them on closing.</summary>
        eFLMCopyFilesToClientAndDeleteOnClientQ = 1
    End Enum

    ''' <summary>
    ''' Image indexes: the PLAYER_ icons in the TEM dialog's icon list, the other icons among the
    ''' command buttons' icons.
    ''' </summary>
    Public Enum IconIndex
        PLAYER_PLAY = 0
        PLAYER_RECORD = 1
        PLAYER_STOP = 2
        PLAYER_PAUSE = 3
        CHECKALL_30 = 80
        UNCHECKALL_30 = 81
        REFRESH_30 = 82
        ICON_SMALL_GROUP_FIXED = 83
        ICON_SMALL_GROUP_RANDOM = 84
        ICON_SMALL_GROUP_FIXED_DISABLED = 85
        ICON_SMALL_GROUP_RANDOM_DISABLED = 86
        CLEAR = 87
    End Enum

    ''' <summary>The line the tutor monitors students on (the MonitorInputLine setting, 0 to 3).</summary>
    Public Enum MonitorInputLineType
        MICROPHONE = 0
        STEREOMIX = 3
    End Enum

    ''' <summary>The utilities a session runs as external applications.</summary>
    Public Enum etUtilType
        BROWSER = 1
    End Enum

End Namespace
