' Holds process-wide error-reporting settings in shared properties, which LoadFromXml overwrites
' from configuration keys. Each value comes first from an Erroo-specific key, then, for encoding,
' name and URL, from a general Velvetia key, and otherwise keeps its current value. EmailTo and
' LogPath pass through validating setters, so a bad address raises an error during loading, while
' a bad log path is silently ignored.
Imports Velvetia.Core.Utils
Imports Velvetia.Core.Utils.AssemblyUtil
Imports Velvetia.Core.Utils.ConfigUtil
Imports Velvetia.Core.Utils.IOUtil

Partial Public Class Config


#Region "Public members"

    ''' <summary>
    ''' The application Encoding. Default to the Encoding specificed in Velvetia's namespace key, otherwise, UTF8 
    ''' </summary>
    Public Shared Property Encoding() As System.Text.Encoding = System.Text.Encoding.UTF8

    ' Misc '

    Public Shared Property AppName As String = String.Empty

    Public Shared Property AppUrl As String = String.Empty

    ''' <summary>
    ''' Sets errors to be only emailed to this person.
    ''' </summary>    
    Public Shared Property EmailTo As String
        Get
            Return _EmailTo
        End Get
        Set(ByVal value As String)
            ' Null or empty clears the address; otherwise an "@" is needed after the first
            ' character, so "a@b" passes (index 1) but "@b" (index 0) and "ab" (-1) throw.
            If String.IsNullOrEmpty(value) OrElse value.IndexOf("@") > 0 Then
                _EmailTo = value
            Else
                Throw New ErrooException(GetType(Config), My.Resources.Messages.ErrorInvalidEmail)
            End If
        End Set
    End Property
    Private Shared _EmailTo As String = String.Empty

    ''' <summary>
    ''' Converts a given path to its physical counterpart
    ''' </summary>
    Public Shared Property LogPath As String
        Get
            Return _LogPath
        End Get
        Set(ByVal value As String)
            If Not String.IsNullOrEmpty(value) Then
                ' Backslashes become forward slashes before the base path is prefixed and before
                ' the trailing-slash check.
                value = value.Replace("\", "/")
                Dim basePath As String
                ' The base is the ASP.NET application root for web apps and otherwise the
                ' executable's directory.
                If GetAppType() = AppTypeEnum.AspNetApp Then
                    basePath = System.Web.HttpRuntime.AppDomainAppPath & "/"
                Else
                    basePath = System.IO.Path.GetDirectoryName(System.Windows.Forms.Application.ExecutablePath) & "/"
                End If
                ' A value that isn't already a valid physical path is taken as relative, so "Logs"
                ' becomes base & "Logs" and then "Logs/".
                If Not ValidatePhysicalPath(value) Then
                    value = basePath & value
                End If
                If value.Substring(value.Length - 1, 1) <> "/" Then
                    value &= "/"
                End If
                ' The value is stored only if the final path validates; otherwise, as with null or
                ' empty input, the previous path is kept without error.
                If ValidatePhysicalPath(value) Then
                    _LogPath = value
                End If
            End If
        End Set
    End Property
    ''' <summary>
    ''' The initializer bypasses the setter, so this default stays relative until something is
    ''' assigned through LogPath.
    ''' </summary>
    Private Shared _LogPath As String = "ErrorLogs"

    Public Shared Property DoEventLog As Boolean = False

    Public Shared Property DoFileLog As Boolean = False

    Public Shared Property DoShowDialog As Boolean = True

    Public Shared Property ExcludedCollectionKeywords As String() = New String() {}

#End Region

#Region "Public methods"

    Public Shared Sub LoadFromXml()

        ' A code page of 0 or below falls back to the general key, which defaults to the current
        ' encoding's code page (65001 for the initial UTF8).
        Dim encodingNumericValue As Integer = GetConfig("Velvetia.Core.Erroo.Encoding", 0)
        If (encodingNumericValue < 1) Then encodingNumericValue = GetConfig("Velvetia.Encoding", Encoding.CodePage)
        ' If all else fails, would most likely break - but this forces it to be set to something
        Config.Encoding = System.Text.Encoding.GetEncoding(encodingNumericValue)

        Config.AppName = GetConfig("Velvetia.Core.Erroo.AppName", Config.AppName)
        Config.AppUrl = GetConfig("Velvetia.Core.Erroo.AppUrl", Config.AppUrl)
        ' The general keys are read only when the Erroo-specific ones leave the value empty.
        If (String.IsNullOrEmpty(Config.AppName)) Then Config.AppName = GetConfig("Velvetia.AppName", Config.AppName)
        If (String.IsNullOrEmpty(Config.AppUrl)) Then Config.AppUrl = GetConfig("Velvetia.AppUrl", Config.AppUrl)

        Config.EmailTo = GetConfig("Velvetia.Core.Erroo.EmailTo", Config.EmailTo)
        Config.LogPath = GetConfig("Velvetia.Core.Erroo.LogPath", Config.LogPath)
        Config.DoEventLog = GetConfig("Velvetia.Core.Erroo.DoEventLog", Config.DoEventLog)
        Config.DoFileLog = GetConfig("Velvetia.Core.Erroo.DoFileLog", Config.DoFileLog)
        Config.DoShowDialog = GetConfig("Velvetia.Core.Erroo.DoShowDialog", Config.DoShowDialog)

        ' The default list excludes "__" and "password"; the split doesn't trim, so spaces around
        ' commas stay part of each keyword.
        Dim strExcludedCollectionKeywords As String = GetConfig("Velvetia.Core.Erroo.ExcludedCollectionKeywords", _
                                                                "__,password")
        ' An empty or one-character value leaves the existing keyword array unchanged.
        If (strExcludedCollectionKeywords.Length > 1) Then Config.ExcludedCollectionKeywords = _
                                                           strExcludedCollectionKeywords.Split(",".ToCharArray)

    End Sub

#End Region

End Class
