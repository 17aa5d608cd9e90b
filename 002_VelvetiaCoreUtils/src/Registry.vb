' Reads and writes per-user startup entries in the current user's Run registry key. GetAutoRun
' returns a named entry's stored command; SetAutoRun creates, overwrites or removes it depending
' on whether a path is given.
Imports Microsoft.Win32

Public Class Registry
  Public Shared Function GetAutoRun(ByVal strName As String) As String
    Using keyAutoRun As RegistryKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\Microsoft\Windows\CurrentVersion\Run", True)
      If (keyAutoRun IsNot Nothing) Then
        ' The empty default makes a missing name return an empty string, which matches the result
        ' when the key cannot be opened.
        Return keyAutoRun.GetValue(strName, "").ToString
      End If
    End Using
    Return String.Empty
  End Function

  Public Shared Function SetAutoRun(ByVal strName As String, ByVal strPath As String) As Boolean
    Using keyAutoRun As RegistryKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\Microsoft\Windows\CurrentVersion\Run", True)

      If (keyAutoRun IsNot Nothing) Then
        If (String.IsNullOrEmpty(strPath)) Then
          ' Passing False stops DeleteValue from throwing when the name is already absent.
          keyAutoRun.DeleteValue(strName, False)
        Else
          keyAutoRun.SetValue(strName, strPath)
        End If
        Return True
      End If
    End Using

    ' This is reached only when the Run key could not be opened.
    Return False
  End Function

End Class
