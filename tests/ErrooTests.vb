Imports System.IO
Imports System.Web
Imports System.Web.Hosting
Imports System.Windows.Forms
Imports Velvetia.Core.Erroo
Imports Xunit

' Config, ErrooSettings and ErrorHandler.Count are shared, so the tests run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Class ErrooTests

    ''' <summary>
    ''' Every test starts with the event log, file log and dialog turned off, so each test turns on
    ''' only the output it checks.
    ''' </summary>
    Public Sub New()
        Config.DoEventLog = False
        Config.DoFileLog = False
        Config.DoShowDialog = False
    End Sub

    ' Callers report exceptions that were thrown; one that never was has no TargetSite.
    Private Shared Function Thrown(ByVal ex As Exception) As Exception
        ' Throw ex inside this Try gives the passed instance a stack trace from this frame, and
        ' the caught object is that same instance.
        Try
            Throw ex
        Catch caught As Exception
            Return caught
        End Try
    End Function

    Private Shared Function NewFolder() As String
        ' The folder is named by a new GUID under the temp path, so Assert.Single and Assert.Empty
        ' on its files see only what the test wrote.
        Return Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Guid.NewGuid.ToString)).FullName
    End Function

    <Fact>
    Public Sub HandleReturnsTheReportOfTheExceptionChain()
        Config.AppName = "ReportApp"
        Config.AppUrl = "http://localhost/report"
        Config.EmailTo = "help@localhost"
        ' Count is shared and earlier tests may have raised it, so only the increase of one is
        ' checked.
        Dim before As Integer = ErrorHandler.Count
        ' The outer exception holds a thrown ArgumentException as InnerException, so the report
        ' must show both messages.
        Dim ex As Exception = Thrown(New InvalidOperationException("outer fault", Thrown(New ArgumentException("inner fault"))))

        ' The message holds markup and three placeholders; the assertions expect the markup
        ' HTML-encoded and each placeholder replaced by the Config value set above.
        Dim html As String = ErrorHandler.Handle(ex, "<i>Sorry</i> [[APPNAME]] [[APPURL]] [[EMAIL]]", True)

        Assert.Equal(before + 1, ErrorHandler.Count)
        Assert.Contains("Error: ReportApp</h3>", html)
        Assert.Contains("<h4>&lt;i&gt;Sorry&lt;/i&gt; ReportApp http://localhost/report help@localhost</h4>", html)
        ' The outer message must come after position 0 and before the "Inner exception" heading,
        ' and the inner message at or after it, which fixes the order of the chain.
        Assert.InRange(html.IndexOf("outer fault"), 1, html.IndexOf("Inner exception"))
        Assert.InRange(html.IndexOf("inner fault"), html.IndexOf("Inner exception"), html.Length)
        Assert.Contains("System.ArgumentException", html)
        For Each section As String In {"Assembly", "System information", "User information"}
            Assert.Contains("<b> " & section & " </b>", html)
        Next
        ' No HttpContext is current here, so no query string section is expected, unlike the
        ' ASP.NET test below.
        Assert.DoesNotContain("Request.QueryString", html)

        ' With an empty message the default notice is expected in its place.
        Assert.Contains("<h4>An unexpected error has occurred.", ErrorHandler.Handle(ex, "", True))
        ' One that was never thrown has no TargetSite and no StackTrace.
        Assert.Contains("never thrown", ErrorHandler.Handle(New InvalidOperationException("never thrown"), "", True))
    End Sub

    <Fact>
    Public Sub InvalidEmailRaisesAnErrooExceptionThatIsNotCounted()
        Config.EmailTo = "someone@localhost"
        ' An invalid address throws, and EmailTo keeps the last valid value, as the assertion
        ' after the second attempt checks.
        Dim errooException As Exception = Assert.ThrowsAny(Of ApplicationException)(Sub() Config.EmailTo = "@localhost")
        Assert.ThrowsAny(Of ApplicationException)(Sub() Config.EmailTo = "nobody")
        Assert.Equal("someone@localhost", Config.EmailTo)
        Assert.Equal("The e-mail address is not valid.", errooException.Message)

        Dim before As Integer = ErrorHandler.Count
        ' For this exception Handle is expected to return only the type name and to leave Count
        ' unchanged.
        Assert.Equal("ErrooException", ErrorHandler.Handle(errooException, "", True))
        Assert.Equal(before, ErrorHandler.Count)
    End Sub

    <Fact>
    Public Sub FileLogWritesTheReportUnderLogPath()
        Dim folder As String = NewFolder()
        Config.LogPath = folder
        Config.DoFileLog = True

        Dim html As String = ErrorHandler.Handle(Thrown(New IOException("disk full")), "Saving failed")

        ' Setting LogPath is expected to add a trailing slash to the folder.
        Assert.Equal(folder & "/", Config.LogPath)
        Dim file As String = Assert.Single(Directory.GetFiles(folder))
        ' The expected name is "Ex." followed by the date, the time with milliseconds and a
        ' further three-digit group, ending in ".htm".
        Assert.Matches("^Ex\.\d{4}-\d\d-\d\d\.\d\d-\d\d-\d\d\.\d{3}\.\d{3}\.htm$", Path.GetFileName(file))
        ' The file must hold exactly the HTML that Handle returned.
        Assert.Equal(html, System.IO.File.ReadAllText(file))
    End Sub

    <Fact>
    Public Sub EventLogGetsAnEntryUnderTheAppName()
        ' The GUID in the marker picks out this run's entries among older ones in the shared
        ' Application log.
        Dim marker As String = "event " & Guid.NewGuid.ToString
        Config.AppName = "VelvetiaCoreTests"
        Config.DoEventLog = True

        ErrorHandler.Handle(Thrown(New InvalidOperationException(marker)), "")
        ErrorHandler.Handle(New InvalidOperationException("never thrown " & marker), "")

        Dim entries = New EventLog("Application").Entries.Cast(Of EventLogEntry)()
        Assert.Contains(entries, Function(e) e.Source = "VelvetiaCoreTests" AndAlso
                                             e.EntryType = EventLogEntryType.Error AndAlso
                                             e.Message.Contains("Message: " & marker))
        ' This check has no source or type filter, so only the message text ties the entry to this
        ' run.
        Assert.Contains(entries, Function(e) e.Message.Contains("Message: never thrown " & marker))
    End Sub

    <Fact>
    Public Sub DialogShowsTheErrorAndContinueReturnsToTheCaller()
        Dim texts As String() = Nothing
        Config.DoShowDialog = True
        ' Handle does not return while the dialog is open, so a Windows Forms timer, whose Tick
        ' runs on the dialog's message loop, reads the texts and clicks Continue.
        Using timer As New System.Windows.Forms.Timer With {.Interval = 100}
            AddHandler timer.Tick,
                Sub()
                    Dim dialog As ErrorDialog = Application.OpenForms.OfType(Of ErrorDialog)().FirstOrDefault()
                    ' Ticks before the dialog is visible are skipped, and Stop keeps later ticks
                    ' from acting on the same dialog twice.
                    If dialog Is Nothing OrElse Not dialog.Visible Then Return
                    timer.Stop()
                    ' Find with True also searches nested containers, so the controls need not be
                    ' direct children of the dialog.
                    texts = {dialog.Controls.Find("LblTopMessage", True)(0).Text,
                             dialog.Controls.Find("LblDescription", True)(0).Text,
                             dialog.Controls.Find("TxtMoreInfo", True)(0).Text}
                    CType(dialog.Controls("ButContinue"), Button).PerformClick()
                End Sub
            timer.Start()
            ' The first round reports an exception that was never thrown; only its top line is
            ' checked before the timer restarts and the second round overwrites texts.
            ErrorHandler.Handle(New InvalidOperationException("never thrown"), "")
            Assert.Equal("Error: never thrown", texts(0))
            timer.Start()
            ErrorHandler.Handle(Thrown(New InvalidOperationException("printer offline")), "Printing failed")
        End Using

        Assert.NotNull(texts)
        Assert.Equal("Error: printer offline", texts(0))
        Assert.Equal("Printing failed", texts(1))
        Assert.StartsWith("# TECHNICAL INFORMATION", texts(2))
        Assert.Contains("Type: System.InvalidOperationException", texts(2))
        ' After Continue, no ErrorDialog may stay open.
        Assert.Empty(Application.OpenForms.OfType(Of ErrorDialog)())
    End Sub

    <Fact>
    Public Sub ThreadExceptionIsHandledAndNeverThrows()
        Dim before As Integer = ErrorHandler.Count
        ' The handler is attached only for this test and removed in Finally, so later tests that
        ' raise ThreadException do not reach it.
        AddHandler Application.ThreadException, AddressOf ErrorHandler.OnThreadException
        Try
            ' Application.OnThreadException raises the event synchronously, so Count can be
            ' checked right after it.
            Application.OnThreadException(Thrown(New InvalidOperationException("ui fault")))
            Assert.Equal(before + 1, ErrorHandler.Count)
            ' A report that fails, here of no exception at all, is swallowed.
            Application.OnThreadException(Nothing)
        Finally
            RemoveHandler Application.ThreadException, AddressOf ErrorHandler.OnThreadException
        End Try
    End Sub

    <Fact>
    Public Sub ErroOLogFollowsTheSettingsAndTheTypeFlags()
        Dim folder As String = NewFolder()
        ' Start copies these settings into Config, as the next two assertions check, with the
        ' trailing slash added to LogPath.
        ErrooSettings.CustomLogPath = folder
        ErrooSettings.CustomAppName = "SettingsApp"
        ErroO.Start()
        Assert.Equal(folder & "/", Config.LogPath)
        Assert.Equal("SettingsApp", Config.AppName)

        ' With DoLogFile False nothing may be written to the folder.
        ErroO.Log(Thrown(New InvalidOperationException("logged")), "msg", New ErroO.Type With {.DoLogFile = False})
        Assert.Empty(Directory.GetFiles(folder))
        ' DoShowDialog False keeps this logged call from opening a dialog while the file is
        ' written.
        ErroO.Log(Thrown(New InvalidOperationException("logged")), "msg", New ErroO.Type With {.DoLogFile = True, .DoShowDialog = False})
        Assert.Contains("Error: SettingsApp", System.IO.File.ReadAllText(Assert.Single(Directory.GetFiles(folder))))
    End Sub

    <Fact>
    Public Sub LoadFromXmlReadsEachKeyOfTheConfiguration()
        ' Clearing AppUrl first shows that LoadFromXml itself sets the value checked below.
        Config.AppUrl = String.Empty

        Config.LoadFromXml()

        ' Encoding is compared by code page rather than by instance.
        Assert.Equal(1200, Config.Encoding.CodePage)
        Assert.Equal("ConfiguredApp", Config.AppName)
        Assert.Equal("http://localhost/app", Config.AppUrl)
        Assert.Equal("admin@localhost", Config.EmailTo)
        ' The configured relative path is expected to be joined to the executable's folder and to
        ' end in a slash.
        Assert.Equal(Path.GetDirectoryName(Application.ExecutablePath) & "/Configured/Logs/", Config.LogPath)
        Assert.True(Config.DoEventLog)
        Assert.True(Config.DoFileLog)
        Assert.False(Config.DoShowDialog)
        Assert.Equal({"secret", "token"}, Config.ExcludedCollectionKeywords)
    End Sub

    Private Class BrowserRequest
        Inherits SimpleWorkerRequest

        Public Sub New(ByVal output As TextWriter)
            ' The query string holds an ordinary key and one whose lower-cased name contains an
            ' excluded keyword.
            MyBase.New("/", AppDomain.CurrentDomain.BaseDirectory, "order.aspx", "id=7&UserPassword=hunter2", output)
        End Sub

        Public Overrides Function GetKnownRequestHeader(ByVal index As Integer) As String
            ' Only the User-Agent header is supplied; every other known header comes from
            ' SimpleWorkerRequest.
            If index = HeaderUserAgent Then Return "TestBrowser/1.0"
            Return MyBase.GetKnownRequestHeader(index)
        End Function
    End Class

    <Fact>
    Public Sub AspNetReportHoldsTheRequestAndTheResponseGetsTheNotice()
        Dim output As New StringWriter
        ' "password" matches the key UserPassword once it is lower-cased, so that value must be
        ' hidden in the report.
        Config.ExcludedCollectionKeywords = {"secret", "password"}
        Config.DoShowDialog = True
        ' With HttpContext.Current set, GetAppType returns AspNetApp, so the ASP.NET paths are
        ' taken.
        HttpContext.Current = New HttpContext(New BrowserRequest(output))
        Try
            Dim html As String = ErrorHandler.Handle(Thrown(New InvalidOperationException("page fault")), "")
            ' Flush writes the response produced during Handle into the StringWriter, where the
            ' notice is checked.
            HttpContext.Current.Response.Flush()

            Assert.Contains("<td>TestBrowser/1.0</td>", html)
            Assert.Contains("<td>/order.aspx</td>", html)
            Assert.Contains("<b> Request.QueryString </b>", html)
            Assert.Contains("<td>id</td><td>7</td>", html)
            Assert.Contains("<td>UserPassword</td><td>[[HIDDEN]]</td>", html)
            Assert.DoesNotContain("hunter2", html)
            Assert.Contains("ERROR!", output.ToString)

            ' A request with no User-Agent, as from a script.
            HttpContext.Current = New HttpContext(New SimpleWorkerRequest("/", AppDomain.CurrentDomain.BaseDirectory, "script.aspx", "", output))
            Assert.Contains("<td>/script.aspx</td>", ErrorHandler.Handle(Thrown(New InvalidOperationException("no agent")), "", True))
        Finally
            ' Clearing the context in Finally keeps later tests on the Windows Forms path even
            ' when an assertion fails.
            HttpContext.Current = Nothing
        End Try

        ' A web host runs the app in an AppDomain with no entry assembly: the report names the app's.
        Dim host As AppDomain = AppDomain.CreateDomain("host", Nothing, AppDomain.CurrentDomain.SetupInformation)
        ' The host domain reuses this domain's setup; DoCallBack runs ReportInHost there, and the
        ' HTML comes back through SetData and GetData before the domain is unloaded.
        host.DoCallBack(AddressOf ReportInHost)
        Dim hostHtml As String = CStr(host.GetData("html"))
        AppDomain.Unload(host)
        Assert.Contains("/Tests.dll</td>", hostHtml)
    End Sub

    Private Shared Sub ReportInHost()
        ' This runs inside the host domain, and its result returns only as the string stored under
        ' "html".
        AppDomain.CurrentDomain.SetData("html", ErrorHandler.Handle(Thrown(New InvalidOperationException("hosted")), "", True))
    End Sub

End Class
