' Entry point for handling exceptions: the shorter Handle overloads pass an empty message and no
' HTML-only flag to the full one. That overload counts the error, fills in a default message, and
' builds a Handler with logging and dialog flags taken from Config, then returns its HTML.
' OnThreadException adapts Handle to a thread-exception event.
Imports System.Threading

Public Class ErrorHandler
   
    Public Shared ReadOnly Property Count() As Integer
        Get
            Return _Count
        End Get
    End Property
    Private Shared _Count As Integer = 0

    Public Shared Function Handle(ByVal ex As Exception) As String
        Return Handle(ex, String.Empty, False)
    End Function

    Public Shared Function Handle(ByVal ex As Exception, ByVal strCustomMessage As String) As String
        Return Handle(ex, strCustomMessage, False)
    End Function

    Public Shared Function Handle(ByVal ex As Exception, ByVal strCustomMessage As String, _
    ByVal blnJustGetHTML As Boolean) As String

        ' The type check is exact, so the library's own exceptions skip handling and counting, but
        ' subclasses of it don't.
        If ex.GetType Is GetType(ErrooException) Then
            Return "ErrooException"
        End If

        _Count += 1

        If strCustomMessage Is Nothing OrElse strCustomMessage = String.Empty Then
            strCustomMessage = My.Resources.Messages.DefaultErrorMessage
        End If

        Dim handler As Handler
        ' HTML-only mode turns off event log, file log and dialog, whatever Config says.
        If blnJustGetHTML Then
            handler = New Handler(New ExceptionInfo(ex, strCustomMessage), False, False, False)
        Else
            handler = New Handler(New ExceptionInfo(ex, strCustomMessage), _
                                  Config.DoEventLog, Config.DoFileLog, Config.DoShowDialog)
        End If
        Return handler.Exception.HTML
    End Function

    '' Eventos que utilizar nos eventos de erros assíncronos!
    Public Shared Sub OnThreadException(ByVal sender As Object, _
        ByVal t As ThreadExceptionEventArgs)
        ' Failures inside handling are swallowed so that the event handler itself never throws.
        Try
            Handle(t.Exception)
        Catch
        End Try
    End Sub
End Class
