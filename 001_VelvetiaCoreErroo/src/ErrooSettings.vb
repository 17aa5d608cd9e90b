''' <summary>
''' Settings that a caller changes before ErroO.Start, which copies them into Config. The
''' defaults are the values that Config starts with.
''' </summary>
Public Class ErrooSettings

    Public Shared Property CustomAppName As String = String.Empty

    Public Shared Property CustomAppUrl As String = String.Empty

    Public Shared Property CustomLogPath As String = "ErrorLogs"

    Public Shared Property CustomEmailTo As String = String.Empty

    Public Shared Property CustomEncoding As System.Text.Encoding = System.Text.Encoding.UTF8

    Public Shared Property CustomExcludedCollectionKeywords As String() = New String() {}

End Class
