''' <summary>
''' Checks the update check against a local release server, and checks that the help page ships
''' beside the program. The server runs on a background thread, on a port found by binding port 0.
''' The default web proxy is pointed at that server, so the form's version request reaches it, and
''' the proxy is restored afterwards.
''' </summary>
Public Class UpdateAndLinkTests

    ''' <summary>Starts the release server stand-in on a free port of this machine; returns the port.</summary>
    Private Shared Function ServeVersion(ByVal version As String) As Integer
        Dim probe As New TcpListener(IPAddress.Loopback, 0)
        probe.Start()
        Dim port As Integer = CType(probe.LocalEndpoint, IPEndPoint).Port
        ' The probe is stopped so that the server can bind the same port.
        probe.Stop()
        Dim server As New Threading.Thread(Sub() UpdateServer.Program.Main({port.ToString(), version})) With {.IsBackground = True}
        server.Start()
        ' The test waits until a connection succeeds, so the click below never reaches a port that
        ' is not yet listening.
        Ui.WaitFor(Function()
                       Try
                           Using New TcpClient("127.0.0.1", port)
                           End Using
                           Return True
                       Catch ex As SocketException
                           Return False
                       End Try
                   End Function)
        Return port
    End Function

    <Theory>
    <InlineData(True, "Information|The current release")>
    <InlineData(False, "Release Update|")>
    Public Sub CheckForUpdateComparesTheReleaseWithTheRunningOne(ByVal sameVersion As Boolean, ByVal message As String)
        Dim proxy As IWebProxy = WebRequest.DefaultWebProxy
        Dim form As Form1 = Ui.Start()
        Try
            Dim running As String = Ui.Field(form, "LatestVersion")
            Assert.Matches("^\d+\.\d+\.\d+\.\d+$", running)
            WebRequest.DefaultWebProxy = New WebProxy("http://127.0.0.1:" & ServeVersion(If(sameVersion, running, "99.0.0.0")))
            Ui.Raise(form.LinkLabel4, "OnLinkClicked", New LinkLabelLinkClickedEventArgs(form.LinkLabel4.Links(0)))
            Assert.StartsWith(message, Ui.Messages.First())
        Finally
            WebRequest.DefaultWebProxy = proxy
            form.Dispose()
        End Try
    End Sub

    ''' <summary>LinkLabel3 opens viewdxf.htm from the folder the program runs from.</summary>
    <Fact>
    Public Sub TheHelpPageShipsBesideTheProgram()
        ' The page is looked for in the folder of the program's own assembly, where LinkLabel3
        ' opens it.
        Dim page As String = Path.Combine(Path.GetDirectoryName(GetType(Form1).Assembly.Location), "viewdxf.htm")
        Assert.Contains("Viewing the KML", File.ReadAllText(page))
    End Sub

End Class
