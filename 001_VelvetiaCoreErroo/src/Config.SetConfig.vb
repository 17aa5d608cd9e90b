''' <summary>
''' Copies ErrooSettings into Config's properties. Values are copied only when SetConfig runs,
''' so later changes to ErrooSettings take effect only after SetConfig is called again.
''' </summary>
Partial Public Class Config

    Friend Shared Sub SetConfig()
        SetAppName()
        SetAppUrl()
        SetLogPath()
        SetEmailTo()
        SetEncoding()
        SetExcludedCollectionKeywords()
    End Sub

    Friend Shared Sub SetAppName()
        AppName = ErrooSettings.CustomAppName
    End Sub

    Friend Shared Sub SetAppUrl()
        AppUrl = ErrooSettings.CustomAppUrl
    End Sub

    Friend Shared Sub SetLogPath()
        LogPath = ErrooSettings.CustomLogPath
    End Sub

    Friend Shared Sub SetEmailTo()
        EmailTo = ErrooSettings.CustomEmailTo
    End Sub

    Friend Shared Sub SetEncoding()
        Encoding = ErrooSettings.CustomEncoding
    End Sub

    ''' <summary>
    ''' Keywords are compared against lower-cased keys, so only lower-case keywords can match.
    ''' </summary>
    Friend Shared Sub SetExcludedCollectionKeywords()
        ExcludedCollectionKeywords = ErrooSettings.CustomExcludedCollectionKeywords
    End Sub

End Class
