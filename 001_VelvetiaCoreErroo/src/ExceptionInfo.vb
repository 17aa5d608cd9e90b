' Collects facts about one exception and its surroundings into a serializable record, then renders
' them as an HTML report. The constructor fills the fields in a fixed order: an ID, then assembly,
' system and user details, and finally the HTML, which reads every field set before it. GetHTML
' walks the inner exception chain and builds titled tables through the ParseCollection overloads.
' Those overloads turn cookies and session state into a NameValueCollection and mask values whose
' keys contain a configured keyword. ReplaceOutput then puts Config values in place of the
' placeholders, and Handler reads ID and HTML to name and fill the log file.
Imports System.Reflection
Imports System.IO
Imports System.Text
Imports System.Web
Imports Velvetia.Core
Imports Velvetia.Core.Utils

<Serializable()> _
Public Class ExceptionInfo

    ''' <summary>
    ''' Kept Friend, not Public, so XmlSerializer, which handles only public members, leaves the
    ''' live exception out of the serialized record. Handler still reads it directly for the event
    ''' log and the dialog.
    ''' </summary>
    Friend BaseException As Exception = Nothing

    ''' <summary>
    ''' Filled by GetID. Handler uses it as the log file name, so it must contain only characters
    ''' valid in a file name.
    ''' </summary>
    Public ID As String = String.Empty

    Public AssemblyPath As String = String.Empty
    Public AssemblyDate As String = String.Empty
    Public AssemblyVersion As String = String.Empty

    Public SystemDotNetVersion As String = String.Empty
    Public SystemDateTime As String = String.Empty
    Public SystemName As String = String.Empty
    Public SystemRAM As String = String.Empty
    Public SystemOS As String = String.Empty

    Public UserIP As String = String.Empty
    Public UserLanguage As String = String.Empty

    Public CustomMessage As String = String.Empty

    Public HTML As String = String.Empty

    Public Sub New()
        'This is needed for XML Serialization.
    End Sub

    ''' <summary>
    ''' Order matters here. CustomMessage and BaseException must be set before GetHTML runs, and
    ''' GetHTML must run last because it copies the assembly, system and user fields into its
    ''' tables. A Nothing ex fails once GetHTML reads its InnerException.
    ''' </summary>
    Public Sub New(ByVal ex As Exception, ByVal strCustomMessage As String)
        CustomMessage = strCustomMessage
        BaseException = ex
        GetID()
        GetAssemblyInfo()
        GetSystemInfo()
        GetUserInfo()
        GetHTML()
    End Sub

    '/ [GetID] sets a unique ID for this exception.
    Private Sub GetID()
        ' Builds Ex, then the date, the time, the milliseconds and a random number, all joined by
        ' dots. For example, a millisecond value of 7 becomes 007, and a random draw of 42 becomes
        ' 042.
        Dim s As String = "Ex"
        s &= "." & DateTime.Now.ToString("yyyy-MM-dd")
        s &= "." & DateTime.Now.ToString("HH-mm-ss")
        s &= "." & DateTime.Now.Millisecond.ToString("000")
        ' Next(0, 100) returns 0 to 99, and the 000 format pads the result to three digits, so 5
        ' becomes 005.
        s &= "." & New Random().Next(0, 100).ToString("000")

        Me.ID = s
    End Sub

    '/ [GetAssemblyInfo] attempts to collect data about the
    '/ assembly where the exception occurred.
    Private Sub GetAssemblyInfo()
        Dim asmEntry As Assembly

        ' GetEntryAssembly returns Nothing when there is no managed entry point, as under
        ' ASP.NET; the assembly of the first caller outside this library is then used.
        asmEntry = Assembly.GetEntryAssembly
        ' Frames with no method or declaring type yield Nothing and are filtered out. If every
        ' frame belongs to this library, FirstOrDefault leaves asmEntry as Nothing.
        If asmEntry Is Nothing Then asmEntry = (From frame In New Diagnostics.StackTrace().GetFrames _
                                                Select asm = frame.GetMethod?.DeclaringType?.Assembly _
                                                Where asm IsNot Nothing AndAlso asm IsNot GetType(ExceptionInfo).Assembly).FirstOrDefault


        ' With no assembly found, all three assembly fields stay as empty strings. Each read has
        ' its own Try, so a failure marks only that one field as Undefined and the others are
        ' still filled.
        If Not asmEntry Is Nothing Then
            Try
                AssemblyPath = asmEntry.Location.ToString
            Catch
                AssemblyPath = My.Resources.Messages.Undefined
            End Try

            Try
                AssemblyVersion = asmEntry.GetName.Version.ToString
            Catch
                AssemblyVersion = My.Resources.Messages.Undefined
            End Try

            Try
                ' The file's last write time stands in for the assembly's date and is formatted
                ' with the current culture's default pattern.
                AssemblyDate = File.GetLastWriteTime(asmEntry.Location).ToString
            Catch
                AssemblyDate = My.Resources.Messages.Undefined
            End Try
        End If
    End Sub

    '/ [GetSystemInfo] attempts to collect data about the
    '/ system and environment where the exception occurred.
    Private Sub GetSystemInfo()
        ' Reads the clock separately from GetID, so this time can differ slightly from the time
        ' embedded in ID.
        SystemDateTime = DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss")
        SystemDotNetVersion = Environment.Version.ToString
        SystemName = Environment.MachineName
        SystemOS = SystemInfo.GetOS
        SystemRAM = SystemInfo.GetRAM
    End Sub

    '/ [GetUserInfo] attempts to collect data about the
    '/ user and browser where the exception occurred.
    Private Sub GetUserInfo()
        UserIP = UserInfo.GetUserIP
        UserLanguage = UserInfo.GetUserLanguage
    End Sub

    '/ [GetHTML] attempts to write an exception report in HTML format.
    Friend Sub GetHTML()
        ' Overwritten again before the inner exception loop, which uses it to walk the chain.
        Dim iex As Exception = BaseException.InnerException
        Dim sbHTML As New StringBuilder
        Dim col As New Collections.Specialized.NameValueCollection
        Dim ctx As HttpContext
        Dim strURL As String = String.Empty
        Dim strReferrer As String = String.Empty

        ' URL and referrer are captured only when an HttpContext exists; otherwise both stay
        ' empty. They appear only in the Request section, which ASP.NET apps alone render.
        ctx = HttpContext.Current
        If Not ctx Is Nothing Then
            ' Falls back to the Undefined message whenever DataUtil.HasValue rejects the path, and
            ' does the same for the referrer below.
            If DataUtil.HasValue(ctx.Request.Url.AbsolutePath) Then
                strURL = HttpContext.Current.Request.Url.AbsolutePath.ToString
            Else
                strURL = My.Resources.Messages.Undefined
            End If

            If DataUtil.HasValue(ctx.Request.UrlReferrer) Then
                strReferrer = HttpContext.Current.Request.UrlReferrer.ToString
            Else
                strReferrer = My.Resources.Messages.Undefined
            End If
        End If

        ' The errorinfo and stack classes defined here are the ones GetExceptionDetailsHtml uses
        ' for each exception box.
        With sbHTML
            .Append("<html><style type='text/css'>")
            .Append(" body {font:11px Verdana; color:#000000} ")
            .Append(" td {font:11px Verdana; color:#000000} ")
            .Append(" h3 {font-family:Verdana; color:#FF0000; padding-bottom:3px; margin-bottom:3px; margin-left: -1px} ")
            .Append(" .errorinfo {border:1px solid #DDDDDD; padding:2px; margin-top:10px; width:99%} ")
            .Append(" .stack {background:#FFFFCC; font:12px 'Lucida Console'; padding:6px; margin-top:2px} ")
            .Append(" .copyright {font:bold 11px Verdana; color:#113355; padding:4px; border:1px solid #AAAAAA; background-color:#FAFAFA; } ")
            .Append("</style><body>")
            .Append("<h3>" & My.Resources.Messages.ErrorTerm & ": ")
            .Append(Config.AppName)
            .Append("</h3><hr align='left' width='99%' size='1' color='#AAAAAA' noshadow>")
            .Append("<br />")
            ' The custom message is HTML-encoded, so any markup in it shows as text. It is left
            ' out entirely when it is Nothing or empty.
            If Not String.IsNullOrEmpty(CustomMessage) Then
                .Append("<p><h4>" & HttpUtility.HtmlEncode(CustomMessage) & "</h4></p>")
            End If
            ' The outer exception is rendered first. Each inner exception follows in chain order,
            ' each in its own box labelled as inner, until InnerException returns Nothing.
            .Append(GetExceptionDetailsHtml(BaseException, False))
            iex = BaseException.InnerException
            Do While Not iex Is Nothing
                .Append(GetExceptionDetailsHtml(iex, True))
                iex = iex.InnerException
            Loop
            col.Add(My.Resources.Messages.Path, AssemblyPath)
            col.Add(My.Resources.Messages.Version, AssemblyVersion)
            col.Add(My.Resources.Messages.DateModified, AssemblyDate)

            ' In VB the Replace call binds to the last literal only, before the strings are
            ' concatenated. That works because @TITLE sits in that literal; moving the token into
            ' an earlier literal would leave it unreplaced.
            .Append("<table border='0' width='99%' cellpadding='3' cellspacing='1'>" & _
                    "<tr><td colspan='2' style='font-size:13px;color:#FFFFFF;background-color:#333333'>" & _
                    "<b> @TITLE </b></td></tr></table>".Replace("@TITLE", "Assembly"))

            ' Values are masked by keyword and HTML-encoded inside ParseCollection. The collection
            ' is then cleared so the same instance can be reused for the next section.
            .Append(ParseCollection(col))
            .Append("<br /><br />")
            col.Clear()

            col.Add(My.Resources.Messages.Name, SystemName)
            col.Add("OS", SystemOS)
            col.Add("Framework", SystemDotNetVersion)
            col.Add("RAM", SystemRAM)
            col.Add(My.Resources.Messages.DateTime, SystemDateTime)

            .Append("<table border='0' width='99%' cellpadding='3' cellspacing='1'>" & _
                    "<tr><td colspan='2' style='font-size:13px;color:#FFFFFF;background-color:#333333'>" & _
                    "<b> @TITLE </b></td></tr></table>".Replace("@TITLE", My.Resources.Messages.SystemInfo))

            .Append(ParseCollection(col))
            .Append("<br /><br />")
            col.Clear()

            col.Add("IP", UserIP)
            col.Add(My.Resources.Messages.Language, UserLanguage)
            ' The user agent row is added only for ASP.NET applications, after the IP and language
            ' rows.
            If AssemblyUtil.GetAppType = AppTypeEnum.AspNetApp Then
                If ctx.Request IsNot Nothing Then
                    col.Add("User Agent", HttpContext.Current.Request.UserAgent)
                End If
            End If

            .Append("<table border='0' width='99%' cellpadding='3' cellspacing='1'>" & _
                    "<tr><td colspan='2' style='font-size:13px;color:#FFFFFF;background-color:#333333'>" & _
                    "<b> @TITLE </b></td></tr></table>".Replace("@TITLE", My.Resources.Messages.UserInfo))

            .Append(ParseCollection(col))
            .Append("<br /><br />")
            col.Clear()

            ' Request, QueryString, Form, Cookies and Session sections are rendered only for
            ' ASP.NET applications.
            If AssemblyUtil.GetAppType = AppTypeEnum.AspNetApp Then

                If ctx.Request IsNot Nothing Then

                    col.Add("URL", strURL)
                    col.Add(My.Resources.Messages.UrlReferrer, strReferrer)

                    .Append("<table border='0' width='99%' cellpadding='3' cellspacing='1'>" & _
                            "<tr><td colspan='2' style='font-size:13px;color:#FFFFFF;background-color:#333333'>" & _
                            "<b> @TITLE </b></td></tr></table>".Replace("@TITLE", "Request"))

                    .Append(ParseCollection(col))
                    .Append("<br /><br />")
                    col.Clear()

                    .Append("<table border='0' width='99%' cellpadding='3' cellspacing='1'>" & _
                            "<tr><td colspan='2' style='font-size:13px;color:#FFFFFF;background-color:#333333'>" & _
                            "<b> @TITLE </b></td></tr></table>".Replace("@TITLE", "Request.QueryString"))

                    ' QueryString is always rendered, showing the empty-collection row when it has
                    ' no entries. Form and Cookies are added only when they have at least one
                    ' entry.
                    .Append(ParseCollection(HttpContext.Current.Request.QueryString))
                    .Append("<br /><br />")

                    If HttpContext.Current.Request.Form.Count > 0 Then
                        .Append("<table border='0' width='99%' cellpadding='3' cellspacing='1'>" & _
                                "<tr><td colspan='2' style='font-size:13px;color:#FFFFFF;background-color:#333333'>" & _
                                "<b> @TITLE </b></td></tr></table>".Replace("@TITLE", "Request.Form"))

                        .Append(ParseCollection(HttpContext.Current.Request.Form))
                        .Append("<br /><br />")
                    End If

                    If HttpContext.Current.Request.Cookies.Count > 0 Then
                        .Append("<table border='0' width='99%' cellpadding='3' cellspacing='1'>" & _
                                "<tr><td colspan='2' style='font-size:13px;color:#FFFFFF;background-color:#333333'>" & _
                                "<b> @TITLE </b></td></tr></table>".Replace("@TITLE", "Cookies"))

                        .Append(ParseCollection(HttpContext.Current.Request.Cookies))
                        .Append("<br /><br />")
                    End If

                    Try
                        ' Session state is shown only when it exists and is writable. Any failure
                        ' while reading it is swallowed, so the rest of the report is still built.
                        If HttpContext.Current.Session Is Nothing = False AndAlso HttpContext.Current.Session.IsReadOnly = False Then
                            .Append("<table border='0' width='99%' cellpadding='3' cellspacing='1'>" & _
                                    "<tr><td colspan='2' style='font-size:13px;color:#FFFFFF;background-color:#333333'>" & _
                                    "<b> @TITLE </b></td></tr></table>".Replace("@TITLE", "Session"))

                            .Append(ParseCollection(HttpContext.Current.Session))
                            .Append("<br /><br />")
                        End If
                    Catch
                    End Try

                End If
            End If

            .Append("<br />")
            .Append("<b>" & My.Resources.Messages.ErrooReferenceNotice & "</b>")

            ' Placeholder replacement runs once, over the finished report text.
            HTML = ReplaceOutput(.ToString)
        End With
    End Sub

    '/ [GetExceptionDetailsHTML] Parses the Exception data
    '/ and returns a string containing HTML code.
    Private Function GetExceptionDetailsHtml(ByVal ex As Exception, ByVal inner As Boolean) As String
        ' Renders one exception as a bordered box. TargetSite and StackTrace are Nothing for an
        ' exception that was never thrown; the null-conditional operators let both appear blank
        ' instead of failing. Line breaks become <br /> after encoding, so those tags are not
        ' escaped.
        With New StringBuilder
            .Append("<div class='errorinfo'>")
            If inner Then
                .Append("<b>" & My.Resources.Messages.InnerException & "</b><br /><br />")
            End If
            .Append("<b>" & My.Resources.Messages.Type & ":</b> ")
            .Append(HttpUtility.HtmlEncode(ex.GetType.FullName))
            .Append("<br />")
            .Append("<b>" & My.Resources.Messages.Message & ":</b> ")
            .Append(HttpUtility.HtmlEncode(ex.Message))
            .Append("<br />")
            .Append("<b>" & My.Resources.Messages.Source & ":</b> ")
            .Append(HttpUtility.HtmlEncode(ex.Source))
            .Append("<br />")
            .Append("<b>" & My.Resources.Messages.Method & ":</b> ")
            .Append(HttpUtility.HtmlEncode(ex.TargetSite?.Name))
            .Append("<br /><br />")
            .Append("<b>" & My.Resources.Messages.Details & ":</b> ")
            .Append("<div class='stack'>")
            .Append(HttpUtility.HtmlEncode(ex.StackTrace)?.Replace(Environment.NewLine, "<br />"))
            .Append("</div></div><br />")
            Return .ToString
        End With
    End Function

    '/ [ParseCollection] (overload) parses Cookies and
    '/ returns a string containing HTML code.
    Private Function ParseCollection(ByVal objCookieCollection As HttpCookieCollection) As String
        ' Copies each cookie's Value under its name and formats the result through the
        ' NameValueCollection overload. Cookies therefore get the same keyword masking and table
        ' layout as the other sections.
        Dim strKey As String
        Dim strValue As String
        Dim objTempCollection As New Collections.Specialized.NameValueCollection

        For Each strKey In objCookieCollection
            objTempCollection.Add(strKey, objCookieCollection(strKey).Value)
        Next

        strValue = ParseCollection(objTempCollection)
        objTempCollection.Clear()
        Return strValue
    End Function

    '/ [ParseCollection] (overload) parses Session Variables and
    '/ returns a string containing HTML code.
    Private Function ParseCollection(ByVal objSessionCollection As Web.SessionState.HttpSessionState) As String
        ' Each session value is turned into text with ToString. A Nothing value throws here, and
        ' the caller's Try then skips the rest of the Session section.
        Dim strKey As String
        Dim strValue As String
        Dim objTempCollection As New Collections.Specialized.NameValueCollection

        For Each strKey In objSessionCollection
            objTempCollection.Add(strKey, objSessionCollection(strKey).ToString)
        Next

        strValue = ParseCollection(objTempCollection)
        objTempCollection.Clear()
        Return strValue
    End Function

    '/ [ParseCollection] (overload) parses a Name / Value Collection and
    '/ returns an HTML string containing a table with the elements in the collection.
    Private Function ParseCollection(ByVal objCollection As Collections.Specialized.NameValueCollection) As String
        ' Builds a two-column Name and Value table, with one row per entry in index order.
        Dim iMax As Integer
        Dim sbReturnValue As New StringBuilder

        sbReturnValue.Append("<table width='99%' cellspacing='1' cellpadding='3'>")
        Try
            If Not objCollection Is Nothing AndAlso objCollection.Count > 0 Then
                sbReturnValue.Append("<tr align='top' bgcolor='#CACACA'>")
                sbReturnValue.Append("<td>")
                sbReturnValue.Append(My.Resources.Messages.Name)
                sbReturnValue.Append("</td><td>")
                sbReturnValue.Append(My.Resources.Messages.Value)
                sbReturnValue.Append("</td></tr>")
                sbReturnValue.Append(Environment.NewLine)
                ' Count minus one, so an empty collection never reaches the loop; that case is
                ' handled by the Else branch instead.
                iMax = objCollection.Count - 1
                For i As Integer = 0 To iMax
                    Dim hideValue As Boolean = False
                    ' The key is lowercased before the comparison, but Contains is case-sensitive,
                    ' so only lowercase keywords can match. For example, the key UserPassword
                    ' becomes userpassword, which contains password, so its value is hidden. A
                    ' Nothing key never matches.
                    For j As Integer = 0 To Config.ExcludedCollectionKeywords.Length - 1
                        If objCollection.Keys(i)?.ToLower.Contains(Config.ExcludedCollectionKeywords(j)) = True Then
                            hideValue = True
                            Exit For
                        End If
                    Next

                    sbReturnValue.Append("<tr align='top' bgcolor='")
                    ' Rows alternate in colour: index 0 is #FCFCFC, index 1 is #F0F0F0, and so on.
                    If (i Mod 2) = 0 Then
                        sbReturnValue.Append("#FCFCFC")
                    Else
                        sbReturnValue.Append("#F0F0F0")
                    End If

                    sbReturnValue.Append("'><td>")
                    sbReturnValue.Append(HttpUtility.HtmlEncode(objCollection.Keys(i)))
                    sbReturnValue.Append("</td><td>")

                    If hideValue Then
                        ' A masked value shows the localized Hidden word in upper case between
                        ' double brackets. Its key is still shown.
                        sbReturnValue.Append("[[" & My.Resources.Messages.Hidden.ToUpper & "]]")
                    Else
                        sbReturnValue.Append(HttpUtility.HtmlEncode(objCollection(i)))
                    End If

                    sbReturnValue.Append("</td></tr>")
                    sbReturnValue.Append(Environment.NewLine)
                Next
            Else
                ' A Nothing collection and an empty collection both produce a single row reporting
                ' an empty collection.
                sbReturnValue.Append("<tr align='top' bgcolor='FCFCFC'>" & _
                        "<td>" & My.Resources.Messages.EmptyCollection & "...</td></tr>")
            End If
        Catch ex As Exception
            ' On any failure the exception's text is returned in place of the whole table,
            ' including the opening tag already built.
            Return ex.ToString
        End Try
        sbReturnValue.Append("</table>")
        Return sbReturnValue.ToString
    End Function

    '/ [ReplaceOutput] replaces custom values like [[APPNAME]].
    Private Function ReplaceOutput(ByVal strOutput As String) As String
        ' Nothing or empty input returns String.Empty. The replacements apply to the whole report,
        ' including collected values that contain these tokens, because brackets pass through HTML
        ' encoding unchanged.
        If Not strOutput Is Nothing AndAlso strOutput.Length > 0 Then
            Dim strReturn As String = strOutput
            strReturn = strReturn.Replace("[[APPNAME]]", Config.AppName)
            strReturn = strReturn.Replace("[[APPURL]]", Config.AppUrl)
            strReturn = strReturn.Replace("[[EMAIL]]", Config.EmailTo)
            Return strReturn
        Else
            Return String.Empty
        End If
    End Function

End Class
