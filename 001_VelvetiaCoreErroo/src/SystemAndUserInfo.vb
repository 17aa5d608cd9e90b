''' <summary>
''' Builds display strings describing the machine (free and total RAM, OS name) and the current user
''' (IP address, UI language). Every lookup sits in a Try/Catch that returns the localized Undefined
''' message instead of throwing. UserInfo picks its IP source from the application type.
''' </summary>
Friend Class SystemInfo

    Friend Shared Function GetRAM() As String

        Dim computer As New Microsoft.VisualBasic.Devices.Computer

        Dim result As String

        Dim available As Integer
        Dim total As Integer


        Try

            ' Bytes are divided by 1024^2 in floating point, then rounded to whole megabytes, so
            ' 8589934592 bytes becomes 8192.
            available = Convert.ToInt32(Convert.ToInt64(computer.Info.AvailablePhysicalMemory) / (1024 ^ 2))
            total = Convert.ToInt32(Convert.ToInt64(computer.Info.TotalPhysicalMemory) / (1024 ^ 2))
            result = available & " " & My.Resources.Messages.Free & " / " & total & " " & My.Resources.Messages.Total & " MB"

        Catch
            result = My.Resources.Messages.Undefined
        End Try

        Return result
    End Function


    Friend Shared Function GetOS() As String

        Dim result As String

        Try
            Dim computer As New Microsoft.VisualBasic.Devices.Computer
            result = computer.Info.OSFullName
        Catch
            result = My.Resources.Messages.Undefined
        End Try

        Return result
    End Function


End Class

Friend Class UserInfo

    Friend Shared Function GetUserIP() As String
        ' Only ASP.NET apps read the request address; every other app type uses the local host's
        ' DNS entry.
        Select Case Core.Utils.AssemblyUtil.GetAppType
            Case Utils.AppTypeEnum.AspNetApp
                Return GetUserIP_AspNet()
            Case Else
                Return GetUserIP_WindowsForms()
        End Select
    End Function


    Friend Shared Function GetUserIP_AspNet() As String
        Dim ip As String

        Try
            ' Outside a request HttpContext.Current is Nothing, so the resulting exception yields
            ' Undefined.
            ip = Web.HttpContext.Current.Request.UserHostAddress
        Catch
            ip = My.Resources.Messages.Undefined
        End Try

        Return ip
    End Function


    Friend Shared Function GetUserIP_WindowsForms() As String
        Dim ip As String

        Try
            Dim addressList() As System.Net.IPAddress
            Dim i As Integer
            Dim hostEntry As System.Net.IPHostEntry
            ip = String.Empty
            hostEntry = System.Net.Dns.GetHostEntry(System.Net.Dns.GetHostName())
            addressList = hostEntry.AddressList
            ' Each non-loopback match overwrites ip, so the last one in the list wins, whether
            ' IPv4 or IPv6.
            For i = 0 To addressList.Length - 1
                If Not System.Net.IPAddress.IsLoopback(addressList(i)) Then
                    ip = addressList(i).ToString()
                End If
            Next
            ' If every address is loopback, the first one is used; an empty list throws here and
            ' yields Undefined.
            If ip.Length < 1 Then
                ip = addressList(0).ToString()
            End If
        Catch
            ip = My.Resources.Messages.Undefined
        End Try

        Return ip
    End Function


    Friend Shared Function GetUserLanguage() As String

        Dim language As String

        Try
            ' Culture names look like "en-US"; the invariant culture gives an empty string, not
            ' Undefined.
            language = System.Threading.Thread.CurrentThread.CurrentUICulture.Name
        Catch
            Try
                language = System.Threading.Thread.CurrentThread.CurrentCulture.Name
            Catch
                language = My.Resources.Messages.Undefined
            End Try
        End Try

        Return language
    End Function

End Class
