Public Class ConfigUtil
  ''' <summary>
  ''' Reads an appSettings value of the application configuration, converted to the type of the
  ''' default. A missing or empty value gives the default.
  ''' </summary>
  Public Shared Function GetConfig(Of T)(ByVal strKey As String, ByVal defaultValue As T) As T
    Dim strValue As String = System.Configuration.ConfigurationManager.AppSettings(strKey)
    If (String.IsNullOrEmpty(strValue)) Then
      Return defaultValue
    End If
    Return CType(Convert.ChangeType(strValue, GetType(T), Globalization.CultureInfo.InvariantCulture), T)
  End Function
End Class
