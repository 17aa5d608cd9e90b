''' <summary>
''' Static entry point that turns an exception into logged and displayed reports. The shared
''' constructor copies settings into Config through Config.SetConfig, and Start repeats that copy
''' when called. Each Log overload builds an ExceptionInfo report and then a Handler, whose
''' constructor writes the outputs chosen by a Type. A Type takes its flag values from Config at the
''' moment it is created.
''' </summary>
Public Class ErroO

    ''' <summary>
    ''' The outputs of one Log call. Each flag starts from Config.
    ''' </summary>
    Public Class Type
        Public Property DoEventLog As Boolean = Config.DoEventLog
        Public Property DoLogFile As Boolean = Config.DoFileLog
        Public Property DoShowDialog As Boolean = Config.DoShowDialog
    End Class

    Shared Sub New()
        CreateInstance()
    End Sub

    Shared Sub CreateInstance()
        Config.SetConfig()
    End Sub

    Public Shared Sub Start()
        CreateInstance()
    End Sub

    Public Shared Sub Log(ByVal ex As System.Exception)
        Log(ex, String.Empty, New [Type])
    End Sub

    Public Shared Sub Log(ByVal ex As System.Exception, ByVal customMessage As String)
        Log(ex, customMessage, New [Type])
    End Sub

    Public Shared Sub Log(ByVal ex As System.Exception, ByVal customMessage As String, ByVal t As [Type])
        Dim objExceptionInfo As New ExceptionInfo(ex, customMessage)
        Dim objErrooHandler As New Handler(objExceptionInfo, t.DoEventLog, t.DoLogFile, t.DoShowDialog)
    End Sub

End Class
