' Performs the outputs chosen for one ExceptionInfo. Constructing a Handler immediately writes to
' the event log, writes an HTML file and shows the error to the user, each only if its flag is set
' and always in that order. The event log entry and the Windows Forms dialog use plain text built
' from BaseException, while the file receives the prepared HTML. The read-only properties expose
' the record and the flags it was given.
Imports System.Diagnostics
Imports System.Text
Imports Velvetia.Core.Utils

Friend Class Handler

    Friend _Exception As ExceptionInfo

    Private _DoEventLog As Boolean
    Private _DoFileLog As Boolean
    Private _DoShowDialog As Boolean

    Friend ReadOnly Property Exception() As ExceptionInfo
        Get
            Return _Exception
        End Get
    End Property

    Friend ReadOnly Property EventLog() As Boolean
        Get
            Return _DoEventLog
        End Get
    End Property

    Friend ReadOnly Property FileLog() As Boolean
        Get
            Return _DoFileLog
        End Get
    End Property

    Friend ReadOnly Property ShowDialog() As Boolean
        Get
            Return _DoShowDialog
        End Get
    End Property

    Friend Sub New(ByVal ex As ExceptionInfo, _
                   ByVal blnDoEventLog As Boolean, _
                   ByVal blnDoFileLog As Boolean, _
                   ByVal blnDoShowDialog As Boolean)

        _Exception = ex
        _DoEventLog = blnDoEventLog
        _DoFileLog = blnDoFileLog
        _DoShowDialog = blnDoShowDialog

        ' All the work happens in the constructor, so creating the object is enough. The event log
        ' and file writes swallow their own errors, so a failure in either still lets the dialog
        ' run.
        If blnDoEventLog = True Then DoEventLog()
        If blnDoFileLog = True Then DoFileLog()
        If blnDoShowDialog = True Then

            ' The app type decides between writing to the HTTP response and showing a Windows
            ' Forms dialog.
            If AssemblyUtil.GetAppType = AppTypeEnum.AspNetApp Then
                DoShowDialog_AspNet()
            Else
                DoShowDialog_WindowsForms()
            End If

        End If
    End Sub

    '/ [DoEventLog] attempts to write error details to the EventLog.
    Private Sub DoEventLog()
        Dim sbMessage As New System.Text.StringBuilder

        With sbMessage
            .Append(My.Resources.Messages.Title & Environment.NewLine)
            .Append(My.Resources.Messages.Type & ": " & _Exception.BaseException.GetType.FullName & Environment.NewLine)
            .Append(My.Resources.Messages.Message & ": " & _Exception.BaseException.Message & Environment.NewLine)
            .Append(My.Resources.Messages.Source & ": " & _Exception.BaseException.Source & Environment.NewLine)
            .Append(My.Resources.Messages.Method & ": " & _Exception.BaseException.TargetSite?.Name & Environment.NewLine)
            .Append(Environment.NewLine)

            .Append(My.Resources.Messages.Details & ": " & Environment.NewLine)
            .Append(_Exception.BaseException.StackTrace & Environment.NewLine)

            .Append(Environment.NewLine)
            .Append(Environment.NewLine)
            .Append(My.Resources.Messages.ErrooReferenceNotice)
        End With

        Try
            ' Config.AppName serves as the event source, and the event ID is 0. Any failure during
            ' the write, such as the source not being usable, is swallowed so the error is not
            ' thrown back to the caller.
            System.Diagnostics.EventLog.WriteEntry(Config.AppName, _
                                sbMessage.ToString, _
                                EventLogEntryType.Error, _
                                0)
        Catch
            'We shouldn't do anything in here.
        End Try
    End Sub

    '/ [DoFileLog] attempts to write error details to a file.
    Private Sub DoFileLog()
        Try

            '- Make sure the directory exists
            If Not System.IO.Directory.Exists(Config.LogPath) Then
                System.IO.Directory.CreateDirectory(Config.LogPath)
            End If

            '- Create and open the log file
            Dim sFile As String = Config.LogPath & _Exception.ID & ".htm"
            ' LogPath and ID are joined by plain concatenation, so LogPath needs a trailing
            ' separator. A LogPath of logs\ and an ID of Ex.x gives logs\Ex.x.htm, while logs
            ' gives logsEx.x.htm. The True argument appends to an existing file, using
            ' Config.Encoding.
            Using newFile As New System.IO.StreamWriter(sFile, True, Config.Encoding)
                newFile.Write(_Exception.HTML)
                newFile.Dispose()
            End Using
        Catch
            'We shouldn't do anything in here.
        End Try
    End Sub

    '/ [DoShowDialog_AspNet] attempts to send error details to a user.
    Friend Sub DoShowDialog_AspNet()
        ' Writes only a fixed text into the current response; none of the report details are sent.
        System.Web.HttpContext.Current.Response.Write("ERROR!")
    End Sub

    '/ [DoShowDialog_WindowsForms] attempts to send error details to a user.
    Friend Sub DoShowDialog_WindowsForms()
        ' Builds a plain-text version of the technical and system details for the dialog's
        ' expandable text box.
        Dim sbTechInfo As New System.Text.StringBuilder
        Dim errDialog As New ErrorDialog

        With sbTechInfo
            .Append("# " & My.Resources.Messages.TechInfo.ToUpper)
            .Append(Environment.NewLine & "------------------------------------------------------------" & Environment.NewLine)
            .Append(My.Resources.Messages.Type & ": " & _Exception.BaseException.GetType.FullName & Environment.NewLine)
            .Append(My.Resources.Messages.Source & ": " & _Exception.BaseException.Source & Environment.NewLine)
            .Append(My.Resources.Messages.Method & ": " & _Exception.BaseException.TargetSite?.Name & Environment.NewLine)
            .Append(My.Resources.Messages.Message & ": " & _Exception.BaseException.Message & Environment.NewLine & Environment.NewLine)
            .Append(My.Resources.Messages.Details & ": " & Environment.NewLine & _Exception.BaseException.StackTrace & Environment.NewLine)
            .Append(Environment.NewLine)

            .Append("# " & My.Resources.Messages.SystemInfo.ToUpper)
            .Append(Environment.NewLine & "------------------------------------------------------------" & Environment.NewLine)
            .Append(My.Resources.Messages.DateTime & ": " & _Exception.SystemDateTime & Environment.NewLine)
            .Append(My.Resources.Messages.Name & ": " & _Exception.SystemName & Environment.NewLine)
            .Append("OS: " & _Exception.SystemOS & Environment.NewLine)
            .Append("RAM: " & _Exception.SystemRAM & Environment.NewLine)
            .Append(".NET: " & _Exception.SystemDotNetVersion & Environment.NewLine)
            .Append("IP: " & _Exception.UserIP & Environment.NewLine)
        End With

        With errDialog
            .LblTopMessage.Text = My.Resources.Messages.ErrorTerm & ": " & _Exception.BaseException.Message
            .LblDescription.Text = _Exception.CustomMessage
            .TxtMoreInfo.Text = sbTechInfo.ToString
            ' Removes the selection so the text box opens with its caret at the start and no text
            ' highlighted.
            .TxtMoreInfo.Select(0, 0)
            .Text = My.Resources.Messages.Title & ": " & Config.AppName

            ' For a message under 70 characters, the label moves down 7 pixels and shrinks by 7.
            ' Its bottom edge stays fixed, so a short message sits lower in the space.
            If _Exception.BaseException.Message.Length < 70 Then
                .LblTopMessage.Height -= 7
                .LblTopMessage.Top += 7
            End If
        End With

        ' Pending window messages are processed and the cursor is reset first, so the modal dialog
        ' does not appear with a busy cursor.
        Application.DoEvents()
        Cursor.Current = Cursors.Default

        Dim result As DialogResult = errDialog.ShowDialog
        If errDialog.IsDisposed = False Then
            errDialog.Dispose()
        End If

        ' An Abort result exits the application; any other result returns control to the code that
        ' called Log.
        If result = DialogResult.Abort Then
            Application.Exit()
        End If
    End Sub

End Class
