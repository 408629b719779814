''' <summary>
''' Constants of the trend views (see IErrorTrend).
''' </summary>
Public Module MConst

    Public Enum eFlagType
        Warning
        [Error]
    End Enum

    Public Enum eAxisMode
        Absolute
        Relative
    End Enum

End Module
