Friend Class SystemInfo

    Friend Shared Function GetRAM() As String

        Dim XComputer As New Microsoft.VisualBasic.Devices.Computer

        Dim XResult As String

        Dim XAvailable As Integer
        Dim XTotal As Integer


        Try

            ' Bytes are divided by 1024^2 to give MB, then rounded to an Integer. For example,
            ' 8,589,934,592 bytes gives 8192 MB.
            XAvailable = Convert.ToInt32(Convert.ToInt64(XComputer.Info.AvailablePhysicalMemory) / (1024 ^ 2))
            XTotal = Convert.ToInt32(Convert.ToInt64(XComputer.Info.TotalPhysicalMemory) / (1024 ^ 2))
            XResult = XAvailable & " " & My.Resources.Messages.Free & " / " & XTotal & " " & My.Resources.Messages.Total & " MB"

        Catch
            XResult = My.Resources.Messages.Undefined
        End Try

        Return XResult
    End Function


    Friend Shared Function GetOS() As String

        Dim XResult As String

        Try
            Dim computer As New Microsoft.VisualBasic.Devices.Computer
            XResult = computer.Info.OSFullName
        Catch
            XResult = My.Resources.Messages.Undefined
        End Try

        Return XResult
    End Function


End Class

Friend Class UserInfo

    Friend Shared Function GetUserIP() As String
        Select Case Core.Utils.AssemblyUtil.GetAppType
            Case Utils.AppTypeEnum.AspNetApp
                Return GetUserIP_AspNet()
            Case Else
                Return GetUserIP_WindowsForms()
        End Select
    End Function


    Friend Shared Function GetUserIP_AspNet() As String
        Dim XIP As String

        Try
            ' HttpContext.Current is Nothing outside a request, and the resulting exception
            ' falls through to the undefined text.
            XIP = Web.HttpContext.Current.Request.UserHostAddress
        Catch
            XIP = My.Resources.Messages.Undefined
        End Try

        Return XIP
    End Function


    Friend Shared Function GetUserIP_WindowsForms() As String
        Dim XIP As String

        Try
            Dim XIPAddressList() As System.Net.IPAddress
            Dim XX As Integer
            Dim XHostEntry As System.Net.IPHostEntry
            XIP = String.Empty
            XHostEntry = System.Net.Dns.GetHostEntry(System.Net.Dns.GetHostName())
            XIPAddressList = XHostEntry.AddressList
            ' Each non-loopback address overwrites the previous one, so the last one in the
            ' list is returned, not the first.
            For XX = 0 To XIPAddressList.Length - 1
                If Not System.Net.IPAddress.IsLoopback(XIPAddressList(XX)) Then
                    XIP = XIPAddressList(XX).ToString()
                End If
            Next
            ' If every address is loopback, the first entry is used. If the list is empty,
            ' indexing throws and the catch returns the undefined text.
            If XIP.Length < 1 Then
                XIP = XIPAddressList(0).ToString()
            End If
        Catch
            XIP = My.Resources.Messages.Undefined
        End Try

        Return XIP
    End Function


    Friend Shared Function GetUserLanguage() As String

        Dim XLanguage As String

        Try
            XLanguage = System.Threading.Thread.CurrentThread.CurrentUICulture.Name
        Catch
            ' The formatting culture is the fallback when the UI culture cannot be read.
            Try
                XLanguage = System.Threading.Thread.CurrentThread.CurrentCulture.Name
            Catch
                XLanguage = My.Resources.Messages.Undefined
            End Try
        End Try

        Return XLanguage
    End Function

End Class
