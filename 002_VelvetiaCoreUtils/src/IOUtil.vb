Public Class IOUtil
  ''' <summary>
  ''' True for an absolute path of this file system with no invalid characters.
  ''' </summary>
  Public Shared Function ValidatePhysicalPath(ByVal strPath As String) As Boolean
    If (String.IsNullOrEmpty(strPath) OrElse strPath.IndexOfAny(System.IO.Path.GetInvalidPathChars()) >= 0) Then
      Return False
    End If
    Return System.IO.Path.IsPathRooted(strPath)
  End Function
End Class
