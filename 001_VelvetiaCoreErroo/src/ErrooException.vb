''' <summary>
''' Exception the library raises itself, with Source set to the raising type's name.
''' </summary>
<Serializable()> _
Friend Class ErrooException
    Inherits ApplicationException

    Public Sub New(ByVal sender As Type, ByVal message As String)
        MyBase.New(message)
        MyBase.Source = sender.Name
    End Sub
End Class
