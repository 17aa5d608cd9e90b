Public Class DataUtil
  ''' <summary>
  ''' True when the value is not Nothing and its text is not empty.
  ''' </summary>
  Public Shared Function HasValue(ByVal value As Object) As Boolean
    Return value IsNot Nothing AndAlso value.ToString.Length > 0
  End Function
End Class
