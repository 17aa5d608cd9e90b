Public Class AssemblyUtil
  ''' <summary>
  ''' AspNetApp while a web request is being served, otherwise WindowsForms.
  ''' </summary>
  Public Shared Function GetAppType() As AppTypeEnum
    If (System.Web.HttpContext.Current IsNot Nothing) Then
      Return AppTypeEnum.AspNetApp
    End If
    Return AppTypeEnum.WindowsForms
  End Function
End Class
